/*
 * OleDb helper built on the shared appsettings connection, used in three ways. Data-set mode sets
 * SqlTable and SqlString, then calls FillDataSet, which opens, fills and closes. Reader mode sets
 * ReaderSqlString, calls ReaderOpen, reads Reader, then calls ReaderClose, which closes the
 * connection as well. Insert mode calls InsertBegin, InsertSetStr for each column, InsertEnd, then
 * InsertRunNow. Failures return false and leave the exception message in ErrorMsg.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Text;

namespace velbero
{
	public class dataread
	{
		/// <summary>
		/// Each thread keeps its own copy, so one thread never sees another thread's message.
		/// </summary>
		[ThreadStatic]
		public static string ErrorMsg;
		private string _sql;
		private string _table;
		private DataSet _theset;
		private OleDbCommand _objcomm;
		private OleDbDataAdapter _objadapter;
		private OleDbConnection _objconn;
		private OleDbDataReader _objreader;
		private StringBuilder sb1;
		private StringBuilder sb2;

		public dataread()
		{
			_theset = new DataSet();
			_objconn = appsettings.objconn;
		}

		/// <summary>
		/// Leaves _theset null, so FillDataSet and Disponse cannot be used on such an instance.
		/// </summary>
		public dataread(bool IsReader)
		{
			_objconn = appsettings.objconn;
		}

		public OleDbCommand objComm
		{
			get { return _objcomm; }
			set { _objcomm = value; }
		}

		public OleDbDataAdapter objAdapter
		{
			get { return _objadapter; }
			set { _objadapter = value; }
		}

		public DataSet objDataSet
		{
			get { return _theset; }
			set { _theset = value; }
		}

		public string SqlString
		{
			get { return _sql; }
			// Setting SqlString rebuilds the adapter, so it must be set before FillDataSet.
			// ReaderSqlString shares _sql but builds no adapter.
			set
			{
				_sql = value;
				_objadapter = new OleDbDataAdapter(_sql, _objconn);
			}
		}

		public string SqlTable
		{
			get { return _table; }
			set { _table = value; }
		}

		public OleDbDataReader Reader
		{
			get { return _objreader; }
			set { _objreader = value; }
		}

		public OleDbCommand ReaderCommand
		{
			get { return _objcomm; }
			set { _objcomm = value; }
		}

		public string ReaderSqlString
		{
			get { return _sql; }
			set { _sql = value; }
		}

		public void NewDataSet()
		{
			_theset = new DataSet();
		}

		public bool FillDataSet()
		{
			try
			{
				// AddWithKey also loads primary-key information into the filled table.
				_objadapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
				// Open throws if the shared connection is already open. That case is caught and
				// returns false.
				_objconn.Open();
			}
			catch (Exception ex)
			{
				ErrorMsg = ex.Message;
				return false;
			}
			try
			{
				// Fill adds rows to any existing table of that name. NewDataSet starts from an
				// empty set.
				_objadapter.Fill(_theset, _table);
				_objconn.Close();
			}
			catch (Exception ex)
			{
				_objconn.Close();
				ErrorMsg = ex.Message;
				return false;
			}
			return true;
		}

		public bool ReaderOpen()
		{
			_objcomm = new OleDbCommand(_sql, _objconn);
			// The connection is opened only if it is closed, so a reader can reuse a connection
			// that is already open.
			if (_objcomm.Connection.State == ConnectionState.Closed)
				_objcomm.Connection.Open();
			try
			{
				_objreader = _objcomm.ExecuteReader();
			}
			catch (Exception ex)
			{
				ErrorMsg = ex.Message;
				_objconn.Close();
				return false;
			}
			return true;
		}

		public void ReaderClose()
		{
			if (!_objreader.IsClosed)
				_objreader.Close();
			_objconn.Close();
		}

		public void InsertBegin()
		{
			sb1 = new StringBuilder();
			sb2 = new StringBuilder();
		}

		/// <summary>
		/// String values are quoted, with single quotes doubled, so O'Neil becomes 'O''Neil'. Other
		/// values are appended as they are.
		/// </summary>
		public void InsertSetStr(string Clum, string Value, bool isString)
		{
			sb1.Append(Clum);
			sb1.Append(",");
			if (isString)
			{
				sb2.Append("'");
				sb2.Append(Value.Replace("'", "''"));
				sb2.Append("'");
			}
			else
				sb2.Append(Value);
			sb2.Append(",");
		}

		public void InsertEnd()
		{
			// Strips the trailing comma from both lists, so "a,b," becomes "a,b". It must run
			// exactly once, after the last InsertSetStr and before InsertGetSqlString or
			// InsertRunNow.
			sb1.Remove(sb1.Length - 1, 1);
			sb2.Remove(sb2.Length - 1, 1);
		}

		public string InsertGetSqlString(bool ClumORValue)
		{
			if (ClumORValue)
				return sb1.ToString();
			else
				return sb2.ToString();
		}

		public bool InsertRunNow()
		{
			// The table name comes from SqlTable.
			return RunNow("INSERT INTO " + _table + " (" + sb1.ToString() + ") VALUES (" + sb2.ToString() + ")");
		}

		public static bool RunNow(string RunSqlString)
		{
			// Static, so it needs no instance. It opens the shared connection, executes, and
			// closes it on success or failure.
			OleDbConnection conn = appsettings.objconn;
			try
			{
				conn.Open();
				OleDbCommand cmd = new OleDbCommand(RunSqlString, conn);
				cmd.ExecuteNonQuery();
				conn.Close();
				cmd.Dispose();
			}
			catch (Exception ex)
			{
				conn.Close();
				ErrorMsg = ex.Message;
				return false;
			}
			return true;
		}

		/// <summary>
		/// Needs a data-set-mode instance whose SqlString has been set. Otherwise _theset or
		/// _objadapter is null.
		/// </summary>
		public void Disponse()
		{
			_theset.Dispose();
			_sql = null;
			_table = null;
			_objadapter.Dispose();
		}
	}
}
