// Stand-in for System.Data.OleDb, whose classes all throw NotImplementedException under Mono:
// compiled into the add-in assemblies off Windows (the compiler takes these types over the
// framework's). Only the members the tasks call; each query goes to the workspace stand-in named
// in the connection string.
using System.Data;
using SAS;

namespace System.Data.OleDb
{
    public class OleDbConnection
    {
        private readonly string connectionString;

        public OleDbConnection(string connectionString)
        {
            this.connectionString = connectionString;
        }

        internal Workspace Workspace { get; private set; }

        public void Open()
        {
            Workspace = Workspace.FromConnectionString(connectionString);
        }

        public void Close()
        {
            Workspace = null;
        }
    }

    public class OleDbCommand
    {
        private readonly string commandText;
        private readonly OleDbConnection connection;

        public OleDbCommand(string commandText, OleDbConnection connection)
        {
            this.commandText = commandText;
            this.connection = connection;
        }

        public OleDbDataReader ExecuteReader(CommandBehavior behavior)
        {
            return new OleDbDataReader(connection.Workspace.Query(commandText));
        }
    }

    public class OleDbDataReader
    {
        private readonly DataTable table;
        private int row = -1;

        internal OleDbDataReader(DataTable table)
        {
            this.table = table;
        }

        public bool HasRows { get { return table.Rows.Count > 0; } }
        public int FieldCount { get { return table.Columns.Count; } }
        public object this[string name] { get { return table.Rows[row][name]; } }
        public string GetName(int i) { return table.Columns[i].ColumnName; }
        public string GetDataTypeName(int i) { return Workspace.TypeName(table.Columns[i]); }
        public bool Read() { return ++row < table.Rows.Count; }
        public void Close() { }
    }

    public class OleDbDataAdapter
    {
        /// <summary>Copies an ADODB recordset into the data set as the table srcTable.</summary>
        public int Fill(DataSet dataSet, object ADODBRecordSet, string srcTable)
        {
            DataTable table = ((ADODB.Recordset)ADODBRecordSet).Table.Copy();
            table.TableName = srcTable;
            dataSet.Tables.Add(table);
            return table.Rows.Count;
        }
    }
}
