/*
 * Reads and writes forum posts in [bbs_bbs1] over the static connection inherited from CDatabase.
 * Inserts and updates are built with CSqlStrBuilder and run through ExecuteNonQuery, and Add then
 * reads the new row's identity, so the identity query has to follow the insert on that same
 * connection. The read methods fill DataSets or DataTables through OleDbDataAdapter, and the topic
 * page also loads the posters and their online flags, then links them to the posts with a
 * DataRelation. Most OleDb errors are caught and stored in ErrorMessage or ErrMsg.Errmsg rather
 * than thrown, so callers get an empty or default result.
 */
using System;
using System.Web;
using System.Data;
using System.Data.OleDb;
using dlls.sys;

namespace dlls.bbs
{
	public class CBBSLocator : CDatabase
	{
		public CBBSLocator()
		{
			this.MasterTable = "[bbs_bbs1]";
		}

		/// <summary>
		/// Returns the identity read back after the insert. Face and IsTopic from the post are not
		/// written.
		/// </summary>
		public int Add(CBBS bbs)
		{
			CSqlStrBuilder scb = new CSqlStrBuilder(CDatabase.DBType, SqlAction.Insert,
				this.MasterTable, "");
			scb.AddStr("postuserid", bbs.UserID);
			scb.AddStr("RootID", bbs.TopicID);
			scb.AddStr("[Topic]", bbs.Title);
			scb.AddStr("[Body]", bbs.Content);
			scb.AddStr("[UserName]", bbs.UserName);
			scb.AddStr("DateAndTime", bbs.PostDate);
			// Reads the client address from the current HTTP request, so Add works only while
			// HttpContext.Current is set.
			scb.AddStr("[ip]", HttpContext.Current.Request.UserHostAddress);
			this.ExecuteNonQuery(scb.SqlString);

			return this.GetCurrentIndentity();
		}

		public static void Delete()
		{

		}

		/// <summary>
		/// Changes face, title and content of the row whose [id] equals bbs.ID, and records the
		/// requesting address along with a fixed origin text.
		/// </summary>
		public void Update(CBBS bbs)
		{
			CSqlStrBuilder scb = new CSqlStrBuilder(CDatabase.DBType, SqlAction.Update, this.MasterTable, string.Format("[id]={0}", bbs.ID));
			scb.AddStr("[face]", bbs.Face);
			scb.AddStr("[title]", bbs.Title);
			scb.AddStr("[content]", bbs.Content);
			scb.AddStr("[ip]", HttpContext.Current.Request.ServerVariables["REMOTE_ADDR"]);
			scb.AddStr("ip_from", "未知");
			this.ExecuteNonQuery(scb.SqlString);
		}

		public DataSet GetBBSFromTopic(int topicID, int page, int perPage)
		{
			// Zero-based row offset for a 1-based page number; page 3 with perPage 20 skips 40
			// rows.
			int intbegin = (page - 1) * perPage;

			DataSet ret = new DataSet();
			try
			{
				string strSql = string.Format("select * from {0} where RootID={1} order by [AnnounceID] asc", this.MasterTable, topicID);
				OleDbDataAdapter odda = new OleDbDataAdapter(strSql, CDatabase.conn);
				// Fill with a start record and count reads the query's rows but keeps only rows
				// intbegin to intbegin+perPage-1 in table "bbs".
				odda.Fill(ret, intbegin, perPage, "bbs");

				CUserLocator uLoc = new CUserLocator();
				// Loads the posters into table "usr", keyed by the distinct comma list of
				// postuserid values on this page.
				uLoc.FillFromIDs(ret, "usr", CDatabase.GetIntFieldValueString(ret.Tables["bbs"], "postuserid"));

				COnlineLocator ocl = new COnlineLocator();
				// Adds online flags to the loaded user rows, so it has to run after "usr" is
				// filled.
				ocl.SetOnlineStat(ret, "usr", "ID", "isOnline");

				// Passing false creates no constraints; this matters because postuserid repeats
				// across posts and could not carry the unique constraint a parent column would
				// need.
				ret.Relations.Add("postusr", ret.Tables["bbs"].Columns["postuserid"], ret.Tables["usr"].Columns["ID"], false);
			}
			catch (OleDbException oe)
			{
				// The error goes to the static ErrMsg.Errmsg, and the caller gets whatever tables
				// were filled before the failure.
				ErrMsg.Errmsg = oe;
			}
			return ret;
		}

		public DataSet GetBBSPartFromTopic(int topicID, int minID, int intMaxID)
		{
			string appendClause = "";
			if (intMaxID != 0)
				appendClause = string.Format(" and [id] < {0}", intMaxID + 1);
			DataSet ret = new DataSet();
			try
			{
				string strSql = string.Format("select * from {0} where topic_id={1} and [id] > {2}{3} order by [id] asc",
					this.MasterTable, topicID, minID, appendClause);
				OleDbDataAdapter odda = new OleDbDataAdapter(strSql, CDatabase.Connect);
				odda.Fill(ret, "bbs");

				strSql = string.Format("select * from [user] where id in ({0})",
					CDatabase.GetIntFieldValueString(ret.Tables["bbs"], "user_id"));
				odda = new OleDbDataAdapter(strSql, CDatabase.Connect);
				odda.Fill(ret, "usr");

				ret.Relations.Add("postusr", ret.Tables["bbs"].Columns["user_id"], ret.Tables["usr"].Columns["id"], false);
			}
			catch (OleDbException oe)
			{
				this.ErrorMessage = oe.Message;
			}
			return ret;
		}

