/// <summary>
/// Summary description for SecureTransaction
/// </summary>
namespace ESRI.ArcGIS.RemotingChannel
{
    internal enum SecureTransaction
    {
        Uninitialized,
        SendingPublicKey,
        SendingSharedKey,
        SendingEncryptedMessage,
        SendingEncryptedResult,
        UnknownIdentifier,
    }
}
