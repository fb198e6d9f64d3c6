// Stands in for Oracle.ManagedDataAccess.Client.OracleTransaction of the vendor's managed client.
using System;
using System.Data;
using System.Data.Common;

namespace Oracle.ManagedDataAccess.Client
{
    /// <summary>
    /// Transaction on an open connection. Connections of this replacement never open, so one is
    /// never created in practice.
    /// </summary>
    public sealed class OracleTransaction : DbTransaction
    {
        private readonly OracleConnection _connection;
        private readonly IsolationLevel _isolationLevel;

        internal OracleTransaction(OracleConnection connection, IsolationLevel isolationLevel)
        {
            _connection = connection;
            _isolationLevel = isolationLevel;
        }

        public override IsolationLevel IsolationLevel => _isolationLevel;

        protected override DbConnection DbConnection => _connection;

        public override void Commit()
        {
            throw new InvalidOperationException("The connection is not open.");
        }

        public override void Rollback()
        {
            throw new InvalidOperationException("The connection is not open.");
        }
    }
}
