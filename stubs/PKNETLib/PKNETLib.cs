// Stand-in for the outside PKNETLib COM library, which can't be had here: only the members the
// five programs call, doing the real CMS work (System.Security.Cryptography.Pkcs) over the
// certificates with a private key in the current user's "My" store.
using System;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Security.Cryptography.Pkcs;
using System.Security.Cryptography.X509Certificates;
using System.Text;

namespace PKNETLib
{
    public class CertManager
    {
        internal static X509Certificate2Collection Certificates()
        {
            using var store = new X509Store(StoreName.My, StoreLocation.CurrentUser);
            store.Open(OpenFlags.ReadOnly);
            var found = new X509Certificate2Collection();
            foreach (var cert in store.Certificates)
                if (cert.HasPrivateKey) found.Add(cert);
            return found;
        }

        public object GetList(object type)
        {
            var certs = Certificates();
            var list = new object[certs.Count];
            for (int i = 0; i < certs.Count; i++) list[i] = certs[i].SerialNumber;
            return list;
        }
    }

    public class CertManagerClass : CertManager { }

    public class Envelope
    {
        static X509Certificate2 Find(string serialNumber)
        {
            foreach (var cert in CertManager.Certificates())
                if (serialNumber == "" || cert.SerialNumber.Equals(serialNumber, StringComparison.OrdinalIgnoreCase))
                    return cert;
            throw new CryptographicException("No certificate with a private key has serial number " + serialNumber);
        }

        public object Cipher(object data, string[] serialNumbers)
        {
            var cms = new EnvelopedCms(new ContentInfo(Encoding.UTF8.GetBytes(data.ToString())));
            var recipients = new CmsRecipientCollection();
            foreach (var serialNumber in serialNumbers) recipients.Add(new CmsRecipient(Find(serialNumber)));
            cms.Encrypt(recipients);
            return Convert.ToBase64String(cms.Encode());
        }

        public object Decipher(object cipherText)
        {
            var cms = new EnvelopedCms();
            cms.Decode(Convert.FromBase64String(cipherText.ToString()));
            cms.Decrypt(CertManager.Certificates());
            return Encoding.UTF8.GetString(cms.ContentInfo.Content);
        }

        public object Sign(object data, string signer = "") =>
            AddSignature(new SignedCms(new ContentInfo(Encoding.UTF8.GetBytes(data.ToString()))), signer);

        public object AddSign(object data, object signed, string signer) => AddSignature(Decode(signed), signer);

        static object AddSignature(SignedCms cms, string signer)
        {
            cms.ComputeSignature(new CmsSigner(Find(signer)));
            return Convert.ToBase64String(cms.Encode());
        }

        public object Verify(object data = null, object signed = null)
        {
            var cms = Decode(signed);
            cms.CheckSignature(true);
            return new VerifyInfo { cms = cms };
        }

        static SignedCms Decode(object signed)
        {
            var cms = new SignedCms();
            cms.Decode(Convert.FromBase64String(signed.ToString()));
            return cms;
        }
    }

    public class EnvelopeClass : Envelope { }

    public class VerifyInfo
    {
        internal SignedCms cms;

        public object GetData() => Encoding.UTF8.GetString(cms.ContentInfo.Content);

        public int GetSignerCount() => cms.SignerInfos.Count;

        public Signer GetSigner(int index) => new Signer { cert = cms.SignerInfos[index].Certificate };
    }

    public class Signer
    {
        internal X509Certificate2 cert;

        public string getSubjectDN() => cert.Subject;
    }

    public interface IAuthentication
    {
        object GenerateChallenge(object type, string option);
        object SignChallenge(string challenge, string signer);
        object Authenticate(string response);
    }

    public interface IResponseInfo
    {
        object GetResponse();
    }

    public interface ISessionInfo
    {
        object GetSession();
    }

    public class Authentication : IAuthentication
    {
        readonly HashSet<string> issued = new HashSet<string>();
        readonly Envelope envelope = new Envelope();

        public object GenerateChallenge(object type, string option)
        {
            string challenge = Convert.ToBase64String(RandomNumberGenerator.GetBytes(32));
            issued.Add(challenge);
            return challenge;
        }

        public object SignChallenge(string challenge, string signer) =>
            new ResponseInfo { response = envelope.Sign(challenge, signer) };

        public object Authenticate(string response)
        {
            var challenge = (string)((VerifyInfo)envelope.Verify(null, response)).GetData();
            if (!issued.Remove(challenge))
                throw new CryptographicException("The response does not sign an open challenge of this instance");
            return new SessionInfo { session = Convert.ToHexString(RandomNumberGenerator.GetBytes(16)) };
        }
    }

    public class AuthenticationClass : Authentication { }

    public class ResponseInfo : IResponseInfo
    {
        internal object response;

        public object GetResponse() => response;
    }

    public class SessionInfo : ISessionInfo
    {
        internal string session;

        public object GetSession() => session;
    }
}
