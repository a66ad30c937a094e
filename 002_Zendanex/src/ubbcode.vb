Imports Microsoft.VisualBasic
Imports System.Text.RegularExpressions

''' <summary>
''' Turns forum markup tags in posted text into HTML, and converts text to and from an HTML-encoded
''' form.
''' </summary>
Module ubbcode
    Const ImagePath = "images/"
    Const emotImagePath = "images/emot/"

    '=========================================================================
    '== The UBBCode function process the input string, and replace the ubb ===
    '== element to html element. =============================================
    '=========================================================================
    Public Function UBBCode(ByVal strContent)
        Dim reg As Regex
        ' Filtering runs before the tags are expanded, because the generated markup itself
        ' contains onload, onfocus and javascript: text that the filter would otherwise encode.
        strContent = FilterJS(strContent)
        reg = New Regex("", RegexOptions.IgnoreCase)

        Dim intAll
        Dim intCount
        intCount = 0
        intAll = 0

        strContent = Regex.Replace(strContent, "\[IMG\](http|https|ftp):\/\/(.[^\[]*)\[\/IMG\]", "<a onfocus=this.blur() href=""$1://$2"" target=_blank><IMG SRC=""$1://$2"" border=0 alt=按此在新窗口浏览图片 onload=""javascript:if(this.width>screen.width-650)this.width=screen.width-650""></a>", RegexOptions.IgnoreCase)
        ' The tag's extension is $1 and the path up to that extension is $2, so
        ' [UPLOAD=jpg]files/a.jpg[/UPLOAD] gives $2 = files/a. and a source of files/a.jpg, with
        ' the icon images/jpg.gif.
        strContent = Regex.Replace(strContent, "\[UPLOAD=(gif|jpg|jpeg|bmp|png)\](.[^\[]*)(gif|jpg|jpeg|bmp|png)\[\/UPLOAD\]", "<br><IMG SRC=""images/$1.gif"" border=0>此主题相关图片如下：<br><A HREF=""$2$1"" TARGET=_blank><IMG SRC=""$2$1"" border=0 alt=按此在新窗口浏览图片 onload=""javascript:if(this.width>screen.width-650)this.width=screen.width-650""></A>", RegexOptions.IgnoreCase)
        ' Runs after the image form, so only uploads of other types are left, and they become a
        ' download link.
        strContent = Regex.Replace(strContent, "\[UPLOAD=(.[^\[]*)\](.[^\[]*)\[\/UPLOAD\]", "<br><IMG SRC=""images/$1.gif"" border=0> <a href=""$2"">点击浏览该文件</a>", RegexOptions.IgnoreCase)
        ' Width and height are optional: [DIR=320,240]x[/DIR] gives 320 and 240, and [DIR]x[/DIR]
        ' leaves both empty; QT, MP and RM use the same form.
        strContent = Regex.Replace(strContent, "\[DIR=*([0-9]*),*([0-9]*)\](.[^\[]*)\[\/DIR]", "<object classid=clsid:166B1BCA-3F9C-11CF-8075-444553540000 codebase=http://download.macromedia.com/pub/shockwave/cabs/director/sw.cab#version=7,0,2,0 width=$1 height=$2><param name=src value=$3><embed src=$3 pluginspage=http://www.macromedia.com/shockwave/download/ width=$1 height=$2></embed></object>", RegexOptions.IgnoreCase)
        strContent = Regex.Replace(strContent, "\[QT=*([0-9]*),*([0-9]*)\](.[^\[]*)\[\/QT]", "<embed src=$3 width=$1 height=$2 autoplay=true loop=false controller=true playeveryframe=false cache=false scale=TOFIT bgcolor=#000000 kioskmode=false targetcache=false pluginspage=http://www.apple.com/quicktime/>", RegexOptions.IgnoreCase)
        strContent = Regex.Replace(strContent, "\[MP=*([0-9]*),*([0-9]*)\](.[^\[]*)\[\/MP]", "<object align=middle classid=CLSID:22d6f312-b0f6-11d0-94ab-0080c74c7e95 class=OBJECT id=MediaPlayer width=$1 height=$2 ><param name=ShowStatusBar value=-1><param name=Filename value=$3><embed type=application/x-oleobject codebase=http://activex.microsoft.com/activex/controls/mplayer/en/nsmp2inf.cab#Version=5,1,52,701 flename=mp src=$3  width=$1 height=$2></embed></object>", RegexOptions.IgnoreCase)
        strContent = Regex.Replace(strContent, "\[RM=*([0-9]*),*([0-9]*)\](.[^\[]*)\[\/RM]", "<OBJECT classid=clsid:CFCDAA03-8BE4-11cf-B84B-0020AFBBCCFA class=OBJECT id=RAOCX width=$1 height=$2><PARAM NAME=SRC VALUE=$3><PARAM NAME=CONSOLE VALUE=Clip1><PARAM NAME=CONTROLS VALUE=imagewindow><PARAM NAME=AUTOSTART VALUE=true></OBJECT><br><OBJECT classid=CLSID:CFCDAA03-8BE4-11CF-B84B-0020AFBBCCFA height=32 id=video2 width=$1><PARAM NAME=SRC VALUE=$3><PARAM NAME=AUTOSTART VALUE=-1><PARAM NAME=CONTROLS VALUE=controlpanel><PARAM NAME=CONSOLE VALUE=Clip1></OBJECT>", RegexOptions.IgnoreCase)
        ' The plain FLASH tag is fixed at 500 by 400; the sized form below takes width and height
        ' as $2 and $3.
        strContent = Regex.Replace(strContent, "(\[FLASH\])(.[^\[]*)(\[\/FLASH\])", "<a href=""$2"" TARGET=_blank><IMG SRC=images/swf.gif border=0 alt=点击开新窗口欣赏该FLASH动画! height=16 width=16>[全屏欣赏]</a><br><OBJECT codeBase=http://download.macromedia.com/pub/shockwave/cabs/flash/swflash.cab#version=5,0,0,0 classid=clsid:D27CDB6E-AE6D-11cf-96B8-444553540000 width=500 height=400><PARAM NAME=movie VALUE=""$2""><PARAM NAME=quality VALUE=high><embed src=""$2"" quality=high pluginspage='http://www.macromedia.com/shockwave/download/index.cgi?P1_Prod_Version=ShockwaveFlash' type='application/x-shockwave-flash' width=500 height=400>$2</embed></OBJECT>", RegexOptions.IgnoreCase)
        strContent = Regex.Replace(strContent, "(\[FLASH=*([0-9]*),*([0-9]*)\])(.[^\[]*)(\[\/FLASH\])", "<a href=""$4"" TARGET=_blank><IMG SRC=images/swf.gif border=0 alt=点击开新窗口欣赏该FLASH动画! height=16 width=16>[全屏欣赏]</a><br><OBJECT codeBase=http://download.macromedia.com/pub/shockwave/cabs/flash/swflash.cab#version=5,0,0,0 classid=clsid:D27CDB6E-AE6D-11cf-96B8-444553540000 width=$2 height=$3><PARAM NAME=movie VALUE=""$4""><PARAM NAME=quality VALUE=high><embed src=""$4"" quality=high pluginspage='http://www.macromedia.com/shockwave/download/index.cgi?P1_Prod_Version=ShockwaveFlash' type='application/x-shockwave-flash' width=$2 height=$3>$4</embed></OBJECT>", RegexOptions.IgnoreCase)
        ' Each body is one character followed by non-bracket characters, so most tags here accept
        ' a [ only as the first character of their contents.
        strContent = Regex.Replace(strContent, "(\[URL\])(.[^\[]*)(\[\/URL\])", "<A HREF=""$2"" TARGET=_blank>$2</A>", RegexOptions.IgnoreCase)
        strContent = Regex.Replace(strContent, "(\[URL=(.[^\[]*)\])(.[^\[]*)(\[\/URL\])", "<A HREF=""$2"" TARGET=_blank>$3</A>", RegexOptions.IgnoreCase)
        ' An address needs a run of non-space characters before the @.
        strContent = Regex.Replace(strContent, "(\[EMAIL\])(\S+\@.[^\[]*)(\[\/EMAIL\])", "<img align=absmiddle src=images/email1.gif><A HREF=""mailto:$2"">$2</A>", RegexOptions.IgnoreCase)
        strContent = Regex.Replace(strContent, "(\[EMAIL=(\S+\@.[^\[]*)\])(.[^\[]*)(\[\/EMAIL\])", "<img align=absmiddle src=images/email1.gif><A HREF=""mailto:$2"" TARGET=_blank>$3</A>", RegexOptions.IgnoreCase)
        ' Bare addresses are linked in three passes: at the very start of the text, at the very
        ' end, and elsewhere.
        strContent = Regex.Replace(strContent, "^((http|https|ftp|rtsp|mms):(\/\/|\\\\)[A-Za-z0-9\./=\?%\-&_~`@':+!]+)", "<img align=absmiddle src=pic/url.gif border=0><a target=_blank href=$1>$1</a>", RegexOptions.IgnoreCase)
        strContent = Regex.Replace(strContent, "((http|https|ftp|rtsp|mms):(\/\/|\\\\)[A-Za-z0-9\./=\?%\-&_~`@':+!]+)$", "<img align=absmiddle src=pic/url.gif border=0><a target=_blank href=$1>$1</a>", RegexOptions.IgnoreCase)
        ' The preceding character must not be >, = or a double quote, so addresses already placed
        ' in href= or before </a> by earlier passes are left alone; that character is kept as $1.
        strContent = Regex.Replace(strContent, "([^>=""])((http|https|ftp|rtsp|mms):(\/\/|\\\\)[A-Za-z0-9\./=\?%\-&_~`@':+!]+)", "$1<img align=absmiddle src=pic/url.gif border=0><a target=_blank href=$2>$2</a>", RegexOptions.IgnoreCase)
        strContent = Regex.Replace(strContent, "([^(http://|http:\\)])((www|cn)[.](\w)+[.]{1,}(net|com|cn|org|cc)(((\/[\~]*|\\[\~]*)(\w)+)|[.](\w)+)*(((([?](\w)+){1}[=]*))*((\w)+){1}([\&](\w)+[\=](\w)+)*)*)", "$1<img align=absmiddle src=pic/url.gif border=0><a target=_blank href=http://$2>$2</a>", RegexOptions.IgnoreCase)
        ' [em12] becomes the picture images/emot/em12.gif.
        strContent = Regex.Replace(strContent, "\[em(.[^\[]*)\]", "<img src=images/emot/em$1.gif border=0 align=middle>", RegexOptions.IgnoreCase)
        strContent = Regex.Replace(strContent, "\[HTML\](.[^\[]*)\[\/HTML\]", "<table width='100%' border='0' cellspacing='0' cellpadding='6' class=tableborder1><td><b>以下内容为程序代码:</b><br>$1</td></table>", RegexOptions.IgnoreCase)
        strContent = Regex.Replace(strContent, "\[code\](.[^\[]*)\[\/code\]", "<table width='100%' border='0' cellspacing='0' cellpadding='6' class=tableborder1><td><b>以下内容为程序代码:</b><br>$1</td></table>", RegexOptions.IgnoreCase)
        ' Color and face values are copied unquoted into the font tag.
        strContent = Regex.Replace(strContent, "\[color=(.[^\[]*)\](.[^\[]*)\[\/color\]", "<font color=$1>$2</font>", RegexOptions.IgnoreCase)
        strContent = Regex.Replace(strContent, "\[face=(.[^\[]*)\](.[^\[]*)\[\/face\]", "<font face=$1>$2</font>", RegexOptions.IgnoreCase)
        ' These four use greedy .*, which without Singleline stays on one line and runs from the
        ' first opening tag to the last closing tag there.
        strContent = Regex.Replace(strContent, "\[align=(center|left|right)\](.*)\[\/align\]", "<div align=$1>$2</div>", RegexOptions.IgnoreCase)
        strContent = Regex.Replace(strContent, "\[QUOTE\](.*)\[\/QUOTE\]", "<table style=""width:80%"" cellpadding=5 cellspacing=1 class=tableborder1><TR><TD class=tableborder1>$1</td></tr></table><br>", RegexOptions.IgnoreCase)
        strContent = Regex.Replace(strContent, "\[fly\](.*)\[\/fly\]", "<marquee width=90% behavior=alternate scrollamount=3>$1</marquee>", RegexOptions.IgnoreCase)
        strContent = Regex.Replace(strContent, "\[move\](.*)\[\/move\]", "<MARQUEE scrollamount=3>$1</marquee>", RegexOptions.IgnoreCase)
        ' Takes width, color and strength: [GLOW=255,red,2]hi[/GLOW] gives a table 255 wide with a
        ' red glow of strength 2; SHADOW works the same way.
        strContent = Regex.Replace(strContent, "\[GLOW=*([0-9]*),*(#*[a-z0-9]*),*([0-9]*)\](.[^\[]*)\[\/GLOW]", "<table width=$1 style=""filter:glow(color=$2, strength=$3)"">$4</table>", RegexOptions.IgnoreCase)
        strContent = Regex.Replace(strContent, "\[SHADOW=*([0-9]*),*(#*[a-z0-9]*),*([0-9]*)\](.[^\[]*)\[\/SHADOW]", "<table width=$1 style=""filter:shadow(color=$2, strength=$3)"">$4</table>", RegexOptions.IgnoreCase)
        strContent = Regex.Replace(strContent, "\[i\](.[^\[]*)\[\/i\]", "<i>$1</i>", RegexOptions.IgnoreCase)
        strContent = Regex.Replace(strContent, "\[u\](.[^\[]*)(\[\/u\])", "<u>$1</u>", RegexOptions.IgnoreCase)
        strContent = Regex.Replace(strContent, "\[b\](.[^\[]*)(\[\/b\])", "<b>$1</b>", RegexOptions.IgnoreCase)
        ' Only sizes 1 to 4 are converted; other sizes stay as plain tags.
        strContent = Regex.Replace(strContent, "\[size=([1-4])\](.[^\[]*)\[\/size\]", "<font size=$1>$2</font>", RegexOptions.IgnoreCase)
        ' The VB Replace compares case-sensitively by default, so only the exact text <I></I> is
        ' removed.
        strContent = Replace(strContent, "<I></I>", "")
        reg = Nothing
        UBBCode = strContent
    End Function
    '=========================================================================
    '== The FilterJS function filter the javascript element (when exist). =
    '=========================================================================
    Public Function FilterJS(ByVal v)
        Dim t
        ' Nothing in gives Nothing back.
        if isNothing(v) then exit function
        Dim lt As Regex
        lt = New Regex("", RegexOptions.IgnoreCase)
        ' Each keyword gets one letter swapped for an HTML numeric character reference, so a
        ' browser shows the same text but the literal keyword no longer appears in the markup.
        t = Regex.Replace(v, "(javascript)", "&#106avascript", RegexOptions.IgnoreCase)
        t = Regex.Replace(t, "(jscript:)", "&#106script:", RegexOptions.IgnoreCase)
        t = Regex.Replace(t, "(js:)", "&#106s:", RegexOptions.IgnoreCase)
        ' For about: and file: the colon is what gets encoded.
        t = Regex.Replace(t, "(about:)", "about&#58", RegexOptions.IgnoreCase)
        t = Regex.Replace(t, "(file:)", "file&#58", RegexOptions.IgnoreCase)
        t = Regex.Replace(t, "(document.cookie)", "documents&#46cookie", RegexOptions.IgnoreCase)
        t = Regex.Replace(t, "(vbscript:)", "&#118bscript:", RegexOptions.IgnoreCase)
        t = Regex.Replace(t, "(vbs:)", "&#118bs:", RegexOptions.IgnoreCase)
        ' Event attributes are matched by a word boundary, on, word characters and an equals sign:
        ' onclick = becomes &#111nclick =, while button= is untouched because its on does not
        ' start a word.
        t = Regex.Replace(t, "\bon(\w+\s*=)", "&#111n$1", RegexOptions.IgnoreCase)
        FilterJS = t
        lt = Nothing
    End Function
    '=========================================================================
    '== The dvHTMLEncode function convert the element to html element. =======
    '=========================================================================
    Public Function dvHTMLEncode(ByVal fString)
        if isNothing( fString ) then exit function
	' Ampersands are not escaped, so existing entities pass through.
	fString = Replace(fString, ">", "&gt;")
	fString = Replace(fString, "<", "&lt;")
	' Spaces are encoded before the line-break steps, so the spaces those steps add stay literal.
	fString = Replace(fString, " ", "&nbsp;")
	fString = replace(fString, chr(9), "&nbsp;")
	fString = Replace(fString, CHR(34), "&quot;")
	fString = Replace(fString, CHR(39), "&#39;")
	' Carriage returns go first, so Windows line ends count as single line feeds; double feeds
	' become a paragraph break before single ones become <BR>, so a CR LF CR LF b gives a</P><P>
	' b.
	fString = Replace(fString, CHR(13), "")
	fString = Replace(fString, CHR(10) & CHR(10), "</P><P> ")
	fString = Replace(fString, CHR(10), "<BR> ")
	dvHTMLEncode = fString
    End Function
    '=========================================================================
    '== The dvHTMLCode function convert the html element to common string. =
    '=========================================================================
    Public Function dvHTMLCode(ByVal fString)
        if isNothing(fstring) then exit function
	' Reverses dvHTMLEncode, except that tabs come back as spaces and carriage returns are not
	' restored.
	fString = Replace(fString, "&gt;", ">")
	fString = Replace(fString, "&lt;", "<")
	fString = Replace(fString, "&nbsp;", " ")
	fString = Replace(fString, "&quot;", CHR(34))
	fString = Replace(fString, "&#39;", CHR(39))
	' These run after &nbsp; is turned back into a space, and they match the literal space that
	' dvHTMLEncode left after each break.
	fString = Replace(fString, "</P><P> ", CHR(10) & CHR(10))
	fString = Replace(fString, "<BR> ", CHR(10))
	dvHTMLCode = fString
    End Function
    '=========================================================================
    '== The Nohtml function replace the element to blank.
    '=========================================================================
    Public Function nohtml(ByVal str)
        Dim reg As Regex
        reg = New Regex("")
        ' Each tag becomes one space; [^\<]* stops at the next <, so a match runs to the last >
        ' before it.
        str = Regex.Replace(str, "(\<.[^\<]*\>)", " ", RegexOptions.IgnoreCase)
        str = Regex.Replace(str, "(\<\/[^\<]*\>)", " ", RegexOptions.IgnoreCase)
        nohtml = str
        reg = Nothing
    End Function
End Module
