/*
 * Builds a key file the way the tests expect the library to lay it out, then checks that a session
 * key restored through a private key round-trips an XML document through encryptFile and
 * decryptFile. It also checks that a wrong private key and a damaged encrypted file each raise
 * S1CLOAException with its own code. Both tests rewrite Key.dat in the same temporary folder
 * before they use it.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Xml;
using Xunit;

namespace com.pelvitia.mc.s1.cl.Tests
{
    /// <summary>
    /// The cipher as the client uses it: a private key restores the session key from its key file,
    /// and the session key encrypts and decrypts the files (AES-256-CBC, IV in front).
    /// </summary>
    public class CipherTests
    {
        private static readonly string Dir = Path.Combine(Path.GetTempPath(), "S1CLOfficeClient.Tests");
        private static readonly byte[] PrivateKeyBytes = Encoding.ASCII.GetBytes("a private key of the tests");

        /// <summary>Writes the session key encrypted for the private key, as the library writes Key.dat.</summary>
        private static string WriteKeyFile(byte[] sessionKey)
        {
            Directory.CreateDirectory(Dir);
            string path = Path.Combine(Dir, "Key.dat");
            using (Aes aes = Aes.Create())
            using (SHA256 sha = SHA256.Create())
            {
                // The AES key is the SHA-256 hash of the private key bytes, so it is 32 bytes long
                // and selects AES-256.
                aes.Key = sha.ComputeHash(PrivateKeyBytes);
                aes.IV = new byte[16];
                byte[] body = aes.CreateEncryptor().TransformFinalBlock(sessionKey, 0, sessionKey.Length);
                // The 16 leading bytes stay zero, matching the IV set above. A 32-byte session key
                // padded with the default PKCS7 encrypts to 48 bytes, so the file is 64 bytes
                // long.
                byte[] data = new byte[16 + body.Length];
                Buffer.BlockCopy(body, 0, data, 16, body.Length);
                File.WriteAllBytes(path, data);
            }
            return path;
        }

        [Fact]
        public void RestoredSessionKeyDecryptsWhatItEncrypted()
        {
            string keyFile = WriteKeyFile(new byte[32]);
            S1CLOACipher cipher = new S1CLOACipher();
            // getPrivateKey takes the private key as Base64, so the raw bytes are encoded first.
            S1CLOASecretKey key = cipher.restoreSecretKey(cipher.getPrivateKey(Convert.ToBase64String(PrivateKeyBytes)), keyFile);
            XmlDocument doc = new XmlDocument();
            doc.LoadXml("<ログイン情報><ユーザID>JK00000001</ユーザID></ログイン情報>");
            string encFile = Path.Combine(Dir, "LoginInfo.xml.enc");

            cipher.encryptFile(key, encFile, doc);
            XmlDocument back = new XmlDocument();
            // decryptFile returns bytes, so they are reloaded as XML to compare them with the
            // original document.
            back.Load(new MemoryStream(cipher.decryptFile(key, encFile)));

            Assert.Equal(doc.OuterXml, back.OuterXml);
        }

        [Fact]
        public void WrongPrivateKeyOrDamagedFileIsReported()
        {
            string keyFile = WriteKeyFile(new byte[32]);
            S1CLOACipher cipher = new S1CLOACipher();
            S1CLOAPrivateKey wrong = cipher.getPrivateKey(Convert.ToBase64String(Encoding.ASCII.GetBytes("another key")));
            Assert.Equal(536936450L, Assert.Throws<S1CLOAException>(() => cipher.restoreSecretKey(wrong, keyFile)).Code);

            S1CLOASecretKey key = cipher.restoreSecretKey(cipher.getPrivateKey(Convert.ToBase64String(PrivateKeyBytes)), keyFile);
            string damaged = Path.Combine(Dir, "damaged.enc");
            // Twenty bytes leave only 4 bytes after a 16-byte IV, which is less than one AES
            // block, so decryption cannot succeed.
            File.WriteAllBytes(damaged, new byte[20]);
            Assert.Equal(536936452L, Assert.Throws<S1CLOAException>(() => cipher.decryptFile(key, damaged)).Code);
        }
    }
}
