Imports System.Threading

''' <summary>
''' The service and its SAP transfer, with the reader, SAP web service and SAP RFC stand-ins.
''' </summary>
Public Class ServiceTests
    Public Sub New()
        Init()
    End Sub

    ''' <summary>
    ''' Writes the input and closes standard input so the child sees end of input, then fails the
    ''' test unless the process exits within 60 seconds. The exit code and the unread output are
    ''' left to the caller.
    ''' </summary>
    Private Shared Function Run(fileName As String, arguments As String, Optional input As String = "") As Process
        Dim process = Diagnostics.Process.Start(New ProcessStartInfo(fileName, arguments) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        process.StandardInput.Write(input)
        process.StandardInput.Close()
        Assert.True(process.WaitForExit(60000))
        Return process
    End Function

    ''' <summary>
    ''' The program under test is expected beside the test assembly in the build output.
    ''' </summary>
    Private Shared ReadOnly Program As String = Path.Combine(Path.GetDirectoryName(GetType(ServiceTests).Assembly.Location), "ScanGW.exe")

    <Fact>
    Public Sub ServiceRunWithoutKeyLogsAndEnds()
        ' The service is started directly rather than through StartBehindLicence, so it finds no
        ' licence. It must log that and exit with 0 without ever connecting to the reader.
        Install(ServiceName & "RUN", NewScanner("reader", EServiceAccess.WebService))
        ' The program path is quoted so that a folder with spaces stays one argument; the second
        ' argument is the service name the program runs as.
        Dim process = Run("mono", """" & Program & """ " & ServiceName & "RUN")
        Assert.Equal(0, process.ExitCode)
        Assert.Contains(ServiceName & "RUN:Service not licenced. Service stopped", LogMessages())
        Assert.DoesNotContain(LogMessages(), Function(m) m.StartsWith(ServiceName & "RUN:Successfully connected"))
    End Sub

    <Fact>
    Public Sub WebServiceTransferOfAScan()
        Dim name = ServiceName & "WS"
        Install(name, NewScanner("reader", EServiceAccess.WebService))
        ' Blocks until the service has logged a connection or an error, for at most ten seconds.
        Dim service = StartBehindLicence(name)
        Push("WS-4711")
        Assert.True(WaitFor(Function() Journal("ws-journal.txt").Contains("Scaninput=WS-4711")))
        Assert.Contains("Servicename=" & name & vbTab & "Scannername=reader", Journal("ws-journal.txt"))
        Assert.True(WaitFor(Function() LogMessages().Contains(name & ":Check:0:TEST: WS-4711 from reader (" & name & ") stored")))
        StopService(service)
    End Sub

    <Fact>
    Public Sub ScansOfTwoReadersReadTheServiceSettingsAtOnce()
        ' The scan of one reader is still reading the service's keys and files when that of the other reads them.
        Dim name = ServiceName & "TWO"
        Install(name, NewScanner("reader", EServiceAccess.BatchInput))
        Dim reading = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\TELMEDOR\ScanGWK\" & name & "\").CreateSubKey("scanner")
        Assert.Equal("reader", New ServiceInformation(name).ScannerIds.Single().ScannerId)
        Assert.Equal("127.0.0.1", reading.CreateSubKey("reader").GetValue("ipaddress"))

        Dim bdcFile = Path.Combine(Work, "two.bdc"), sapFile = Path.Combine(Work, "two.sapc")
        BDC_CollectionSerialized.SaveXML(New BDC_data With {.TCode = "MIGO"}, bdcFile)
        Call New ScanGW.Sap.SapConfig With {.Suser = "SCANUSER"}.SaveToFile(sapFile)
        ' Both files stay open for reading while the program loads them, so its loaders must open
        ' them with shared read access.
        Using recording = File.OpenRead(bdcFile), access = File.OpenRead(sapFile)
            Assert.Equal("MIGO", BDC_CollectionSerialized.LoadXML(bdcFile).TCode)
            Assert.Equal("SCANUSER", ScanGW.Sap.SapConfig.LoadFromFile(sapFile).Suser)
        End Using
    End Sub

    <Fact>
    Public Sub BatchInputTransferOfAScan()
        ' One screen row, marked X, and one field row whose %VALUE% the service replaces with the
        ' scanned code, as the journal assertion below shows.
        Dim bdc As New BDC_data With {.TCode = "MIGO"}
        bdc.Add("SAPLMIGO", "0001", "X", "", "")
        bdc.Add("", "", "", "GODYNPRO-MAT_DOC", "%VALUE%")
        Dim bdcFile = Path.Combine(Work, "reader.bdc")
        BDC_CollectionSerialized.SaveXML(bdc, bdcFile)
        Dim sapFile = Path.Combine(Work, "test.sapc")
        Call New ScanGW.Sap.SapConfig With {.ApplicationServer = "127.0.0.1", .Suser = "SCANUSER", .Client = "800", .SysNum = "00"}.SaveToFile(sapFile)
        Dim scanner = NewScanner("reader", EServiceAccess.BatchInput)
        scanner.BatchInputConfigPath = bdcFile
        scanner.SapAccessConfigPath = sapFile
        Dim name = ServiceName & "BI"
        Install(name, scanner)
        Dim service = StartBehindLicence(name)
        Push("BI-0815")
        Assert.True(WaitFor(Function() LogMessages().Any(Function(m) m.StartsWith(name & ":Return value:"))))
        ' The user, server and client come from the SapConfig saved above; the stub's silent logon
        ' succeeds only because both server and user are set.
        Assert.Contains("I_TCODE=MIGO I_MODE=N I_UPDATE=A user=SCANUSER@127.0.0.1/800", Journal("rfc-journal.txt"))
        ' The stub journals each row as two spaces, then five fields joined by bars. The field row
        ' gives "  |||GODYNPRO-MAT_DOC|BI-0815", and replacing the two spaces with a bar turns it
        ' into the expected string.
        Assert.Contains("||||GODYNPRO-MAT_DOC|BI-0815", Journal("rfc-journal.txt").Replace("  ", "|"))
        ' The stub answers with one 344 message for the one screen and one 001 message counting
        ' the one field, each with empty third and fourth values; the service logs them in that
        ' order.
        Assert.Contains(name & ":Return value: Called  S 00 344 SAPLMIGO 0001   S 00 001 MIGO 1  ", LogMessages())
        StopService(service)
    End Sub

    <Fact>
    Public Sub BatchInputWithoutConfigIsCanceled()
        Dim name = ServiceName & "NOCFG"
        Install(name, NewScanner("reader", EServiceAccess.BatchInput))
        Dim service = StartBehindLicence(name)
        Push("NO-CONFIG")
        ' Without BatchInputConfigPath or SapAccessConfigPath the scan is still received and
        ' logged, then dropped.
        Assert.True(WaitFor(Function() LogMessages().Contains(name & ":Scanner:reader;scan:NO-CONFIG")))
        Assert.True(WaitFor(Function() LogMessages().Contains(name & ":SAP or BI Config missing, transmission canceled.")))
        StopService(service)
    End Sub

    <Fact>
    Public Sub NoScannerOrAScannerErrorEndsTheServiceWithExitCodeOne()
        ' The test assembly itself serves as the helper program, with a verb before the service
        ' name; the empty line sent on its input is what ends it.
        Dim helper = GetType(ServiceTests).Assembly.Location
        Install(ServiceName & "NONE", NewScanner("nowhere", EServiceAccess.WebService, "127.0.0.2"))
        Assert.Equal(1, Run("mono", """" & helper & """ start " & ServiceName & "NONE", vbLf).ExitCode)
        Assert.Contains(ServiceName & "NONE:Error received: Couldn't connect to any scanners on startup.", LogMessages())

        Install(ServiceName & "ERR", NewScanner("reader", EServiceAccess.WebService))
        Assert.Equal(1, Run("mono", """" & helper & """ error " & ServiceName & "ERR", vbLf).ExitCode)
        Assert.Contains(ServiceName & "ERR:Error received: reader gone", LogMessages())
    End Sub

    <Fact>
    Public Sub TestTriggerTriggersTheFirstScanner()
        Dim name = ServiceName & "TRIG"
        Install(name, NewScanner("reader", EServiceAccess.WebService), testTrigger:=True)
        Dim service = StartBehindLicence(name)
        ' The trigger fires repeatedly without any push: at least two calls within five seconds,
        ' each sending the fixed code 4711 with an empty scan format.
        Assert.True(WaitFor(Function() LogMessages().Where(Function(m) m = name & ":TestThreadMethod called.").Count() >= 2, 5))
        Assert.True(WaitFor(Function() Journal("ws-journal.txt").Contains("Scaninput=4711" & vbTab & "Scanformat=" & vbTab & "Servicename=" & name)))
        StopService(service)
    End Sub

    <Fact>
    Public Sub OnStopDisablesAndDisconnectsTheScanners()
        Dim name = ServiceName & "STOP"
        Install(name, NewScanner("reader", EServiceAccess.WebService))
        Dim service = StartBehindLicence(name)
        StopService(service)
        ' Stopping logs a disconnect for each scanner, with its address.
        Assert.Contains(name & ":Disconnected scanner reader (127.0.0.1)", LogMessages())
        Push("AFTER-STOP")
        Thread.Sleep(1000)
        Assert.DoesNotContain("AFTER-STOP", Journal("ws-journal.txt"))
    End Sub

    <Fact>
    Public Sub ConsoleTestRunsOnStartAndEndsOnAnEmptyLine()
        ' A terminal for the program: "script" gives it one, so its input is not redirected. Without
        ' a licence no scanner is connected, so "t" and "p" find none to address.
        Dim process = Run("script", "-qec ""mono '" & Program & "' interactive"" /dev/null", "t" & vbLf & "p" & vbLf & vbLf)
        Dim output = process.StandardOutput.ReadToEnd()
        Assert.Contains("Service Version", output)
        Assert.Contains("Service not licenced. Service stopped", output)
        Assert.Contains("Service stopped...", output)
        Assert.DoesNotContain("Unhandled Exception", output)
    End Sub
End Class
