// Stands in for Oracle.ManagedDataAccess.Client.OracleCommand of the vendor's managed client.
using System;
using System.Data;
using System.Data.Common;

namespace Oracle.ManagedDataAccess.Client
{
    /// <summary>
    /// Command on an OracleConnection. Executing needs an open connection, which this replacement
    /// never has, so execution fails the way the client fails on a closed connection.
    /// </summary>
    public sealed class OracleCommand : DbCommand
    {
        private readonly OracleParameterCollection _parameters = new OracleParameterCollection();
        private OracleConnection _connection;
        private OracleTransaction _transaction;

        public OracleCommand()
        {
        }

        public OracleCommand(string commandText, OracleConnection connection)
        {
            CommandText = commandText;
            _connection = connection;
        }

        public override string CommandText { get; set; } = string.Empty;
        public override int CommandTimeout { get; set; }
        public override CommandType CommandType { get; set; } = CommandType.Text;
        public override bool DesignTimeVisible { get; set; }
        public override UpdateRowSource UpdatedRowSource { get; set; }

        public new OracleParameterCollection Parameters => _parameters;

        protected override DbConnection DbConnection
        {
            get => _connection;
            set => _connection = (OracleConnection)value;
        }

        protected override DbParameterCollection DbParameterCollection => _parameters;

        protected override DbTransaction DbTransaction
        {
            get => _transaction;
            set => _transaction = (OracleTransaction)value;
        }

        public override void Cancel()
        {
        }

        /// <summary>
        /// Never runs the statement: EnsureOpen throws first, so no row count, scalar or reader
        /// comes back.
        /// </summary>
        public override int ExecuteNonQuery()
        {
            EnsureOpen();
            return -1;
        }

        public override object ExecuteScalar()
        {
            EnsureOpen();
            return null;
        }

        public override void Prepare()
        {
            EnsureOpen();
        }

        protected override DbParameter CreateDbParameter() => new OracleParameter();

        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior)
        {
            EnsureOpen();
            return null;
        }

        /// <summary>
        /// A connection of this replacement is never open, so this always throws.
        /// </summary>
        private void EnsureOpen()
        {
            if (_connection == null) throw new InvalidOperationException("Connection must not be null.");
            if (_connection.State != ConnectionState.Open) throw new InvalidOperationException("Connection must be open for this operation.");
            // Even an open connection gets ORA-03114 here, where the real client would run the
            // command.
            throw new OracleException(3114, "ORA-03114: not connected to ORACLE");
        }
    }
}
