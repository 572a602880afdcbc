' Defines a SOAP client for a remote guest service and the record that service returns.
' DepoGuestAPIService sends RPC-style calls through the SoapHttpClientProtocol base class, and
' offers each operation as a blocking method plus a Begin/End pair for asynchronous use.
' getGuestConnectInfo turns its reply into guestConnectInfo, whose public fields are matched to
' SOAP elements by name. The constructor sets the endpoint address, and callers can replace it
' through Url before making any call.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace depoGuestService
    
    ''' <summary>
    ''' The binding attribute names the service binding and namespace used by these calls, and
    ''' DebuggerStepThrough keeps the debugger from stepping into the proxy methods.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("SharpDevelop", "4.3.1.9430-406354be"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="DepoGuestAPIServiceBinding", [Namespace]:="http://schema.guestapi.example/api/"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DepoGuestAPIService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' This is only the default endpoint, because Invoke and BeginInvoke post to whatever
            ' Url holds at call time.
            Me.Url = "https://guestapi.example:443/api/depoguest.php"
        End Sub
        
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://schema.guestapi.example/api/#greet", RequestNamespace:="http://schema.guestapi.example/api/", ResponseNamespace:="http://schema.guestapi.example/api/")>  _
        Public Function greet(ByVal user As String, ByVal data As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
            ' Invoke serializes the arguments in order as the operation's parameters, and the
            ' return value comes back first in the results array.
            Dim results() As Object = Me.Invoke("greet", New Object() {user, data})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts the same call without blocking, and the result must be collected by passing the
        ''' returned IAsyncResult to Endgreet.
        ''' </summary>
        Public Function Begingreet(ByVal user As String, ByVal data As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("greet", New Object() {user, data}, callback, asyncState)
        End Function
        
        Public Function Endgreet(ByVal asyncResult As System.IAsyncResult) As String
            ' EndInvoke waits for the reply if it has not yet arrived, and rethrows any failure
            ' from the call, such as a SOAP fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://schema.guestapi.example/api/#getGuestConnectInfo", RequestNamespace:="http://schema.guestapi.example/api/", ResponseNamespace:="http://schema.guestapi.example/api/")>  _
        Public Function getGuestConnectInfo(ByVal key As String) As <System.Xml.Serialization.SoapElementAttribute("return")> guestConnectInfo
            Dim results() As Object = Me.Invoke("getGuestConnectInfo", New Object() {key})
            ' If the reply cannot be read as guestConnectInfo, the cast throws, while a missing
            ' value yields Nothing.
            Return CType(results(0),guestConnectInfo)
        End Function
        
        Public Function BegingetGuestConnectInfo(ByVal key As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getGuestConnectInfo", New Object() {key}, callback, asyncState)
        End Function
        
        Public Function EndgetGuestConnectInfo(ByVal asyncResult As System.IAsyncResult) As guestConnectInfo
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),guestConnectInfo)
        End Function
    End Class
    
    ''' <summary>
    ''' SoapType places this type in the service namespace so that encoded replies can be mapped
    ''' onto it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("SharpDevelop", "4.3.1.9430-406354be"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://schema.guestapi.example/api/")>  _
    Public Class guestConnectInfo
        
        Public DCG_ID As Integer
        
        Public Meet_ID As Integer
        
        Public Meet_Name As String
        
        Public Meet_MSDefaultProtocol As String
        
        Public Meet_MSDomain As String
        
        Public Meet_MSDefaultPort As Integer
        
        Public Meet_MSApplication As String
        
        Public Acc_Domain As String
        
        Public Invite_Name As String
        
        ''' <summary>
        ''' The capability values arrive as Integer, not Boolean, so copying them into
        ''' PermissionsObj flags needs an explicit comparison.
        ''' </summary>
        Public HasVOIP As Integer
        
        Public HasVideo As Integer
        
        Public HasGroupChat As Integer
        
        Public HasPrivateChat As Integer
        
        Public ReceiveSteno As Integer
        
        Public ReceiveVideo As Integer
        
        Public ReceiveAudio As Integer
        
        Public ReceiveRaw As Integer
        
        Public CanDownload As Integer
        
        Public CanUpload As Integer
    End Class
    
End Namespace
