// Stand-in for the Jet OLE DB provider (System.Data.OleDb) over SQLite.
// DbDataAdapter does the filling (paging, table mappings, MissingSchemaAction.AddWithKey)
// from the commands' in-memory readers.
using System.Data.Common;

public sealed class OleDbDataAdapter : DbDataAdapter
{
    public OleDbDataAdapter()
    {
    }

    public OleDbDataAdapter(string selectCommandText, OleDbConnection selectConnection)
    {
        SelectCommand = new OleDbCommand(selectCommandText, selectConnection);
    }

    public new OleDbCommand SelectCommand
    {
        get { return (OleDbCommand)base.SelectCommand; }
        set { base.SelectCommand = value; }
    }

    public new OleDbCommand InsertCommand
    {
        get { return (OleDbCommand)base.InsertCommand; }
        set { base.InsertCommand = value; }
    }
}
