// Stand-in for the Jet OLE DB provider (System.Data.OleDb) over SQLite.
// Rewrites the Jet SQL (JetSql), binds the parameters by position and runs it on a
// short-lived SQLite connection; readers hold their rows in memory.
using System;
using System.Data;
using System.Data.Common;
using Mono.Data.Sqlite;

public sealed class OleDbCommand : DbCommand
{
    private string commandText = "";
    private OleDbConnection connection;
    private readonly OleDbParameterCollection parameters = new OleDbParameterCollection();

    public OleDbCommand()
    {
    }

    public OleDbCommand(string cmdText)
    {
        CommandText = cmdText;
    }

    public OleDbCommand(string cmdText, OleDbConnection connection)
    {
        CommandText = cmdText;
        this.connection = connection;
    }

    public override string CommandText
    {
        get { return commandText; }
        set { commandText = value ?? ""; }
    }

    public new OleDbConnection Connection
    {
        get { return connection; }
        set { connection = value; }
    }

    public new OleDbParameterCollection Parameters
    {
        get { return parameters; }
    }

    /// <summary>
    /// Kept but never applied in this stub, where it starts at 0. System.Data.OleDb passes it to
    /// the provider as the wait limit, 30 seconds by default.
    /// </summary>
    public override int CommandTimeout { get; set; }

    public override CommandType CommandType { get; set; }

    public override bool DesignTimeVisible { get; set; }

    public override UpdateRowSource UpdatedRowSource { get; set; }

    protected override DbConnection DbConnection
    {
        get { return connection; }
        set { connection = (OleDbConnection)value; }
    }

    protected override DbParameterCollection DbParameterCollection
    {
        get { return parameters; }
    }

    protected override DbTransaction DbTransaction { get; set; }

    public override void Cancel()
    {
    }

    public override void Prepare()
    {
    }

    protected override DbParameter CreateDbParameter()
    {
        return new OleDbParameter();
    }

    /// <summary>
    /// Runs whatever the connection's State is, because each call opens its own SQLite connection.
    /// System.Data.OleDb throws InvalidOperationException when the connection is not open.
    /// </summary>
    public override int ExecuteNonQuery()
    {
        OleDbConnection owner = Owner();
        try
        {
            using (SqliteConnection sqlite = owner.OpenFile())
            using (SqliteCommand cmd = Build(owner, sqlite))
            {
                int count = cmd.ExecuteNonQuery();
                if (JetSql.IsInsert(commandText))
                    owner.RecordIdentity(sqlite);
                return count;
            }
        }
        catch (SqliteException ex)
        {
            throw new OleDbException(ex.Message, ex);
        }
    }

    public override object ExecuteScalar()
    {
        OleDbDataReader reader = ExecuteReader();
        object value = null;
        if (reader.FieldCount > 0 && reader.Read())
            value = reader.GetValue(0);
        reader.Close();
        return value;
    }

    public new OleDbDataReader ExecuteReader()
    {
        OleDbConnection owner = Owner();
        try
        {
            using (SqliteConnection sqlite = owner.OpenFile())
            using (SqliteCommand cmd = Build(owner, sqlite))
            {
                OleDbDataReader result;
                using (SqliteDataReader reader = cmd.ExecuteReader())
                    result = new OleDbDataReader(reader);
                if (JetSql.IsInsert(commandText))
                    owner.RecordIdentity(sqlite);
                return result;
            }
        }
        catch (SqliteException ex)
        {
            throw new OleDbException(ex.Message, ex);
        }
    }

    // DbDataAdapter's Fill comes in here; the rows are in memory, so the behavior changes nothing.
    protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior)
    {
        return ExecuteReader();
    }

    private OleDbConnection Owner()
    {
        if (connection == null)
            throw new InvalidOperationException("The Connection property has not been initialized.");
        return connection;
    }

    private SqliteCommand Build(OleDbConnection owner, SqliteConnection sqlite)
    {
        SqliteCommand cmd = new SqliteCommand(JetSql.Rewrite(commandText, owner.LastIdentity), sqlite);
        foreach (OleDbParameter p in parameters)
        {
            SqliteParameter bound = new SqliteParameter();
            bound.Value = JetSql.ToSqlite(p.Value);
            cmd.Parameters.Add(bound);
        }
        return cmd;
    }
}
