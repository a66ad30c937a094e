// Stand-in for the Jet OLE DB provider (System.Data.OleDb) over SQLite.
// The connection only keeps the connection string, a State flag and the last AutoNumber
// (for @@identity); each command opens its own short-lived SQLite connection to the file.
using System;
using System.Data;
using System.Data.Common;
using System.IO;
using Mono.Data.Sqlite;

public sealed class OleDbConnection : DbConnection
{
    private string connectionString = "";
    private string dataSource = "";
    private ConnectionState state = ConnectionState.Closed;
    private int lastIdentity;

    public OleDbConnection()
    {
    }

    public OleDbConnection(string connectionString)
    {
        ConnectionString = connectionString;
    }

    public override string ConnectionString
    {
        get { return connectionString; }
        set
        {
            connectionString = value ?? "";
            DbConnectionStringBuilder builder = new DbConnectionStringBuilder();
            builder.ConnectionString = connectionString;
            object path;
            dataSource = builder.TryGetValue("Data Source", out path) ? path.ToString() : "";
        }
    }

    public override ConnectionState State
    {
        get { return state; }
    }

    public override string DataSource
    {
        get { return dataSource; }
    }

    public override string Database
    {
        get { return ""; }
    }

    public override string ServerVersion
    {
        get { return "04.00.0000"; }
    }

    // Shared connections are opened and closed loosely by the callers, so Open and Close only
    // set the flag.
    public override void Open()
    {
        state = ConnectionState.Open;
    }

    public override void Close()
    {
        state = ConnectionState.Closed;
    }

    public override void ChangeDatabase(string databaseName)
    {
        throw new NotSupportedException();
    }

    protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
    {
        throw new NotSupportedException();
    }

    protected override DbCommand CreateDbCommand()
    {
        return new OleDbCommand("", this);
    }

    internal int LastIdentity
    {
        get { return lastIdentity; }
    }

    internal SqliteConnection OpenFile()
    {
        string path = DataSource;
        if (!File.Exists(path))
            throw new OleDbException("Could not find file '" + path + "'.", null);
        SqliteConnection sqlite = new SqliteConnection("Data Source=" + path);
        sqlite.Open();
        using (SqliteCommand pragma = new SqliteCommand("PRAGMA busy_timeout = 30000", sqlite))
            pragma.ExecuteNonQuery();
        return sqlite;
    }

    internal void RecordIdentity(SqliteConnection sqlite)
    {
        using (SqliteCommand cmd = new SqliteCommand("SELECT last_insert_rowid()", sqlite))
            lastIdentity = Convert.ToInt32(cmd.ExecuteScalar());
    }
}
