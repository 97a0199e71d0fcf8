using System.Windows.Forms;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// リストビューアイテムのクラス
    /// </summary>
    class S1CLOCListViewItem : ListViewItem
    {
        //--- フィールド --------------------------------------------
        private string key_;
        //--- プロパティ --------------------------------------------
        /// <summary>
        /// Key属性(キー)を取得します。
        /// </summary>
        public string Key
        {
            // Key identifies the row independently of the displayed text columns.
            get { return key_; }
        }
        //--- コンストラクタ ------------------------------------------------------
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="key">キー</param>
        /// <param name="line">表示内容</param>
        internal S1CLOCListViewItem(string key, string[] line)
            : base(line)
        {
            key_ = key;
        }
    }
}
