' Client proxy for a SOAP web service with two operations: one submits a record, with admin
' credentials and ten fields, and gets back a Boolean; the other fetches a DataSet. Each operation
' has a blocking call and a Begin/End pair that run the same request asynchronously. End must
' receive the IAsyncResult from its matching Begin. The endpoint comes from Url, which the
' constructor sets and callers may change.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

<System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Web.Services.WebServiceBindingAttribute(Name:="resaddSoap", [Namespace]:="http://zendanex.example/Zendanex/resadd")> _
Public Class resadd
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' The default endpoint points at the local machine, so set Url again before calling if the
    ''' service runs on another server.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Url = "http://localhost/zendanex/service/resadd.asmx"
    End Sub

    ''' <summary>
    ''' Wrapped literal style sends each parameter name as an XML element name, so renaming a
    ''' parameter changes the message the server must match.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://zendanex.example/Zendanex/resadd/AddNews", RequestNamespace:="http://zendanex.example/Zendanex/resadd", ResponseNamespace:="http://zendanex.example/Zendanex/resadd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function AddNews(ByVal adminuser As String, ByVal adminpwd As String, ByVal newslb As String, ByVal newsbt As String, ByVal newstj As Boolean, ByVal newstp As String, ByVal newszw As String, ByVal newsjj As String, ByVal newsxg As String, ByVal newszz As String, ByVal newsly As String) As Boolean
        ' Arguments are serialized by position, so this array's order must follow the parameter
        ' list. results(0) holds the return value.
        Dim results() As Object = Me.Invoke("AddNews", New Object() {adminuser, adminpwd, newslb, newsbt, newstj, newstp, newszw, newsjj, newsxg, newszz, newsly})
        Return CType(results(0), Boolean)
    End Function

    ''' <summary>
    ''' The request is found by the name "AddNews", so it uses the SOAP attribute on the blocking
    ''' method.
    ''' </summary>
    Public Function BeginAddNews(ByVal adminuser As String, ByVal adminpwd As String, ByVal newslb As String, ByVal newsbt As String, ByVal newstj As Boolean, ByVal newstp As String, ByVal newszw As String, ByVal newsjj As String, ByVal newsxg As String, ByVal newszz As String, ByVal newsly As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("AddNews", New Object() {adminuser, adminpwd, newslb, newsbt, newstj, newstp, newszw, newsjj, newsxg, newszz, newsly}, callback, asyncState)
    End Function

    ''' <summary>
    ''' Blocks until the call ends, and any server fault is raised here.
    ''' </summary>
    Public Function EndAddNews(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), Boolean)
    End Function

    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://zendanex.example/Zendanex/resadd/Getnewstypelist", RequestNamespace:="http://zendanex.example/Zendanex/resadd", ResponseNamespace:="http://zendanex.example/Zendanex/resadd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function Getnewstypelist() As System.Data.DataSet
        ' New Object(-1) {} is an empty array, because this operation takes no arguments.
        Dim results() As Object = Me.Invoke("Getnewstypelist", New Object(-1) {})
        Return CType(results(0), System.Data.DataSet)
    End Function

    Public Function BeginGetnewstypelist(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("Getnewstypelist", New Object(-1) {}, callback, asyncState)
    End Function

    Public Function EndGetnewstypelist(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), System.Data.DataSet)
    End Function
End Class
