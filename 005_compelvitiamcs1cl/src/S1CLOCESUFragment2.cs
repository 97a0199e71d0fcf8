/*
 * Registers one relative path fragment, passing each URL_FRAGMENTS entry with its array index to
 * the inherited add method, in the same way as the Fragment1 class.
 */
namespace com.pelvitia.mc.s1.cl {
    /// <summary>
    ///  [e-Seikyuu(Fragment2)]
    /// </summary>
    class S1CLOCESUFragment2 : S1CLOCFragment {

        private string className_;

        /// <summary>[e-Seikyuu(Fragment2)]</summary>
        internal S1CLOCESUFragment2() {
            className_ = this.GetType().Name;
            // With one entry the loop makes a single add call, with index 0.
            for (int i = 0; i < URL_FRAGMENTS.Length; i++) {
                this.add(i, URL_FRAGMENTS[i]);
            }
        } // S1CLOCESUFragment2

        /// <summary>URLのフラグメント</summary>
        private static string[] URL_FRAGMENTS = new string[] {
            "Shinsa/main"
        }; // URL_FRAGMENTS

    } // S1CLOCESUFragment2

} // com.pelvitia.mc.s1.cl
