/*
 * Adds the reply tests to ForumTests, so they share its Site fixture and database. Members log in
 * through Login, post the topic view's form back with PostBack, and check the view, the board list
 * and the category page afterwards. One test renames the posts table so that posting fails, and
 * restores it in a finally block so later tests on the shared database still find the table.
 */
using System.Collections.Generic;
using System.Net.Http;
using System.Text.RegularExpressions;
using SiteHost;
using Xunit;

/// <summary>Members reply in the forum and see new posts arrive: issue 8.</summary>
public partial class ForumTests
{
	[Fact]
	public void MemberRepliesAndSeesTheReplyTheCountersAndTheLastPost()
	{
		// Topic 200's last post is ten days old, so it sorts below the seeded topic until the
		// reply below makes it the newest.
		site.Sql("INSERT INTO bbs_topic (TopicID, BoardID, Title, PostUserName, PostUserID, LastPost, LastPostTime) VALUES (200, 2, 'old topic', 'test', 1, 'test$200$x$old topic$$1$1$2', datetime('now', 'localtime', '-10 days'));" +
			"INSERT INTO bbs_bbs1 (RootID, ParentID, postuserid, Topic, Body, UserName) VALUES (200, 200, 1, 'old topic', 'first', 'test');");
		using (var m = Login("test"))
		{
			string list = m.Get("bbs/bbs_list.aspx?boardid=2");
			Assert.True(list.IndexOf(">old topic</a>") > list.IndexOf(">使用 Zendanex 的几个问题</a>"));
			// The count before the reply is read from the category page. Singleline lets .*? run
			// across lines up to board 2's post count.
			int posts = int.Parse(Regex.Match(m.Get("bbs/margin.aspx?margin_id=1"), "灌水乐园</a>.*?帖子 (\\d+)", RegexOptions.Singleline).Groups[1].Value);
			string view = m.Get("bbs/bbs_view.aspx?board_id=2&topic_id=200");
			int articles = int.Parse(Regex.Match(view, "文章：(\\d+)").Groups[1].Value);

			// The reply is posted back with the view's hidden fields, the title, UBB content and
			// the submit button.
			string after = m.PostBack("bbs/bbs_view.aspx?board_id=2&topic_id=200", view,
				new Dictionary<string, string> { { "txtTitle", "re old" }, { "txtContent", "[b]reply-body[/b]" }, { "btnOK", "发表回复" } });
			Assert.Contains("<b>re old</b>", after);
			Assert.Contains("<hr><b>reply-body</b></td>", after);
			Assert.Contains("文章：" + (articles + 1), after);
			Assert.Contains("<img src=\"pic/Male.gif\">", after);

			list = m.Get("bbs/bbs_list.aspx?boardid=2");
			Assert.True(list.IndexOf(">old topic</a>") < list.IndexOf(">使用 Zendanex 的几个问题</a>"));
			// The replies column must read 1/n, and the last-post column must end with "| test".
			Assert.Matches(">old topic</a></td>\\s*<td>test</td>\\s*<td>1/\\d+</td>\\s*<td>[^<]*\\| test</td>", list);
			string margin = m.Get("bbs/margin.aspx?margin_id=1");
			Assert.Contains("帖子 " + (posts + 1) + "</td>\n<td>最后发表：re old 作者：test", margin);
		}
	}

