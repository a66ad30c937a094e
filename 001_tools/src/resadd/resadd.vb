' Wraps two SOAP operations of a web service, AddNews and Getnewstypelist. Each has a blocking
' form and a Begin/End asynchronous pair. Every call packs its arguments into an object array in
' parameter order and passes the operation name to the base SoapHttpClientProtocol. It then casts
' the first element of the returned array to the result type. A Begin call is completed by passing
' its IAsyncResult to the matching End method, where the result is read and any fault is raised.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace resadd
    
    ''' <summary>
    ''' The binding attribute and each method's SoapDocumentMethod attribute set the SOAP action and
    ''' namespaces that the base class writes into every request.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="resaddSoap", [Namespace]:="http://zendanex.example/Zendanex/resadd")>  _
    Public Class resadd
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' This is the default endpoint on the local machine, and callers can assign Url before
            ' a call to reach another server.
            Me.Url = "http://localhost/zendanex/service/resadd.asmx"
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://zendanex.example/Zendanex/resadd/AddNews", RequestNamespace:="http://zendanex.example/Zendanex/resadd", ResponseNamespace:="http://zendanex.example/Zendanex/resadd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddNews(ByVal adminuser As String, ByVal adminpwd As String, ByVal newslb As String, ByVal newsbt As String, ByVal newstj As Boolean, ByVal newstp As String, ByVal newszw As String, ByVal newsjj As String, ByVal newsxg As String, ByVal newszz As String, ByVal newsly As String) As Boolean
            ' The array order must match this method's parameter list, because the base class maps
            ' the values to request elements by position.
            Dim results() As Object = Me.Invoke("AddNews", New Object() {adminuser, adminpwd, newslb, newsbt, newstj, newstp, newszw, newsjj, newsxg, newszz, newsly})
            ' The service's single return value is the first array element, and a SOAP fault is
            ' thrown as an exception before this cast runs.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginAddNews(ByVal adminuser As String, ByVal adminpwd As String, ByVal newslb As String, ByVal newsbt As String, ByVal newstj As Boolean, ByVal newstp As String, ByVal newszw As String, ByVal newsjj As String, ByVal newsxg As String, ByVal newszz As String, ByVal newsly As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' This call returns at once, and the callback runs when the response arrives, with
            ' asyncState available through the IAsyncResult.
            Return Me.BeginInvoke("AddNews", New Object() {adminuser, adminpwd, newslb, newsbt, newstj, newstp, newszw, newsjj, newsxg, newszz, newsly}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndAddNews(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' This call blocks until the request started by BeginAddNews has finished.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://zendanex.example/Zendanex/resadd/Getnewstypelist", RequestNamespace:="http://zendanex.example/Zendanex/resadd", ResponseNamespace:="http://zendanex.example/Zendanex/resadd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Getnewstypelist() As System.Data.DataSet
            ' New Object(-1) {} is an empty array, because the operation takes no parameters.
            Dim results() As Object = Me.Invoke("Getnewstypelist", New Object(-1) {})
            ' The DataSet is rebuilt from the XML in the response body.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginGetnewstypelist(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The empty argument array matches the synchronous Getnewstypelist call.
            Return Me.BeginInvoke("Getnewstypelist", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetnewstypelist(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The cast gives the same result as Getnewstypelist, only read after an asynchronous
            ' request.
            Return CType(results(0),System.Data.DataSet)
        End Function
    End Class
    
End Namespace
