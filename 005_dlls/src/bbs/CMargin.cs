/*
 * Holds a board's name, id and parent board id.
 */
namespace dlls.bbs
{
	public class CMargin
	{
		public string Name;
		public int ID;
		public int ParentID;

		public CMargin(string name, int iID, int iParentID)
		{
			this.Name = name;
			this.ID = iID;
			this.ParentID = iParentID;
		}
	}
}
