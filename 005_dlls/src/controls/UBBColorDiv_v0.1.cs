/*
 * Renders a bulletin-board tag editor as an ASP.NET server control. It has a toolbar of buttons
 * and font selects, a hidden colour-picker panel, and a page startup script whose JavaScript
 * functions insert bracketed tags such as [b]...[/b] into a separate text box. ControlToEdit names
 * that text box, and the script embeds the name literally after document.all, so every client
 * function reads and writes that one element. Render registers the script once per page under a
 * fixed key, then writes the toolbar and the picker panel. The script's last statement fills the
 * panel's colorTable div, so that div must already be in the page when the script runs. A designer
 * class shows only the toolbar markup at design time.
 */
using System;
using System.ComponentModel;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

namespace dlls.controls
{
	/// <summary>
	/// The Designer attribute sends design-surface rendering through UBBColorDivCtlDesigner, which
	/// shows the toolbar without the script or the colour panel.
	/// </summary>
	[
	DefaultProperty("Text"),
	ToolboxData("<{0}:UBBColorDivCtl runat=server></{0}:UBBColorDivCtl>")
	]
	[Designer(typeof(UBBColorDivCtlDesigner))]
	public class UBBColorDivCtl : System.Web.UI.WebControls.WebControl
	{	
		/// <summary>
		/// Backing field for Text. It is a plain field rather than a ViewState entry, so it is not
		/// kept across postbacks and holds only what was set during the current request.
		/// </summary>
		string text;

		[
		Category("Appearance"),
		Bindable(true),
		DefaultValue(""),
		]
		public string Text
		{
			get{ return text; }
			set{ text = value; }
		}

