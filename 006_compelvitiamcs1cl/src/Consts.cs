/*
 * Holds one enum of method positions whose members take the implicit values 0 through 8 in
 * declaration order, START first and END last.
 */
namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// 定数。
    /// </summary>
    internal static class Consts
    {
        /// <summary>
        /// メソッド内の処理位置 (ログの行番号欄に出力する)。
        /// </summary>
        public enum METHOD_SEQ
        {
            START,
            PROCESSING,
            PROCESSING_00,
            PROCESSING_01,
            PROCESSING_02,
            PROCESSING_03,
            PROCESSING_04,
            PROCESSING_05,
            END
        }
    }
}
