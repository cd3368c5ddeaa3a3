// Stand-in for the ADODB COM library, which does not exist here: a connection to a workspace
// stand-in and a recordset holding the answer to a query.
using System.Data;
using SAS;

namespace ADODB
{
    public enum CursorTypeEnum { adOpenUnspecified = -1, adOpenForwardOnly = 0, adOpenKeyset = 1, adOpenDynamic = 2, adOpenStatic = 3 }

    public enum ObjectStateEnum { adStateClosed = 0, adStateOpen = 1 }

    public enum LockTypeEnum { adLockUnspecified = -1, adLockReadOnly = 1, adLockPessimistic = 2, adLockOptimistic = 3, adLockBatchOptimistic = 4 }

    public interface Connection
    {
        void Open(string ConnectionString, string UserID, string Password, int Options);
        void Close();
        int State { get; }
    }

    public interface Recordset
    {
        void Open(object Source, object ActiveConnection, CursorTypeEnum CursorType, LockTypeEnum LockType, int Options);
        /// <summary>The rows, for the OleDbDataAdapter stand-in.</summary>
        DataTable Table { get; }
    }

    public class ConnectionClass : Connection
    {
        public Workspace Workspace { get; private set; }

        public void Open(string ConnectionString, string UserID, string Password, int Options)
        {
            Workspace = Workspace.FromConnectionString(ConnectionString);
        }

        /// <summary>As in ADO, closing a connection that is not open is an error.</summary>
        public void Close()
        {
            if (Workspace == null)
                throw new System.InvalidOperationException("Operation is not allowed when the object is closed.");
            Workspace = null;
        }

        public int State
        {
            get { return (int)(Workspace == null ? ObjectStateEnum.adStateClosed : ObjectStateEnum.adStateOpen); }
        }
    }

    public class RecordsetClass : Recordset
    {
        public DataTable Table { get; private set; }

        public void Open(object Source, object ActiveConnection, CursorTypeEnum CursorType, LockTypeEnum LockType, int Options)
        {
            Table = ((ConnectionClass)ActiveConnection).Workspace.Query((string)Source);
        }
    }
}
