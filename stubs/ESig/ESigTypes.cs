// Stand-in for the e-signature library's data types (namespace PelvitiaFFST.ESig), which cannot
// be had here. Only the classes and members that S1CLOfficeAPI and S1CLOfficeDCPS use.
using System;
using System.Collections.Generic;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace PelvitiaFFST.ESig
{
    /// <summary>Algorithm selectors.</summary>
    public class ESigConstants
    {
        public enum KEY_ALGORITHM { PRIVATE_KEY, SECRET_KEY }
        public enum SIGNATURE_ALGORITHM { RSASHA1, SHA1_RSA, SHA256_RSA, SHA384_RSA, SHA512_RSA, MD5_RSA, SHA1_DSA }
        public enum DIGEST_ALGORITHM { SHA1, ALGORITHM_SHA1, ALGORITHM_SHA256, ALGORITHM_SHA384, ALGORITHM_SHA512, ALGORITHM_MD5 }
    }

    /// <summary>An error of the library.</summary>
    public class ESigException : Exception
    {
        public ESigException(string message, Exception inner = null) : base(message, inner) { }
    }

    /// <summary>A certificate or signature that does not verify.</summary>
    public class ESigVerifyException : ESigException
    {
        public ESigVerifyException(string message, Exception inner = null) : base(message, inner) { }
    }

    /// <summary>A key handle: the AES key it stands for.</summary>
    public class ESigKey
    {
        internal readonly byte[] AesKey;
        internal ESigKey(byte[] aesKey) { AesKey = aesKey; }
    }

    /// <summary>A certificate of the store together with its private key.</summary>
    public class ESigCert : X509Certificate2
    {
        internal readonly X509Certificate2 StoreCert;
        internal ESigCert(X509Certificate2 cert) : base(cert.RawData) { StoreCert = cert; }
    }

    public class ESigCertList
    {
        private readonly List<ESigCert> certs_;
        internal ESigCertList(List<ESigCert> certs) { certs_ = certs; }
        public int Count { get { return certs_.Count; } }
        public ESigCert GetCert(int index) { return certs_[index]; }
    }

    /// <summary>Where to look for certificates and whose they must be.</summary>
    public class ESigCertCond
    {
        public enum CERT_LOCATION { RESIDENT_CARD, WINDOWS_STORE }
        public enum OWNER { SIGNATURE }
        public CERT_LOCATION CertLocation;
        public OWNER CertOwner;
    }

    /// <summary>One signature reference: URI, base folder of a detached file, and its label.</summary>
    public class ESigReference
    {
        public string Uri;
        public string BaseUri;
        public string AttributeValue;
    }

    public class ESigTransform
    {
        public enum TRANSFORM { NONE }
        public TRANSFORM Algorithm;
    }

    /// <summary>What is signed: references inside a document, or one detached file.</summary>
    public class ESigContent
    {
        internal XmlDocument Document;
        internal ESigReference[] EnvelopedReferences;
        internal ESigReference DetachedReference;

        public void SetEnvelopedInfo(XmlDocument doc, ESigReference[] references, ESigTransform[] transforms)
        {
            Document = doc;
            EnvelopedReferences = references;
        }

        public void SetDetachedInfo(ESigReference reference, ESigTransform[] transforms)
        {
            DetachedReference = reference;
        }
    }

    /// <summary>A signature job: contents, signer, and the element that receives the Signature.</summary>
    public class ESigXmlInfoEx
    {
        internal readonly List<ESigContent> Contents = new List<ESigContent>();
        internal readonly ESigCert Signer;
        internal readonly XmlElement SignatureParent;
        public string SignatureID;
        public ESigConstants.SIGNATURE_ALGORITHM Signature = ESigConstants.SIGNATURE_ALGORITHM.RSASHA1;
        public ESigConstants.DIGEST_ALGORITHM Digest = ESigConstants.DIGEST_ALGORITHM.SHA1;

        public ESigXmlInfoEx(ESigContent content, ESigCert signer, XmlElement signatureParent)
        {
            Contents.Add(content);
            Signer = signer;
            SignatureParent = signatureParent;
        }

        public void AddContent(ESigContent content) { Contents.Add(content); }
    }

    public class ESigPKCS7Info
    {
        public byte[] ContentData;
    }
}
