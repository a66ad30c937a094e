/*
 * Base page that gives derived forum pages a shared settings table and a style row looked up by
 * the session's style number.
 */
using System;
using System.Web;

namespace velbero
{
    public class BasicPage : System.Web.UI.Page
    {

        protected System.Collections.Hashtable myconst = dlls.sys.SysMemory.oset;
        public BasicPage()
        {
        }

        protected System.Data.DataRow style
        {
            get
            {
                // A missing session entry converts to 0, so style 0 is looked up.
                return dlls.sys.Global.getstyle(Convert.ToInt32(Session["style"]));
            }
        }
    }
}
