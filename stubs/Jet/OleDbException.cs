// Stand-in for the Jet OLE DB provider (System.Data.OleDb) over SQLite.
// What SQLite (or the missing database file) reports, with its message.
using System;
using System.Data.Common;

public sealed class OleDbException : DbException
{
    internal OleDbException(string message, Exception inner)
        : base(message, inner)
    {
    }
}
