// Stand-in for the e-signature library's facade ESigAssist (namespace PelvitiaFFST.ESig), which
// cannot be had here. It does the real work with the framework's crypto:
//  - GenKey/Encrypt/Decrypt: AES-256-CBC, PKCS7 padding, a random 16-byte IV in front of the
//    ciphertext. A SECRET_KEY is its 32 bytes; a PRIVATE_KEY is the SHA-256 digest of its bytes.
//  - GetCertList: certificates with a private key in X509Store(My, CurrentUser); a resident card
//    is a device and yields none here.
//  - SignXMLEx: an XML signature (SignedXml) over the enveloped and detached references.
//  - VerifyPKCS7: decrypts an EnvelopedCms with the matching certificate of the store.
using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography;
using System.Security.Cryptography.Pkcs;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Text;
using System.Xml;

namespace PelvitiaFFST.ESig
{
    public class ESigAssist
    {
        private const int IV_SIZE = 16;

        public ESigKey GenKey(ESigConstants.KEY_ALGORITHM algorithm, int flags, byte[] data)
        {
            if (data == null || data.Length == 0)
            {
                throw new ESigException("No key data.");
            }
            if (algorithm == ESigConstants.KEY_ALGORITHM.PRIVATE_KEY)
            {
                using (SHA256 sha = SHA256.Create())
                {
                    return new ESigKey(sha.ComputeHash(data));
                }
            }
            if (data.Length != 32)
            {
                throw new ESigException("A secret key must be 32 bytes.");
            }
            return new ESigKey((byte[])data.Clone());
        }

        public byte[] Encrypt(ESigKey key, byte[] data)
        {
            try
            {
                using (Aes aes = CreateAes(key))
                {
                    aes.GenerateIV();
                    using (ICryptoTransform enc = aes.CreateEncryptor())
                    {
                        byte[] body = enc.TransformFinalBlock(data, 0, data.Length);
                        byte[] result = new byte[IV_SIZE + body.Length];
                        Buffer.BlockCopy(aes.IV, 0, result, 0, IV_SIZE);
                        Buffer.BlockCopy(body, 0, result, IV_SIZE, body.Length);
                        return result;
                    }
                }
            }
            catch (ESigException)
            {
                throw;
            }
            catch (Exception ex)
            {
                throw new ESigException("Encryption failed.", ex);
            }
        }

        public byte[] Decrypt(ESigKey key, byte[] data)
        {
            if (data == null || data.Length < IV_SIZE * 2 || data.Length % IV_SIZE != 0)
            {
                throw new ESigException("The encrypted data is damaged.");
            }
            try
            {
                using (Aes aes = CreateAes(key))
                {
                    byte[] iv = new byte[IV_SIZE];
                    Buffer.BlockCopy(data, 0, iv, 0, IV_SIZE);
                    aes.IV = iv;
                    using (ICryptoTransform dec = aes.CreateDecryptor())
                    {
                        return dec.TransformFinalBlock(data, IV_SIZE, data.Length - IV_SIZE);
                    }
                }
            }
            catch (ESigException)
            {
                throw;
            }
            catch (Exception ex)
            {
                throw new ESigException("Decryption failed: wrong key or damaged data.", ex);
            }
        }

        private static Aes CreateAes(ESigKey key)
        {
            if (key == null)
            {
                throw new ESigException("No key.");
            }
            Aes aes = Aes.Create();
            aes.KeySize = 256;
            aes.Mode = CipherMode.CBC;
            aes.Padding = PaddingMode.PKCS7;
            aes.Key = key.AesKey;
            return aes;
        }

        public ESigCertList GetCertList(ESigCertCond cond)
        {
            List<ESigCert> list = new List<ESigCert>();
            if (cond.CertLocation == ESigCertCond.CERT_LOCATION.RESIDENT_CARD)
            {
                return new ESigCertList(list);
            }
            X509Store store = new X509Store(StoreName.My, StoreLocation.CurrentUser);
            try
            {
                store.Open(OpenFlags.ReadOnly);
                foreach (X509Certificate2 cert in store.Certificates)
                {
                    if (cert.HasPrivateKey)
                    {
                        list.Add(new ESigCert(cert));
                    }
                }
            }
            catch (CryptographicException ex)
            {
                throw new ESigException("The certificate store cannot be read.", ex);
            }
            finally
            {
                store.Close();
            }
            return new ESigCertList(list);
        }

        public byte[] SignXMLEx(ESigXmlInfoEx info)
        {
            try
            {
                XmlDocument doc = null;
                foreach (ESigContent content in info.Contents)
                {
                    if (content.Document != null)
                    {
                        doc = content.Document;
                    }
                }
                SignedXml signedXml = new SignedXml(doc);
                signedXml.SigningKey = info.Signer.StoreCert.PrivateKey;
                signedXml.SignedInfo.SignatureMethod = SignatureUrl(info.Signature);
                signedXml.Signature.Id = info.SignatureID;
                string digest = DigestUrl(info.Digest);

                List<Stream> streams = new List<Stream>();
                foreach (ESigContent content in info.Contents)
                {
                    if (content.EnvelopedReferences != null)
                    {
                        foreach (ESigReference r in content.EnvelopedReferences)
                        {
                            Reference reference = new Reference(r.Uri);
                            reference.AddTransform(new XmlDsigEnvelopedSignatureTransform());
                            AddReference(signedXml, reference, r, digest);
                        }
                    }
                    if (content.DetachedReference != null)
                    {
                        ESigReference r = content.DetachedReference;
                        Stream data = new MemoryStream(File.ReadAllBytes(Path.Combine(r.BaseUri, r.Uri)));
                        streams.Add(data);
                        Reference reference = new Reference(data);
                        reference.Uri = r.Uri;
                        AddReference(signedXml, reference, r, digest);
                    }
                }

                KeyInfo keyInfo = new KeyInfo();
                keyInfo.AddClause(new KeyInfoX509Data(info.Signer.StoreCert));
                signedXml.KeyInfo = keyInfo;
                signedXml.ComputeSignature();
                streams.ForEach(s => s.Dispose());

                info.SignatureParent.AppendChild(doc.ImportNode(signedXml.GetXml(), true));
                return new UTF8Encoding(false).GetBytes(doc.OuterXml);
            }
            catch (Exception ex)
            {
                throw new ESigException("Signing failed.", ex);
            }
        }

