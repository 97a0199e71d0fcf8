/*
 * Wraps a single ESigAssist instance to turn stored key material into usable keys and to decrypt
 * or encrypt files. A Base64 private key becomes an S1CLOAPrivateKey. That key decrypts a
 * secret-key file into an S1CLOASecretKey, which then decrypts a received file or encrypts an XML
 * document to disk. Calls therefore run in the order getPrivateKey, restoreSecretKey, then
 * decryptFile or encryptFile, each using the previous result. Each method traces entry and exit,
 * and a failure is logged and rethrown as S1CLOAException with a code chosen by stage and
 * exception type, keeping the original as the inner exception.
 */
using System;
using System.Xml;
using PelvitiaFFST.ESig;
using System.IO;

namespace com.pelvitia.mc.s1.cl
{
	/// <summary>对要发送的文档执行加密处理的类。</summary>
    public class S1CLOACipher
    {
        /// <summary>
        /// クラス名(クラスのTYPE_NAMEをセットする)
        /// トレース出力用に使用する変数
        /// </summary>
        private string className_ = null;

        /// <summary>ESigAssist的实例</summary>
        private ESigAssist eSig_ = null;

        /// <summary>构造函数</summary>
        public S1CLOACipher()
        {
            // GetType().Name gives the runtime type name, so every trace and error line from this
            // object is labelled with it.
            className_ = this.GetType().Name;

            string Method = "S1CLOACipher";
            S1CLCMLog.trace(className_, Method, 0, "ENTER");

            try
            {
                // The ESigAssist created here is shared by all later calls on this object; because
                // a construction failure throws out of the constructor, no caller ever holds an
                // instance whose eSig_ is null.
                eSig_ = new ESigAssist();
            }
            catch (Exception ex)
            {
                S1CLCMLog.error(className_, Method, 1, 537329665L,
                    ex.ToString());
                // The construction failure is wrapped with its own code and the original exception
                // kept as inner, so callers only ever see S1CLOAException.
                throw new S1CLOAException(537329665L, 
                    S1CLOAErrorManager.GetMessage(537329665L), ex);
            }
            S1CLCMLog.trace(className_, Method, 0, "EIXT");
		}

        /// <summary>获取用来解密私钥数据。</summary>
        /// <param name="keyData">私钥数据（Base64编码）。</param>
        /// <returns>私钥。</returns>
        public S1CLOAPrivateKey getPrivateKey(string keyData)
        {
            string Method = "getPrivateKey";
            S1CLCMLog.trace(className_, Method, 0, "ENTER");
            
            S1CLOAPrivateKey key = null;
            
            try
            {
                // Convert.FromBase64String throws FormatException on malformed text and
                // ArgumentNullException on null; both fall into the generic catch and are reported
                // as code 536936449.
                Byte[] keydata = Convert.FromBase64String(keyData);
                // GenKey with the PRIVATE_KEY algorithm and 0 builds the ESigKey from the decoded
                // bytes; the wrapper only carries it on to restoreSecretKey.
                key = new S1CLOAPrivateKey(eSig_.
                    GenKey(ESigConstants.KEY_ALGORITHM.PRIVATE_KEY, 0, keydata));
            }
            catch (S1CLOAException ex)
            {
                // An S1CLOAException raised inside keeps its own code and is only logged before
                // being rethrown.
                S1CLCMLog.error(className_, Method, 1, ex.Code, ex.ToString());
                throw;
            }
            catch (Exception ex)
            {
                S1CLCMLog.error(className_, Method, 2, 536936449L,
                    ex.ToString());
                throw new S1CLOAException(536936449L, 
                    S1CLOAErrorManager.GetMessage(536936449L), ex);
            }

            S1CLCMLog.trace(className_, Method, 0, "EXIT");
            return key;
        }

