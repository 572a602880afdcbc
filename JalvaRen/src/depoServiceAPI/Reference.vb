Option Strict On
Option Explicit On


Namespace depoServiceAPI
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("SharpDevelop", "4.4.2.9749-39bf891c"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="APIServiceDepoBinding", [Namespace]:="http://schema.meldefen.com/api/"),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(propValPair))>  _
    Partial Public Class APIServiceDepo
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            ' Url can be replaced through the property after construction, and every call then
            ' goes to the new endpoint.
            MyBase.New
            Me.Url = "https://simple.meldefen.com:443/api/deposvc.php"
            
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://schema.meldefen.com/api/#greet", RequestNamespace:="http://schema.meldefen.com/api/", ResponseNamespace:="http://schema.meldefen.com/api/")>  _
        Public Function greet(ByVal user As String, ByVal data As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
            ' The string passed to Invoke must equal this method's name, because the attributes on
            ' that method describe the request. Element 0 holds the "return" part; with Option
            ' Strict On, a response of another type throws InvalidCastException.
            Dim results() As Object = Me.Invoke("greet", New Object() {user, data})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function Begingreet(ByVal user As String, ByVal data As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The matching End method must get this IAsyncResult. A SOAP fault is raised there
            ' rather than here.
            Return Me.BeginInvoke("greet", New Object() {user, data}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function Endgreet(ByVal asyncResult As System.IAsyncResult) As String
            ' This blocks until the reply arrives if the call has not finished yet.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://schema.meldefen.com/api/#getConnectInfo", RequestNamespace:="http://schema.meldefen.com/api/", ResponseNamespace:="http://schema.meldefen.com/api/")>  _
        Public Function getConnectInfo(ByVal key As String) As <System.Xml.Serialization.SoapElementAttribute("return")> connectInfo
            ' A missing return part comes back as Nothing, so callers should check the result
            ' before reading its fields.
            Dim results() As Object = Me.Invoke("getConnectInfo", New Object() {key})
            Return CType(results(0),connectInfo)
        End Function
        
        '''<remarks/>
        Public Function BegingetConnectInfo(ByVal key As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getConnectInfo", New Object() {key}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndgetConnectInfo(ByVal asyncResult As System.IAsyncResult) As connectInfo
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),connectInfo)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://schema.meldefen.com/api/#smgrConnectInfo", RequestNamespace:="http://schema.meldefen.com/api/", ResponseNamespace:="http://schema.meldefen.com/api/")>  _
        Public Function smgrConnectInfo(ByVal sid As String) As <System.Xml.Serialization.SoapElementAttribute("return")> smConnectInfo
            ' The reply has the same shape as connectInfo plus dsKey.
            Dim results() As Object = Me.Invoke("smgrConnectInfo", New Object() {sid})
            Return CType(results(0),smConnectInfo)
        End Function
        
        '''<remarks/>
        Public Function BeginsmgrConnectInfo(ByVal sid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("smgrConnectInfo", New Object() {sid}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndsmgrConnectInfo(ByVal asyncResult As System.IAsyncResult) As smConnectInfo
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),smConnectInfo)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://schema.meldefen.com/api/#getAttendees", RequestNamespace:="http://schema.meldefen.com/api/", ResponseNamespace:="http://schema.meldefen.com/api/")>  _
        Public Function getAttendees(ByVal meeting As Integer) As <System.Xml.Serialization.SoapElementAttribute("return")> propValPair()
            ' Each attendee arrives as property/value pairs. The class-level SoapInclude lets the
            ' serializer recognise propValPair inside the returned array.
            Dim results() As Object = Me.Invoke("getAttendees", New Object() {meeting})
            Return CType(results(0),propValPair())
        End Function
        
        '''<remarks/>
        Public Function BegingetAttendees(ByVal meeting As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getAttendees", New Object() {meeting}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndgetAttendees(ByVal asyncResult As System.IAsyncResult) As propValPair()
            ' The cast expects an array of propValPair; a single object in the reply throws here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),propValPair())
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("SharpDevelop", "4.4.2.9749-39bf891c"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://schema.meldefen.com/api/"),  _
     System.SerializableAttribute()>  _
    Partial Public Class connectInfo
        
        '''<remarks/>
        Public Meet_ID As Integer
        
        '''<remarks/>
        Public Meet_Name As String
        
        '''<remarks/>
        Public Meet_MSDefaultProtocol As String
        
        '''<remarks/>
        Public Meet_MSDomain As String
        
        '''<remarks/>
        Public Meet_MSDefaultPort As Integer
        
        '''<remarks/>
        Public Meet_MSApplication As String
        
        '''<remarks/>
        Public Acc_Domain As String
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("SharpDevelop", "4.4.2.9749-39bf891c"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://schema.meldefen.com/api/"),  _
     System.SerializableAttribute()>  _
    Partial Public Class propValPair
        
        '''<remarks/>
        Public [property] As String
        
        '''<remarks/>
        Public value As String
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("SharpDevelop", "4.4.2.9749-39bf891c"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://schema.meldefen.com/api/"),  _
     System.SerializableAttribute()>  _
    Partial Public Class smConnectInfo
        
        '''<remarks/>
        Public dsKey As String
        
        '''<remarks/>
        Public Meet_ID As Integer
        
        '''<remarks/>
        Public Meet_Name As String
        
        '''<remarks/>
        Public Meet_MSDefaultProtocol As String
        
        '''<remarks/>
        Public Meet_MSDomain As String
        
        '''<remarks/>
        Public Meet_MSDefaultPort As Integer
        
        '''<remarks/>
        Public Meet_MSApplication As String
        
        '''<remarks/>
        Public Acc_Domain As String
    End Class
    
End Namespace
