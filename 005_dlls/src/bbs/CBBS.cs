/*
 * Holds one forum post as plain public fields, either a topic's first post or a reply, which the
 * locator classes fill from the database or write back to it.
 */
using System;

namespace dlls.bbs
{
	public class CBBS
	{
		public int		ID;
		public int		UserID;
		public string	UserName;
		public int		TopicID;
		public string	Title;
		public string	Face;
		public string	Content;
		public DateTime PostDate;
		public bool		IsTopic;

		/// <summary>
		/// Defaults give an empty post dated now, with Face set to "1" and IsTopic true.
		/// </summary>
		public CBBS()
		{
			this.ID = 0;
			this.UserID = 0;
			this.UserName = "";
			this.TopicID = 0;
			this.Title = "";
			this.Face = "1";
			this.Content = "";
			this.PostDate = DateTime.Now;
			this.IsTopic = true;
		}

		public CBBS(int iID, int userID, string username, int topicID, string face, string title, string content, DateTime postDate, bool isTopic)
		{
			this.ID = iID;
			this.UserID = userID;
			this.UserName = username;
			this.TopicID = topicID;
			this.Face = face;
			this.Title = title;
			this.Content = content;
			this.PostDate = postDate;
			this.IsTopic = isTopic;
		}
	}
}