        /// <summary>秘密密钥的恢复。</summary>
        /// <param name="key">用于对秘密密钥进行解密的私钥。</param>
        /// <param name="filePath">秘密密钥文件的完整路径。</param>
        /// <returns>秘密密钥。</returns>
        public S1CLOASecretKey restoreSecretKey(S1CLOAPrivateKey key, string filePath)
        {
            string Method = "restoreSecretKey";
            S1CLCMLog.trace(className_, Method, 0, "ENTER");
             
            S1CLOASecretKey secretKey = null;
            
            try
            {
                // The whole secret-key file is read into memory; a missing or unreadable file
                // raises an IO exception, which is not an ESigException and so is reported as
                // 536936453 rather than 536936450.
                Byte[] keydata = File.ReadAllBytes(filePath);

                // key.Key is the ESigKey from getPrivateKey; the decrypted bytes are the raw
                // secret-key material that GenKey turns into a key object next.
                Byte[] data = eSig_.Decrypt(key.Key, keydata);

                secretKey = new S1CLOASecretKey(eSig_.
                    GenKey(ESigConstants.KEY_ALGORITHM.SECRET_KEY, 0, data));
            }
            catch (S1CLOAException ex)
            {
                S1CLCMLog.error(className_, Method, 1, ex.Code, ex.ToString());
                throw;
            }
            catch (ESigException ex)
            { 
                // ESigException from Decrypt or GenKey gets its own code, so cryptographic
                // failures are told apart from file and argument errors.
                S1CLCMLog.error(className_, Method, 2, 536936450L,
                    ex.ToString());
                throw new S1CLOAException(536936450L, 
                    S1CLOAErrorManager.GetMessage(536936450L), ex);
            }
            catch (Exception ex)
            {
                S1CLCMLog.error(className_, Method, 2, 536936453L,
                    ex.ToString());
                throw new S1CLOAException(536936453L, 
                    S1CLOAErrorManager.GetMessage(536936453L), ex);
            }

            S1CLCMLog.trace(className_, Method, 0, "EXIT");
            return secretKey;
        }

        /// <summary>文件的解密。</summary>
        /// <param name="key">用于对文件进行加密的秘密密钥。</param>
        /// <param name="filePath">被加密的文件的完整路径。</param>
        /// <returns>文件的二进制数据。</returns>
        public Byte[] decryptFile(S1CLOASecretKey key, string filePath)
        {
            string Method = "decryptFile";
            S1CLCMLog.trace(className_, Method, 0, "ENTER");
            
            Byte[] filedata = null;
            try
            {
                // The entire encrypted file is read, and the decrypted bytes are returned as they
                // are, without parsing.
                Byte[] decryptData = File.ReadAllBytes(filePath);

                filedata = eSig_.Decrypt(key.Key, decryptData);

            }
            catch (ESigException ex)
            { 
                // This method has no separate S1CLOAException catch, so every failure is wrapped
                // with one of these two codes.
                S1CLCMLog.error(className_, Method, 0, 536936452L,
                    ex.ToString());
                throw new S1CLOAException(536936452L, 
                    S1CLOAErrorManager.GetMessage(
                    536936452L), ex);
            }
            catch (Exception ex)
            {   
                S1CLCMLog.error(className_, Method, 0, 536936451L,
                    ex.ToString());
                throw new S1CLOAException(536936451L, 
                    S1CLOAErrorManager.GetMessage(
                    536936451L), ex);
            }

            S1CLCMLog.trace(className_, Method, 0, "EXIT");
            return filedata;
        }

        /// <summary>文件的加密。</summary>
        /// <param name="key">用于对文件进行加密的秘密密钥。</param>
        /// <param name="filepath">要进行加密的文件的完整路径。</param>
        /// <param name="document">被写入文件的XML文档。</param>
        public void encryptFile(S1CLOASecretKey key, string filepath, XmlDocument document)
        {
            string Method = "encryptFile";
            S1CLCMLog.trace(className_, Method, 0, "ENTER");

            Byte[] data = null;
            MemoryStream ms = null;
            try
            {
                // The document is first serialized into memory so the complete byte image can be
                // encrypted in one call; if saving or encryption fails, nothing is written to
                // filepath.
                ms = new MemoryStream();
                document.Save(ms);
                data = eSig_.Encrypt(key.Key, ms.ToArray());
                
                // WriteAllBytes creates filepath or overwrites an existing file with the encrypted
                // bytes.
                File.WriteAllBytes(filepath, data);

                ms.Close();
            }
            catch (ESigException ex)
            {
                // There is no finally block, so the memory stream is closed on the success path
                // and again in each catch block.
                if (ms != null)
                {
                    ms.Close();
                }                
                // Encryption failures reuse the same two codes as decryptFile, so the code alone
                // does not show whether encryption or decryption failed.
                S1CLCMLog.error(className_, Method, 0, 536936452L,
                    ex.ToString());
                throw new S1CLOAException(536936452L, 
                    S1CLOAErrorManager.GetMessage(
                    536936452L), ex);
            }
            catch (Exception ex)
            {
                if (ms != null)
                {
                    ms.Close();
                }
                S1CLCMLog.error(className_, Method, 0, 536936451L,
                    ex.ToString());
                throw new S1CLOAException(536936451L, 
                    S1CLOAErrorManager.GetMessage(
                    536936451L), ex);
            }

            S1CLCMLog.trace(className_, Method, 0, "EXIT");
        }
    }
}
