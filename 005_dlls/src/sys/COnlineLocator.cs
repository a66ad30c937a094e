/*
 * Keeps one table of online visitors in memory for the whole process. The static OnUser table is
 * shared by every instance, and every method locks it before reading or changing it. Add creates a
 * row whose id comes from the "sitenum" counter in SysMemory.oset. UpdateByOnlineID refreshes the
 * row that has a given id. KickByTime and KickByUserID delete rows. The counting methods treat a
 * userid of 0 as a guest and any other value as a member. CUser calls Add when it has no online
 * id, or when its update finds no row.
 */
using System;
using System.Data;
using System.Web;


namespace dlls.sys
{
	/// <summary>
	/// COnlineLocator 的摘要说明。
	/// </summary>
	public class COnlineLocator
	{
        /// <summary>
        /// Static, so all requests and all instances see the same rows. The lock taken on this
        /// object in each method makes threads use the table one at a time.
        /// </summary>
        public static onlineuser.onlineDataTable OnUser = new onlineuser.onlineDataTable();
		public string MasterTable;

		public COnlineLocator()
		{
			MasterTable="[online]";
		}

		/// <summary>
		/// 增加新的在线记录
		/// </summary>
		/// <param name="usr">在线用户对象</param>
		/// <returns>主键ID</returns>
		public int Add(CUser usr)
		{
			// Same as the full overload with position 0 and an empty status and URL.
			return Add(usr,0,"","");
		}

		/// <summary>
		/// 增加新的在线记录
		/// </summary>
		/// <param name="usr">在线用户对象</param>
		/// <param name="iPos">位置ID</param>
		/// <param name="stats">状态</param>
		/// <param name="curUrl">当前Url</param>
		/// <returns></returns>
		public int Add(CUser usr,int iPos,string stats,string curUrl)
		{
            // Reads the current HTTP request, so this only works while a request is being handled.
            // The Platform value is stored in the new row.
            HttpBrowserCapabilities bc = HttpContext.Current.Request.Browser;
            lock (OnUser)
            {
                if (SysMemory.oset["sitenum"].ToString() == null)
                    SysMemory.oset["sitenum"] = 1;
                    // The counter is bumped and read back inside the lock, so two concurrent Adds
                    // get different ids. For example, a counter of 41 gives this row id 42, and 42
                    // is returned.
                    SysMemory.oset["sitenum"] = int.Parse(SysMemory.oset["sitenum"].ToString()) + 1;
                    // The arguments are positional and must follow the typed table's column order.
                    // The counter value goes in as the row's id, next to the caller's ID and Name.
                    OnUser.AddonlineRow(curUrl, "", iPos, bc.Platform.ToString(), 
                                        int.Parse(SysMemory.oset["sitenum"].ToString()), 
                                        HttpContext.Current.Request.ServerVariables["Remote_Addr"], 
                                        DateTime.Now ,DateTime.Now,stats,"来宾",0,0,usr.ID,usr.Name);
                    // Returns the same number stored as the row id, so the caller can keep it as
                    // its OnlineID.
                    return int.Parse(SysMemory.oset["sitenum"].ToString()); 
            }
		}

		/// <summary>
		/// 更新用户最后登录动作
		/// </summary>
		/// <param name="usr">在线用户对象</param>
		/// <returns>目标记录的主键Id，0为更新出错，>1正确</returns>
		public  int UpdateByOnlineID(CUser usr)
		{
			return UpdateByOnlineID(usr,0,"","");
		}
		/// <summary>
		/// 更新用户最后登录动作
		/// </summary>
		/// <param name="usr">在线用户对象</param>
		/// <param name="iPos">在线位置</param>
		/// <param name="stats">在线状态</param>
		/// <param name="curUrl">在线Url</param>
		/// <returns></returns>
		public  int UpdateByOnlineID(CUser usr,int iPos,string stats,string curUrl)
		{
            HttpBrowserCapabilities bc = HttpContext.Current.Request.Browser;
            lock (OnUser)
            foreach (DataRow rs in OnUser.Rows)
            {
                    // Unboxes "id" as a double, so the column must really hold a double, or the
                    // cast throws InvalidCastException. Only the first matching row is updated.
                    if((double)rs["id"] == usr.OnlineID)
                    {
                        rs["actCome"] = curUrl;
                        rs["boardid"] = iPos;
                        rs["stats"] = stats;
                        // This timestamp is what KickByTime measures idle time against.
                        rs["lastimebk"] = DateTime.Now;
                        rs["userid"] = usr.ID;
                        rs["username"] = usr.Name;
                        return int.Parse(rs["id"].ToString());
                    }
            }
            // 0 means no row had this online id. CUser.ComeIn takes that as "not found" and adds a
            // new row.
            return 0;
		}

