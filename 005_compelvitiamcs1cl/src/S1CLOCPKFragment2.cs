using System.IO.Compression;
using System.Windows.Forms;

namespace com.pelvitia.mc.s1.cl
{
    class S1CLOCPKFragment2 : S1CLOCFragment
    {

        /// <summary>
        /// The first key part lives in S1CLOCPKFragment1, so replace the two together. Copy the
        /// string exactly, including the trailing "==", because one changed character alters the
        /// combined value.
        /// </summary>
        private static string RAW_FRAGMENT = "45Nn+7EjE5B40rdnqPXDIsekm+Fob1t2OTEVeK1g+VFgophhX/ZK3OoLiNEaC7GebsY+6VZf8ycHRq2KtTPNkM6IarF3ujzmrYSOir+ZFd8VzDKGtzXpAcI1OweZUXLBMHiuzvIuVQqd5dLgxqBJVqKRvNTxaS6EAZz3QFx/cTiXsorP8SMIBEZUKX+E6bV6LZW/8t4WB8AF/JuxjhDxZluAWJuDfvIOp6viHBgBeaN8VJ4uqChunJGuqS2Ds5tOxb6TcWqZH3Dc4+h2w7oOWN8AHButA9uiXnUc/VHAGk/3ex4hs8V0ehGUz2n94mUl3RTXh2iFE6hUV+Ej3iYtWwDjf4NrNGOTcqWXplip6iMa44N7ROYGmC0VlYhy4/ODkOqQ13F+nxNFJOvloYIwmTZ13oxT3y/hLA7ouPJPJ3SgnbgaYBxaKpV6su/fcVUPiJtuqp/ogXuF0iPNatgBKkJux5aw/gO1HPiks5W+ZDraR+qFQVWqYUoHbKcCfu6shJQrRTy0FruiiBYkWQmKwVNY06mUXhEps8IkNjVRu0K/7Ngc1HO14CTC2peLwNJx/fYVgJWt/wVs7SKi9u0QTPWQDUndWxCGa7bNWLDuKHBph23AFi2L7O+MV5MUp0vTISEOwOvGZoPOyfDfl1vjiTwdd/UH92u5gj24U8BHB8ewANy5FZPaVMXqv7fuoSwoOCCNO09osgMlSW7Egff4jGRqAuv3ALFqfUkH9d2Iniw7XjsZHgqon/oQTWeedlnJfvlyXevnyAeI/zudZzbs9llhChxCv+Kk1aYJ4/xMhvzc/P96cHQ==";

        string className_;
        internal S1CLOCPKFragment2 ()
        {
            // GetType returns the runtime type, so a subclass would record its own name here, not
            // this one.
            className_ = this.GetType().Name;

            // フラグメントを設定
            this.Fragment = RAW_FRAGMENT;
        }
    }
}
