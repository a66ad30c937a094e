/*
 * Drives the running forum site over HTTP. Each test seeds rows through site.Sql, fetches pages as
 * a new guest (GuestGet), a logged-in member (Login) or a plain Browser, and asserts on substrings
 * or regexes of the returned HTML. xUnit builds one Site for the whole class, so every test here
 * and in ForumReplyTests.cs shares one site copy and one database. Rows a test inserts stay there
 * for the others, and the seeded IDs (101 to 112, 500, 77) keep apart. One test calls a page class
 * directly instead of going through HTTP.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Text.RegularExpressions;
using SiteHost;
using Xunit;

/// <summary>The forum (bbs/) browsed on the started site: issue 7. Replies are in ForumReplyTests.cs.</summary>
public partial class ForumTests : IClassFixture<Site>
{
	/// <summary>
	/// The class fixture, shared by both partial files and so by every test in them.
	/// </summary>
	readonly Site site;

	public ForumTests(Site site) { this.site = site; }

	/// <summary>A guest's page, each in a new browser: the guest's zendanex cookie holds a non-ASCII name that HttpClient won't send back.</summary>
	string GuestGet(string path)
	{
		// Disposing the Browser drops its cookies, so each call is seen as a separate guest
		// session; that is what the per-board guest counts below rely on.
		using (var b = new Browser(site)) return b.Get(path);
	}

	/// <summary>
	/// The caller owns and disposes the returned Browser, whose cookies carry the login. Nothing
	/// here checks that the login succeeded; a failed login only shows up in later assertions.
	/// </summary>
	Browser Login(string name)
	{
		var b = new Browser(site);
		b.Post("login.aspx", new Dictionary<string, string> { { "memberName", name }, { "memberPass", "test123" } });
		return b;
	}

	[Fact]
	public void IndexListsCategoriesWithTheirBoardsCountsMastersAndLastPost()
	{
		using (var b = new Browser(site))
		{
			string html = b.Get("bbs/bbs_index.aspx");
			// The chain of < comparisons only holds if all four strings are found in this order. A
			// missing one gives -1 and breaks the chain; cat1 > 0 rules out the first being
			// missing.
			int cat1 = html.IndexOf("<b>综合讨论区</b>"), board2 = html.IndexOf("<a href=bbs_list.aspx?boardid=2>灌水乐园</a>");
			int cat4 = html.IndexOf("<b>技术交流区</b>"), board5 = html.IndexOf("<a href=bbs_list.aspx?boardid=5>ASP.NET 开发</a>");
			Assert.True(cat1 > 0 && cat1 < board2 && board2 < cat4 && cat4 < board5);
			Assert.Contains("最后发表：使用 Zendanex 的几个问题 作者：test", html);
			Assert.Contains("版主：admin test", html);
			// The two spaces between the counts must match exactly.
			Assert.Contains("Topic 2  Post 3", html);
		}
	}

	[Fact]
	public void BoardListsItsTopicsWithMarksRepliesOnDemandAndItsOnlineUsers()
	{
		{
			string html = GuestGet("bbs/bbs_list.aspx?boardid=2");
			Assert.Contains("<img src=\"images/istop.gif\">", html);
			Assert.Contains("<a href=\"bbs_view.aspx?board_id=2&topic_id=1\">论坛开张了</a>", html);
			Assert.Contains("onclick='loadChildBBS(1);'", html);
			// The child-post loader link is expected for topic 1 and must be absent for topic 2.
			Assert.DoesNotContain("loadChildBBS(2)", html);
			Assert.Contains("<span class=userpanel>客人 [客人]</span>", html);
			// [1-9]\d* requires at least one guest, which the requesting guest itself satisfies;
			// the member count may be anything.
			Assert.Matches("目前 灌水乐园 上共有<B> \\d+</B> 位会员 <B>[1-9]\\d*</B> 位客人", html);
			// The td parameter names the parent cell that the returned script fills with the
			// topic's replies.
			string child = GuestGet("bbs/loadchildbbs.aspx?topic_id=1&td=topicTD1");
			Assert.Contains("parent['topicTD1'].innerHTML=", child);
			Assert.Contains("大家好", child);
			Assert.Contains("沙发", child);
			// For a guest the IP is shown as hidden; AdminMemberSeesTheOnlineUsersIp checks the
			// opposite case.
			string online = GuestGet("bbs/loadonline.aspx?td=kvOnlineUserDetailTable&maxcols=12&position=2");
			Assert.Contains("parent['kvOnlineUserDetailTable'].innerHTML=", online);
			Assert.Contains("IP地址：已保密", online);
		}
	}

	[Fact]
	public void PageCtlPagesABoardsTopics()
	{
		// Topics 101 to 112 land on board 3 with LastPostTime set i hours ago, so "paged 1" is the
		// newest and "paged 12" the oldest. With 10 per page, page 1 holds paged 1 to 10 and page
		// 2 holds paged 11 and 12.
		for (int i = 1; i <= 12; i++)
			site.Sql("INSERT INTO bbs_topic (TopicID, BoardID, Title, PostUserName, LastPost, LastPostTime) VALUES (" + (100 + i) + ", 3, 'paged " + i + "', 'test', 'test$0$$t$$1$1$2', datetime('now', '-" + i + " hours'));");
		{
			string first = GuestGet("bbs/bbs_list.aspx?boardid=3");
			Assert.Contains("页次：1/2 每页10个主题", first);
			Assert.Contains(">paged 10</a>", first);
			// The closing </a> keeps ">paged 1</a>" from matching "paged 10" or any other title
			// that starts the same way.
			Assert.DoesNotContain(">paged 11</a>", first);
			Assert.Contains("[<a href=\"/bbs/bbs_list.aspx?boardid=3&amp;kvpage=2\">下一页</A>]", first);
			string second = GuestGet("bbs/bbs_list.aspx?boardid=3&kvpage=2");
			Assert.Contains("页次：2/2", second);
			Assert.Contains(">paged 12</a>", second);
			Assert.DoesNotContain(">paged 1</a>", second);
			// A non-numeric kvpage falls back to page 1.
			Assert.Contains("页次：1/2", GuestGet("bbs/bbs_list.aspx?boardid=3&kvpage=x"));
		}
	}

	[Fact]
	public void OnlineCountsMembersAndGuestsPerBoard()
	{
		using (var member = new Browser(site))
		{
			// The fresh browser is so far a guest on board 5.
			Assert.Contains("上共有<B> 0</B> 位会员 <B>1</B> 位客人", member.Get("bbs/bbs_list.aspx?boardid=5"));
			// The visitor's cookie as a browser sends it back; HttpClient won't send its non-ASCII name.
			var uri = new Uri(site.Url(""));
			// This replaces the zendanex cookie with a copy whose username is ASCII, so HttpClient
			// sends it back. The same name, domain and path overwrite the old cookie.
			member.Cookies.Add(uri, new Cookie("zendanex", Regex.Replace(member.Cookies.GetCookies(uri)["zendanex"].Value, "username=[^&]*", "username=guest")));
			member.Post("login.aspx", new Dictionary<string, string> { { "memberName", "test" }, { "memberPass", "test123" } });
			// The login happens in the same session, so the guest entry becomes the member: the
			// count goes from 0 members and 1 guest to 1 member and 0 guests.
			Assert.Contains("上共有<B> 1</B> 位会员 <B>0</B> 位客人", member.Get("bbs/bbs_list.aspx?boardid=5"));
			Assert.Contains("上共有<B> 1</B> 位会员 <B>1</B> 位客人", GuestGet("bbs/bbs_list.aspx?boardid=5"));
			member.Get("bbs/bbs_list.aspx?boardid=3");
			// The member has moved to board 3, so board 5 drops to 0 members. The guest from the
			// request before and this new guest make 2 guests.
			Assert.Contains("上共有<B> 0</B> 位会员 <B>2</B> 位客人", GuestGet("bbs/bbs_list.aspx?boardid=5"));
		}
	}

	[Fact]
	public void TitlesNamesAndRepliesShowAsTextNotMarkup()
	{
		// Topic 500 on board 4 carries markup in its title, its poster name and its one reply, to
		// check that each page encodes it.
		site.Sql("INSERT INTO bbs_topic (TopicID, BoardID, Title, PostUserName, Child) VALUES (500, 4, '<b>x</b>', '<b>y</b>', 1);" +
			"INSERT INTO bbs_bbs1 (RootID, ParentID, postuserid, Topic, Body) VALUES (500, 500, 1, 'r', 'first <b>z</b>');");
		string list = GuestGet("bbs/bbs_list.aspx?boardid=4");
		Assert.Contains(">&lt;b&gt;x&lt;/b&gt;</a></td>\n<td>&lt;b&gt;y&lt;/b&gt;</td>", list);
		Assert.DoesNotContain("<b>x</b>", GuestGet("bbs/bbs_view.aspx?board_id=4&topic_id=500"));
		Assert.DoesNotContain("<b>x</b>", GuestGet("bbs/margin.aspx?margin_id=4&topic_id=500"));
		Assert.Contains("first \\u0026lt;b\\u0026gt;z", GuestGet("bbs/loadchildbbs.aspx?topic_id=500&td=t"));
	}

	[Fact]
	public void TopicShowsItsPostsPosterRowsUbbHitsAndNeighbours()
	{
		{
			// The first view reads the hit count. The second view must show exactly one more,
			// because each view adds one.
			int hits = int.Parse(Regex.Match(GuestGet("bbs/bbs_view.aspx?board_id=2&topic_id=1"), "查看 (\\d+) 次").Groups[1].Value);
			string html = GuestGet("bbs/bbs_view.aspx?board_id=2&topic_id=1");
			Assert.Contains("查看 " + (hits + 1) + " 次", html);
			Assert.Contains("大家好，论坛今天开张", html);
			Assert.Contains("沙发！<b>恭喜</b>", html);
			// Either pic/Male.gif or pic/offMale.gif is accepted, followed by the level 1 star.
			Assert.Matches("<b>test</b><br>\\s*<img src=\"pic/(off)?Male.gif\"><br>\\s*<img src=\"pic/star/level1.gif\">", html);
			// On board 2, topic 1 links back to topic 2 and has "#" as its next topic; topic 2 in
			// turn points forward to topic 1.
			Assert.Contains("<a href=\"bbs_view.aspx?board_id=2&topic_id=2\">上一主题</a> <a href=\"#\">下一主题</a>", html);
			Assert.Contains("<a href=\"bbs_view.aspx?board_id=2&topic_id=1\">下一主题</a>", GuestGet("bbs/bbs_view.aspx?board_id=2&topic_id=2"));
		}
	}

	[Fact]
	public void LevelImagesFollowTheArticleCounts()
	{
		// The page class is created directly, with no request, to test GetLevelImage alone.
		var page = new velbero.bbs_view();
		// from[k] is the lowest article count for level k+1. Each level is checked at both ends:
		// level 3 covers 1000 to 1999, and level 10 covers 8000 to 99999.
		int[] from = { 0, 500, 1000, 2000, 3000, 4000, 5000, 6000, 7000, 8000, 100000 };
		for (int level = 1; level <= 10; level++)
		{
			Assert.Equal("pic/star/level" + level + ".gif", page.GetLevelImage(from[level - 1].ToString()));
			Assert.Equal("pic/star/level" + level + ".gif", page.GetLevelImage((from[level] - 1).ToString()));
		}
	}

	[Fact]
	public void MarginShowsSubBoardsUnderTheBreadcrumb()
	{
		using (var b = new Browser(site))
		{
			string html = b.Get("bbs/margin.aspx?margin_id=1");
			Assert.Contains("<a href=\"bbs_index.aspx\">论坛首页</a> >> <a href = margin.aspx?margin_id=1>综合讨论区</a></div>", html);
			Assert.Contains("<a href=\"bbs_list.aspx?boardid=2\">灌水乐园</a>", html);
			Assert.Contains("<a href=\"bbs_list.aspx?boardid=3\">建议反馈</a>", html);
			// Category 1 lists boards 2 and 3, but not board 5, which comes under the other
			// category on the index.
			Assert.DoesNotContain("boardid=5", html);
			// Without margin_id the page lists every category, and board 4's link must come before
			// board 5's.
			html = b.Get("bbs/margin.aspx");
			Assert.True(html.IndexOf("boardid=4\">技术交流区</a>") < html.IndexOf("boardid=5\">ASP.NET 开发</a>"));
			// With a board as margin_id and a topic_id, the breadcrumb goes on to the board and
			// then the topic title.
			Assert.Contains(">> <a href = margin.aspx?margin_id=2>灌水乐园</a> >> 论坛开张了", b.Get("bbs/margin.aspx?margin_id=2&topic_id=1"));
		}
	}

	[Fact]
	public void AddDataLoadsAndSavesOneKeyOfTheBoardSettings()
	{
		using (var b = new Browser(site))
		{
			// The page is fetched first so that each PostBack carries its hidden form fields.
			string page = b.Get("bbs/add_data.aspx");
			Assert.Contains(" 作者：</textarea>", b.PostBack("bbs/add_data.aspx", page, new Dictionary<string, string> { { "txtname", "board5" }, { "Button2", "读取" } }));
			// Saving writes the key into ZendaNex_bbs.config in this site copy. The test checks it
			// there on disk and then reads it back through the page.
			b.PostBack("bbs/add_data.aspx", page, new Dictionary<string, string> { { "txtname", "forumtest" }, { "txtvalue", "saved" }, { "Button1", "保存" } });
			Assert.Contains("<forumtest>saved</forumtest>", File.ReadAllText(Path.Combine(site.Folder, "ZendaNex_bbs.config")));
			Assert.Contains("saved</textarea>", b.PostBack("bbs/add_data.aspx", page, new Dictionary<string, string> { { "txtname", "forumtest" }, { "Button2", "读取" } }));
		}
	}

	[Fact]
	public void DataFormLoadsTheOnlineTable()
	{
		// Row 77 must be missing from the first render and appear only after the load button posts
		// back.
		site.Sql("INSERT INTO online (id, userid, username, boardid) VALUES (77, 1, 'dataformuser', 2);");
		using (var b = new Browser(site))
		{
			string page = b.Get("bbs/DataForm1.aspx");
			Assert.DoesNotContain("dataformuser", page);
			Assert.Contains("<td>77</td><td>1</td><td>dataformuser</td>", b.PostBack("bbs/DataForm1.aspx", page, new Dictionary<string, string> { { "buttonLoad", "加载" } }));
		}
	}
}
