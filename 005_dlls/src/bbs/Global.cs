/*
 * Loads forum board rows from bbs_board into shared SysMemory at startup: top-level boards
 * (ParentID 0, in RootID order) merge into BbsBoardtype, and all boards stay in BbsBoardlist.
 */
using System.Web;
using System.Data.SqlClient;
namespace dlls.bbs
{
    public class Global
    {
        public Global() { }

        public static void AppStart() {
            dlls.sys.dataread dr = new dlls.sys.dataread();
            dr.SqlString = "SELECT boardid,BoardType,ParentID,Depth,Child FROM bbs_board WHERE ParentID=0 ORDER BY RootID";
            dr.SqlTable = "bbs_board";
            dr.FillDataSet();
            dlls.sys.SysMemory.BbsBoardtype.Merge(dr.objDataSet.Tables[0]);
            dr.SqlString = "SELECT * FROM bbs_board ORDER BY boardid";
            // Emptying the reused DataSet first keeps the top-level rows from mixing with the full
            // board list that BbsBoardlist exposes.
            dr.objDataSet.Clear();
            dr.FillDataSet();
            dlls.sys.SysMemory.BbsBoardlist = dr;
        }

    }
}