		public int UpdateByUserID(CUser usr)
		{
            lock (OnUser)
            foreach (DataRow rs in OnUser.Rows)
            {
                // Matches the first row whose userid equals usr.ID. That row is then given the
                // caller's OnlineID as its id.
                if ((int)rs["userid"] == usr.ID)
                {
                    rs["lastimebk"] = DateTime.Now ;
                    rs["id"] = usr.OnlineID;
                    return Convert.ToInt32(rs["id"]);

                }
            }
            return 0;
		}

		/// <summary>
		/// 根据上次访问时间（在用户登录时更新记录）将超时的从在线统计中删除
		/// </summary>
		/// <param name="minute">设定的超时时间</param>
		public void KickByTime(int minute)
		{
            lock (OnUser)
            if (OnUser.Rows.Count != 0)
            {
                // Turns minutes into a TimeSpan. With 5, every row whose lastimebk is more than
                // five minutes old is deleted.
                TimeSpan ts = new TimeSpan(0,minute, 0);
                // Runs backwards because Delete removes newly added rows from the collection at
                // once, which would shift the indexes of the rows after it.
                for (int i = OnUser.Rows.Count - 1; i >= 0; i--)
                {
                    DataRow r = OnUser.Rows[i];
                    // Skips rows already marked Deleted, because reading a field of a deleted row
                    // throws.
                    if (r.RowState != DataRowState.Deleted && (DateTime.Now.Subtract((DateTime)r["lastimebk"]) > ts))
                        r.Delete();
                }


            }
		}

		/// <summary>
		/// 把用户踢下线
		/// </summary>
		/// <param name="userID">踢下线的用户</param>
		public void KickByUserID(int userID)
		{
            lock (OnUser)
            foreach (DataRow r in OnUser.Rows)
            {
                if ((int)r["userid"] == userID)
                {
                    // Removes only the first row for this user. Returning straight away stops the
                    // foreach from going on over a collection that has just changed.
                    r.Delete();
                    return;
                }
            }
		}

		public void AddOnlineStat(DataSet ds,string tableName,string statField)
		{
			// Adding a column whose name already exists in that table throws
			// DuplicateNameException.
			ds.Tables[tableName].Columns.Add(statField,typeof(bool));
        }

		public void SetOnlineStat(DataSet ds,string tableName,string userIDField,string statField)
		{
			AddOnlineStat(ds,tableName,statField);
			// Each row calls IsOnline, which locks and scans the whole online table. The cost
			// grows as rows times online visitors.
			foreach(DataRow r in ds.Tables[tableName].Rows)
				r[statField]=IsOnline(Convert.ToInt32(r[userIDField]));
		}

		/// <summary>
		/// 判断某个用户是否在线
		/// </summary>
		/// <param name="usrID">用户</param>
		/// <returns>true-在线，false-不在线</returns>
		public bool IsOnline(int usrID)
		{
            lock (OnUser)
            foreach(DataRow r in OnUser.Rows)
            {
                // Returns true on the first match. Asking with usrID 0 is true whenever any guest
                // is online.
                if((int)r["userid"]==usrID)
                return true;
            }
            return false ;
		}

		/// <summary>
		/// 取得在线会员的数量
		/// </summary>
		/// <returns>在线会员的数量</returns>
		public int GetUserCount()
		{
            int i=0;
            lock (OnUser)
            foreach(DataRow r in OnUser.Rows)
            {
                // A non-zero userid means a logged-in member, and 0 means a guest.
                if((int)r["userid"]!=0)
                    i++;
            }
            return i ;
		}
		/// <summary>
		/// 取得某个位置上的在线会员的数量
		/// </summary>
		///<param name="iPos">位置值</param>
		/// <returns>某个位置在线会员的数量</returns>
		public int GetUserCount(int iPos)
		{
            int i=0 ;
            lock (OnUser)
            foreach(DataRow r in OnUser.Rows)
            {
                // Compares userid as text against "0". For an int column this gives the same
                // result as the unboxed test in GetUserCount().
                if((int)r["boardid"]==iPos&&r["userid"].ToString ()!="0")
                    i++;
            }
            return i;
		}

		/// <summary>
		/// 取得在线无名客人的数量
		/// </summary>
		/// <returns>在线无名客人的数量</returns>
		public int GetGuestCount()
		{
			int i=0;
            lock (OnUser)
            foreach (DataRow r in OnUser.Rows)
            {
                if ((int)r["userid"] == 0)
                    i++;
            }
            return i;
		}
		/// <summary>
		/// 取得某个位置在线无名客人的数量
		/// </summary>
		/// <param name="iPos">位置值</param>
		/// <returns>某个位置在线无名客人的数量</returns>
		public int GetGuestCount(int iPos)
		{
            int i = 0;
            lock (OnUser)
            foreach (DataRow r in OnUser.Rows)
            {
                // Counts guests, meaning userid "0", whose boardid equals iPos.
                if ((int)r["boardid"] == iPos&&r["userid"].ToString ()=="0" )
                    i++;
            }
            return i;
		}
	}

}
