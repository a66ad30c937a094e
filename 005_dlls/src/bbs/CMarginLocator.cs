/*
 * Reads boards from [bbs_board] and keeps each board's post counters and last-post text up to
 * date. IncTopicCnt and IncBBSCnt update one board row through CSqlStrBuilder. The GetMargins
 * overloads load a parent table and a child table into one DataSet and relate them by boardid and
 * ParentID. GetMargin returns one board, or null.
 */
using System;
using System.Data;
using System.Data.OleDb;
using dlls.sys;

namespace dlls.bbs
{
	public class CMarginLocator : CDatabase
	{
		public CMarginLocator()
		{
			this.MasterTable = "[bbs_board]";
		}

		public void IncTopicCnt(int iID, int topicID, string title, string userName)
		{
			CSqlStrBuilder scb = new CSqlStrBuilder(CDatabase.DBType, SqlAction.Update, 
				this.MasterTable, string.Format("[boardid]={0}", iID));
			// The column, operator and step go in separately. A new topic raises both TopicNum and
			// PostNum, while IncBBSCnt below raises only PostNum.
			scb.AddStr("TopicNum", "TopicNum", "+", 1);
			scb.AddStr("PostNum", "PostNum", "+", 1);
			// LastPost packs user name, topic id, current time and title into one $-separated
			// string ending in a fixed suffix.
			scb.AddStr("LastPost", userName + "$" + 		topicID + "$" + 		DateTime.Now + "$" + 		title + "$$1$1$2");
			this.ExecuteNonQuery(scb.SqlString);
		}

		public void IncBBSCnt(int iID, int topicID, string title, string userName)
		{
			CSqlStrBuilder scb = new CSqlStrBuilder(CDatabase.DBType, SqlAction.Update,
				this.MasterTable, string.Format("[boardid]={0}", iID));
			scb.AddStr("PostNum", "PostNum", "+", 1);
			scb.AddStr("LastPost", userName + "$" + 		topicID + "$" + 		DateTime.Now + "$" + 		title + "$$1$1$2");
			this.ExecuteNonQuery(scb.SqlString);
		}

		/// <summary>
		/// Loads the boards under parentID into ParentMargin, then every board under those into
		/// ChildrenMargin.
		/// </summary>
		public DataSet GetMargins(int parentID)
		{
			DataSet ret = new DataSet();

			string strSql;

			try
			{
				strSql = string.Format("select * from {0} where ParentID={1}", MasterTable, parentID);
				OleDbDataAdapter odda = new OleDbDataAdapter(strSql, CDatabase.Connect);
				odda.Fill(ret, "ParentMargin");

				strSql = string.Format("select * from {0} where ParentID in ({1})", MasterTable, CDatabase.GetIntFieldValueString(ret.Tables["ParentMargin"], "boardid"));
				// The adapter is reused by swapping only its command text.
				odda.SelectCommand.CommandText = strSql;
				odda.Fill(ret, "ChildrenMargin");
				// This Relations.Add overload also creates constraints, so boardid has to be
				// unique within ParentMargin.
				ret.Relations.Add("Children", ret.Tables["ParentMargin"].Columns["boardid"], ret.Tables["ChildrenMargin"].Columns["ParentID"]);
			} 
			catch (OleDbException oe)
			{
				this.ErrorMessage = oe.Message;
			}
			finally
			{
			}
			return ret;
		}

		/// <summary>
		/// Loads board childID itself as the single ParentMargin row, and its direct sub-boards as
		/// ChildrenMargin.
		/// </summary>
		public DataSet GetMargins(int parentID, int childID)
		{
			DataSet ret = new DataSet();

			string strSql;
			try
			{
				strSql = string.Format("select * from {0} where [boardid]={1}", this.MasterTable, childID);
				OleDbDataAdapter odda = new OleDbDataAdapter(strSql, CDatabase.Connect);
				odda.Fill(ret, "ParentMargin");

				strSql = string.Format("select * from {0} where ParentID = {1}", MasterTable, childID);
				odda.SelectCommand.CommandText = strSql;
				odda.Fill(ret, "ChildrenMargin");
				ret.Relations.Add("Children", ret.Tables["ParentMargin"].Columns["boardid"], ret.Tables["ChildrenMargin"].Columns["ParentID"]);
			} 
			catch (OleDbException oe)
			{
				this.ErrorMessage = oe.Message;
			}
			finally
			{
			}
			return ret;
		}

		/// <summary>
		/// Returns null when no row matches or the query fails. The BoardType column becomes the
		/// name.
		/// </summary>
		public CMargin GetMargin(int iID)
		{
			string strSql = string.Format("select [BoardType],[boardid],[ParentID] from {0} where [boardid]={1}",
				this.MasterTable, iID);

			OleDbDataReader odr = null;
			CMargin margin = null;
			try
			{
				OleDbCommand cmd = new OleDbCommand(strSql, CDatabase.Connect);
				odr = cmd.ExecuteReader();
				if (odr.Read())
					margin = new CMargin(odr.GetString(0), odr.GetInt32(1), odr.GetInt32(2));
			}
			catch (OleDbException oe)
			{
				this.ErrorMessage = oe.Message;
			}
			finally
			{
				if (odr != null)
					odr.Close();
			}
			return margin;
		}
	}
}
