/*
 * Holds static state shared by every request in the application domain: settings read once from
 * ZendaNex.config in the application directory, a Jet connection string built from them, and
 * cached style and board data.
 */
using System;
using System.Collections;
using System.Data;

namespace dlls.sys
{
	/// <summary>
	/// 系统内存：站点设置、连接字符串、风格与论坛版面的缓存，供网站和论坛共用。
	/// </summary>
	public class SysMemory
	{
		public static Hashtable oset = new settings(AppDomain.CurrentDomain.BaseDirectory + "ZendaNex.config").Items;
		/// <summary>
		/// Static initializers run in textual order, so oset must stay above this line. Without a
		/// datapath setting the database is db/global.asa under the application directory.
		/// </summary>
		public static string SysConnStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + AppDomain.CurrentDomain.BaseDirectory
			+ (oset["datapath"] == null ? "db/global.asa" : oset["datapath"].ToString()) + ";Persist Security Info=False";
		public static DataSet SysStyle = new DataSet();
		public static DataSet BbsBoardtype = new DataSet();
		public static dataread BbsBoardlist;
		/// <summary>
		/// 输出图片、脚本或 SOAP 的页面（小写），Global.asax 不在其后追加页脚
		/// </summary>
		public static ArrayList pagelist = new ArrayList(new string[] {
			"admin_verifyimg.aspx", "resadd.asmx", "js_code.aspx", "popmenu.js",
			"loadchildbbs.aspx", "loadonline.aspx", "loadnewbbs.aspx", "webresource.axd" });
	}

	public enum DatabaseType { Access, SQL }

	public enum SqlAction { Insert, Update }
}
