using System.IO;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// multipart送信データを格納する
    /// </summary>
    public class S1CLOAMultiPartData
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        internal S1CLOAMultiPartData()
        {
            // The class name is stored for trace output only; nothing in this type reads it.
            className_ = this.GetType().Name;
        }

        /// <summary>
        /// ヘッダ部
        /// </summary>
        internal byte[] HeaderBytes
        {
            // One multipart part is written in this order: header bytes, then the data stream,
            // then the line break.
            get { return headerBytes_; }
            set { headerBytes_ = value; }
        }
        /// <summary>
        /// ヘッダ部
        /// </summary>
        private byte[] headerBytes_;

        /// <summary>
        /// データ部
        /// </summary>
        internal Stream DataStream
        {
            // The writer reads this stream once to its end and then closes it, so a part cannot be
            // sent twice.
            get { return dataStream_; }
            set { dataStream_ = value; }
        }
        /// <summary>
        /// データ部
        /// </summary>
        private Stream dataStream_;

        /// <summary>
        /// 改行部
        /// </summary>
        internal byte[] LineChange
        {
            get { return lineChange_; }
            set { lineChange_ = value; }
        }
        /// <summary>
        /// 改行部
        /// </summary>
        private byte[] lineChange_;

        /// <summary>
        /// クラス名(クラスのTYPE_NAMEをセットする)
        /// トレース出力用に使用する変数
        /// </summary>
        private string className_ = null;

    }
}
