// Stands in for Sybase.Data.AseClient.AseConnection of SAP's ADO.NET client for Adaptive Server Enterprise.
using System;
using System.Data;
using System.Data.Common;

namespace Sybase.Data.AseClient
{
    /// <summary>
    /// Connection to an ASE server. This replacement speaks no TDS, so Open fails the way the client
    /// fails when no server answers at the address of the connection string.
    /// </summary>
    public sealed class AseConnection : DbConnection
    {
        private string _connectionString;

        public AseConnection()
        {
        }

        public AseConnection(string connectionString)
        {
            _connectionString = connectionString;
        }

        public override string ConnectionString
        {
            get => _connectionString;
            set => _connectionString = value;
        }

        public override string Database => ReadKey("Database");

        public override string DataSource => ReadKey("Data Source");

        public override string ServerVersion => throw new InvalidOperationException("Connection is not open.");

        /// <summary>
        /// Never Open: Open always throws.
        /// </summary>
        public override ConnectionState State => ConnectionState.Closed;

        public override void ChangeDatabase(string databaseName)
        {
            throw new InvalidOperationException("Connection is not open.");
        }

        public override void Close()
        {
        }

        /// <summary>
        /// Fails like a client that cannot reach the server: error 30012 with the server and port asked for.
        /// </summary>
        public override void Open()
        {
            if (string.IsNullOrWhiteSpace(_connectionString)) throw new InvalidOperationException("The ConnectionString property has not been initialized.");

            throw new AseException(30012, "There is no server listening at " + DataSource + ":" + ReadKey("Port") + ".");
        }

        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
        {
            throw new InvalidOperationException("Connection is not open.");
        }

        protected override DbCommand CreateDbCommand()
        {
            return new AseCommand { Connection = this };
        }

        private string ReadKey(string key)
        {
            var builder = new DbConnectionStringBuilder { ConnectionString = _connectionString ?? string.Empty };
            return builder.TryGetValue(key, out object value) ? Convert.ToString(value) : string.Empty;
        }
    }
}
