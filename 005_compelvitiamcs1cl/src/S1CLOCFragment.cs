/*
 * Keeps data pieces in a Hashtable keyed by a non-negative index, alongside a separate Fragment
 * string that is only stored and returned. add overwrites an existing index, and the indexer
 * returns null for an index never added. Count counts stored pieces, not the highest index: after
 * add(0,"a") and add(5,"b"), Count is 2 and this[3] is null.
 */
using System;
using System.Collections;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// データ送信用断片データクラス
    /// Mapの中に[Key:断片番号,value:データ]の組で保持してます
    /// </summary>
    class S1CLOCFragment
    {
        //--- フィールド --------------------------------------------
        private string className_;   //クラス名保持情報
        private string fragment_ = "";      //断片情報(XMLの先頭行などは含まれません．データ送信用の機能です．)
        private Hashtable fragments_ = new Hashtable();    //断片Map

        //--- プロパティ ------------------------------------------------------

        /// <summary>クライアントからサーバへ渡す際のXMLの先頭行などを含む、断片化した情報</summary>
        internal string Fragment
        {
            get { return this.fragment_; }
            set { fragment_ = value; }
        }
        /// <summary>断片Mapのアクセッサ</summary>
        internal int Count
        {
            get { return fragments_.Values.Count; }
        }

        //--- コンストラクタ ------------------------------------------------------
        /// <summary>
        /// コンストラクタ
        /// </summary>
        protected internal S1CLOCFragment()
        {
            className_ = GetType().Name;
        }
        //--- publicメソッド --------------------------------------------

        /// <summary>
        /// 断片Mapに追加するメソッド
        /// </summary>
        /// <param name="index">断片Map格納用添字</param>
        /// <param name="value">データ内容</param>
        protected internal void add(int index, string value)
        {
            string METHOD_NAME = "add";
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "ENTER");

            // Negative indexes are refused with ArgumentException after the ENTER trace, so no
            // EXIT trace follows.
            if (index < 0)
            {
                throw new System.ArgumentException();
            }
            // Removing first lets a repeated index replace its piece, because Hashtable.Add alone
            // would throw on the duplicate key.
            if (fragments_.ContainsKey(index))
            {
                fragments_.Remove(index);
            }
            fragments_.Add(index, value);

            S1CLCMLog.trace(className_, METHOD_NAME, 0, "EXIT");
        }

        //--- インデクサ -----------------------------
        /// <summary>断片Mapのアクセッサ</summary>
        internal string this[int index]
        {
            get { return (string)fragments_[index]; }
        }

    }
}
