// Stand-in for the Jet OLE DB provider (System.Data.OleDb) over SQLite.
// Parameters are bound by position, as Jet does: the name and the OleDbType are not used.
using System.Data;
using System.Data.Common;

public sealed class OleDbParameter : DbParameter
{
    public OleDbParameter()
    {
    }

    public OleDbParameter(string name, object value)
    {
        ParameterName = name;
        Value = value;
    }

    public OleDbParameter(string name, OleDbType dataType, int size, string srcColumn)
    {
        ParameterName = name;
        Size = size;
        SourceColumn = srcColumn;
    }

    public override DbType DbType { get; set; }

    public override ParameterDirection Direction { get; set; } = ParameterDirection.Input;

    public override bool IsNullable { get; set; }

    public override string ParameterName { get; set; }

    public override int Size { get; set; }

    public override string SourceColumn { get; set; }

    public override bool SourceColumnNullMapping { get; set; }

    public override DataRowVersion SourceVersion { get; set; } = DataRowVersion.Current;

    public override object Value { get; set; }

    public override void ResetDbType()
    {
    }
}
