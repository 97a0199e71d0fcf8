using System.IO.Compression;
using System.Windows.Forms;


namespace com.pelvitia.mc.s1.cl
{
    class S1CLOCASUFragment1 : S1CLOCFragment
    {

        private static string[] URL_FRAGMENTS = {"http://intranet.example/"};

        string className_;
        internal S1CLOCASUFragment1 ()
        {
            className_ = this.GetType().Name;

            // Each entry is passed to add with its array position, so array order sets the index.
            for (int i = 0; i < URL_FRAGMENTS.Length; i++) {
                this.add(i, URL_FRAGMENTS[i]);
            }
        }
    }
}
