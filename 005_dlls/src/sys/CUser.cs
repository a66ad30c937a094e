/*
 * Holds the current visitor, guest or logged-in member, and carries that identity from request to
 * request in one cookie. FromCookie rebuilds a CUser from that cookie. login checks credentials
 * through CUserLocator and writes the cookie. ComeIn registers or refreshes the visitor in
 * COnlineLocator's shared online table and writes any newly assigned online id back to the cookie.
 * The members in the region at the end forward counting and kicking to COnlineLocator.
 */
using System;
using System.Web;
using dlls.bbs;
using dlls.controls;

namespace dlls.sys
{
	/// <summary>
	/// CUser 的摘要说明。
	/// </summary>
	public class CUser:IOnlineUserListDataBase
	{
		/// <summary>
		/// OnlineID stays 0 until ComeIn gets an id. An ID of 0 means a guest.
		/// </summary>
		public  int        OnlineID;							//当前在线ID
		public  int        ID;										//用户编号
		public  string     Name;								//用户名称
		public  string     Class;								//用户级别
		private COnlineLocator db;								//数据库操作
		/// <summary>
		/// Default timeout in minutes used by KickByTime. It can be changed through KickMinute.
		/// </summary>
		private int kickMinute=5;
		
		public CUser(int onlineID)
		{
			OnlineID=onlineID;
			ID=0;
			Name="客人";
			Class="";
			db=new COnlineLocator();			
		}

		public CUser(int onlineID,int iID,string name,string nameClass)
		{
			OnlineID=onlineID;
			ID=iID;
			Name=name;
			Class=nameClass;
			db=new COnlineLocator();
		}

		public void SetRegistInfo(int iID,string name,string nameClass)
		{
			ID=iID;
			Name=name;
			Class=nameClass;
		}

		/// <summary>
		/// With iDay 0 no Expires is set, so the browser keeps the cookie only for its session.
		/// Otherwise the cookie lasts iDay days.
		/// </summary>
		public void CookieSave(int iDay)//指定时间段内cookie有效
		{
			HttpCookie cookie=new HttpCookie("zendanex");
			cookie.Values.Add("onlineid",OnlineID.ToString());
			cookie.Values.Add("userid",ID.ToString());
			cookie.Values.Add("username",Name);
			cookie.Values.Add("userclass",Class);
			if(iDay!=0)
				cookie.Expires=DateTime.Now.AddDays(iDay);
			HttpContext.Current.Response.Cookies.Add(cookie);			
		}

		/// <summary>
		/// Same as CookieSave(0): writes a session cookie with the same four subkeys.
		/// </summary>
		public void CookieSave()
		{
			HttpCookie cookie=new HttpCookie("zendanex");
			cookie.Values.Add("onlineid",OnlineID.ToString());
			cookie.Values.Add("userid",ID.ToString());
			cookie.Values.Add("username",Name);
			cookie.Values.Add("userclass",Class);
			HttpContext.Current.Response.Cookies.Add(cookie);			
		}

		/// <summary>
		/// 从Cookie中读取用户信息
		/// </summary>
		/// <returns></returns>
		public static CUser FromCookie()
		{
			// With no cookie, the visitor is a guest with OnlineID 0. If the cookie exists but a
			// numeric subkey is missing or not a number, int.Parse throws.
			HttpCookie cookie=HttpContext.Current.Request.Cookies["zendanex"];
			if(null==cookie)
				return new CUser(0);
			else
			{
				CUser user=new CUser(0);
				user.OnlineID=int.Parse(HttpContext.Current.Request.Cookies["zendanex"]["onlineid"]);
				user.ID=int.Parse(HttpContext.Current.Request.Cookies["zendanex"]["userid"]);
				user.Name=HttpContext.Current.Request.Cookies["zendanex"]["username"];
				user.Class=HttpContext.Current.Request.Cookies["zendanex"]["userclass"];

				return user;
			}
		}

		/// <summary>
		/// Resets this object to a guest and rewrites the cookie. ComeIn then updates the online
		/// row found by OnlineID, so the row shows the guest name and ID 0.
		/// </summary>
		public void Logout()
		{
			ID=0;
			Name="客人";
			Class="";
			CookieSave();
			ComeIn();
		}

		/// <summary>
		/// True for the admin classes, or when this user's ID equals the post's UserID.
		/// </summary>
		public bool CanEdit(CBBS bbs)
		{
			//系统管理员、BBS管理员和本人
			if(Class=="admin")
				return true;
			else if(Class=="管理员")
				return true;
			else if(ID==bbs.UserID)
				return true;
			else
				return false;
		}