		/// <summary>
		/// Returns the number of distinct topic ids whose posts contain every search word in title
		/// plus content, and writes those ids to strResult as a comma list.
		/// </summary>
		public int Search(string strSearch, out string strResult)
		{
			strResult = "";
			int rtn = 0;

			// Each single space starts a new word, so two adjacent spaces give an empty word whose
			// pattern %% matches any post.
			string[] strArray = strSearch.Split(' ');

			// One ? per word. For "a b" this builds two like conditions, which are then bound to
			// %a% and %b%.
			string strKey = "[title] + [content] like ?";
			for (int i = 1; i < strArray.Length; i++)
				strKey += " and  [title] + [content] like ?";

			try
			{
				DataTable table;
				string ddl;

				table = new DataTable();
				ddl = string.Format("select DISTINCT topic_id from {0} where {1} order by [topic_id] desc",
					MasterTable, strKey);
				OleDbDataAdapter odda = new OleDbDataAdapter(ddl, CDatabase.Connect);
				// OleDb binds parameters by position, so they are added in the same word order
				// that built strKey.
				foreach (string word in strArray)
					odda.SelectCommand.Parameters.Add(new OleDbParameter("?", "%" + word + "%"));
				odda.Fill(table);
				odda.Dispose();
				odda = null;

				rtn = table.Rows.Count;
				strResult = CDatabase.GetIntFieldValueString(table, "topic_id");
				table.Dispose();
				table = null;
			}
			catch (OleDbException oe)
			{
				this.ErrorMessage = oe.Message;
			}

			return rtn;
		}

		/// <summary>
		/// Returns the count of distinct topics the user has posted in, with their ids as a comma
		/// list in strResult.
		/// </summary>
		public int GetSomeOneTopic(int userID, out string strResult)
		{
			strResult = "";
			int rtn = 0;

			try
			{
				string ddl;
				OleDbDataAdapter odda;
				DataTable table = new DataTable();

				ddl = string.Format("select DISTINCT topic_id from {0} where user_id = {1} order by [topic_id] desc", MasterTable, userID);
				odda = new OleDbDataAdapter(ddl, CDatabase.Connect);
				// Fill returns the number of rows added, which here is the number of distinct
				// topics.
				rtn = odda.Fill(table);
				odda.Dispose();
				odda = null;

				strResult = CDatabase.GetIntFieldValueString(table, "topic_id");
				table.Dispose();
				table = null;
			}
			catch (OleDbException oe)
			{
				this.ErrorMessage = oe.Message;
			}

			return rtn;
		}

		/// <summary>
		/// Same as GetSomeOneTopic, but counts only the user's posts whose istopic is false.
		/// </summary>
		public int GetSomeOneRevert(int userID, out string strResult)
		{
			strResult = "";
			int rtn = 0;

			try
			{
				string ddl;
				OleDbDataAdapter odda;
				DataTable table = new DataTable();

				ddl = string.Format("select DISTINCT topic_id from {0} where user_id = {1} and istopic = false order by [topic_id] desc", MasterTable, userID);
				odda = new OleDbDataAdapter(ddl, CDatabase.Connect);
				rtn = odda.Fill(table);
				odda.Dispose();
				odda = null;

				strResult = CDatabase.GetIntFieldValueString(table, "topic_id");
				table.Dispose();
				table = null;
			}
			catch (OleDbException oe)
			{
				this.ErrorMessage = oe.Message;
			}
			return rtn;
		}

		public int GetMaxBBSIDFromTopic(int topicID)
		{
			string strSql = string.Format("select max([id]) from {0} where topic_id={1}", this.MasterTable, topicID);
			// When ExecuteScalar catches an error it returns null, and Convert.ToInt32 turns that
			// into 0.
			return Convert.ToInt32(ExecuteScalar(strSql));
		}

		public int GetCountFromTopic(int topic_id)
		{
			string strSql = string.Format("select count(*) from {0} where topic_id={1}", MasterTable, topic_id);
			return Convert.ToInt32(ExecuteScalar(strSql));
		}

		public string GetContent(int iID)
		{
			// Runs select [content] from the master table where [id] equals iID.
			return (string)ExecuteScalar("content", iID);
		}

		public int GetUserID(int iID)
		{
			return Convert.ToInt32(this.ExecuteScalar("user_id", iID));
		}

		/// <summary>
		/// Reads from [bbs] rather than MasterTable. When no row matches, it returns the CBBS
		/// defaults with ID 0, and UserName is never filled.
		/// </summary>
		public CBBS GetBBSFromID(int iID)
		{
			CBBS rtn = new CBBS();

			string strSql = "select [user_id],[title],[content],[postdate],[istopic],[face] from [bbs] where [id]=" + iID.ToString();
			OleDbDataReader odr = null;
			try
			{
				OleDbCommand cmd = new OleDbCommand(strSql, CDatabase.Connect);
				odr = cmd.ExecuteReader();
				// Columns are read by position, so the select list order has to match these Get
				// calls.
				if (odr.Read())
				{
					rtn.ID = iID;
					rtn.UserID = odr.GetInt32(0);
					rtn.Title = odr.GetString(1);
					rtn.Content = odr.GetString(2);
					rtn.PostDate = odr.GetDateTime(3);
					rtn.IsTopic = odr.GetBoolean(4);
					rtn.Face = odr.GetString(5);
				}
			}
			catch (OleDbException oe)
			{
				this.ErrorMessage = oe.Message;
			}
			finally
			{
				// Closing the reader frees the shared connection, which stays busy for other
				// commands while a reader is open.
				if (odr != null)
					odr.Close();
			}
			return rtn;
		}
	}
}
