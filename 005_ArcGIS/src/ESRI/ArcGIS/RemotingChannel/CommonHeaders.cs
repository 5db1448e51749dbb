/*
 * Transport header names that both secure sinks use for the transaction type and ID, the public
 * key, the encrypted shared key and IV, and the client name.
 */
namespace ESRI.ArcGIS.RemotingChannel
{
    internal class CommonHeaders
    {
        public const string ID = "sc_TransactionID";
        public const string Transaction = "sc_TransactionType";
        public const string PublicKey = "sc_PublicKey";
        public const string SharedKey = "sc_SharedKey";
        public const string SharedIV = "sc_SharedIV";
        public const string Message = "sc_Message";
    }
}
