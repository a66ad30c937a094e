/*
 * Converts forum text to HTML with static string transforms that keep no state. UBB2HTML first
 * passes the text through FilterJS, then rewrites bracket tags one pattern at a time in a fixed
 * order, and each pattern sees the HTML the earlier ones produced. Text2HTML separately escapes
 * plain text and turns line breaks into paragraph and line tags.
 */
using System.Text.RegularExpressions;

namespace dlls.sys
{
	/// <summary>
	/// UBB 代码转换：与网站 ubbcode.vb 的 UBBCode、FilterJS、dvHTMLEncode 相同的规则。
	/// </summary>
	public class UBB
	{
		/// <summary>
		/// 把 UBB 标记转换为 HTML；level 为调用方给出的级别，所有标记都按同一规则转换。
		/// </summary>
		public static string UBB2HTML(string s, int level)
		{
			// Filtering runs before any tag is expanded, so the javascript: and onload= that the
			// image rules insert below are left alone. Regex.Replace throws ArgumentNullException
			// on null, so s must not be null even though FilterJS returns null unchanged.
			s = FilterJS(s);
			s = Regex.Replace(s, @"\[IMG\](http|https|ftp):\/\/(.[^\[]*)\[\/IMG\]", @"<a onfocus=this.blur() href=""$1://$2"" target=_blank><IMG SRC=""$1://$2"" border=0 alt=按此在新窗口浏览图片 onload=""javascript:if(this.width>screen.width-650)this.width=screen.width-650""></a>", RegexOptions.IgnoreCase);
			// The body must end in an image extension, which $3 captures and the output drops; the
			// path is rebuilt as $2 plus the tag's type. So [UPLOAD=jpg]up/a.jpg[/UPLOAD] gives
			// up/a. plus jpg, that is up/a.jpg. This rule runs before the general UPLOAD rule,
			// which would also match these.
			s = Regex.Replace(s, @"\[UPLOAD=(gif|jpg|jpeg|bmp|png)\](.[^\[]*)(gif|jpg|jpeg|bmp|png)\[\/UPLOAD\]", @"<br><IMG SRC=""images/$1.gif"" border=0>此主题相关图片如下：<br><A HREF=""$2$1"" TARGET=_blank><IMG SRC=""$2$1"" border=0 alt=按此在新窗口浏览图片 onload=""javascript:if(this.width>screen.width-650)this.width=screen.width-650""></A>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"\[UPLOAD=(.[^\[]*)\](.[^\[]*)\[\/UPLOAD\]", @"<br><IMG SRC=""images/$1.gif"" border=0> <a href=""$2"">点击浏览该文件</a>", RegexOptions.IgnoreCase);
			// In this rule and the QT, MP and RM rules the = and , are matched with *, so both
			// numbers are optional. [DIR]x[/DIR] gives empty width and height attributes.
			s = Regex.Replace(s, @"\[DIR=*([0-9]*),*([0-9]*)\](.[^\[]*)\[\/DIR]", @"<object classid=clsid:166B1BCA-3F9C-11CF-8075-444553540000 codebase=http://download.macromedia.com/pub/shockwave/cabs/director/sw.cab#version=7,0,2,0 width=$1 height=$2><param name=src value=$3><embed src=$3 pluginspage=http://www.macromedia.com/shockwave/download/ width=$1 height=$2></embed></object>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"\[QT=*([0-9]*),*([0-9]*)\](.[^\[]*)\[\/QT]", @"<embed src=$3 width=$1 height=$2 autoplay=true loop=false controller=true playeveryframe=false cache=false scale=TOFIT bgcolor=#000000 kioskmode=false targetcache=false pluginspage=http://www.apple.com/quicktime/>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"\[MP=*([0-9]*),*([0-9]*)\](.[^\[]*)\[\/MP]", @"<object align=middle classid=CLSID:22d6f312-b0f6-11d0-94ab-0080c74c7e95 class=OBJECT id=MediaPlayer width=$1 height=$2 ><param name=ShowStatusBar value=-1><param name=Filename value=$3><embed type=application/x-oleobject codebase=http://activex.microsoft.com/activex/controls/mplayer/en/nsmp2inf.cab#Version=5,1,52,701 flename=mp src=$3  width=$1 height=$2></embed></object>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"\[RM=*([0-9]*),*([0-9]*)\](.[^\[]*)\[\/RM]", @"<OBJECT classid=clsid:CFCDAA03-8BE4-11cf-B84B-0020AFBBCCFA class=OBJECT id=RAOCX width=$1 height=$2><PARAM NAME=SRC VALUE=$3><PARAM NAME=CONSOLE VALUE=Clip1><PARAM NAME=CONTROLS VALUE=imagewindow><PARAM NAME=AUTOSTART VALUE=true></OBJECT><br><OBJECT classid=CLSID:CFCDAA03-8BE4-11CF-B84B-0020AFBBCCFA height=32 id=video2 width=$1><PARAM NAME=SRC VALUE=$3><PARAM NAME=AUTOSTART VALUE=-1><PARAM NAME=CONTROLS VALUE=controlpanel><PARAM NAME=CONSOLE VALUE=Clip1></OBJECT>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"(\[FLASH\])(.[^\[]*)(\[\/FLASH\])", @"<a href=""$2"" TARGET=_blank><IMG SRC=images/swf.gif border=0 alt=点击开新窗口欣赏该FLASH动画! height=16 width=16>[全屏欣赏]</a><br><OBJECT codeBase=http://download.macromedia.com/pub/shockwave/cabs/flash/swflash.cab#version=5,0,0,0 classid=clsid:D27CDB6E-AE6D-11cf-96B8-444553540000 width=500 height=400><PARAM NAME=movie VALUE=""$2""><PARAM NAME=quality VALUE=high><embed src=""$2"" quality=high pluginspage='http://www.macromedia.com/shockwave/download/index.cgi?P1_Prod_Version=ShockwaveFlash' type='application/x-shockwave-flash' width=500 height=400>$2</embed></OBJECT>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"(\[FLASH=*([0-9]*),*([0-9]*)\])(.[^\[]*)(\[\/FLASH\])", @"<a href=""$4"" TARGET=_blank><IMG SRC=images/swf.gif border=0 alt=点击开新窗口欣赏该FLASH动画! height=16 width=16>[全屏欣赏]</a><br><OBJECT codeBase=http://download.macromedia.com/pub/shockwave/cabs/flash/swflash.cab#version=5,0,0,0 classid=clsid:D27CDB6E-AE6D-11cf-96B8-444553540000 width=$2 height=$3><PARAM NAME=movie VALUE=""$4""><PARAM NAME=quality VALUE=high><embed src=""$4"" quality=high pluginspage='http://www.macromedia.com/shockwave/download/index.cgi?P1_Prod_Version=ShockwaveFlash' type='application/x-shockwave-flash' width=$2 height=$3>$4</embed></OBJECT>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"(\[URL\])(.[^\[]*)(\[\/URL\])", @"<A HREF=""$2"" TARGET=_blank>$2</A>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"(\[URL=(.[^\[]*)\])(.[^\[]*)(\[\/URL\])", @"<A HREF=""$2"" TARGET=_blank>$3</A>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"(\[EMAIL\])(\S+\@.[^\[]*)(\[\/EMAIL\])", @"<img align=absmiddle src=images/email1.gif><A HREF=""mailto:$2"">$2</A>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"(\[EMAIL=(\S+\@.[^\[]*)\])(.[^\[]*)(\[\/EMAIL\])", @"<img align=absmiddle src=images/email1.gif><A HREF=""mailto:$2"" TARGET=_blank>$3</A>", RegexOptions.IgnoreCase);
			// Bare addresses are linked in three passes. Without the Multiline option, ^ and $
			// mean the whole string, so the first pass covers the very start of the text and the
			// second its very end. The third pass covers anywhere after a character other than >,
			// = or a double quote, which skips the href="..." and >...< of links made above.
			s = Regex.Replace(s, @"^((http|https|ftp|rtsp|mms):(\/\/|\\\\)[A-Za-z0-9\./=\?%\-&_~`@':+!]+)", @"<img align=absmiddle src=pic/url.gif border=0><a target=_blank href=$1>$1</a>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"((http|https|ftp|rtsp|mms):(\/\/|\\\\)[A-Za-z0-9\./=\?%\-&_~`@':+!]+)$", @"<img align=absmiddle src=pic/url.gif border=0><a target=_blank href=$1>$1</a>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"([^>=""])((http|https|ftp|rtsp|mms):(\/\/|\\\\)[A-Za-z0-9\./=\?%\-&_~`@':+!]+)", @"$1<img align=absmiddle src=pic/url.gif border=0><a target=_blank href=$2>$2</a>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"([^(http://|http:\\)])((www|cn)[.](\w)+[.]{1,}(net|com|cn|org|cc)(((\/[\~]*|\\[\~]*)(\w)+)|[.](\w)+)*(((([?](\w)+){1}[=]*))*((\w)+){1}([\&](\w)+[\=](\w)+)*)*)", @"$1<img align=absmiddle src=pic/url.gif border=0><a target=_blank href=http://$2>$2</a>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"\[em(.[^\[]*)\]", @"<img src=images/emot/em$1.gif border=0 align=middle>", RegexOptions.IgnoreCase);
			// [HTML] and [code] give the same boxed block. Their body may not contain [ after its
			// first character, so an unconverted tag inside, such as [b], stops the match.
			s = Regex.Replace(s, @"\[HTML\](.[^\[]*)\[\/HTML\]", @"<table width='100%' border='0' cellspacing='0' cellpadding='6' class=tableborder1><td><b>以下内容为程序代码:</b><br>$1</td></table>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"\[code\](.[^\[]*)\[\/code\]", @"<table width='100%' border='0' cellspacing='0' cellpadding='6' class=tableborder1><td><b>以下内容为程序代码:</b><br>$1</td></table>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"\[color=(.[^\[]*)\](.[^\[]*)\[\/color\]", @"<font color=$1>$2</font>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"\[face=(.[^\[]*)\](.[^\[]*)\[\/face\]", @"<font face=$1>$2</font>", RegexOptions.IgnoreCase);
			// The align, QUOTE, fly and move rules use .*, so they can wrap other markup. The
			// match is greedy and pairs the first opening tag with the last closing one. Without
			// Singleline, . stops at a line break, so the body must sit on one line.
			s = Regex.Replace(s, @"\[align=(center|left|right)\](.*)\[\/align\]", @"<div align=$1>$2</div>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"\[QUOTE\](.*)\[\/QUOTE\]", @"<table style=""width:80%"" cellpadding=5 cellspacing=1 class=tableborder1><TR><TD class=tableborder1>$1</td></tr></table><br>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"\[fly\](.*)\[\/fly\]", @"<marquee width=90% behavior=alternate scrollamount=3>$1</marquee>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"\[move\](.*)\[\/move\]", @"<MARQUEE scrollamount=3>$1</marquee>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"\[GLOW=*([0-9]*),*(#*[a-z0-9]*),*([0-9]*)\](.[^\[]*)\[\/GLOW]", @"<table width=$1 style=""filter:glow(color=$2, strength=$3)"">$4</table>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"\[SHADOW=*([0-9]*),*(#*[a-z0-9]*),*([0-9]*)\](.[^\[]*)\[\/SHADOW]", @"<table width=$1 style=""filter:shadow(color=$2, strength=$3)"">$4</table>", RegexOptions.IgnoreCase);
			// Each tag gets one pass, so nesting converts only when the inner tag's pass comes
			// first. [b][i]x[/i][/b] converts fully, while [i][b]x[/b][/i] keeps its [i] tags
			// because the i pass meets the [ of [/b].
			s = Regex.Replace(s, @"\[i\](.[^\[]*)\[\/i\]", @"<i>$1</i>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"\[u\](.[^\[]*)(\[\/u\])", @"<u>$1</u>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"\[b\](.[^\[]*)(\[\/b\])", @"<b>$1</b>", RegexOptions.IgnoreCase);
			s = Regex.Replace(s, @"\[size=([1-4])\](.[^\[]*)\[\/size\]", @"<font size=$1>$2</font>", RegexOptions.IgnoreCase);
			return s.Replace("<I></I>", "");
		}

		/// <summary>
		/// Each rule replaces one letter or mark of a script-related word with a decimal character
		/// reference written without a semicolon. The whole match is replaced, so JavaScript
		/// becomes &amp;#106avascript and its original case is lost.
		/// </summary>
		private static string FilterJS(string t)
		{
			if (t == null) return null;
			t = Regex.Replace(t, @"(javascript)", @"&#106avascript", RegexOptions.IgnoreCase);
			t = Regex.Replace(t, @"(jscript:)", @"&#106script:", RegexOptions.IgnoreCase);
			t = Regex.Replace(t, @"(js:)", @"&#106s:", RegexOptions.IgnoreCase);
			t = Regex.Replace(t, @"(about:)", @"about&#58", RegexOptions.IgnoreCase);
			t = Regex.Replace(t, @"(file:)", @"file&#58", RegexOptions.IgnoreCase);
			t = Regex.Replace(t, @"(document.cookie)", @"documents&#46cookie", RegexOptions.IgnoreCase);
			t = Regex.Replace(t, @"(vbscript:)", @"&#118bscript:", RegexOptions.IgnoreCase);
			t = Regex.Replace(t, @"(vbs:)", @"&#118bs:", RegexOptions.IgnoreCase);
			// on must start a word and be followed by a word and =. So onclick= becomes
			// &#111nclick=, while button= stays because on follows t.
			t = Regex.Replace(t, @"\bon(\w+\s*=)", @"&#111n$1", RegexOptions.IgnoreCase);
			return t;
		}

		/// <summary>
		/// 把普通文本转换为 HTML（dvHTMLEncode）。
		/// </summary>
		public static string Text2HTML(string s)
		{
			// Null gives null. Spaces and tabs become &nbsp; before line breaks are replaced, so
			// the plain spaces in '</P><P> ' and '<BR> ' survive.
			if (s == null) return null;
			s = s.Replace(">", "&gt;").Replace("<", "&lt;").Replace(" ", "&nbsp;").Replace("\t", "&nbsp;");
			s = s.Replace("\"", "&quot;").Replace("'", "&#39;").Replace("\r", "");
			// \n\n is replaced before \n, so a blank line becomes a paragraph break. For example,
			// a\r\n\r\nb gives a</P><P> b, and a\n\n\nb gives a</P><P> <BR> b.
			return s.Replace("\n\n", "</P><P> ").Replace("\n", "<BR> ");
		}
	}
}
