Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TXService

    ''' <summary>
    ''' SOAP client for the SAP binding Z_SCAN_TX. It follows the same credential and URL rules as
    ''' the Z_SCN002 client.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Z_SCAN_TX", [Namespace]:="urn:sap-com:document:sap:soap:functions:mc-style")>  _
    Public Class Z_SCAN_TXService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Holds the completion callback given to InvokeAsync; it stays Nothing until the first
        ''' asynchronous call creates it.
        ''' </summary>
        Private ZzScanWriteOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Tells the Url setter whether a caller chose UseDefaultCredentials; only while this is
        ''' False does moving from a local to a remote URL switch default credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            ' The endpoint comes from the application settings.
            Me.Url = My.MySettings.Default.ScanGW_TXService_Z_SCAN_TXService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' The shadowed setter used on the line above marks the value as explicit, so the
                ' flag is reset here to keep the automatic choice undoable.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a remote URL the flag is True from the start, so later Url changes never
                ' clear credentials a caller turns on.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        ''' <summary>
        ''' Shadows is not virtual, so code that sets Url through a SoapHttpClientProtocol reference
        ''' skips this credential handling.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are dropped when leaving a local URL, unless a caller set
                ' them explicitly.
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
                ' Any assignment, False included, counts as explicit and keeps later Url changes
                ' from altering it.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        ''' <summary>
        ''' Raised once for each ZzScanWriteAsync call, whether it succeeded, failed or was
        ''' cancelled; the result or error is in the event arguments.
        ''' </summary>
        Public Event ZzScanWriteCompleted As ZzScanWriteCompletedEventHandler

        ''' <summary>
        ''' Bare literal style sends the ZzScanWrite object itself as the body element with no
        ''' wrapper, and the empty string gives an empty SOAPAction.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function ZzScanWrite(<System.Xml.Serialization.XmlElementAttribute("ZzScanWrite", [Namespace]:="urn:sap-com:document:sap:soap:functions:mc-style")> ByVal ZzScanWrite1 As ZzScanWrite) As <System.Xml.Serialization.XmlElementAttribute("ZzScanWriteResponse", [Namespace]:="urn:sap-com:document:sap:soap:functions:mc-style")> ZzScanWriteResponse
            ' Synchronous. It waits for SAP, and a SOAP fault is thrown as SoapException.
            Dim results() As Object = Me.Invoke("ZzScanWrite", New Object() {ZzScanWrite1})
            ' The single returned element is the deserialized ZzScanWriteResponse.
            Return CType(results(0),ZzScanWriteResponse)
        End Function

        Public Overloads Sub ZzScanWriteAsync(ByVal ZzScanWrite1 As ZzScanWrite)
            ' Without a user state, handlers cannot tell overlapping calls apart.
            Me.ZzScanWriteAsync(ZzScanWrite1, Nothing)
        End Sub

        Public Overloads Sub ZzScanWriteAsync(ByVal ZzScanWrite1 As ZzScanWrite, ByVal userState As Object)
            If (Me.ZzScanWriteOperationCompleted Is Nothing) Then
                Me.ZzScanWriteOperationCompleted = AddressOf Me.OnZzScanWriteOperationCompleted
            End If
            ' The callback is created once and reused, and userState comes back in the completed
            ' event.
            Me.InvokeAsync("ZzScanWrite", New Object() {ZzScanWrite1}, Me.ZzScanWriteOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' The base class calls this with InvokeCompletedEventArgs once the request ends; it
        ''' forwards the fields as the typed event.
        ''' </summary>
        Private Sub OnZzScanWriteOperationCompleted(ByVal arg As Object)
            ' Without a handler, the reply and any error are discarded.
            If (Not (Me.ZzScanWriteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ZzScanWriteCompleted(Me, New ZzScanWriteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Only the pending call started with this same userState object is cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' Parses with System.Uri, so a non-empty relative or malformed URL throws
        ''' UriFormatException instead of returning False.
        ''' </summary>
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

End Namespace
