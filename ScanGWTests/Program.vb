Imports System.Reflection

''' <summary>
''' The service behind its licence check in a process of its own, for the tests whose service ends
''' the process, and for tries by hand: "ScanGWTests.exe start|error NAME"; a line on standard input
''' (or its end) stops the service.
''' </summary>
Public Module Program
    Public Function Main(args() As String) As Integer
        Init(args(1))
        ' The service as OnStart leaves it once the licence check has passed: tests and tries
        ' begin behind that check, with the code that follows it.
        Dim service As New Service1()
        GetType(Service1).GetField("displayServiceName", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(service, args(1))
        Invoke(service, "StartScanners", New ServiceInformation(args(1)))
        If args(0) = "error" Then
            Invoke(service, "OnErrorReceived", service, New TELMEDOR.Lib.Scanner.KeyenceScanner.ErrorReceivedEventArgs("reader gone"))
        End If
        Console.ReadLine()
        Invoke(service, "OnStop")
        Return 0
    End Function
End Module
