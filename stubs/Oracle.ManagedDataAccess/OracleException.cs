// Stands in for Oracle.ManagedDataAccess.Client.OracleException of the vendor's managed client.
using System;
using System.Data.Common;

namespace Oracle.ManagedDataAccess.Client
{
    /// <summary>
    /// Error reported by the client; Number carries the ORA- code.
    /// </summary>
    [Serializable]
    public sealed class OracleException : DbException
    {
        public OracleException(int number, string message) : base(message)
        {
            Number = number;
        }

        public int Number { get; }

        public override int ErrorCode => Number;
    }
}
