/*
 * Sends application data to the server as a multipart request and returns the response. It gathers
 * S1CLOAContentInfo parts in a fixed order: the application XML, the client application XML,
 * attachments keyed ファイル1 to ファイル100, and an optional letter of proxy registration file. Each file
 * is read from disk as its part is created. The parts and the verb doMSShinseiSend go to the
 * inherited getRequestData, and post sends the result.
 */
using System;
using System.Net;
using System.Collections;

namespace com.pelvitia.mc.s1.cl
{
	/// <summary>
	/// 整備局データ送信要求を行う
	/// </summary>
	public class S1CLOADataSendReq : S1CLOAReqBase
	{
        /// <summary>
        /// クラス名称
        /// </summary>
        private string className_;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public S1CLOADataSendReq()
        {
            className_ = this.GetType().Name;
        }

        /// <summary>
        /// [整備局データ送信要求]メソッド
        /// </summary>
        /// <param name="ApplicationDataFilePath">確定申請書XML保存フルパス</param>
        /// <param name="officeApplicationFilePath">クライアントアプリケーション統合申請書XML保存フルパス</param>
        /// <param name="attachFileList">添付ファイルリスト</param>
        /// <param name="letterOfProxyFilePath">委任状登録証ファイル名（フルパス）</param>
        /// <returns>レスポンスデータ</returns>
        /// <remarks>
        /// ファイルを送信を行うためのコンテンツ作成後、ＨＴＴＰリクエストで送信
        /// する。リクエスト送信後、レスポンスを受信する。
        /// </remarks>
        public S1CLOAResponseData request(
            string ApplicationDataFilePath,
            string officeApplicationFilePath,
            Hashtable attachFileList,
            string letterOfProxyFilePath
            )
        {
            string methodName = "request";

            S1CLCMLog.trace(className_,
                methodName,
                0,
                "ENTER");

            S1CLOAResponseData rsp = null;

            try
            {
                //HTTPパラメータ設定
                Hashtable parameterHash = new Hashtable();
                HttpWebRequest request = null;
                ArrayList infoArray = new ArrayList();

                // The two XML files are required parts and are read immediately. A missing file
                // stops the request with the S1CLOAException raised by S1CLOAContentInfo.
                infoArray.Add(new S1CLOAContentInfo(
                    S1CLOAConst.SHINSEISHOXML, ApplicationDataFilePath));
                infoArray.Add(new S1CLOAContentInfo(
                    S1CLOAConst.OFFICESHINSEISHO, officeApplicationFilePath));

                //添付ファイルリストが存在した場合に追加する
                if (attachFileList != null && attachFileList.Count > 0)
                {
                    // Keys ファイル1 to ファイル100 are probed in order and gaps are skipped; keys above
                    // 100 or with other names are ignored.
                    for (int cnt = 0; cnt < 100; cnt++)
                    {
                        // The key has no zero padding, so cnt 2 gives ファイル3.
                        string attachName = string.Format("ファイル{0}", (cnt+1).ToString());

                        // A value that is not a string makes the cast throw outside the inner try,
                        // so it ends in the outer handler as 537329665.
                        string filePath = (string)attachFileList[attachName];

                        // A null or empty path skips that number, and each part keeps its original
                        // number: ファイル1 and ファイル4 give tempuFile01 and tempuFile04.
                        if (filePath != null && filePath.Length != 0)
                        {
                            // The part name is padded to two digits, so ファイル3 becomes tempuFile03
                            // and ファイル100 becomes tempuFile100.
                            attachName = string.Format("tempuFile{0}",(cnt+1).ToString("00"));
                            try
                            {
                                S1CLOAContentInfo contentInfo = new S1CLOAContentInfo(
                                    attachName, filePath);
                                infoArray.Add(contentInfo);
                            }
                            catch (S1CLOAException)
                            {
                                throw;
                            }
                            catch (Exception ex)
                            {
                                S1CLCMLog.error(className_,
                                    methodName,
                                    1,
                                    537001987L,
                                    ex.ToString());

                                throw new S1CLOAException(
                                    537001987L,
                                    string.Format(S1CLOAErrorManager.GetMessage(
                                    537001987L), filePath),
                                    ex);
                                
                            }
                        }
                    }
                }

                //委任状登録証ファイル名がある場合は追加する
                if (letterOfProxyFilePath != null && letterOfProxyFilePath.Length > 0)
                {
                    try
                    {
                        // The letter of proxy file is added last, after all attachments, under the
                        // part name S1CLOAConst.ININJOUTOUROKUSHOU.
                        infoArray.Add(new S1CLOAContentInfo(
                            S1CLOAConst.ININJOUTOUROKUSHOU, letterOfProxyFilePath));
                    }
                    catch (S1CLOAException)
                    {
                        throw;
                    }
                    catch (Exception ex)
                    {
                        S1CLCMLog.error(className_,
                            methodName, 
                            2,
                            537001988L,
                            ex.ToString());

                        throw new S1CLOAException(
                            537001988L,
                            S1CLOAErrorManager.GetMessage(
                            537001988L),
                            ex);
                    }
                }

                parameterHash.Add(
                    S1CLOAConst.VERB,
                    "doMSShinseiSend");

                //リクエスト作成
                S1CLOAContentInfo[] infoArr = 
                    (S1CLOAContentInfo[])infoArray.ToArray(typeof(S1CLOAContentInfo));
                S1CLOAMultiPartData[] dummyData;

                // This overload takes the parts array. The list is converted to an array first, so
                // the order built above is the order passed on.
                getRequestData(
                    parameterHash,
                    infoArr,
                    out request,
                    out dummyData);

                //ポストリクエスト送信・レスポンス受信
                rsp = post(
                    request);

            }
            catch (S1CLOAException ex)
            {
                // An S1CLOAException from any step is logged with step 3 and rethrown with its
                // code unchanged.
                S1CLCMLog.error(className_,
                methodName,
                3,
                ex.Code, ex.ToString());
                throw;
            }
            catch (Exception ex)
            {
                // Other exceptions are logged with step 4 and wrapped with code 537329665, keeping
                // the original as the inner exception.
                S1CLCMLog.error(className_,
                    methodName,
                    4,
                    537329665L,
                    ex.ToString());

                //通信要求ＩＦ処理実行エラーが発生
                throw new S1CLOAException(
                    537329665L,
                    S1CLOAErrorManager.GetMessage(
                        537329665L),
                    ex);
            }

            S1CLCMLog.trace(className_,
                methodName,
                0,
                "EIXT");
            return rsp;
        }
    }
}
