/*
 * Returns a fixed base address held in a private static field, the same on every call.
 */
using System;


namespace com.pelvitia.mc.s1.cl
{
    class S1CLODUrlFragment1
    {
        private static String URL_FRAGMENT =
            "https://testwww.example/";

        public static String GetUrlFragment()
        {
            return URL_FRAGMENT;
        }
    }
}
