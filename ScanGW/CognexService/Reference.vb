' Wraps one remote SOAP operation, ZppFuScanner001, as a SoapHttpClientProtocol client. A request
' carrying the Anwendung and Scanin strings is sent as a bare literal document element. The reply
' is read back into ZppFuScanner001Response, which holds a Zscancmd (Ton, Led) and four Zeile text
' lines. The endpoint comes from application settings at construction and can be replaced through
' Url. Calls run blocking through ZppFuScanner001, or in the background through
' ZppFuScanner001Async, whose completion travels through one lazily created callback into the
' ZppFuScanner001Completed event. Url and UseDefaultCredentials share one flag that decides
' whether moving away from a localhost endpoint drops default credentials.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CognexService

    ''' <summary>
    ''' Each instance keeps its own endpoint and credential state. The binding attribute ties its
    ''' operation to the same namespace that the request and response element names use.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Z_SCN002", [Namespace]:="urn:sap-com:document:sap:soap:functions:mc-style")>  _
    Public Class Z_SCN002Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Created on the first asynchronous call and reused afterwards, so every async call on
        ''' this instance completes through the same delegate.
        ''' </summary>
        Private ZppFuScanner001OperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' False only when the constructor itself turned on default credentials for a localhost
        ''' endpoint. Any set of UseDefaultCredentials makes it True, which stops the Url setter
        ''' from clearing them.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.ScanGW_CognexService_Z_SCN002Service
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property

        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Records that the caller chose this value, so a later Url change keeps it.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        Public Event ZppFuScanner001Completed As ZppFuScanner001CompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function ZppFuScanner001(<System.Xml.Serialization.XmlElementAttribute("ZppFuScanner001", [Namespace]:="urn:sap-com:document:sap:soap:functions:mc-style")> ByVal ZppFuScanner0011 As ZppFuScanner001) As <System.Xml.Serialization.XmlElementAttribute("ZppFuScanner001Response", [Namespace]:="urn:sap-com:document:sap:soap:functions:mc-style")> ZppFuScanner001Response
            ' Invoke serializes the single argument as the request body and returns the
            ' deserialized outputs; element 0 is the response object. A SOAP fault surfaces as an
            ' exception from Invoke rather than as a response.
            Dim results() As Object = Me.Invoke("ZppFuScanner001", New Object() {ZppFuScanner0011})
            Return CType(results(0),ZppFuScanner001Response)
        End Function

        Public Overloads Sub ZppFuScanner001Async(ByVal ZppFuScanner0011 As ZppFuScanner001)
            ' With Nothing as user state, this call cannot be told apart from other calls by
            ' state, either in CancelAsync or in the completed event.
            Me.ZppFuScanner001Async(ZppFuScanner0011, Nothing)
        End Sub

        Public Overloads Sub ZppFuScanner001Async(ByVal ZppFuScanner0011 As ZppFuScanner001, ByVal userState As Object)
            If (Me.ZppFuScanner001OperationCompleted Is Nothing) Then
                Me.ZppFuScanner001OperationCompleted = AddressOf Me.OnZppFuScanner001OperationCompleted
            End If
            ' InvokeAsync sends the request in the background and calls the delegate with
            ' InvokeCompletedEventArgs once the call finishes, fails or is cancelled. userState is
            ' handed back unchanged.
            Me.InvokeAsync("ZppFuScanner001", New Object() {ZppFuScanner0011}, Me.ZppFuScanner001OperationCompleted, userState)
        End Sub

        Private Sub OnZppFuScanner001OperationCompleted(ByVal arg As Object)
            ' When no handler is attached, no event is raised, and the outcome of the call is
            ' dropped.
            If (Not (Me.ZppFuScanner001CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Errors and cancellation are passed on inside the event args instead of being
                ' thrown here. Reading Result afterwards rethrows them.
                RaiseEvent ZppFuScanner001Completed(Me, New ZppFuScanner001CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending async call that was started with the same userState object.
            MyBase.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

    ''' <summary>
    ''' Request body. Both strings are written as unqualified child elements, and a property left
    ''' Nothing is omitted from the XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="urn:sap-com:document:sap:soap:functions:mc-style")>  _
    Public Class ZppFuScanner001

        Private anwendungField As String

        Private scaninField As String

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
        Public Property Scanin() As String
            Get
                Return Me.scaninField
            End Get
            Set
                Me.scaninField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Command part of the reply. Ton and Led are read from unqualified child elements and stay
    ''' Nothing when absent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:sap-com:document:sap:soap:functions:mc-style")>  _
    Public Class Zscancmd

        Private tonField As String

        Private ledField As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Ton() As String
            Get
                Return Me.tonField
            End Get
            Set
                Me.tonField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Led() As String
            Get
                Return Me.ledField
            End Get
            Set
                Me.ledField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply body. Scancmd is Nothing when the reply has no such element, so callers check it
    ''' before reading Ton or Led.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="urn:sap-com:document:sap:soap:functions:mc-style")>  _
    Public Class ZppFuScanner001Response

        Private scancmdField As Zscancmd

        Private zeile1Field As String

        Private zeile2Field As String

        Private zeile3Field As String

        Private zeile4Field As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Scancmd() As Zscancmd
            Get
                Return Me.scancmdField
            End Get
            Set
                Me.scancmdField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Zeile1() As String
            Get
                Return Me.zeile1Field
            End Get
            Set
                Me.zeile1Field = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Zeile2() As String
            Get
                Return Me.zeile2Field
            End Get
            Set
                Me.zeile2Field = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Zeile3() As String
            Get
                Return Me.zeile3Field
            End Get
            Set
                Me.zeile3Field = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Zeile4() As String
            Get
                Return Me.zeile4Field
            End Get
            Set
                Me.zeile4Field = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ZppFuScanner001CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Raw outputs handed over by InvokeAsync; element 0 holds the response when the call
        ''' succeeded.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ZppFuScanner001Response
            Get
                ' Throws when the call failed or was cancelled, so Result can only be read after a
                ' successful completion.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ZppFuScanner001Response)
            End Get
        End Property
    End Class

End Namespace
