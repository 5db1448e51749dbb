// Stand-in for the ESRI ADF core library (not served by any registry): members called by the project only.
using System;
using System.Drawing;
using System.IO;

namespace ESRI.ArcGIS.ADF
{
    /// <summary>
    /// A user account (user name, password and domain). FromString reads what ToString writes.
    /// </summary>
    [Serializable]
    public class Identity
    {
        private string _userName;
        private string _password;
        private string _domain;

        /// <summary>An empty identity (no user).</summary>
        public Identity()
            : this(string.Empty, string.Empty, string.Empty)
        {
        }

        public Identity(string userName, string password, string domain)
        {
            _userName = userName ?? string.Empty;
            _password = password ?? string.Empty;
            _domain = domain ?? string.Empty;
        }

        public string UserName
        {
            get { return _userName; }
        }

        public string Password
        {
            get { return _password; }
        }

        public string Domain
        {
            get { return _domain; }
        }

        /// <summary>
        /// "domain\user:password", or string.Empty when there is no user (callers test the
        /// text for an empty identity).
        /// </summary>
        public override string ToString()
        {
            if (string.IsNullOrEmpty(_userName))
                return string.Empty;
            string account = string.IsNullOrEmpty(_domain) ? _userName : _domain + "\\" + _userName;
            return account + ":" + _password;
        }

        /// <summary>
        /// Reads an identity written by ToString; null for an empty string.
        /// </summary>
        public static Identity FromString(string identity)
        {
            if (string.IsNullOrEmpty(identity))
                return null;

            // user and domain names hold no ':' or '\', the password may hold anything
            string account = identity;
            string password = string.Empty;
            int colon = identity.IndexOf(':');
            if (colon > -1)
            {
                account = identity.Substring(0, colon);
                password = identity.Substring(colon + 1);
            }

            string domain = string.Empty;
            int slash = account.IndexOf('\\');
            if (slash > -1)
            {
                domain = account.Substring(0, slash);
                account = account.Substring(slash + 1);
            }
            return new Identity(account, password, domain);
        }
    }

    /// <summary>
    /// Runs code as another account. This platform has no Windows logon: the object only
    /// keeps the state between Impersonate and UndoImpersonation.
    /// </summary>
    public class Impersonation
    {
        public enum LogonSessionType
        {
            Interactive = 2,
            Network = 3,
            Batch = 4,
            Service = 5,
            NetworkCleartext = 8,
            NewCredentials = 9
        }

        private Identity _identity;

        public bool IsImpersonating
        {
            get { return _identity != null; }
        }

        public void Impersonate(string userName, string password, string domain)
        {
            Impersonate(userName, password, domain, LogonSessionType.Interactive);
        }

        public void Impersonate(string userName, string password, string domain, LogonSessionType logonType)
        {
            // no logon here: the logon type only matters to a Windows logon
            _identity = new Identity(userName, password, domain);
        }

        public void UndoImpersonation()
        {
            _identity = null;
        }
    }

    /// <summary>
    /// Conversions between .NET types.
    /// </summary>
    public static class Converter
    {
        /// <summary>
        /// The bytes of an image saved in the given format.
        /// </summary>
        public static byte[] ToByteArray(Image image, System.Drawing.Imaging.ImageFormat format)
        {
            using (MemoryStream stream = new MemoryStream())
            {
                image.Save(stream, format);
                return stream.ToArray();
            }
        }
    }
}
