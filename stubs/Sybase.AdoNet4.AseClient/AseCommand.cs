// Stands in for Sybase.Data.AseClient.AseCommand of SAP's ADO.NET client for Adaptive Server Enterprise.
using System;
using System.Data;
using System.Data.Common;
using System.Data.Odbc;

namespace Sybase.Data.AseClient
{
    /// <summary>
    /// Command on an AseConnection. Its connection is never open, so executing always fails; the parameters
    /// it is given are kept in a plain ADO.NET parameter list.
    /// </summary>
    public sealed class AseCommand : DbCommand
    {
        private readonly OdbcCommand _parameterHolder = new OdbcCommand();

        public override string CommandText { get; set; } = string.Empty;
        public override int CommandTimeout { get; set; } = 30;
        public override CommandType CommandType { get; set; } = CommandType.Text;
        public override bool DesignTimeVisible { get; set; }
        public override UpdateRowSource UpdatedRowSource { get; set; }

        protected override DbConnection DbConnection { get; set; }

        protected override DbParameterCollection DbParameterCollection => _parameterHolder.Parameters;

        protected override DbTransaction DbTransaction { get; set; }

        public override void Cancel()
        {
        }

        public override int ExecuteNonQuery() => throw NotOpen();

        public override object ExecuteScalar() => throw NotOpen();

        public override void Prepare() => throw NotOpen();

        protected override DbParameter CreateDbParameter() => new OdbcParameter();

        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) => throw NotOpen();

        private static Exception NotOpen() => new InvalidOperationException("Connection is not open.");
    }
}
