using System;
using System.Data;
using dlls.bbs;
using dlls.sys;
using SiteHost;
using Xunit;

/// <summary>The library's data layer (dataread, CDatabase) against a fresh database.</summary>
public class DataTests
{
	static DataTests() { Site.PrepareBaseDirectory(); }

	[Fact]
	public void DatasetFillTakesTopRowsWithJetTypes()
	{
		var dr = new dataread();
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
		Assert.Equal(t.Select("istop = true").Length, Count("SELECT count(*) FROM bbs_topic WHERE BoardID=2 AND istop=True"));
	}

	static int Count(string sql)
	{
		return (int)new CDatabase().ExecuteScalar(sql);
	}

	[Fact]
	public void InsertReturnsItsIdentityAndIsReadBack()
	{
		var loc = new CTopicLocator();
		int id = loc.Add(1, "test", 3, "新的主题");
		Assert.True(id > 2);
		Assert.Equal("新的主题", loc.GetTopicTitle(id));
		Assert.Equal(1, loc.GetTopicCntFromMargin(3));
	}
}
