' Holds the XML-serializable request and response shapes for a scan-write web call, plus the types
' that report when an asynchronous run of that call has finished. ZzScanWrite carries five string
' values out as unqualified child elements, and ZzScanWriteResponse brings back an integer code
' and a text. When an asynchronous call ends, its outcome reaches handlers of
' ZzScanWriteCompletedEventHandler as ZzScanWriteCompletedEventArgs. These args keep the raw
' result array together with any error or cancellation flag. Reading Result rethrows that error or
' cancellation before it hands out the typed response.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TXService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="urn:sap-com:document:sap:soap:functions:mc-style"),  _
     System.Serializable()>  _
    Partial Public Class ZzScanWrite
        
        ''' <summary>
        ''' The backing fields store values exactly as assigned: no trimming, length check or
        ''' validation happens on the way in or out.
        ''' </summary>
        Private anwendungField As String
        
        Private scanformatField As String
        
        Private scaninputField As String
        
        Private scannernameField As String
        
        Private servicenameField As String
        
        ''' <summary>
        ''' Unqualified form writes the child element name without a namespace prefix, while the
        ''' enclosing element keeps the type's namespace. Both sides must agree on this for the
        ''' element to be matched.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Anwendung() As String
            Get
                Return Me.anwendungField
            End Get
            Set
                Me.anwendungField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Scanformat() As String
            Get
                Return Me.scanformatField
            End Get
            Set
                Me.scanformatField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Scaninput() As String
            Get
                Return Me.scaninputField
            End Get
            Set
                Me.scaninputField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Scannername() As String
            Get
                Return Me.scannernameField
            End Get
            Set
                Me.scannernameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Servicename() As String
            Get
                Return Me.servicenameField
            End Get
            Set
                Me.servicenameField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="urn:sap-com:document:sap:soap:functions:mc-style"),  _
     System.Serializable()>  _
    Partial Public Class ZzScanWriteResponse
        
        ''' <summary>
        ''' Integer defaults to 0, so a response whose XML lacks Retcode deserializes with Retcode
        ''' 0. That cannot be told apart from a server that sent 0.
        ''' </summary>
        Private retcodeField As Integer
        
        Private rettextField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Retcode() As Integer
            Get
                Return Me.retcodeField
            End Get
            Set
                Me.retcodeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Rettext() As String
            Get
                Return Me.rettextField
            End Get
            Set
                Me.rettextField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Handlers get the object that raised the event as sender, and the completion args through
    ''' which the response or failure is read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ZzScanWriteCompletedEventHandler(ByVal sender As Object, ByVal e As ZzScanWriteCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ZzScanWriteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw outputs of the call arrive as an object array, and only its first element is ever
        ''' read, through Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend restricts construction to this assembly. The base constructor stores the
        ''' exception, the cancellation flag and the caller's state object that the args expose.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ZzScanWriteResponse
            Get
                ' This throws when the call failed or was cancelled, so a handler either gets a
                ' response or an exception. To branch without catching, check Error or Cancelled
                ' before reading Result.
                Me.RaiseExceptionIfNecessary
                ' The cast requires results to hold at least one element of type
                ' ZzScanWriteResponse. An empty array or a different type there raises an
                ' exception here instead of returning a value.
                Return CType(Me.results(0),ZzScanWriteResponse)
            End Get
        End Property
    End Class
End Namespace
