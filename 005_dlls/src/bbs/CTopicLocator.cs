/*
 * Manages topic rows in [bbs_topic], or in a table named to the constructor, over the shared
 * connection from CDatabase. Add inserts a topic with zeroed counters and returns its identity.
 * Update, IncChild and IncHit change one row found by TopicID. The list methods page through
 * results using Fill offsets computed from a 1-based page number. The scalar lookups return 0 when
 * no row matches or the query fails, because Convert.ToInt32 turns the null that ExecuteScalar
 * returns into 0.
 */
using System;
using System.Data;
using System.Data.OleDb;
using dlls.sys;

namespace dlls.bbs
{
	public class CTopicLocator : CDatabase
	{
		public CTopicLocator()
		{
			this.MasterTable = "[bbs_topic]";
		}

		/// <summary>
		/// Lets the same methods work on a different table, which needs the same column names.
		/// </summary>
		public CTopicLocator(string TableName)
		{
			this.MasterTable = TableName;
		}

		/// <summary>
		/// Inserts a topic with hits and Child at 0 and the three flags false, then returns the
		/// identity read back on the same connection.
		/// </summary>
		public int Add(int userID, string userName, int marginID, string title)
		{
			CSqlStrBuilder scb = new CSqlStrBuilder(CDatabase.DBType, 
				SqlAction.Insert, this.MasterTable, "");
			scb.AddStr("PostUserName", userName);
			scb.AddStr("PostUserID", userID);
			scb.AddStr("BoardID", marginID);
			scb.AddStr("[Title]", title);
			scb.AddStr("DateAndTime", DateTime.Now);
			// Uses the same $-separated layout as the board's LastPost, but the second and fourth
			// fields are fixed text.
			scb.AddStr("LastPost", userName + "$" + 				"6" + "$" + 				DateTime.Now + "$" + 				"从" + "$$1$1$2");
			scb.AddStr("hits", 0);
			scb.AddStr("Child", 0);
			scb.AddStr("istop", false);
			scb.AddStr("isbest", false);
			scb.AddStr("isvote", false);
			this.ExecuteNonQuery(scb.SqlString);

			return this.GetCurrentIndentity();
		}

		/// <summary>
		/// Removes only the topic row; post rows are left untouched.
		/// </summary>
		public void Delete(int iID)
		{
			string strSql = "delete from " + 
				this.MasterTable + " where TopicID =" + 
				iID + "";
			ExecuteNonQuery(strSql);
		}

		public void Update(int iID, string title)
		{
			CSqlStrBuilder scb = new CSqlStrBuilder(CDatabase.DBType, SqlAction.Update,
				this.MasterTable, string.Format("TopicID = {0}", iID));
			scb.AddStr("[Title]", title);
			scb.AddStr("DateAndTime", DateTime.Now);
			this.ExecuteNonQuery(scb.SqlString);
		}

		/// <summary>
		/// Raises the reply count and stamps LastPostTime, which the board and user listings sort
		/// on.
		/// </summary>
		public void IncChild(int iID, string strUserName)
		{
			CSqlStrBuilder scb = new CSqlStrBuilder(CDatabase.DBType, SqlAction.Update,
				this.MasterTable, "TopicID=" + iID);
			scb.AddStr("Child", "Child", "+", 1);
			scb.AddStr("LastPostTime", DateTime.Now);
			scb.AddStr("LastPost", strUserName + "$" + 				"6" + "$" + 				DateTime.Now + "$" + 				"从" + "$$1$1$2");
			ExecuteNonQuery(scb.SqlString);
		}

		public void IncHit(int iID)
		{
			CSqlStrBuilder scb = new CSqlStrBuilder(CDatabase.DBType, SqlAction.Update,
				this.MasterTable, "[TopicID]=" + iID);
			scb.AddStr("hits", "hits", "+", 1);
			this.ExecuteNonQuery(scb.SqlString);
		}

		public int GetHitCnt(int iID)
		{
			return Convert.ToInt32(this.ExecuteScalar("select [hits] from " + MasterTable + " where [TopicID]=" + iID));
		}

		/// <summary>
		/// Returns the nearest smaller TopicID. With ids 3, 7 and 9 and iID 7, it returns 3; below
		/// the smallest id it returns 0.
		/// </summary>
		public int GetNextID(int iID)
		{
			string strSql;
			strSql = "select top 1 [TopicID] from " + MasterTable + " where [TopicID] < " + iID + " order by [TopicID] desc";
			return Convert.ToInt32(ExecuteScalar(strSql));
		}

		/// <summary>
		/// Returns the nearest larger TopicID. With ids 3, 7 and 9 and iID 7, it returns 9.
		/// </summary>
		public int GetPreviousID(int iID)
		{
			string strSql;
			strSql = "select top 1 [TopicID] from " + MasterTable + " where [TopicID] > " + iID + " order by [TopicID] asc";
			return Convert.ToInt32(ExecuteScalar(strSql));
		}

