/*
 * Registers one URL fragment: the constructor passes each entry of URL_FRAGMENTS to the inherited
 * add method, using its array index as the first argument.
 */
namespace com.pelvitia.mc.s1.cl {
    /// <summary>
    /// [e-Seikyuu(Fragment1)]
    /// </summary>
    class S1CLOCESUFragment1 : S1CLOCFragment {

        private string className_;

        /// <summary>[e-Seikyuu(Fragment1)]</summary>
        internal S1CLOCESUFragment1() {
            className_ = this.GetType().Name;
            // The static array is initialized before any constructor runs, so the loop always sees
            // its one entry.
            for (int i = 0; i < URL_FRAGMENTS.Length; i++) {
                this.add(i, URL_FRAGMENTS[i]);
            }
        } // S1CLOCESUFragment1

        /// <summary>
        /// 請求Ｓｙｓｔｅｍのフラグメント
        /// </summary>
        private static string[] URL_FRAGMENTS = new string[] {
            "https://www.jshien.e-seikyuu.jp/"
        }; // URL_FRAGMENTS

    } // S1CLOCESUFragment1

} // com.pelvitia.mc.s1.cl
