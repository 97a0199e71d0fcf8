/*
 * Returns a fixed relative path string held in a private static field.
 */
using System;


namespace com.pelvitia.mc.s1.cl
{
    class S1CLODUrlFragment2
    {
        private static String URL_FRAGMENT =
            "Shinsei/main";

        public static String GetUrlFragment()
        {
            return URL_FRAGMENT;
        }
    }
}
