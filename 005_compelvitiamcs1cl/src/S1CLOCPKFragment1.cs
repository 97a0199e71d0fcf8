using System.IO.Compression;
using System.Windows.Forms;

namespace com.pelvitia.mc.s1.cl
{
    class S1CLOCPKFragment1 : S1CLOCFragment
    {

        /// <summary>
        /// The second key part lives in S1CLOCPKFragment2, so replace the two together. The field
        /// is static but not readonly, so keep this class from reassigning it.
        /// </summary>
        private static string RAW_FRAGMENT = "gc8oGq+SFSw7k6OCA20+e6Xlxyadh79lmr2Acagk8N8StZn8G3eZmoFbuuMrx5A2mEs8yC1WTgheVqUkxaKBFeiBXyCmVdHKFt9DYUzOka0AzlPF+okWuZ8WlDLy0dinxOi0ubaUFfL497OQ43uoiIQ+HZ1GUK0orTobQVk7Hm23iYufVc7byPp6MNp0o54JHL/ReipFCYtcFpwmbqqAAPnUNo90+3xx+3XlTIvng9AzAtpEx479UGcQ+YymjyNVMsUiKbJBtfUERi+fmV00GoibG7OcmPUilcvl9ITIxxFbTphsinI6DDZ1byTnUg3D0+QHZPS98CSTGDFtLpci2wABAAEUTVwOYGtOmG5w9t+8vXdKS3YWobl9o7e2bfEK1auBaMI6WO0PNrN1cMnx/tm4CpwfUZUeEckvxytKDeYkavgZfxXM1QRu47LhxOV68FJWgmJf4sZSGuLNAU68uwMzQtlqeKLbcOzUSf4ab6E3kv2W7Gfypch7kbmM7kuY+uW+KlyhzZLlx6Saz/GeQg87HlPILiP1g6z3FP8d/1UryveKXMV5n6+X86AKuWSY2ZiZty41q4Izfg5wXwZWfK9G9HrvwY1KNbk2AK1q9W/+XHa+Z3ySg/8vehHoVIuW7BbKrTrYy8cvbNl2S8wkDBh4pmJAINMORAbrrzGLyOTKw73B3qOLqrc3Reo/GNakeeNUEttDLX4HN/zPi+V";

        string className_;
        internal S1CLOCPKFragment1 ()
        {
            // GetType returns the runtime type, so a subclass would record its own name here, not
            // this one.
            className_ = this.GetType().Name;

            // フラグメントを設定
            this.Fragment = RAW_FRAGMENT;
        }
    }
}
