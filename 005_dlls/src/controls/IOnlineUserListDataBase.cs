/*
 * Declares the contract the online-user list control uses to reach its data source, plus enums for
 * that control's display mode, link target and paging style.
 */
namespace dlls.controls
{
	/// <summary>
	/// OnlineUserList 控件使用的在线用户数据接口（dlls.sys.CUser 实现）。
	/// </summary>
	public interface IOnlineUserListDataBase
	{
		int KickMinute { get; set; }
		void ComeIn();
		void ComeIn(int iPos, string stats, string url);
		void GoOut();
		void KickByTime();
		int GetUserCount();
		int GetUserCount(int iPos);
		int GetGuestCount();
		int GetGuestCount(int iPos);
		string GetUserName();
	}

	public enum OnlineShowType { ListDetial, OnlyCheck }

	public enum OpenUrlTarget { Self, Blank }

	public enum PageStyle { Descript, Number, LimitNumber }
}