		public bool IsAdmin
		{
			get
			{
				if(Class=="admin")return true;
				else if(Class=="管理员")return true;
				else return false;
			}
		}
		/// <summary>
		/// Credentials that don't match leave the returned user's ID at 0, so login returns false
		/// and no cookie is written.
		/// </summary>
		public static bool login(string userid,string pwd,int Days)
		{
			CUserLocator db=new CUserLocator();
			CUser new_user = db.GetUserFromLogin(userid,pwd);
			// Copies the current cookie's online id so the visitor keeps its online row after
			// logging in.
			new_user.OnlineID = FromCookie().OnlineID;
			if (new_user.ID==0) return false;	//用户标识不对
			new_user.CookieSave(Days);				//表示登录成功
			return true;
		}

		public static bool Logined()
		{
			CUser current_user=FromCookie();
			if(current_user.ID!=0)
				return true;
			return false;
		}

        #region ~ 下面都是替代COnlineLocator的代码
		/// <summary>
		/// 取得在线会员的数量
		/// </summary>
		/// <returns>在线会员的数量</returns>
		public int GetUserCount()
		{
			return db.GetUserCount();
		}
		/// <summary>
		/// 取得某个位置在线会员的数量
		/// </summary>
		/// <param name="iPos">位置值</param>
		/// <returns>某个位置在线会员的数量</returns>
		public int GetUserCount(int iPos)
		{
			return db.GetUserCount(iPos);
		}

		/// <summary>
		/// 取得在线客人的数量
		/// </summary>
		/// <returns>在线客人的数量</returns>
		public int GetGuestCount()
		{
			return db.GetGuestCount();
		}
		/// <summary>
		/// 取得某个位置在线客人的数量
		/// </summary>
		/// <param name="iPos">位置值</param>
		/// <returns>某个位置在线客人的数量</returns>
		public int GetGuestCount(int iPos)
		{
			return db.GetGuestCount(iPos);
		}

		/// <summary>
		/// 删除超时用户
		/// </summary>
		public void KickByTime()
		{
			db.KickByTime(KickMinute);
		}

		/// <summary>
		/// 把用户踢下线
		/// </summary>
		public void Kick()
		{
			db.KickByUserID(ID);
		}

		/// <summary>
		/// 用户进入系统
		/// </summary>
		public void ComeIn()
		{
			// With no online id yet, a row is added and the new id is saved to the cookie.
			if(OnlineID==0)
			{
				//in not exist
				OnlineID=db.Add(this);
				CookieSave();
			}
			else
			{
				// 0 means the row is gone, for example after KickByTime removed it. A new row and
				// id are created. When the update succeeds, the cookie is left as it is.
				if(db.UpdateByOnlineID(this)==0)
				{
					//not found
					OnlineID=db.Add(this);
					CookieSave();
				}
			}
		}

		/// <summary>
		/// 用户进入系统
		/// </summary>
		/// <param name="iPos">位置信息</param>
		/// <param name="stats">状态</param>
		/// <param name="url">当前地址</param>
		public void ComeIn(int iPos,string stats,string url)
		{
			// Same flow as ComeIn(), but the board position, status and URL are stored in the row.
			if(OnlineID==0)
			{
				//in not exist
				OnlineID=db.Add(this,iPos,stats,url);
				CookieSave();
			}
			else
			{
				if(db.UpdateByOnlineID(this,iPos,stats,url)==0)
				{
					//not found
					OnlineID=db.Add(this,iPos,stats,url);
					CookieSave();
				}
			}
		}
		/// <summary>
		/// 用户进入系统
		/// </summary>
		/// <param name="iDays">表示登录有效期</param>
		public void ComeIn(int iDays)
		{
			// Same flow as ComeIn(), but any new cookie expires after iDays days.
			if(OnlineID==0)
			{
				//in not exist
				OnlineID=db.Add(this);
				CookieSave(iDays);
			}
			else
			{
				if(db.UpdateByOnlineID(this)==0)
				{
					//not found
					OnlineID=db.Add(this);
					CookieSave(iDays);
				}
			}
		}

		public string GetUserName()
		{
			return Name;
		}

		/// <summary>
		/// 用户退出系统
		/// </summary>
		public void GoOut()
		{
		}
		public int KickMinute
		{
			get{return kickMinute;}
			set{kickMinute=value;}
		}
		#endregion
	}
}
