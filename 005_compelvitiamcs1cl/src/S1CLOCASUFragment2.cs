using System.IO.Compression;
using System.Windows.Forms;


namespace com.pelvitia.mc.s1.cl
{
    class S1CLOCASUFragment2 : S1CLOCFragment
    {

        private static string[] URL_FRAGMENTS = {"portal/main"};

        string className_;
        internal S1CLOCASUFragment2 ()
        {
            className_ = this.GetType().Name;

            // Each entry is passed to add with its array position. This path has no leading slash,
            // and the host entry ends with one.
            for (int i = 0; i < URL_FRAGMENTS.Length; i++) {
                this.add(i, URL_FRAGMENTS[i]);
            }
        }
    }
}
