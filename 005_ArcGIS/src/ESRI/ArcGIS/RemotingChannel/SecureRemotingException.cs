using System.Runtime.Remoting;

namespace ESRI.ArcGIS.RemotingChannel
{
    /// <summary>
    /// Thrown when the secure channel cannot exchange its keys.
    /// </summary>
    public class SecureRemotingException : RemotingException
    {
        public SecureRemotingException(string message)
            : base(message)
        {
        }
    }
}
