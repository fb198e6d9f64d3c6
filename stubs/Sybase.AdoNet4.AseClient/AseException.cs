// Stands in for Sybase.Data.AseClient.AseException of SAP's ADO.NET client for Adaptive Server Enterprise.
using System;
using System.Data.Common;

namespace Sybase.Data.AseClient
{
    /// <summary>
    /// Error reported by the client; ErrorCode carries the client's message number.
    /// </summary>
    [Serializable]
    public sealed class AseException : DbException
    {
        public AseException(int errorCode, string message) : base(message, errorCode)
        {
        }
    }
}
