// Stands in for Oracle.ManagedDataAccess.Client.OracleConnection of the vendor's managed client.
using System;
using System.Data;
using System.Data.Common;

namespace Oracle.ManagedDataAccess.Client
{
    /// <summary>
    /// Connection whose Open always fails: this replacement has no network protocol, so it behaves
    /// like a client that cannot reach the listener named in the connection string.
    /// </summary>
    public sealed class OracleConnection : DbConnection
    {
        private string _connectionString;
        private ConnectionState _state = ConnectionState.Closed;

        public OracleConnection()
        {
        }

        public OracleConnection(string connectionString)
        {
            _connectionString = connectionString;
        }

        public override string ConnectionString
        {
            get => _connectionString;
            set
            {
                if (_state != ConnectionState.Closed) throw new InvalidOperationException("The connection string cannot be changed while the connection is open.");
                _connectionString = value;
            }
        }

        public override string Database => string.Empty;

        public override string DataSource => new DbConnectionStringBuilder { ConnectionString = _connectionString ?? string.Empty }.TryGetValue("Data Source", out object value) ? Convert.ToString(value) : string.Empty;

        public override string ServerVersion => throw new InvalidOperationException("The connection is not open.");

        public override ConnectionState State => _state;

        public override void ChangeDatabase(string databaseName)
        {
            throw new InvalidOperationException("The connection is not open.");
        }

        public override void Close()
        {
            _state = ConnectionState.Closed;
        }

        /// <summary>
        /// Fails like an unreachable server: ORA-12154 without a data source, ORA-12541 otherwise.
        /// </summary>
        public override void Open()
        {
            if (string.IsNullOrWhiteSpace(_connectionString)) throw new InvalidOperationException("The ConnectionString property has not been initialized.");

            string dataSource = DataSource;
            if (string.IsNullOrWhiteSpace(dataSource)) throw new OracleException(12154, "ORA-12154: TNS:could not resolve the connect identifier specified");

            // Every connection string with a data source ends here, so Open never succeeds in this
            // stub, unlike the vendor's client, which connects when a listener answers at that
            // address.
            throw new OracleException(12541, "ORA-12541: TNS:no listener (" + dataSource + ")");
        }

        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
        {
            // Nothing in this stub sets _state to Open, so this always throws, whereas the
            // vendor's client begins a transaction on a connection that opened.
            if (_state != ConnectionState.Open) throw new InvalidOperationException("The connection is not open.");
            return new OracleTransaction(this, isolationLevel);
        }

        protected override DbCommand CreateDbCommand()
        {
            return new OracleCommand { Connection = this };
        }

        public new OracleCommand CreateCommand() => (OracleCommand)CreateDbCommand();
    }
}
