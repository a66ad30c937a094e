/*
 * Web control that renders no markup of its own but registers, once per page, a client script for
 * hover tooltips. The script writes a style and a positioned div into the page and hooks
 * document.onmouseover. When the pointer enters an element with title or msg text, that text is
 * moved to the element's dypop property. After a short delay the text shows in the div, its
 * opacity rises, holds, then falls, each stage driven by chained timers that are cleared when the
 * pointer reaches other text.
 */
using System.Web;
using System.Web.UI;
using System.ComponentModel;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

namespace dlls.controls
{
	[DefaultProperty("Text"), ToolboxData("<{0}:LabelPopup runat=server></{0}:LabelPopup>")]
	public class LabelPopup : System.Web.UI.WebControls.WebControl
	{
		/// <summary>
		/// Times are in milliseconds: 50 before showing and 5000 at full opacity. Opacity climbs 20
		/// per 1 ms tick, 0, 20 up to 100, is then set to 99, and later falls by 1 per tick. The
		/// tip sits 12 pixels right of and below the pointer. It flips by its own size plus 24 when
		/// that would pass the window edge: width 100, pointer 900, window 950 gives left 788.
		/// </summary>
		string strScript = @"
			<SCRIPT language=JavaScript>
		//***********默认设置定义.*********************
		tPopWait=50;//停留tWait毫秒后显示提示。
		tPopShow=5000;//显示tShow毫秒后关闭提示
		showPopStep=20;
		popOpacity=99;

		//***************内部变量定义*****************
		sPop=null;
		curShow=null;
		tFadeOut=null;
		tFadeIn=null;
		tFadeWaiting=null;

		document.write(""<style type='text/css'id='defaultPopStyle'>""); 
		document.write("".cPopText {  background-color: #F8F8F5;color:#000000; border: 1px #000000 solid;font-color: font-size: 12px; padding-right: 4px; padding-left: 4px; height: 20px; padding-top: 2px; padding-bottom: 2px; filter: Alpha(Opacity=0)}"");
		document.write(""</style>"");
		document.write(""<div id='dypopLayer' style='position:absolute;z-index:1000;' class='cPopText'></div>"");


		function showPopupText()
		{
			var objCtl=event.srcElement;
		MouseX=event.x;
		MouseY=event.y;
		if(objCtl.msg!=null && objCtl.msg!=""""){objCtl.dypop=objCtl.msg;objCtl.msg=""""};
	if(objCtl.title!=null && objCtl.title!=""""){objCtl.dypop=objCtl.title;objCtl.title=""""};
	if(objCtl.dypop!=sPop) 
{
	sPop=objCtl.dypop;
	clearTimeout(curShow);
	clearTimeout(tFadeOut);
	clearTimeout(tFadeIn);
	clearTimeout(tFadeWaiting);	
	if(sPop==null || sPop=="""") 
{
	dypopLayer.innerHTML="""";
	dypopLayer.style.filter=""Alpha()"";
	dypopLayer.filters.Alpha.opacity=0;	
}
	else 
{
	if(objCtl.dyclass!=null) popStyle=objCtl.dyclass 
	else popStyle=""cPopText"";
	curShow=setTimeout(""showIt()"",tPopWait);
}
			
}
}

function showIt()
{
	dypopLayer.className=popStyle;
	dypopLayer.innerHTML=sPop;
	popWidth=dypopLayer.clientWidth;
	popHeight=dypopLayer.clientHeight;
	if(MouseX+12+popWidth>document.body.clientWidth)
		popLeftAdjust=-popWidth-24
	else
		popLeftAdjust=0;
	if(MouseY+12+popHeight>document.body.clientHeight)
		popTopAdjust=-popHeight-24
	else
		popTopAdjust=0;
	dypopLayer.style.left=MouseX+12+document.body.scrollLeft+popLeftAdjust;
	dypopLayer.style.top=MouseY+12+document.body.scrollTop+popTopAdjust;
	dypopLayer.style.filter=""Alpha(Opacity=0)"";
	fadeOut();
}

function fadeOut()
{
if(dypopLayer.filters.Alpha.opacity<popOpacity) 
{
dypopLayer.filters.Alpha.opacity+=showPopStep;
tFadeOut=setTimeout(""fadeOut()"",1);
}
else 
{
dypopLayer.filters.Alpha.opacity=popOpacity;
tFadeWaiting=setTimeout(""fadeIn()"",tPopShow);
}
}

function fadeIn()
{
if(dypopLayer.filters.Alpha.opacity>0) 
{
dypopLayer.filters.Alpha.opacity-=1;
tFadeIn=setTimeout(""fadeIn()"",1);
}
}
document.onmouseover=showPopupText;
</script>

";

		public LabelPopup()
		{
		}

		/// <summary>
		/// Writes nothing to output. The fixed key keeps several instances on one page from adding
		/// the script twice.
		/// </summary>
		protected override void Render(HtmlTextWriter output)
		{
			if (!Page.IsStartupScriptRegistered("LabelPopup_Script_KVN"))
				Page.RegisterStartupScript("LabelPopup_Script_KVN", strScript);
		}
	}
}
