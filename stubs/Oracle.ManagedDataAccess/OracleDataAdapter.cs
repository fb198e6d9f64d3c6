// Stands in for Oracle.ManagedDataAccess.Client.OracleDataAdapter of the vendor's managed client.
using System.Data.Common;

namespace Oracle.ManagedDataAccess.Client
{
    /// <summary>
    /// Fills DataTables from an OracleCommand through the DbDataAdapter machinery; the fill opens
    /// the command's connection, which fails in this replacement.
    /// </summary>
    public sealed class OracleDataAdapter : DbDataAdapter
    {
        public OracleDataAdapter()
        {
        }

        public OracleDataAdapter(OracleCommand selectCommand)
        {
            SelectCommand = selectCommand;
        }

        public new OracleCommand SelectCommand
        {
            get => (OracleCommand)base.SelectCommand;
            set => base.SelectCommand = value;
        }
    }
}
