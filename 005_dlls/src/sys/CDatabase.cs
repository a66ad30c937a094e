/*
 * Base class for the locators: one static OleDb connection shared by every instance, plus helpers
 * that run SQL on it and record failures in the per-instance ErrorMessage instead of throwing.
 * OpenConnect has to run before the command helpers, because OleDbCommand needs an open
 * connection, while data adapters open and close a closed connection themselves. Two string
 * helpers turn DataTable columns into comma lists for SQL in clauses.
 */
using System;
using System.Data;
using System.Data.OleDb;

namespace dlls.sys
{
	public class CDatabase
	{
		public string ErrorMessage;
		public string MasterTable;
		/// <summary>
		/// Created from SysMemory.SysConnStr on first use of the class. All locators share this one
		/// object.
		/// </summary>
		public static OleDbConnection conn = new OleDbConnection(SysMemory.SysConnStr);
		public static DatabaseType DBType = DatabaseType.Access;
		public static OleDbConnection Connect
		{
			get
			{
				return conn;
			}
		}

		/// <summary>
		/// Only the Access type is handled; for any other DBType the connection is left unchanged.
		/// </summary>
		public static void OpenConnect()
		{
			switch (CDatabase.DBType)
			{
				case DatabaseType.Access:
					if (conn.State == ConnectionState.Closed)
						conn.Open();
					break;
			}
		}

		public static void CloseConnect()
		{
			switch (CDatabase.DBType)
			{
				case DatabaseType.Access:
					if (CDatabase.conn.State == ConnectionState.Open)
						CDatabase.conn.Close();
					break;
			}
		}


		public CDatabase()
		{
			this.ErrorMessage = "";
			this.MasterTable = "";
		}

		public int ExecuteNonQuery(string strSql)
		{
			int rtn = 0;
			try
			{
				OleDbCommand cmd = new OleDbCommand(strSql, CDatabase.Connect);
				rtn = cmd.ExecuteNonQuery();
			}
			catch (OleDbException oe)
			{
				ErrorMessage = oe.Message;
				// Also stores the exception in the static ErrMsg.Errmsg, so every caller sees the
				// latest failure.
				ErrMsg.Errmsg = oe;
			}
			finally
			{
			}
			return rtn;
		}

		public object ExecuteScalar(string strSql)
		{
			object rtn = null;
			try
			{
				OleDbCommand cmd = new OleDbCommand(strSql, CDatabase.Connect);
				rtn = cmd.ExecuteScalar();
			}
			catch (OleDbException oe)
			{
				ErrorMessage = oe.Message;
			}
			return rtn;
		}

		public object ExecuteScalar(string fieldName, int iID)
		{
			object rtn = null;
			try
			{
				string strSql = string.Format("select [{0}] from {1} where [id]={2}", fieldName, MasterTable, iID);
				OleDbCommand cmd = new OleDbCommand(strSql, CDatabase.Connect);
				rtn = cmd.ExecuteScalar();
			}
			catch (OleDbException oe)
			{
				ErrorMessage = oe.Message;
			}
			return rtn;
		}

		public int GetCurrentIndentity()
		{
			int rtn = 0;
			string strSql = "select @@identity";
			try
			{
				OleDbCommand cmd = new OleDbCommand(strSql, CDatabase.Connect);
				rtn = (int)cmd.ExecuteScalar();
			}
			catch (OleDbException oe)
			{
				ErrorMessage = oe.Message;
			}
			return rtn;
		}

		/// <summary>
		/// Joins the "id" column without removing duplicates; rows with ids 3, 5 and 3 give
		/// "3,5,3", and an empty table gives "".
		/// </summary>
		public static string GetIDString(DataTable table)
		{
			string rtn = "";
			foreach (DataRow row in table.Rows)
			{
				if (rtn == "")
					rtn += string.Format("{0}", row["id"]);
				else
					rtn += string.Format(",{0}", row["id"]);
			}
			return rtn;
		}

		/// <summary>
		/// Returns the distinct values in first-seen order. Values 4, 7 and 4 build ",4," then
		/// ",4,7,", skip the repeat, and return "4,7".
		/// </summary>
		public static string GetIntFieldValueString(DataTable table, string fieldName)
		{
			string rtn = "", tmp = ",";
			foreach (DataRow row in table.Rows)
			{
				rtn = string.Format("{0},", row[fieldName]);
				// Searching for the value wrapped in commas keeps 4 from matching inside ",14,".
				if (tmp.IndexOf(string.Format(",{0}", rtn)) == -1)
					tmp += rtn;
			}
			// A length of 1 means no rows were added.
			if (tmp.Length == 1)
				return "";
			else
				return tmp.Substring(1, tmp.Length - 2);
		}
	}
}
