Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

''' <summary>
''' Page whose helpers write prebuilt HTML from bl into the response, or bind bl's datasets to
''' DataLists passed in from the markup. It also provides a breadcrumb and a login check.
''' </summary>
Public Class WebMain1
    Inherits BasicPage

    Protected WithEvents HyperLink1 As System.Web.UI.WebControls.HyperLink

#Region " Web Form Designer Generated Code "


    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '所需的设计器初始化代码
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Index for itemlist. Each call writes bl.ItemListnum for the current value and then
    ''' increments it, so successive calls in one request emit lists 0, 1, 2 and so on.
    ''' </summary>
    Private listnum As Int16 = 0
    Public formuri As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Request.Item looks in the query string, form, cookies and server variables in turn.
        formuri = Request.Item("url")  '获取前一页面的url
    End Sub

    ''' <summary>
    ''' Same two-level breadcrumb walk as the other pages, with every class linking to list.aspx.
    ''' </summary>
    Sub StepPath()
        Dim cid As Int16
        ' TryParse leaves cid at 0 for a missing or non-numeric value instead of throwing.
        Int16.TryParse(Request.QueryString.Get("cid"), cid)
        Dim dRow As DataRow
        Dim dTable As DataTable
        dTable = bl.StepSet.Getsetset.Tables(0)
        For Each dRow In dTable.Rows
            If dRow("classid") = cid Then
                If dRow("parentID") = 0 Then
                    Response.Write("<a href=default.aspx>")
                    Response.Write(bl.oSet.Items("sitename"))
                    Response.Write("</a>  >>  <a href=list.aspx?cid=" & dRow("classid") & ">")
                    Response.Write(dRow("class"))
                    Response.Write("</a>")
                    Exit Sub
                Else
                    cid = dRow("parentID")
                    Exit For
                End If
            End If
        Next

        For Each dRow In dTable.Rows
            If dRow("classid") = cid Then
                Response.Write("<a href=default.aspx>")
                Response.Write(bl.oSet.Items("sitename"))
                Response.Write("</a> >> <a href=list.aspx?cid=" & dRow("classid") & ">")
                Response.Write(dRow("class"))
                Response.Write("</a>")
                Exit For
            End If
        Next

        For Each dRow In dTable.Rows
            If dRow("classid") = Request.QueryString.Get("cid") Then
                Response.Write(" >>  <a href=list.aspx?cid=" & dRow("classid") & ">")
                Response.Write(dRow("class"))

                Response.Write("</a>")
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Binds the given DataList to bl.datalist's dataset; Binddown and Bindnews below do the same
    ''' with bl.hitdown and bl.hitnews.
    ''' </summary>
    Sub BindAllNew(ByVal dl As System.Web.UI.WebControls.DataList)

        dl.DataSource = bl.datalist.Getsetset
        dl.DataBind()
    End Sub
    Sub Binddown(ByVal dl As System.Web.UI.WebControls.DataList)

        dl.DataSource = bl.hitdown.Getsetset
        dl.DataBind()
    End Sub
    Sub Bindnews(ByVal dl As System.Web.UI.WebControls.DataList)

        dl.DataSource = bl.hitnews.Getsetset
        dl.DataBind()
    End Sub

    ''' <summary>
    ''' Each call advances listnum, so the order of calls in the markup decides which list each call
    ''' writes.
    ''' </summary>
    Sub itemlist()
        Response.Write(bl.ItemListnum(listnum))
        listnum = listnum + 1
    End Sub

    Sub NavList()
        Response.Write(bl.strNavList)
    End Sub

    Sub SearchBar()
        Response.Write(bl.searchbarstr)
    End Sub

    Sub tj()  '头条
        Response.Write(bl.tuijian)
    End Sub
    Sub tjimgnews()  '头条图片新闻
        Response.Write(bl.topimgnews)
    End Sub
    Sub tjnews()  '头条新闻
        Response.Write(bl.topnews)
    End Sub
    Sub getclass()
        Dim dTable As DataTable
        Dim dRow As DataRow
        dTable = bl.StepSet.Getsetset.Tables(0)

        For Each dRow In dTable.Rows
            If dRow("classid") = Request.QueryString.Get("cid") Then
                Response.Write(dRow("class"))
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns bl.gonggao typed as Object, since no return type is declared.
    ''' </summary>
    Function ggao()
        ggao = bl.gonggao
    End Function


    Sub toolbar()
        Response.Write(bl.BarStr)
    End Sub

    ''' <summary>
    ''' True only when Session("logined") compares equal to True; a missing entry converts to False.
    ''' </summary>
    Function LogIning() As Boolean
        If Session("logined") = True Then
            LogIning = True
        Else
            LogIning = False
        End If
    End Function
End Class
