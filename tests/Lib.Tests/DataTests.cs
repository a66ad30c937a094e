/*
 * Tests the library's data classes in-process against db/global.asa in the test base directory,
 * which the static constructor rebuilds once for the class. The tests share that database, so the
 * count checks compare values read before and after a call rather than fixed totals.
 */
using System;
using System.Data;
using System.IO;
using System.Web;
using dlls.bbs;
using dlls.sys;
using SiteHost;
using Xunit;

/// <summary>The library's data layer (dataread, CDatabase, the locators, CSqlStrBuilder and its error output) against a fresh database.</summary>
public class DataTests
{
	/// <summary>
	/// This runs before the class's first test and rebuilds the database from global.sql.
	/// </summary>
	static DataTests() { Site.PrepareBaseDirectory(); }

	[Fact]
	public void DatasetFillTakesTopRowsWithJetTypes()
	{
		var dr = new dataread();
		// Jet's TOP syntax goes through the stub provider. The test expects exactly 2 rows and an
		// int boardid column.
		dr.SqlString = "SELECT TOP 2 boardid, BoardType FROM bbs_board WHERE ParentID<>0 ORDER BY boardid";
		dr.SqlTable = "bbs_board";
		Assert.True(dr.FillDataSet(), dataread.ErrorMsg);
		DataTable t = dr.objDataSet.Tables["bbs_board"];
		Assert.Equal(2, t.Rows.Count);
		Assert.Equal(typeof(int), t.Columns["boardid"].DataType);
	}

	[Fact]
	public void YesNoFilterAndOrderPutTopTopicsFirst()
	{
		DataTable t = new CTopicLocator().GetTopicFromMargin(2, 1, 10);
		Assert.True((bool)t.Rows[0]["istop"]);
		// The rows this call marks as top must match the database's own count of top topics on
		// board 2.
		Assert.Equal(t.Select("istop = true").Length, Count("SELECT count(*) FROM bbs_topic WHERE BoardID=2 AND istop=True"));
	}

	static int Count(string sql)
	{
		// The cast assumes the scalar comes back as a boxed int.
		return (int)new CDatabase().ExecuteScalar(sql);
	}

	[Fact]
	public void InsertReturnsItsIdentityAndIsReadBack()
	{
		var loc = new CTopicLocator();
		int id = loc.Add(1, "test", 3, "新的主题");
		Assert.True(id > 2);
		Assert.Equal("新的主题", loc.GetTopicTitle(id));
		// Board 3 is expected to report exactly one topic after this insert.
		Assert.Equal(1, loc.GetTopicCntFromMargin(3));
	}

	[Fact]
	public void MemberAddedHereLogsInAndChangesItsPassword()
	{
		var loc = new CUserLocator();
		int id = loc.Add("locuser", "pw1", "1", "", "", "locuser@example.com");
		Assert.Equal(id, loc.GetUserFromLogin("locuser", "pw1").ID);
		// If the change fails, the locator's ErrorMessage becomes the assertion message.
		Assert.True(loc.ModiPassword(new CUser(0, id, "locuser", ""), "pw1", "pw2"), loc.ErrorMessage);
		Assert.Equal(id, loc.GetUserFromLogin("locuser", "pw2").ID);
	}

	[Fact]
	public void NewTopicCountsATopicAndAPostOnItsBoard()
	{
		int topics = Count("SELECT TopicNum FROM bbs_board WHERE boardid=5"), posts = Count("SELECT PostNum FROM bbs_board WHERE boardid=5");
		// One call must raise both TopicNum and PostNum of board 5 by exactly one.
		new CMarginLocator().IncTopicCnt(5, 1, "t", "test");
		Assert.Equal(topics + 1, Count("SELECT TopicNum FROM bbs_board WHERE boardid=5"));
		Assert.Equal(posts + 1, Count("SELECT PostNum FROM bbs_board WHERE boardid=5"));
	}

	[Fact]
	public void SqlStrBuilderQuotesDatesAndWritesSqlServerBooleansAsBits()
	{
		var b = new CSqlStrBuilder("[t]");
		b.Start(SqlAction.Update, "");
		b.AddStr("d", new DateTime(2024, 1, 2, 3, 4, 5));
		// Dates are written between # marks as year-month-day hour:minute:second.
		Assert.Contains("set d=#2024-01-02 03:04:05#", b.SqlString);
		b = new CSqlStrBuilder(DatabaseType.SQL, SqlAction.Insert, "[t]", "");
		b.AddStr("b", true);
		// For DatabaseType.SQL, true is written as 1.
		Assert.Equal("insert into [t](b) values (1)", b.SqlString);
	}

	[Fact]
	public void ErrorsWriteTheirTextAndRequestIntoThePageEncoded()
	{
		var page = new StringWriter();
		// A fake request whose query holds markup, with the response going into a StringWriter so
		// the test can read what was written.
		HttpContext.Current = new HttpContext(new HttpRequest("", "http://localhost/bbs/x.aspx?q=<b>x</b>", "q=<b>x</b>"), new HttpResponse(page));
		try
		{
			// The failing statement makes the library write its error, with the request
			// HTML-encoded, into the page.
			new CDatabase().ExecuteNonQuery("DELETE FROM nosuchtable");
			Assert.Contains("q=&lt;b&gt;x&lt;/b&gt;", page.ToString());
			ErrMsg.StrErr = "it's lost";
			Assert.Contains("window.alert('it\\u0027s lost [http://localhost/bbs/x.aspx?q=\\u003cb\\u003ex", page.ToString());
			Assert.DoesNotContain("<b>x</b>", page.ToString());
		}
		finally { HttpContext.Current = null; }
	}
}
