/*
 * Tests the settings class on temporary XML files. A flat file's entries load with their entities
 * decoded and save back, and a language file merges its sections, with the first section winning
 * on a repeated key.
 */
using System.IO;
using dlls.sys;
using Xunit;

public class SettingsTests
{
	static string Temp(string xml)
	{
		string f = Path.GetTempFileName();
		File.WriteAllText(f, xml);
		return f;
	}

	[Fact]
	public void FlatFileLoadsAndSavesBack()
	{
		string f = Temp("<appsettings><board1>&lt;tr&gt;</board1><temp>x</temp></appsettings>");
		var s = new settings(f);
		Assert.Equal("<tr>", s.Items["board1"]);
		s.Items["temp"] = "bbs";
		s.SaveDom();
		Assert.Equal("bbs", new settings(f).Items["temp"]);
	}

	[Fact]
	public void LanguageFileMergesSectionsFirstWins()
	{
		var s = new settings(Temp("<language><base><a>1</a></base><admin><a>2</a><b>3</b></admin></language>"), true);
		Assert.Equal("1", s.Items["a"]);
		Assert.Equal("3", s.Items["b"]);
	}
}
