Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports Microsoft.Win32

''' <summary>
''' One environment for the whole test process: its own folder, service table, event log, journals
''' and stand-in ports, the reader and SAP web service stand-ins, and the service name that
''' MRegistry takes on first use. Child processes of the tests inherit all of it.
''' </summary>
Public Module TestEnvironment
    ''' <summary>
    ''' Every service these tests install is named with this prefix, which CleanUp uses to find
    ''' their registry keys.
    ''' </summary>
    Public Const ServiceName As String = "SCANGWKTEST"
    Public Const ReaderPort As Integer = 9313
    Public Const WebServicePort As Integer = 8313
    ''' <summary>
    ''' Found by walking up from the test assembly's folder to the one holding ScanGW.slnx, so the
    ''' tests must run below such a folder.
    ''' </summary>
    Public ReadOnly Root As String = FindRoot()
    ''' <summary>
    ''' Stays Nothing until the first Init, and doubles as the flag that Init has already run.
    ''' </summary>
    Public Work As String
    Private _standIns As New List(Of Process)

    Private Function FindRoot() As String
        Dim folder = Path.GetDirectoryName(GetType(TestEnvironment).Assembly.Location)
        While Not File.Exists(Path.Combine(folder, "ScanGW.slnx"))
            folder = Path.GetDirectoryName(folder)
        End While
        Return folder
    End Function

    Public Sub Init(Optional name As String = ServiceName)
        If Work IsNot Nothing Then Return
        Work = Environment.GetEnvironmentVariable("SCANGW_TEST_WORK")
        Dim owner As Boolean = String.IsNullOrEmpty(Work)
        If owner Then
            Work = Path.Combine(Path.GetTempPath(), "scangw-tests-" & Process.GetCurrentProcess().Id)
            Directory.CreateDirectory(Work)
            For Each setting In New Dictionary(Of String, String) From {
                    {"SCANGW_TEST_WORK", Work},
                    {"SCANGW_SERVICES", Path.Combine(Work, "services")},
                    {"XDG_CONFIG_HOME", Path.Combine(Work, "config")},
                    {"MONO_EVENTLOG_TYPE", "local:" & Path.Combine(Work, "eventlog")},
                    {"KEYENCE_READER_PORT", ReaderPort.ToString()},
                    {"SAP_WS_JOURNAL", Path.Combine(Work, "ws-journal.txt")},
                    {"SAP_RFC_JOURNAL", Path.Combine(Work, "rfc-journal.txt")}}
                Environment.SetEnvironmentVariable(setting.Key, setting.Value)
            Next
            StartStandIn("stubs/KeyenceReader/bin/Debug/net10.0/KeyenceReader.dll", Path.Combine(Root, "stubs/KeyenceReader/reader.settings"), ReaderPort)
            StartStandIn("stubs/SapWebService/bin/Debug/net10.0/SapWebService.dll", WebServicePort.ToString(), WebServicePort)
            ' Both events are hooked, but CleanUp returns early once the folder is gone, so its
            ' work runs only once.
            AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf CleanUp
            AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf CleanUp
        End If
        ' Reflection sets a private shared field, so renaming defaultServiceName breaks every test
        ' at this line.
        GetType(Service1).GetField("defaultServiceName", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, name)
        ' LogMessages reads the "KeyenceScanner" log, and the source must exist before the service
        ' writes to it.
        If Not EventLog.SourceExists("Keyence Scanner Service") Then EventLog.CreateEventSource("Keyence Scanner Service", "KeyenceScanner")
    End Sub

    Private Sub StartStandIn(dll As String, argument As String, port As Integer)
        Dim info As New ProcessStartInfo("dotnet", """" & Path.Combine(Root, dll) & """ """ & argument & """") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True}
        _standIns.Add(Process.Start(info))
        WaitFor(Function() Listening(port), 30)
    End Sub

    ''' <summary>
    ''' A refused connection raises SocketException and counts as not listening; a successful client
    ''' is closed at once.
    ''' </summary>
    Private Function Listening(port As Integer) As Boolean
        Try
            Using client As New TcpClient("127.0.0.1", port)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    Private Sub CleanUp(sender As Object, e As EventArgs)
        If Not Directory.Exists(Work) Then Return
        For Each standIn In _standIns
            standIn.Kill()
        Next
        ' The registry keys of every service these tests installed.
        Dim base = Registry.LocalMachine.CreateSubKey("SOFTWARE\TELMEDOR\ScanGWK\")
        ' Each installed service leaves a .service file in the services folder, whose name matches
        ' its registry key regardless of case.
        Dim installed = Directory.GetFiles(Path.Combine(Work, "services"), "*.service").Select(Function(f) Path.GetFileNameWithoutExtension(f).ToUpper()).ToList()
        ' Keys are compared in upper case, so "ScangwkTestWS" and "SCANGWKTESTWS" both match.
        For Each key In base.GetSubKeyNames().Where(Function(k) k.ToUpper.StartsWith(ServiceName) OrElse installed.Contains(k.ToUpper()))
            base.DeleteSubKeyTree(key)
        Next
        Directory.Delete(Work, True)
    End Sub

    ''' <summary>
    ''' Polls every 50 ms and pumps Windows Forms messages between checks. The condition is checked
    ''' once more after the deadline, so one that turns true at the last moment still counts. With
    ''' the default of 10 seconds that is about 200 polls.
    ''' </summary>
    Public Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 10) As Boolean
        Dim ends = Now.AddSeconds(seconds)
        While Not condition() AndAlso Now < ends
            Application.DoEvents()
            Thread.Sleep(50)
        End While
        Return condition()
    End Function

    ''' <summary>A user gives the reader stand-in a code to read.</summary>
    Public Sub Push(code As String)
        ' This is port 9315 for the ReaderPort of 9313; the code is sent as one line ended by a
        ' carriage return.
        Using client As New TcpClient("127.0.0.1", ReaderPort + 2)
            Dim line = Text.Encoding.UTF8.GetBytes(code & vbCr)
            client.GetStream().Write(line, 0, line.Length)
        End Using
    End Sub

    ''' <summary>
    ''' Attempts 0 to 19 are caught and retried after 50 ms each; the filter lets the 21st failure
    ''' through to the test.
    ''' </summary>
    Public Function LogMessages() As List(Of String)
        Dim attempt = 0
        Do
            Try
                Return New EventLog("KeyenceScanner").Entries.Cast(Of EventLogEntry)().Select(Function(entry) entry.Message).ToList()
            Catch ex As Exception When attempt < 20
                ' Mono's file event log fails on an entry that another process is still writing.
                attempt += 1
                Thread.Sleep(50)
            End Try
        Loop
    End Function

    Public Function Journal(name As String) As String
        Dim file = Path.Combine(Work, name)
        ' A journal not yet written reads as empty, so Contains checks fail instead of throwing.
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file), "")
    End Function

    Public Function NewScanner(id As String, access As EServiceAccess, Optional ipAddress As String = "127.0.0.1") As Scanner
        Return New Scanner With {.ScannerId = id, .IpAddress = ipAddress, .Access = access,
            .WebService = "http://127.0.0.1:" & WebServicePort & "/sap/bc/srt/rfc/sap/z_scan_tx"}
    End Function

    ''' <summary>Installs a service through the program's own ServiceInformation (sc.exe, registry).</summary>
    Public Function Install(name As String, scanner As Scanner, Optional testTrigger As Boolean = False) As ServiceInformation
        ' Constructing the ServiceInformation with these arguments is what installs the service,
        ' and its access is the scanner's.
        Return New ServiceInformation(name, MRegistry.ELogLevel.All, New List(Of Scanner) From {scanner}, name, scanner.Access, Nothing, Nothing, Nothing, testTrigger, 1000, False, False)
    End Function

    ''' <summary>
    ''' The service behind its licence check, in a process of its own (see Program), connected to
    ''' its scanners; a line on its input stops it.
    ''' </summary>
    Public Function StartBehindLicence(name As String) As Process
        ' The test assembly runs itself under mono with the start verb. The wait ends on the first
        ' connection or error message, or after ten seconds without failing.
        Dim service = Process.Start(New ProcessStartInfo("mono", """" & GetType(TestEnvironment).Assembly.Location & """ start " & name) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        WaitFor(Function() LogMessages().Any(Function(m) m.StartsWith(name & ":Successfully connected") OrElse m.StartsWith(name & ":Error received")))
        Return service
    End Function

    Public Sub StopService(service As Process)
        ' The empty line is the stop signal; the test fails unless the process then exits within
        ' 30 seconds.
        service.StandardInput.WriteLine()
        Assert.True(service.WaitForExit(30000))
    End Sub

    Public Function Invoke(target As Object, method As String, ParamArray args() As Object) As Object
        ' Finds an instance method, public or not, by name alone. An overloaded name makes
        ' GetMethod throw, and an unknown one gives Nothing and then a NullReferenceException.
        Return target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(target, args)
    End Function
End Module
