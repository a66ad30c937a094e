/*
 * Static holder of objects shared across the application. It holds two settings stores read from
 * config files in the application base directory, one OleDb connection and cached board data taken
 * from SysMemory.
 */
using System;
using System.Security.Cryptography;
using System.Data.OleDb;


namespace velbero 
{
    public class appsettings
    {
        public appsettings ()
        {
        }

        public static String GetSettings(String SetString, char SetChar, int SetIndex) 
        {
            return SetString;
        }
        public static dlls.sys.settings oset = new dlls.sys.settings(System.AppDomain.CurrentDomain.BaseDirectory  + "ZendaNex.config");
        public static dlls.sys.settings sysdata = new dlls.sys.settings(System.AppDomain.CurrentDomain.BaseDirectory  + "ZendaNex_bbs.config");
        /// <summary>
        /// This one connection instance is shared by every dataread and by RunNow. Static
        /// initializers run once per application domain.
        /// </summary>
        public static OleDbConnection objconn = new OleDbConnection(dlls.sys.SysMemory.SysConnStr);
        public static System.Data.DataSet boardtype = dlls.sys.SysMemory.BbsBoardtype;
        public static dlls.sys.dataread boardlist = dlls.sys.SysMemory.BbsBoardlist;
    }
}