		/// <summary>
		/// ControlToEdit names the client element the script edits. Its value is spliced verbatim
		/// into expressions like document.all.&lt;name&gt;.value, so it must be a name that
		/// document.all resolves. With the default empty string those expressions are malformed.
		/// </summary>
		[
		Category("Behavior"),
		DefaultValue(""),
		TypeConverter(typeof(ValidatedControlConverter)),
		Description("UBB控件操作的内容框")

		]
		public string ControlToEdit
		{
			get 
			{
				// Stored in ViewState under the key ControlToValidate, so it survives postbacks. A
				// missing entry reads as String.Empty rather than null.
				object o = ViewState["ControlToValidate"];
				return (o == null) ? String.Empty : (string)o;
			}

			set { ViewState["ControlToValidate"] = value; }
		}
		/// <summary>
		/// 颜色挑选DIV
		/// </summary>
		private string colorSelectDiv
		{
			get
			{
				// The panel starts hidden at a fixed absolute position, and UbbColorShow in the
				// script moves it next to the click and toggles its visibility. The ids colorDiv,
				// colorTable, ColorText and PreviewDiv are the ones the script looks up.
				// colorTable stays empty until the script's final statement fills it with the
				// swatch grid. Typing in ColorText previews the typed value, and the OK button
				// passes it to returnColor.
				string str	=  "\r\n\t\t\t\t<DIV id=colorDiv style=\"Z-INDEX:2; LEFT: 607px; VISIBILITY: hidden; WIDTH: 205px; POSITION: absolute; TOP: 178px; HEIGHT: 106px\"> \r\n"+  
				"  <table>\r\n"+ 
				"    <tr>\r\n"+ 
				"      <td> <TABLE style='COLOR: #006633; FONT-FAMILY: \"宋体\"; BACKGROUND-COLOR: #255bfe' cellSpacing=0 cellPadding=1 width=200 border=0>\r\n"+ 
		"          <TBODY>\r\n"+ 
		"            <TR> \r\n"+ 
		"              <TD vAlign=top> <TABLE width=\"100%\" height=\"100%\" border=0 cellPadding=0 cellSpacing=1>\r\n"+ 
		"                  <TBODY>\r\n"+ 
		"                    <TR> \r\n"+ 
		"                      <TD vAlign=top> <TABLE style='COLOR: #006633; FONT-FAMILY: \"宋体\"; BACKGROUND-COLOR: #255BFE' cellSpacing=0 cellPadding=0 width=\"100%\" \r\n"+
						"            border=0>\r\n"+ 
		"                          <TBODY>\r\n"+ 
		"                            <TR> \r\n"+ 
		"                              <TD align=left height=21> &nbsp;<font color=\"#FFFFFF\">[请选择您要颜色]&nbsp;</font></TD>\r\n"+ 
		"                              <TD align=center width=30 height=20> <IMG onclick=\"UbbColorShow(false);\" alt=\" 关 闭 窗 口 \" src=\"ubbimages/close.gif\" border=0></TD>\r\n"+ 
		"                            </TR>\r\n"+ 
		"                          </TBODY>\r\n"+ 
		"                        </TABLE></td>\r\n"+ 
		"                    <tr> \r\n"+ 
		"                      <td style='COLOR: #006633; FONT-FAMILY: \"宋体\"; BACKGROUND-COLOR: #f7fef6' ><table cellpadding=0 cellspacing=0 border=0>\r\n"+ 
		"                          <tr>\r\n"+ 
		"                            <td colspan=3><div id=\"colorTable\"></div></td>\r\n"+ 
		"                          </tr>\r\n"+ 
		"                          <tr> \r\n"+ 
		"                            <td><input type=\"text\" name=\"ColorText\" id=\"ColorText\" style=\"width:60;height:22;\" onkeyup=\"userInput(this);\"></td>\r\n"+ 
		"                            <td align=center><div id=\"PreviewDiv\" style=\"width:50;height:20;border: 1 solid black; background-color: #ffffff;\">&nbsp;</div></td>\r\n"+ 
		"                            <td align=right><input name=\"button\" type=\"button\" id=\"ColorButton\"  style=\"width:80;\" onclick=\"returnColor(ColorText.value);\" value=\"确定\"></td>\r\n"+ 
		"                          </tr>\r\n"+ 
		"                        </table></td>\r\n"+ 
		"                    </TR>\r\n"+ 
		"                  </TBODY>\r\n"+ 
		"                </TABLE></TD>\r\n"+ 
		"            </TR>\r\n"+ 
		"          </TBODY>\r\n"+ 
		"        </TABLE></td>\r\n"+ 
		"    </tr>\r\n"+ 
		"  </table>\r\n"+ 
		"</DIV>\r\n";

				return str;
			}
		}
		/// <summary>
		/// 颜色转换成16进制
		/// </summary>
		/// <param name="i"></param>
		/// <returns></returns>
		private string ReturnHex(int i)
		{
			// Maps a channel step from 0 to 5 to a web-safe hex pair in steps of 0x33; for
			// example, 3 gives 99 and 5 gives FF. The script defines a matching JavaScript
			// ReturnHex, and that one builds the swatches.
			switch(i)
			{
				case 0:
					return "00";
				case 1:
					return "33";
				case 2:
					return "66";
				case 3:
					return "99";
				case 4:
					return "CC";
				case 5:
					return "FF";
			}
			// Any input outside 0 to 5, such as 6 or -1, falls through to here and yields 00.
			return "00";
		}

