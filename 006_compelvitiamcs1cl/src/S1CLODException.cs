/*
 * Exception type for the extraction code that carries a message code alongside the message text,
 * so callers can tell failures apart by code.
 */
using System;

namespace com.pelvitia.mc.s1.cl
{
    //============================================================================
    //  S１オフィス保管ディレクトリ クライアント
    //  Officeオプション解凍ライブラリ システム例外クラス
    //============================================================================
    /// <summary>
    ///  Officeオプション解凍ライブラリ 例外情報クラス<br/>
    ///  </summary>
    internal class S1CLODException : Exception
    {
        //------------------------------------
        //  メッセージ文字列
        //------------------------------------
        private string code_ = "0"; // メッセージコード

        //------------------------------------
        //  メソッド
        //------------------------------------
        public S1CLODException(string code, string message):base(message)
        {
            // The only constructor replaces the "0" default, so Code always returns the value
            // passed in here.
            code_ = code;
        }
        // メッセージコード
        public string Code
        {
            get { return code_; }
        }
    }
}
