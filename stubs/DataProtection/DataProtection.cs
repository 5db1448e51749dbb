// Stand-in for the Windows Data Protection provider of protected configuration (System.Configuration's
// DpapiProtectedConfigurationProvider, which Mono leaves unimplemented), registered under the name that the
// machine configuration gives it, "DataProtectionConfigurationProvider", in a configProtectedData section of the
// configuration of the process that protects or reads a section (the site's web.config). It encrypts the section
// with the data protection key of this machine (ProtectedData, machine scope: Mono keeps the key in its machine
// key store) into <EncryptedData><CipherData><CipherValue>(base64)</CipherValue></CipherData></EncryptedData>.
using System;
using System.Configuration;
using System.Security.Cryptography;
using System.Text;
using System.Xml;

namespace DataProtection
{
    public class DpapiProtectedConfigurationProvider : ProtectedConfigurationProvider
    {
        public override XmlNode Encrypt(XmlNode node)
        {
            byte[] cipher = ProtectedData.Protect(Encoding.UTF8.GetBytes(node.OuterXml), null, DataProtectionScope.LocalMachine);
            XmlDocument document = new XmlDocument();
            document.LoadXml("<EncryptedData><CipherData><CipherValue>" + Convert.ToBase64String(cipher) + "</CipherValue></CipherData></EncryptedData>");
            return document.DocumentElement;
        }

        public override XmlNode Decrypt(XmlNode encryptedNode)
        {
            byte[] cipher = Convert.FromBase64String(encryptedNode.SelectSingleNode(".//CipherValue").InnerText);
            XmlDocument document = new XmlDocument();
            document.LoadXml(Encoding.UTF8.GetString(ProtectedData.Unprotect(cipher, null, DataProtectionScope.LocalMachine)));
            return document.DocumentElement;
        }
    }
}