	[Fact]
	public void NewPostsArriveThroughLoadNewBbsAndOffTheLastPageThroughGoLast()
	{
		using (var b = Login("test"))
		{
			// With min_id=1 only the reply "沙发" comes back. The script then moves the minimum to
			// 2, so the next request with min_id=2 returns no new posts.
			string news = b.Get("bbs/loadnewbbs.aspx?margin_id=2&topic_id=1&min_id=1");
			Assert.Single(Regex.Matches(news, "parent.AddNewBBS\\("));
			Assert.Contains("沙发", news);
			Assert.DoesNotContain("大家好", news);
			Assert.Contains("parent.SetMinBBSID(2);", news);
			Assert.Contains("parent.SetLastUpdateTime();", news);
			Assert.DoesNotContain("AddNewBBS", b.Get("bbs/loadnewbbs.aspx?margin_id=2&topic_id=1&min_id=2"));

			// Eleven posts under topic 300 fill two pages, so post11 sits alone on page 2.
			string sql = "INSERT INTO bbs_topic (TopicID, BoardID, Title, Child) VALUES (300, 2, 'long topic', 10);";
			for (int i = 1; i <= 11; i++)
				sql += "INSERT INTO bbs_bbs1 (RootID, postuserid, Topic, Body) VALUES (300, 1, 'p', 'post" + i + "');";
			site.Sql(sql);
			string first = b.Get("bbs/bbs_view.aspx?board_id=2&topic_id=300");
			Assert.Contains("var isLastPage = false;", first);
			// Setting __EVENTTARGET posts back as if the lnkGoLast link had been clicked.
			string last = b.PostBack("bbs/bbs_view.aspx?board_id=2&topic_id=300", first, new Dictionary<string, string> { { "__EVENTTARGET", "lnkGoLast" } });
			Assert.Contains("页次：2/2", last);
			Assert.Contains("<hr>post11</td>", last);
			// The trailing </td> keeps this from matching post10 or post11.
			Assert.DoesNotContain("<hr>post1</td>", last);
			Assert.Contains("var isLastPage = true;", last);
		}
	}

	[Fact]
	public void FailedPostLeadsToSayformerr()
	{
		using (var m = Login("test"))
		{
			string view = m.Get("bbs/bbs_view.aspx?board_id=2&topic_id=2");
			// With the table renamed, the reply insert fails. The finally block puts the table
			// back even if PostBack throws.
			site.Sql("ALTER TABLE bbs_bbs1 RENAME TO bbs_bbs1_off;");
			string html;
			try { html = m.PostBack("bbs/bbs_view.aspx?board_id=2&topic_id=2", view, new Dictionary<string, string> { { "txtContent", "lost" }, { "btnOK", "发表回复" } }); }
			finally { site.Sql("ALTER TABLE bbs_bbs1_off RENAME TO bbs_bbs1;"); }
			// LastUrl shows where the redirects ended.
			Assert.Equal("/bbs/sayformerr.aspx", m.LastUrl.AbsolutePath);
			Assert.Contains("发表失败", html);
		}
	}

	[Fact]
	public void GuestGetsNoReplyBoxAndAMemberOneWithItsToolbarAndValidator()
	{
		Assert.DoesNotContain("txtContent", GuestGet("bbs/bbs_view.aspx?board_id=2&topic_id=2"));
		using (var m = Login("test"))
		using (var client = new HttpClient(new HttpClientHandler { CookieContainer = m.Cookies }))
		{
			// A separate HttpClient shares the member's cookies but sends a desktop browser
			// User-Agent, which Browser does not set. The asserted scripts are checked on that
			// response.
			client.DefaultRequestHeaders.Add("User-Agent", "Mozilla/5.0 (X11; Linux x86_64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/120.0 Safari/537.36");
			string html = client.GetStringAsync(site.Url("bbs/bbs_view.aspx?board_id=2&topic_id=2")).Result;
			Assert.Contains("document.all.txtContent.value+=NewCode", html);
			Assert.Contains("RequiredFieldValidator1.controltovalidate = \"txtContent\";", html);
			Assert.Contains("if (!window.ValidatorOnSubmit()) return false;", html);
		}
	}

	[Fact]
	public void AdminMemberSeesTheOnlineUsersIp()
	{
		// Adds an admin member whose stored password value is used as given.
		site.Sql("INSERT INTO member ([name], [password], [class]) VALUES ('boss', 'CC03E747A6AFBBCBF8BE7668ACFEBEE5', 'admin');");
		using (var boss = Login("boss"))
		{
			// Viewing a board first puts boss on the online list that loadonline reads.
			boss.Get("bbs/bbs_list.aspx?boardid=2");
			Assert.Contains("IP地址：127.0.0.1", boss.Get("bbs/loadonline.aspx?td=t&maxcols=12&position=2"));
		}
	}
}
