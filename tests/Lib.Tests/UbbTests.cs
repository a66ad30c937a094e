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
}