        private static void AddReference(SignedXml signedXml, Reference reference, ESigReference r, string digest)
        {
            reference.Id = r.AttributeValue;
            reference.DigestMethod = digest;
            signedXml.AddReference(reference);
        }

        private static string SignatureUrl(ESigConstants.SIGNATURE_ALGORITHM algorithm)
        {
            switch (algorithm)
            {
                case ESigConstants.SIGNATURE_ALGORITHM.SHA256_RSA:
                    return "http://www.w3.org/2001/04/xmldsig-more#rsa-sha256";
                case ESigConstants.SIGNATURE_ALGORITHM.SHA384_RSA:
                    return "http://www.w3.org/2001/04/xmldsig-more#rsa-sha384";
                case ESigConstants.SIGNATURE_ALGORITHM.SHA512_RSA:
                    return "http://www.w3.org/2001/04/xmldsig-more#rsa-sha512";
                case ESigConstants.SIGNATURE_ALGORITHM.MD5_RSA:
                    return "http://www.w3.org/2001/04/xmldsig-more#rsa-md5";
                case ESigConstants.SIGNATURE_ALGORITHM.SHA1_DSA:
                    return SignedXml.XmlDsigDSAUrl;
                default:
                    return SignedXml.XmlDsigRSASHA1Url;
            }
        }

        private static string DigestUrl(ESigConstants.DIGEST_ALGORITHM algorithm)
        {
            switch (algorithm)
            {
                case ESigConstants.DIGEST_ALGORITHM.ALGORITHM_SHA256:
                    return "http://www.w3.org/2001/04/xmlenc#sha256";
                case ESigConstants.DIGEST_ALGORITHM.ALGORITHM_SHA384:
                    return "http://www.w3.org/2001/04/xmldsig-more#sha384";
                case ESigConstants.DIGEST_ALGORITHM.ALGORITHM_SHA512:
                    return "http://www.w3.org/2001/04/xmlenc#sha512";
                case ESigConstants.DIGEST_ALGORITHM.ALGORITHM_MD5:
                    return "http://www.w3.org/2001/04/xmldsig-more#md5";
                default:
                    return SignedXml.XmlDsigSHA1Url;
            }
        }

        public ESigPKCS7Info VerifyPKCS7(byte[] pkcs7)
        {
            EnvelopedCms cms = new EnvelopedCms();
            try
            {
                cms.Decode(pkcs7);
            }
            catch (Exception ex)
            {
                throw new ESigException("The data is not PKCS#7 enveloped data.", ex);
            }
            X509Store store = new X509Store(StoreName.My, StoreLocation.CurrentUser);
            try
            {
                store.Open(OpenFlags.ReadOnly);
                foreach (RecipientInfo recipient in cms.RecipientInfos)
                {
                    X509Certificate2 cert = FindRecipient(store.Certificates, recipient.RecipientIdentifier);
                    if (cert != null)
                    {
                        cms.Decrypt(recipient, new X509Certificate2Collection(cert));
                        ESigPKCS7Info info = new ESigPKCS7Info();
                        info.ContentData = cms.ContentInfo.Content;
                        return info;
                    }
                }
            }
            catch (Exception ex)
            {
                throw new ESigException("The data cannot be decrypted.", ex);
            }
            finally
            {
                store.Close();
            }
            throw new ESigVerifyException("No certificate with a private key of this store is a recipient.");
        }

        private static X509Certificate2 FindRecipient(X509Certificate2Collection certs, SubjectIdentifier id)
        {
            foreach (X509Certificate2 cert in certs)
            {
                if (!cert.HasPrivateKey)
                {
                    continue;
                }
                X509IssuerSerial issuerSerial = id.Value is X509IssuerSerial ? (X509IssuerSerial)id.Value : default(X509IssuerSerial);
                if (id.Type == SubjectIdentifierType.IssuerAndSerialNumber
                    && string.Equals(cert.SerialNumber, issuerSerial.SerialNumber, StringComparison.OrdinalIgnoreCase)
                    && cert.IssuerName.Name == issuerSerial.IssuerName)
                {
                    return cert;
                }
                if (id.Type == SubjectIdentifierType.SubjectKeyIdentifier)
                {
                    X509SubjectKeyIdentifierExtension ski = cert.Extensions["2.5.29.14"] as X509SubjectKeyIdentifierExtension;
                    if (ski != null && string.Equals(ski.SubjectKeyIdentifier, (string)id.Value, StringComparison.OrdinalIgnoreCase))
                    {
                        return cert;
                    }
                }
            }
            return null;
        }
    }
}
