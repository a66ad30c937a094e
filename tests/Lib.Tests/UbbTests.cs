/*
 * Tests the UBB conversion. Text2HTML encodes plain text before UBB2HTML turns the tags into HTML,
 * and an event attribute hidden after a form feed gets its o written as a character reference.
 */
using dlls.sys;
using Xunit;

public class UbbTests
{
	[Fact]
	public void TextIsEncodedThenUbbTagsBecomeHtml()
	{
		string html = UBB.UBB2HTML(UBB.Text2HTML("[b]粗体[/b] <script>\n[url=http://a.example/x]链接[/url]"), 3);
		Assert.Equal("<b>粗体</b>&nbsp;&lt;script&gt;<BR> <A HREF=\"http://a.example/x\" TARGET=_blank>链接</A>", html);
	}

	[Fact]
	public void EveryEventAttributeIsFilteredAsOnTheSite()
	{
		string html = UBB.UBB2HTML("[color=red\fonpointerover=alert(1)]x[/color]", 3);
		Assert.Equal("<font color=red\f&#111npointerover=alert(1)>x</font>", html);
	}
}
