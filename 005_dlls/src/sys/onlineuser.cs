/*
 * Defines a typed DataSet named onlineuser whose one table, online, has fourteen fixed columns.
 * AddonlineRow adds a row from one argument per column.
 */
using System;
using System.Data;

namespace dlls.sys
{
	/// <summary>
	/// 在线用户数据集：表 online（内存中的在线列表，DataForm1 也从数据库的 online 表读入）。
	/// </summary>
	public class onlineuser : DataSet
	{
		public onlineuser()
		{
			DataSetName = "onlineuser";
			Tables.Add(new onlineDataTable());
		}

		public class onlineDataTable : DataTable
		{
			public onlineDataTable() : base("online")
			{
				Columns.Add("actCome", typeof(string));
				Columns.Add("actforip", typeof(string));
				Columns.Add("boardid", typeof(int));
				Columns.Add("browser", typeof(string));
				Columns.Add("id", typeof(double));
				Columns.Add("ip", typeof(string));
				Columns.Add("lastimebk", typeof(DateTime));
				Columns.Add("startime", typeof(DateTime));
				Columns.Add("stats", typeof(string));
				Columns.Add("userclass", typeof(string));
				Columns.Add("usergroupid", typeof(int));
				Columns.Add("userhidden", typeof(int));
				Columns.Add("userid", typeof(int));
				Columns.Add("username", typeof(string));
			}

			public DataRow AddonlineRow(string actCome, string actforip, int boardid, string browser, double id, string ip,
				DateTime lastimebk, DateTime startime, string stats, string userclass, int usergroupid, int userhidden,
				int userid, string username)
			{
				// Rows.Add fills columns by position, so the parameters must stay in the
				// alphabetical order in which the columns were added. Each value must convert to
				// its column type, for example id to double and the two times to DateTime.
				return Rows.Add(actCome, actforip, boardid, browser, id, ip, lastimebk, startime, stats, userclass,
					usergroupid, userhidden, userid, username);
			}
		}
	}
}
