' Declares the delegate type that handlers use to receive the completion notice of an asynchronous
' ZppFuScanner001 call.
Option Strict Off
Option Explicit On

Namespace CognexService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ZppFuScanner001CompletedEventHandler(ByVal sender As Object, ByVal e As ZppFuScanner001CompletedEventArgs)
End Namespace
