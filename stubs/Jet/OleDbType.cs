// Stand-in for the Jet OLE DB provider (System.Data.OleDb) over SQLite.
// The OLE DB type codes the code names; parameters are bound by their values' own types.
public enum OleDbType
{
    Integer = 3,
    Double = 5,
    Date = 7,
    VarWChar = 202
}
