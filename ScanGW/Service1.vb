' Runs as a Windows service that connects the scanners configured in MRegistry and forwards each
' scan either to a web service or to a batch-input RFC call over a shared server connection,
' logging to the event log and, interactively, to the console. Main chooses the mode: with
' redirected input it hands the service to the service manager, otherwise it shows installation,
' configuration or service-choice forms, or runs OnStart in a console loop through
' TestStartupAndStop. OnStart resolves the display name, checks the licence and only then calls
' StartScanners, whose connected scanners route their events to OnScanEvent, OnErrorReceived and
' OnInformationReceivedEvent. Any scanner error ends the whole process through ExitWithFailure,
' which runs OnStop first. The shared defaultServiceName is the fallback name whenever the running
' service cannot be found through WMI.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.ServiceProcess
Imports System.Threading
Imports TELMEDOR.Lib.Scanner
Imports TELMEDOR.Lib.Scanner.KeyenceScanner

Public Class Service1

    Private _scannerNames As New List(Of String)
    Private _closing As Boolean = False
    Private _autoconnect As Boolean = False



    ''' <summary>
    ''' Event log source for every Log entry; OnStart registers it under the sLog log before the
    ''' first Log call if it does not exist yet.
    ''' </summary>
    Private sSource As String = "Keyence Scanner Service"
    Private sLog As String = "KeyenceScanner"
    Private sEvent As String = "Service Events"

    Private connected As Boolean = False
    ''' <summary>
    ''' Holds only scanners whose Connect succeeded; index 0 is the one the test thread and the
    ''' console commands address.
    ''' </summary>
    Private Scanners As New List(Of KeyenceScanner)
    ''' <summary>
    ''' Set in OnStart and used as the prefix of every event log entry, as the key for
    ''' ServiceInformation and as the Servicename sent to the web service.
    ''' </summary>
    Private displayServiceName As String
    Private testThread As Thread
    Private components As IContainer

    ''' <summary>
    ''' The service thread starting the test loop with the scanner in question.
    ''' </summary>
    ''' <param name="objInterval"></param>
    Protected Sub TestThreadMethod(objInterval As Object)
        ' The interval arrives boxed through Thread.Start and is used as milliseconds for Sleep;
        ' values below 1, such as 0 or -5, become 1 so the loop always pauses.
        Dim Intervall As Integer = Integer.Parse(objInterval)
        If Intervall < 1 Then Intervall = 1

        ' Runs until OnStop aborts the thread; further scanners are never test-triggered, and a
        ' disconnected first scanner is simply skipped each round.
        While True
            Log("TestThreadMethod called.")
            If Scanners.Count > 0 Then
                Dim firstScanner As KeyenceScanner = Scanners(0)
                If firstScanner.Connected Then
                    firstScanner.TriggerOn()
                End If
            End If

            Thread.Sleep(Intervall)
        End While
    End Sub

    ''' <summary>
    ''' Main entry
    ''' </summary>
    ''' <param name="args"></param>
    Protected Overrides Sub OnStart(ByVal args() As String)
        ' A start parameter overrides the shared default name, which is used when the WMI lookup
        ' finds no service for this process.
        If (Not IsNothing(args)) Then
            If args.Length > 0 Then
                defaultServiceName = args(0)
            End If
        End If
        If Not EventLog.SourceExists(sSource) Then EventLog.CreateEventSource(sSource, sLog)
        displayServiceName = Service1.GetDisplayServiceName()
        ' GetDisplayServiceName already returns defaultServiceName when nothing is found; this
        ' also covers a found service whose display name is empty.
        If displayServiceName = "" Then
            displayServiceName = defaultServiceName
        End If
        ' Passed to StartScanners, which reads its test-trigger settings.
        Dim serviceInfo As New ServiceInformation(displayServiceName)
        Log("Service Version " + My.Application.Info.Version.ToString + " started...")
        '' and every scanner from registry


        ' Check if service is registered for a customer
        Lizenz.Initialize(MRegistry.Kunde, MRegistry.LicenceKey, displayServiceName, MRegistry.KundeName, True)
        ' Scanners are connected only after a passed licence check; without it no scanner object
        ' is created.
        If Lizenz.Licensed = True Then
            ' Service can startup because it is a valid service for a customer
            Log("Licenced till " + Lizenz.ExpireDate.ToString("dd.MM.yyyy"))
            StartScanners(serviceInfo)
        Else
            Log("Service not licenced. Service stopped")

            ' End terminates the process at once without running OnStop, whereas Me.Stop goes
            ' through the normal stop path.
            If Not Console.IsInputRedirected Then
                ' Not invoked as service but interactive
                ' usually if invoked from ScanGwk.exe in debug mode
                Me.Stop()
            Else
                ' Normal operation
                End
            End If
        End If


    End Sub

    ''' <summary>
    ''' Connects every scanner of the service, as OnStart does once the licence check passed.
    ''' </summary>
    Private Sub StartScanners(serviceInfo As ServiceInformation)
        ' Handlers are attached before Connect and detached again on failure, so a scanner that
        ' could not connect keeps no references to this service and is disposed rather than kept.
        For Each scannerEntry As Scanner In MRegistry.Scanners

            Dim scannerKeyence As New KeyenceScanner With {.IpAddress = scannerEntry.IpAddress}
            scannerKeyence.Name = scannerEntry.ScannerId

            AddHandler scannerKeyence.OnErrorReceived, AddressOf OnErrorReceived
            AddHandler scannerKeyence.OnScanEvent, AddressOf OnScanEvent
            AddHandler scannerKeyence.OnInformationReceived, AddressOf OnInformationReceivedEvent
            ' Enable runs only after a successful Connect, and only then is the scanner kept in
            ' Scanners for triggering and shutdown.
            If scannerKeyence.Connect Then
                scannerKeyence.Enable()
                Scanners.Add(scannerKeyence)
                Log(String.Format("Successfully connected to {0} ({1})", scannerKeyence.Name, scannerKeyence.IpAddress))
            Else
                RemoveHandler scannerKeyence.OnErrorReceived, AddressOf OnErrorReceived
                RemoveHandler scannerKeyence.OnScanEvent, AddressOf OnScanEvent
                RemoveHandler scannerKeyence.OnInformationReceived, AddressOf OnInformationReceivedEvent
                scannerKeyence.Disable()
                scannerKeyence.Disconnect()
                scannerKeyence.Dispose()
                Log(String.Format("Couldn't connect to {0} ({1})", scannerKeyence.Name, scannerKeyence.IpAddress))
            End If
        Next

        ' If none connects, for example all three configured entries fail, the whole process ends
        ' with exit code 1 even with a valid licence.
        If Scanners.Count = 0 Then
            ExitWithFailure("Couldn't connect to any scanners on startup.")
        End If

        ' The test thread starts only after all scanners were tried, so it sees the final Scanners
        ' list.
        If serviceInfo.TestTrigger Then
            testThread = New Thread(AddressOf TestThreadMethod)
            testThread.Start(serviceInfo.TriggerInterval)
        End If
    End Sub

    ''' <summary>
    ''' Sets exit code 1, runs OnStop to release the scanners and close the event log, then
    ''' terminates the process; Environment.Exit does not return, so code after a call is not
    ''' reached.
    ''' </summary>
    Private Sub ExitWithFailure(Optional ByVal errorMessage As String = "Unknown")
        Const exitCode As Integer = 1
        Log(String.Format("Error received: {0}", errorMessage))
        Log(String.Format("Exiting with ExitCode {0}.", exitCode))
        Environment.ExitCode = exitCode
        ' Express discomfort
        OnStop()
        Environment.Exit(exitCode)
    End Sub

    ''' <summary>
    ''' A single error from any scanner stops the whole process, including all other scanners.
    ''' </summary>
    Private Sub OnErrorReceived(sender As Object, e As ErrorReceivedEventArgs)
        ExitWithFailure(e.Error)
    End Sub

    Private Sub OnInformationReceivedEvent(sender As Object, e As InformationReceivedEventArgs)
        ' A missing event argument or info text is replaced by a placeholder so an empty entry is
        ' never logged.
        Dim infoMessage As String = e?.Info
        If infoMessage Is Nothing OrElse infoMessage = String.Empty Then
            infoMessage = "Empty Error Message"
        End If
        Log(infoMessage)
    End Sub

    ''' <summary>
    ''' Every exception is caught and logged here so a failing transmission does not propagate back
    ''' into the scanner that raised the event.
    ''' </summary>
    Private Sub OnScanEvent(sender As Object, e As OnScanEventArgs)
        Try
            ' new service information first, if a devices definition has changed meanwhile the info messages could be wrong
            Dim serviceInfo As New ServiceInformation(displayServiceName)
            Dim scannerKeyence As KeyenceScanner = TryCast(sender, KeyenceScanner)
            ' The name is the registry ScannerId set in StartScanners, or the IP address when that
            ' is blank; a sender that is not a KeyenceScanner fails here and lands in the outer
            ' Catch.
            Dim ScannerName As String = If(Not String.IsNullOrWhiteSpace(scannerKeyence.Name), scannerKeyence.Name, scannerKeyence.IpAddress)
            Dim ScanResult As String = e.ScanData.ScanData
            '' find the registry definiton for the scanner
            Dim ScannerDefinition As New Scanner
            For s As Integer = 0 To serviceInfo.ScannerIds.Count - 1
                ' The first entry wins whose ScannerId matches case-insensitively, e.g. "scan1"
                ' against "SCAN1", or whose IpAddress matches exactly.
                If serviceInfo.ScannerIds(s).ScannerId.ToUpper = ScannerName.ToUpper Or serviceInfo.ScannerIds(s).IpAddress = ScannerName Then
                    ScannerDefinition = serviceInfo.ScannerIds(s)
                    Exit For
                End If
            Next
            Log("Scanner:" & ScannerName & ";scan:" & ScanResult)
            Log("Transmitting to server... (via " & ServiceInformation.ConvertServiceAccess(ScannerDefinition.Access) & ")")
            Select Case ScannerDefinition.Access
                Case EServiceAccess.WebService
                    Try
                        Dim webservice As New TXService.Z_SCAN_TXService
                        ' A non-blank per-scanner URL from the registry overrides the proxy's
                        ' default endpoint.
                        If Not String.IsNullOrWhiteSpace(MRegistry.WebService(ScannerName)) Then
                            webservice.Url = MRegistry.WebService(ScannerName)
                        End If

                        Dim parameter As New TXService.ZzScanWrite
                        parameter.Anwendung = "TEST"
                        parameter.Scaninput = ScanResult
                        parameter.Scanformat = ""
                        parameter.Servicename = displayServiceName       ' Dienstname, bzw der Handle für Config des Service
                        parameter.Scannername = ScannerName                   ' Scanner IP Adresse (oder COM Port)
                        ' Any returned response counts as transmitted; its return code and text
                        ' are only logged, not evaluated.
                        Dim Antwort As TXService.ZzScanWriteResponse = webservice.ZzScanWrite(parameter)
                        Log("Transmission successful.")
                        Log("Check:" & Antwort.Retcode & ":" & Antwort.Rettext)
                    Catch ex As Exception
                        Log("Transmission failed. Error: " & ex.Message & vbCrLf & ex.StackTrace)
                    End Try
                Case EServiceAccess.BatchInput
                    Try
                        ' Both config paths must be set and point to existing files; otherwise the
                        ' scan is logged as cancelled and dropped.
                        If IsNothing(ScannerDefinition.SapAccessConfigPath) OrElse IsNothing(ScannerDefinition.BatchInputConfigPath) OrElse Not File.Exists(ScannerDefinition.SapAccessConfigPath) OrElse Not File.Exists(ScannerDefinition.BatchInputConfigPath) Then
                            Log("SAP or BI Config missing, transmission canceled.")
                        Else
                            ' get BDC data
                            Dim sBDC As New BDC_data
                            ' The batch-input definition is reloaded from XML on every scan, so
                            ' file changes take effect without a restart.
                            sBDC = BDC_CollectionSerialized.LoadXML(ScannerDefinition.BatchInputConfigPath)
                            ' get RFC data
                            Dim sRFC As New ClassRFC
                            ' One scan at a time on the shared connection: the scan of another reader
                            ' would drop it mid-call.
                            SyncLock server
                                ' The connection is rebuilt for each scan with this scanner's SAP
                                ' config file, because scanners may carry different SAP access
                                ' configs.
                                If server.IsConnected Then
                                    server.Disconnect()
                                End If
                                Dim sFunctionName As String = MRegistry.GetGlobalParameter(MRegistry.GlobalParameter.CALL_TRANSACTION_FROM_TABLE)
                                server.Connect(Sap.SapConfig.LoadFromFile(ScannerDefinition.SapAccessConfigPath))
                                If server.IsConnected Then
                                    ' remove runs whether or not Add succeeded, leaving no
                                    ' function registered between scans.
                                    If sRFC.Add(sFunctionName) Then
                                        Dim sRet As String = sRFC.SetParamsCALL_TRANSACTION_FROM_TABLE(sBDC, ScanResult, "N", "A")
                                        Log("Transmission successful.")
                                        Log("Return value: " & sRet)
                                    End If
                                    sRFC.remove(sFunctionName)
                                Else
                                    Log("Failed: Not connected to Server")
                                End If
                            End SyncLock
                        End If
                    Catch ex As Exception
                        Log("Transmission failed. Error: " & ex.Message & vbCrLf & ex.StackTrace)
                    End Try
            End Select
        Catch ex As Exception
            Log("Exception occured while handling a scan event: " & ex.ToString())
            If ex.InnerException IsNot Nothing Then
                Log("InnerException: " & ex.InnerException.ToString())
            End If
            Log("StackTrace: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The event log is written only when LogLevel is non-zero, the console only when running
    ''' interactively; every event log entry carries the display name as prefix.
    ''' </summary>
    Private Sub Log(pMessage As String)
        If CInt(MRegistry.LogLevel) <> 0 Then
            EventLog.WriteEntry(sSource, displayServiceName + ":" + pMessage)
        End If
        If Not Console.IsInputRedirected Then
            Console.WriteLine(pMessage)
        End If
    End Sub

    ''' <summary>
    ''' The scan handler is removed first so no scan starts during shutdown; errors of one scanner
    ''' are logged and the loop goes on with the next.
    ''' </summary>
    Protected Overrides Sub OnStop()
        Try
            If testThread IsNot Nothing Then
                testThread.Abort()
            End If
        Catch ex As Exception
            Log(ex.Message)
        End Try

        For Each scannerKeyence As KeyenceScanner In Scanners
            Try
                RemoveHandler scannerKeyence.OnScanEvent, AddressOf OnScanEvent
                scannerKeyence.Disable()
                ' The remaining handlers are removed and Dispose runs only when Disconnect reports
                ' success.
                If scannerKeyence.Disconnect Then
                    Log(String.Format("Disconnected scanner {0} ({1})", scannerKeyence.Name, scannerKeyence.IpAddress))
                    RemoveHandler scannerKeyence.OnInformationReceived, AddressOf OnInformationReceivedEvent
                    RemoveHandler scannerKeyence.OnErrorReceived, AddressOf OnErrorReceived
                    scannerKeyence.Dispose()
                End If
            Catch ex As Exception
                Log(String.Format("Disconnecting from scanner {0} ({1}) failed.", scannerKeyence.Name, scannerKeyence.IpAddress))
                Log(ex.Message)
            End Try
        Next

        Log("Service stopped...")
        EventLog.Close()
    End Sub
    ''' <summary>
    ''' Console test loop: an empty or blank line stops it, a line starting with "t" (e.g. "test")
    ''' triggers the first scanner and one starting with "p" sends it the custom command shown.
    ''' </summary>
    Public Sub TestStartupAndStop(ByVal pName As String)
        OnStart({pName})
        Do While (True)
            Dim line As String = Console.ReadLine()
            If (String.IsNullOrWhiteSpace(line)) Then
                Exit Do
            End If

            ' Without a licence OnStart connected no scanner, so there is none to address.
            If Scanners.Count = 0 Then Continue Do
            ' Both checks use StartsWith, so each line runs at most one command.
            If (line.StartsWith("t")) Then
                Scanners(0).TriggerOn()
            End If
            If (line.StartsWith("p")) Then
                Scanners(0).SendCustom("RN,200")
            End If
        Loop

        Onstop()
    End Sub

    ''' <summary>
    ''' Disposes the container created by InitializeComponent before the base service cleanup.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    ''' <summary>
    ''' Gives a process started from the forms its own console window for the test loop; FreeConsole
    ''' releases it afterwards.
    ''' </summary>
    <DllImport("kernel32.dll")>
    Public Shared Function AllocConsole() As Boolean
    End Function

    <DllImport("kernel32.dll")>
    Public Shared Function FreeConsole() As Boolean
    End Function

    ''' <summary>
    ''' Shared so the shared GetDisplayServiceName can fall back to it; OnStart sets it from its
    ''' first argument.
    ''' </summary>
    Private Shared defaultServiceName As String = ""

    ''' <summary>
    ''' The only argument list handled interactively is the single word "interactive"; any other
    ''' list falls through and Main returns.
    ''' </summary>
    <MTAThread()>
    Public Shared Sub Main()
        Dim servicesToRun As ServiceBase() = New ServiceBase() {New Service1()}
        Dim identity As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent
        Dim principal As System.Security.Principal.WindowsPrincipal = New System.Security.Principal.WindowsPrincipal(identity)
        Dim isAdmin = principal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
        Dim clArgs = System.Environment.GetCommandLineArgs()
        ' Redirected input is treated as a start by the service manager; everything else is an
        ' interactive start.
        If Not Console.IsInputRedirected Then
            Try
                ' Probes whether the COM component can be created; on failure the user is only
                ' warned and startup continues.
                CreateObject("SAP.Functions", "")
            Catch ex As Exception
                MsgBox("Could not access SAP functionality. Please make sure that 'SAP Logon' is installed.")
            End Try
            If clArgs.Count > 1 Then
                If clArgs.Count = 2 AndAlso clArgs(1) = "interactive" Then
                    ' Has to be admin elevated
                    Dim fs1 = New Service1()
                    fs1.TestStartupAndStop("")
                    Return
                End If
            Else
                ' Without admin rights the program offers to relaunch elevated and ends the
                ' current instance for every answer.
                If Not isAdmin Then
                    ' Has no admin privileges. Windows Services have to be configured and registered with administrator privileges Ask to reopen as an admin.
                    ' The programm then closes the executing one and creates a new one with administrator privileges.
                    If (MsgBox("Administrator privileges are required in order to configurate Windows Services. Do you want to restart the program with administrator privileges?", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes) Then
                        ' yes
                        Dim proc As New Process()
                        Dim lst = clArgs.ToList()
                        ' The first command-line entry is the executable path, so only the
                        ' remaining arguments are joined by spaces for the new process.
                        lst.RemoveAt(0)
                        proc.StartInfo = New ProcessStartInfo(clArgs(0), Join(lst.ToArray, " "))
                        ' The "runas" verb asks Windows for elevation. The current instance then
                        ' ends whatever the answer, also when the elevation is declined.
                        proc.StartInfo.Verb = "runas"
                        Try
                            proc.Start()
                        Catch ex As System.ComponentModel.Win32Exception
                        End Try
                        End
                    Else
                        End
                    End If
                End If
                ' The choice form's result selects the mode: Yes runs the console test under the
                ' service name in its Tag, No opens configuration, anything else ends the program.
                If IsInstalled() Then
                    Using formsc As New FormServiceChoice()
                        Dim response As MsgBoxResult = CType(formsc.ShowDialog(), MsgBoxResult)
                        If response = MsgBoxResult.Yes Then
                            AllocConsole()
                            ' Console is needed. It opens a new window for every instance.
                            Dim connected = New Service1()
                            connected.TestStartupAndStop(formsc.Tag)
                            FreeConsole()
                        ElseIf response = MsgBoxResult.No Then
                            Dim wform As New FormConfiguration
                            wform.ShowDialog()
                        Else
                            End
                        End If
                    End Using
                Else
                    ' The configuration window opens only when the installation form actually left
                    ' a matching service installed.
                    Dim wform As New FormInstallation
                    wform.ShowDialog()
                    If IsInstalled() Then
                        ' At least one service is installed on the system. Open the configuration window immediately.
                        Dim wform2 As New FormConfiguration
                        wform2.ShowDialog()
                    End If
                End If
            End If
        Else
            ' servicesToRun is used only on this path, where the service manager drives OnStart
            ' and OnStop.
            ServiceBase.Run(servicesToRun)
            Return
        End If
    End Sub

    Private Sub InitializeComponent()
        components = New Container()
        ServiceName = "Service1"
    End Sub
    ''' <summary>
    ''' Services are matched by a display name starting with SCANGWK, compared in upper case;
    ''' GetAllServiceNames and GetServicesCount repeat this test, so a changed prefix must be
    ''' changed in all three.
    ''' </summary>
    Public Shared Function GetAllServices() As List(Of ServiceController)
        Dim result As New List(Of ServiceController)
        Dim sc = ServiceController.GetServices()
        For i = 0 To sc.Length - 1
            If sc(i).DisplayName.ToUpper.StartsWith("SCANGWK") Then
                result.Add(sc(i))
            End If
        Next
        Return result
    End Function

    Public Shared Function GetAllServiceNames() As List(Of String)
        Dim result As New List(Of String)
        Dim sc = ServiceController.GetServices()
        For i = 0 To sc.Length - 1
            If sc(i).DisplayName.ToUpper.StartsWith("SCANGWK") Then
                result.Add(sc(i).DisplayName)
            End If
        Next
        Return result
    End Function

    Public Shared Function GetServicesCount() As Integer
        Dim result As Integer = 0
        Dim sc = ServiceController.GetServices()
        For i = 0 To sc.Length - 1
            If sc(i).DisplayName.ToUpper.StartsWith("SCANGWK") Then
                result += 1
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' True exactly when at least one service matches the SCANGWK prefix.
    ''' </summary>
    Public Shared Function IsInstalled() As Boolean
        Dim result As Boolean
        If GetServicesCount() > 0 Then
            result = True
        Else
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Asks WMI for the service whose ProcessId is this process and returns the first match's
    ''' display name; any failure or no match, as in an interactive run, yields defaultServiceName.
    ''' </summary>
    Public Shared Function GetDisplayServiceName() As String
        Dim foundService As ServiceController = Nothing
        ' default value <name>
        Dim processId As Integer = System.Diagnostics.Process.GetCurrentProcess.Id
        ' In a WMI moniker "." denotes the local computer.
        Dim computerName As String = "."
        Try
            Dim objWMIService = GetObject("winmgmts:\\" & computerName & "\root\cimv2")
            Dim items = objWMIService.ExecQuery("SELECT * FROM Win32_service WHERE ProcessId = " + processId.ToString())
            For Each item In items
                foundService = New ServiceController(item.Name)
                Exit For
            Next
        Catch ex As Exception
            foundService = Nothing
        End Try
        If Not IsNothing(foundService) Then
            Return foundService.DisplayName
        Else
            Return defaultServiceName
        End If

    End Function

End Class