		/// <summary>
		/// UBB编辑器主界面
		/// </summary>
		private string htmlText
		{
			get
			{
				
				// The table width takes the string form of the WebControl Width property. Each
				// toolbar image's onclick calls the script function of the same name, except the
				// Shockwave, RealPlayer, Media Player and QuickTime images, which have no onclick.
				// Both selects pass the chosen value to showfont or showsize and then reset to the
				// first option, so choosing the same non-first entry again fires onchange again.
				// The last image opens the colour panel through UbbColorShow(true).
				return "\r\n<TABLE cellSpacing=1 width="+this.Width+" border=0>\r\n"+
					"  <TBODY>\r\n"+
					"  <TR>\r\n"+
					"    <TD width=100%>\r\n" +
					"<IMG onclick=\"bold();\" height=22 alt=\"粗体\" src=ubbimages/bold.gif width=23 align=absMiddle border=0> \r\n"+
					"<IMG onclick=\"italicize();\" height=22 alt=\"斜体\" src=ubbimages/italicize.gif width=23 align=absMiddle border=0>\r\n"+
					"<IMG onclick=\"underline();\" height=22 alt=\"下划线\" src=ubbimages/underline.gif width=23 align=absMiddle border=0>\r\n"+
					"<IMG onclick=\"center();\" height=22 alt=\"居中\" src=ubbimages/center.gif width=23 align=absMiddle border=0>\r\n"+
					"<IMG onclick=\"hyperlink();\" height=22 alt=\"插入超级链接\" src=ubbimages/url.gif width=23 align=absMiddle border=0>\r\n"+
					"<IMG onclick=\"email();\" height=22 alt=\"插入Email地址\" src=ubbimages/email.gif width=23 align=absMiddle border=0>\r\n"+
					"<IMG onclick=\"image();\" height=22 alt=\"插入图片\" src=ubbimages/image.gif width=23 align=absMiddle border=0>\r\n"+
					"<IMG onclick=\"flash();\" height=22 alt=\"插入FLASH动画\" src=ubbimages/flash.gif width=23 align=absMiddle border=0>\r\n"+
					"<IMG height=22 alt=\"Shockwave文件\" src=ubbimages/Shockwave.gif width=23 align=absMiddle border=0>\r\n"+
					"<IMG height=22 alt=\"realplay视频文件\" src=ubbimages/rm.gif width=23 align=absMiddle border=0>\r\n"+
					"<IMG height=22 alt=\"Media Player视频文件\" src=ubbimages/mp.gif width=23 align=absMiddle border=0>\r\n"+
					"<IMG height=22 alt=\"QuickTime视频文件\" src=ubbimages/qt.gif width=23 align=absMiddle border=0>\r\n"+
					"<IMG onclick=\"quote();\" height=22 alt=\"引用\" src=ubbimages/quote.gif width=23 align=absMiddle border=0>\r\n"+
					"<IMG onclick=\"html();\" height=22 alt=\"源码\" src=ubbimages/Html.gif width=23 align=absMiddle border=0>\r\n"+
					"<IMG onclick=\"code();\" height=22 alt=\"代码\" src=ubbimages/Code.gif width=23 align=absMiddle border=0>\r\n"+
					"<IMG onclick=\"fly();\" height=22 alt=\"飞行文字\" src=ubbimages/fly.gif width=23 align=absMiddle border=0>\r\n"+
					"<IMG onclick=\"move();\" height=22 alt=\"移动文字\" src=ubbimages/move.gif width=23 align=absMiddle border=0>\r\n"+
					"<IMG onclick=\"glow();\" height=22 alt=\"发光文字\" src=ubbimages/glow.gif width=23 align=absMiddle border=0>\r\n"+
					"<IMG onclick=\"shadow();\" height=22 alt=\"阴影文字\" src=ubbimages/shadow.gif width=23 align=absMiddle border=0> \r\n"+
					"</TD></TR>\r\n"+
					"  <TR>\r\n"+
					"    <TD width=100% valign=\"bottom\">\r\n"+
					"字体：<SELECT onchange=\"if(this.options[this.selectedIndex].value!=''){showfont(this.options[this.selectedIndex].value);this.options[0].selected=true;}else {this.selectedIndex=0;} \" "+ 
					" name=font>\r\n"+
					"\t\t<OPTION value=宋体 selected>宋体</OPTION>\r\n"+
					"\t\t<OPTION value=楷体_GB2312>楷体</OPTION>\r\n"+
					"\t\t<OPTION value=新宋体>新宋体</OPTION>\r\n"+
					"\t\t<OPTION value=黑体>黑体</OPTION>\r\n"+
					"\t\t<OPTION value=隶书>隶书</OPTION>\r\n"+
					"\t\t<OPTION value=Andale Mono>Andale Mono</OPTION>\r\n"+
					"\t\t<OPTION value=Arial>Arial</OPTION>\r\n"+
					"\t\t<OPTION value=Arial Black>Arial Black</OPTION>\r\n"+
					"\t\t<OPTION value=Book Antiqua>Book Antiqua</OPTION>\r\n"+
					"\t\t<OPTION value=Century Gothic>Century Gothic</OPTION>\r\n"+
					"\t\t<OPTION value=Comic Sans MS>Comic Sans MS</OPTION>\r\n"+
					"\t\t<OPTION value=Courier New>Courier New</OPTION>\r\n"+
					"\t\t<OPTION value=Georgia>Georgia</OPTION>\r\n"+
					"\t\t<OPTION value=Impact>Impact</OPTION>\r\n"+
			        "        <OPTION value=Tahoma>Tahoma</OPTION>\r\n"+
					"\t\t<OPTION value=Times New Roman>Times New Roman</OPTION>\r\n"+
					"\t\t<OPTION value=Trebuchet MS>Trebuchet MS</OPTION>\r\n"+
					"\t\t<OPTION value=Script MT Bold>Script MT Bold</OPTION>\r\n"+
					"\t\t<OPTION value=Stencil>Stencil</OPTION>\r\n"+
					"\t\t<OPTION value=Verdana>Verdana</OPTION>\r\n"+
				    "        <OPTION value=Lucida Console>Lucida Console</OPTION>\r\n"+
					"</SELECT>\r\n"+
					"字体大小<SELECT onchange=\"if(this.options[this.selectedIndex].value!=''){showsize(this.options[this.selectedIndex].value);this.options[0].selected=true;}"+
					"else {this.selectedIndex=0;} \" name=size>\r\n"+
					"\t\t<OPTION value=1 selected>1</OPTION>\r\n"+
					"\t\t<OPTION value=2>2</OPTION>\r\n"+
					"\t\t<OPTION value=3>3</OPTION>\r\n"+
					"\t\t<OPTION value=4>4</OPTION>\r\n"+
					"\t\t</SELECT>\r\n"+
					"<FONT face=宋体 color=#333333>&nbsp;</FONT><img onclick='UbbColorShow(true)' alt='选择字体颜色' src='ubbimages/forecolor.gif' border=0 align=\"absbottom\"></TD></TR></TBODY></TABLE>\r\n\r\n";
			}
			set{ text = value; }
		}
		/// <summary>
		/// 脚本字符
		/// </summary>
		private string scriptStr
		{
			// Most toolbar functions set the globals fontbegin and fontend and call fontchuli.
			// When the browser reports a text selection through document.selection, fontchuli
			// replaces that range with the tag-wrapped text; otherwise it wraps the whole box
			// value. For example, bold on a selected hi yields [b]hi[/b]. fontchuli then calls
			// SetEditControlFocus, which hides the colour panel and refocuses the box. email,
			// hyperlink, image, flash, glow and shadow instead prompt for input and append the
			// result through AddText at the end of the value. Cancelling any prompt inserts
			// nothing.
			get
			{
				string str = @"
<script language='JavaScript'>
var rngText;

function AddText(NewCode) {
	document.all."+this.ControlToEdit+@".value+=NewCode
}

function fontchuli(){
	if ((document.selection)&&(document.selection.type == 'Text')) {
		var range = document.selection.createRange();
		var ch_text=range.text;
		range.text = fontbegin + ch_text + fontend;
	} 
	else {
		document.all."+this.ControlToEdit+@".value=fontbegin+document.all."+this.ControlToEdit+ @".value+fontend;		
	}
	SetEditControlFocus();
}

function email() {
		txt2=prompt('请输入需要加上EMAIL链接的链接文字.\n若欲显示EMAIL链接地址，则不输入。','我的EMAIL地址'); 
		if (txt2!=null) {
			txt=prompt('请输入Email地址。','');      
			if (txt!=null) {
				if (txt2=='') {
					AddTxt='[email]'+txt+'[/email]';
				} else {
					AddTxt='[email='+txt+']'+txt2+'[/email]';
				} 
				AddText(AddTxt);	        
			}
		}
}

function bold() {
fontbegin='[b]';
fontend='[/b]';
fontchuli();  
}

function italicize() {
fontbegin='[i]';
fontend='[/i]';
fontchuli();     
}

function center() {
fontbegin='[center]';
fontend='[/center]';
fontchuli();     
}

function hyperlink() {
		txt2=prompt('请输入需要加上超级链接的链接文字.\n若欲显示超级链接地址，则不输入。',''); 
		if (txt2!=null) {
			txt=prompt('超级链接的URL，也支持形如：FTP://………的形式。','http://');      
			if (txt!=null) {
				if (txt2=='') {
					AddTxt='[url]'+txt+'[/url]';
					AddText(AddTxt);
				} else {
					AddTxt='[url='+txt+']'+txt2+'[/url]';
					AddText(AddTxt);
				}         
		}
	}
}

function image() {
		txt=prompt('请输入图片的地址。http://为必填代码请勿删除。在任一网站里的图上点右键，选择“属性”可查看此图地址，输入此地址即可。','http://');    
		if(txt!=null) {
			if (txt.substring(0,7).toLowerCase()=='http://')
			{
				AddTxt='\r[img]'+txt+'[/img]';
				AddText(AddTxt);
			}
			else{
				alert('你输入的不是正确的图片地址！')
			}
		}	
}

function flash() {
		txt=prompt('请输入FLASH的URL地址。http://为必填代码请勿删除。关于如何得到一个FLASH文件的URL地址的详细信息，请看论坛“帮助”。','http://');    
		if(txt!=null) {
			if(txt.substring(txt.length-3,txt.length).toLowerCase()=='swf' && txt.substring(0,7).toLowerCase()=='http://'){
				AddTxt='\r[flash]'+txt+'[/flash]';
				AddText(AddTxt);
			}
			else{
				alert('你输入的不是正确的FLASH动画地址！')
			}
		}	
}
function underline() {
fontbegin='[u]';
fontend='[/u]';
fontchuli();	        
}
function fly() {
fontbegin='[fly]';
fontend='[/fly]';
fontchuli();
}
function move() {
fontbegin='[move]';
fontend='[/move]';
fontchuli();
}
function glow() {
		txt2=prompt('请输入文字的长度，颜色，边界大小。','255,red,2'); 
		if (txt2!=null) {
			txt=prompt('要产生效果的文字','发光文字');      
			if (txt!=null) {
				if (txt2=='') {
					AddTxt='[glow=255,red,2]'+txt+'[/glow]';
					AddText(AddTxt);
				} else {
					AddTxt='[glow='+txt2+']'+txt+'[/glow]';
					AddText(AddTxt);
				}         
		}
	}
}
function shadow() {
		txt2=prompt('请输入文字的长度，颜色，边界大小。','255,red,2'); 
		if (txt2!=null) {
			txt=prompt('要产生效果的文字','阴影文字');      
			if (txt!=null) {
				if (txt2=='') {
					AddTxt='[shadow=255,red,2]'+txt+'[/shadow]';
					AddText(AddTxt);
				} else {
					AddTxt='[shadow='+txt2+']'+txt+'[/shadow]';
					AddText(AddTxt);
				}         
		}
	}
}

function quote(){
fontbegin='[quote]';
fontend='[/quote]';
fontchuli();
}

function code(){
fontbegin='[code]';
fontend='[/code]';
fontchuli();
}

function html(){
fontbegin='[html]';
fontend='[/html]';
fontchuli();
}

function showsize(size){
fontbegin='[size='+size+']';
fontend='[/size]';
fontchuli();
}

function showfont(font){
fontbegin='[face='+font+']';
fontend='[/face]';
fontchuli();
}

function showcolor(color)
{
	fontbegin='[color='+color+']';
	fontend='[/color]';
	if(rngText)
		rngText.text = fontbegin + rngText.text + fontend; 
	else
		document.all."+ this.ControlToEdit + @".value = fontbegin + document.all."+ this.ControlToEdit + @".value + fontend;
	//fontchuli();
}

function colorOver(theTD)
{
	if ((document.selection)&&(document.selection.type == 'Text')) 
			rngText = document.selection.createRange();
		else
			rngText = null;

	previewColor(theTD.style.backgroundColor);
	setTextField(theTD.style.backgroundColor);
}
function colorClick(theTD) {
	SetEditControlFocus();
	setTextField(theTD.style.backgroundColor);
	returnColor(theTD.style.backgroundColor);
}
function setTextField(ColorString) {
	document.getElementById(""ColorText"").value = ColorString.toUpperCase();
}
function returnColor(ColorString) {
	showcolor(ColorString);
}		
function userInput(theinput) {
	previewColor(theinput.value);
}
function previewColor(theColor) {
	try {
		PreviewDiv.style.backgroundColor = theColor;
	} catch (e) {
	}
}

function SetEditControlFocus()
{
	UbbColorShow(false);
	document.all." + this.ControlToEdit + @".focus();
}

function UbbColorShow(bolShow)
{
	if(bolShow)
	{		
		colorDiv.style.top = event.y-50;
		colorDiv.style.left = event.x-20;
		colorDiv.style.visibility =""visible"";		
	}
	else		
		colorDiv.style.visibility=""hidden"";
}
function ReturnHex(decValue) 
{
	switch (decValue) 
	{
		case 0:
			return ""00"";
		case 1:
			return ""33"";
		case 2:
			return ""66"";
		case 3:
			return ""99"";		
		case 4:
			return ""CC"";
		case 5:
			return ""FF"";		
	}
}	
	
var curRow=1;
var curCol=1;
var count=1;
var strColorTable = """";
var newTDString ="""";
var set1 = """";
var set2 = """";
for (var r=5; r>=0; r--) 
{
	for (var g=5; g>=0; g--) 
	{
		for (var b=5; b>=0; b--) 
		{
			if (curCol==1) newTDString += ""<tr>\n"";
			newTDString += ""\t<td onmouseover='colorOver(this);' onclick='colorClick(this);' style='background-color:""+ReturnHex(r)+ReturnHex(g)+ReturnHex(b)+"";width:10;height:8;'></td>\n"";
			curCol++;
			if (curCol >= 19) 
			{
				newTDString+=""</tr>\n"";
				curCol = 1;
	
				if (curRow % 2 == 0) 
				{
					set2 += newTDString;
				} 
				else 
				{
					set1 += newTDString;
				}
				newTDString = """";
				curRow++;
			}			
			count++;
		}
	}
}
colorTable.innerHTML=""<table cellpadding=0 cellspacing=1 style=\""background-color:ffffff;\"" border=0 >"" + set1 + set2 + ""</table>"";
</script>
";
				// The loop at the end of the script walks r, g and b from 5 down to 0, giving 216
				// swatches, and closes a row every 18 cells, giving 12 rows. Each row covers three
				// g steps, so each r value spans two rows: odd rows hold g 5 to 3 and even rows
				// hold g 2 to 0. Odd rows collect in set1 and even rows in set2, which are then
				// joined, so all upper-green rows come before the lower ones. The first swatch is
				// FFFFFF.
				return str;
			}
		}


		protected override void Render(HtmlTextWriter output)
		{
			// Because the key is fixed, the script is emitted once per page however many of these
			// controls render, and it carries the ControlToEdit of the first one to render.
			// RegisterStartupScript places the block at the end of the form, after the colorTable
			// div written below, which the script's closing statement needs.
			if (!Page.IsStartupScriptRegistered("UBBColorDiv_Javascript"))
				Page.RegisterStartupScript("UBBColorDiv_Javascript",scriptStr);
			// The toolbar is written first and the hidden colour panel second; both appear
			// wherever the control sits in the page.
			output.Write(htmlText);
			output.Write(colorSelectDiv);
		}

		/// <summary>
		/// Exposes the toolbar markup alone for the designer, because UBBColorDivCtlDesigner cannot
		/// reach the private htmlText property.
		/// </summary>
		public string GetDesignTimeHtml()
		{
			return htmlText;
		}
	}

	public class UBBColorDivCtlDesigner : System.Web.UI.Design.ControlDesigner
	{
		public override string GetDesignTimeHtml()
		{
			// The cast holds because this designer is attached through the Designer attribute on
			// UBBColorDivCtl, which makes Component an instance of that control.
			UBBColorDivCtl ctl = (UBBColorDivCtl)Component;
			return ctl.GetDesignTimeHtml();
		}
	}
}