		public string GetTopicTitle(int iID)
		{
			string title = "";
			string ddl;
			OleDbCommand odc;
			ddl = "select [title] from " + MasterTable + " where [TopicID]=" + iID;
			try
			{
				odc = new OleDbCommand(ddl, CDatabase.Connect);
				// When no row matches, ExecuteScalar returns null, so the result is null rather
				// than the initial empty string.
				title = (string)odc.ExecuteScalar();
				odc.Dispose();
			} 
			catch (OleDbException oe)
			{
				this.ErrorMessage = oe.Message;
			}
			return title;
		}

		public int GetTopicCntFromMargin(int margin_id)
		{
			string strSql = string.Format("select count(*) from {0} where BoardID = {1}", MasterTable, margin_id);
			return Convert.ToInt32(ExecuteScalar(strSql));
		}

		public int GetChildCount(int iID)
		{
			string strSql = string.Format("select [Child] from {0} where [TopicID]={1}", this.MasterTable, iID);
			return Convert.ToInt32(ExecuteScalar(strSql));
		}

		public DataTable GetTopicFromMargin(int margin_id, int page, int perPage)
		{
			// page 2 with perPage 15 starts at row 15.
			int intBegin = (page-1) * perPage;

			// isTop sorts ascending, and Access stores true as -1, so pinned topics come before
			// the rest, each group newest first.
			string strSql = string.Format("select * from {0} where BoardID={1} order by isTop,[LastPostTime] desc", this.MasterTable, margin_id);
			
			DataSet ds = new DataSet();
			DataTable rtn = null;
			try
			{
				OleDbDataAdapter odda = new OleDbDataAdapter(strSql, CDatabase.Connect);
				// The last page can hold fewer than perPage rows. If the fill fails, rtn stays
				// null.
				odda.Fill(ds, intBegin, perPage, "Topic");
				rtn = ds.Tables["Topic"];
			}
			catch (OleDbException oe)
			{
				this.ErrorMessage = oe.Message;
			}
			return rtn;
		}

		public DataTable GetTopicFromUser(int user_id, int page, int perPage)
		{
			int intBegin = (page-1) * perPage;

			string strSql = string.Format("select * from {0} where PostUserID={1} order by [LastPostTime] desc", this.MasterTable, user_id);
			
			DataSet ds = new DataSet();
			DataTable rtn = null;
			try
			{
				OleDbDataAdapter odda = new OleDbDataAdapter(strSql, CDatabase.Connect);
				odda.Fill(ds, intBegin, perPage, "Topic");
				rtn = ds.Tables["Topic"];
			}
			catch (OleDbException oe)
			{
				this.ErrorMessage = oe.Message;
			}
			return rtn;
		}

		public DataTable GetTopicFromTopicIDs(string strIDs, int page, int perPage)
		{
			int intBegin = (page-1) * perPage;

			// For "4, 9,,12", blank entries are skipped, so this builds "?,?,?", and the second
			// loop binds 4, 9 and 12 in the same order.
			string[] arrIDs = (strIDs == null) ? new string[0] : strIDs.Split(',');
			string strPlaceholders = "";
			foreach (string strID in arrIDs)
			{
				if (strID.Trim() == "")
					continue;
				strPlaceholders += (strPlaceholders == "") ? "?" : ",?";
			}

			string strSql = string.Format("select * from {0} where [id] in ({1}) order by [LastPostTime] desc", this.MasterTable, strPlaceholders);
			
			DataSet ds = new DataSet();
			DataTable rtn = null;
			try
			{
				OleDbDataAdapter odda = new OleDbDataAdapter(strSql, CDatabase.Connect);
				foreach (string strID in arrIDs)
				{
					if (strID.Trim() == "")
						continue;
					// A non-numeric entry makes int.Parse throw FormatException, which the
					// OleDbException handler does not catch.
					odda.SelectCommand.Parameters.Add(new OleDbParameter("?", int.Parse(strID.Trim())));
				}
				odda.Fill(ds, intBegin, perPage, "Topic");
				rtn = ds.Tables["Topic"];
			}
			catch (OleDbException oe)
			{
				this.ErrorMessage = oe.Message;
			}
			return rtn;
		}

		/// <summary>
		/// Loads one page of a board's topics plus a post count per topic in "childcnt", related by
		/// topic id.
		/// </summary>
		public DataSet GetTopicAndChildCntFromMargin(int margin_id, int page, int perPage)
		{
			int intBegin = (page - 1) * perPage;
			string strSql = string.Format("select * from {0} where margin_id={1} order by [TopicID] desc",
				MasterTable, margin_id);

			DataSet ret = new DataSet();
			try
			{
				OleDbDataAdapter odda = new OleDbDataAdapter(strSql, CDatabase.Connect);
				odda.Fill(ret, intBegin, perPage, "Topic");

				// Joins the id values of this page's topics with commas for the in list.
				string strIDs = CDatabase.GetIDString(ret.Tables["Topic"]);
				strSql = string.Format("select topic_id,count(*) as child_cnt from [bbs] where topic_id in ({0}) group by topic_id", strIDs);
				odda = new OleDbDataAdapter(strSql, CDatabase.Connect);
				odda.Fill(ret, "childcnt");
				ret.Relations.Add("child", ret.Tables["topic"].Columns["id"],ret.Tables["childcnt"].Columns["topic_id"]);
			}
			catch (OleDbException oe)
			{
				this.ErrorMessage = oe.Message;
			}
			return ret;
		}
	}
}
