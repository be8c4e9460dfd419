''' <summary>
''' ServiceInformation.vb Diese Klasse dient der Beschreibung der Services,
''' die installiert bzw. konfiguriert werden sollen.
''' Im Konstruktor wird der Service installiert oder konfiguriert und im SubKey "SOFTWARE\TELMEDOR\ScanGWK\<service>\scanner" wird
''' für jeden Scanner der Details-Subkey angelegt. Der Name dieses Subkeys ist die Scannerid.
''' </summary>
Public Class ServiceInformation

    Private _servicename As String
    Private _alias As String
    ''' <summary>
    ''' Starts as an empty list. The full constructor replaces it with the caller's own list object,
    ''' while the registry constructor appends one entry per stored scanner.
    ''' </summary>
    Private _scannerids As New List(Of Scanner)
    Private _loglevel As MRegistry.ELogLevel
    Private _testTrigger As Boolean
    ''' <summary>
    ''' At least 1000 when set by the full constructor. When read from the registry it is at least
    ''' 1, or 1000 if the stored text is not an integer.
    ''' </summary>
    Private _triggerInterval As Integer
    Private _licencekey As String
    Private _kunde As String
    Private _kundeName As String

    ''' <summary>
    ''' Takes each name that Service1 reports and loads it through the single-argument constructor.
    ''' That constructor opens keys with CreateSubKey, so a name without stored settings still
    ''' yields an object, holding Nothing or default values.
    ''' </summary>
    Public Shared Function GetAllServiceInformation() As List(Of ServiceInformation)

        Dim liList As List(Of String) = Service1.GetAllServiceNames()
        Dim loReturn As New List(Of ServiceInformation)

        For i As Integer = 0 To liList.Count - 1
            loReturn.Add(New ServiceInformation(liList(i)))
        Next

        Return loReturn

    End Function

    ''' <summary>
    ''' Matching ignores case. The exact words BATCH, BATCHINPUT, WEB and WEBSERVICE are checked
    ''' first, then any text starting with WEB or BATCH; for example, batch_x gives BatchInput.
    ''' Anything else, including an empty string, falls back to WebService, and Nothing throws on
    ''' ToUpper.
    ''' </summary>
    Public Shared Function ConvertServiceAccess(pAccess As String) As EServiceAccess
        Select Case pAccess.ToUpper()
            Case "BATCH"
                Return EServiceAccess.BatchInput
            Case "BATCHINPUT"
                Return EServiceAccess.BatchInput
            Case "WEB"
                Return EServiceAccess.WebService
            Case "WEBSERVICE"
                Return EServiceAccess.WebService
            Case Else
                If pAccess.ToUpper().StartsWith("WEB") Then
                    Return EServiceAccess.WebService
                ElseIf pAccess.ToUpper.StartsWith("BATCH") Then
                    Return EServiceAccess.BatchInput
                End If
        End Select 'Default

        Return EServiceAccess.WebService

    End Function

    ''' <summary>
    ''' Produces lowercase names that the string overload maps back to the same value. An enum value
    ''' outside the two cases yields webservice.
    ''' </summary>
    Public Shared Function ConvertServiceAccess(pAccess As EServiceAccess) As String
        Select Case pAccess
            Case EServiceAccess.BatchInput
                Return "batchinput"
            Case EServiceAccess.WebService
                Return "webservice"
        End Select 'Default

        Return "webservice"
    End Function

    Public ReadOnly Property TestTrigger As Boolean
        Get
            Return Me._testTrigger
        End Get
    End Property

    Public ReadOnly Property TriggerInterval As Integer
        Get
            Return Me._triggerInterval
        End Get
    End Property


    Public ReadOnly Property ServiceName As String
        Get
            Return Me._servicename
        End Get
    End Property

    Public ReadOnly Property ServiceAlias As String
        Get
            Return Me._alias
        End Get
    End Property

    Public ReadOnly Property ScannerIds As List(Of Scanner)
        Get
            Return Me._scannerids
        End Get
    End Property

    Public ReadOnly Property LogLevel As MRegistry.ELogLevel
        Get
            Return Me._loglevel
        End Get
    End Property

    Public ReadOnly Property LicenceKey As String
        Get
            Return Me._licencekey
        End Get
    End Property

    Public ReadOnly Property Kunde As String
        Get
            Return Me._kunde
        End Get
    End Property

    Public ReadOnly Property KundeName As String
        Get
            Return Me._kundeName
        End Get
    End Property

    ''' <summary>
    ''' Creates or reconfigures the Windows service through sc.exe, sets its failure actions, then
    ''' writes the service settings and the scanner list under HKLM. These steps run in order, so
    ''' the registry is written even when an sc.exe call did not succeed, because no exit code is
    ''' checked.
    ''' </summary>
    Public Sub New(pServiceName As String, pLogLevel As MRegistry.ELogLevel, pScanners As List(Of Scanner), pAlias As String, pAccess As EServiceAccess, pLicenceKey As String, pKunde As String, pKundeName As String, pTestTrigger As Boolean, pTriggerInterval As Integer, pRestartOnFailure As Boolean, pRunAtStartup As Boolean)

        Me._servicename = pServiceName
        Me._loglevel = pLogLevel
        Me._scannerids = pScanners
        Me._alias = pAlias
        Me._kunde = pKunde
        Me._kundeName = pKundeName
        Me._licencekey = pLicenceKey
        Me._testTrigger = pTestTrigger
        ' Example: 500 is stored as 1000, while 2500 stays 2500.
        Me._triggerInterval = Math.Max(pTriggerInterval, 1000)

        ' Existence is decided by comparing display names with pServiceName, ignoring case;
        ' internal service names are not compared.
        Dim loServices As ServiceProcess.ServiceController() = ServiceProcess.ServiceController.GetServices
        Dim llExists As Boolean = False

        For i As Integer = 0 To loServices.Length - 1
            If loServices(i).DisplayName.ToUpper() = pServiceName.ToUpper Then
                llExists = True
            End If
        Next

        ' With auto the service starts together with the system; with demand it starts only when
        ' something starts it.
        Dim lsStartType As String = IIf(pRunAtStartup, "auto", "demand")
        ' Embedded quotes are stripped and the name is wrapped in quotes, so a name with spaces
        ' stays one sc.exe argument. For example, My "Scan" GW becomes "My Scan GW".
        Dim lsServiceArg As String = """" & pServiceName.Replace("""", "") & """"

        'Service installieren oder konfigurieren
        'Neuer Dienst
        If (Not (llExists)) Then

            Dim lsPath As String = Process.GetCurrentProcess().MainModule.FileName
            ' sc.exe needs a space after each option's equal sign, as in start= auto. The
            ' executable of the running process becomes the service binary, quoted so that a path
            ' with spaces still works.
            Dim lsCommand As String = String.Format("create {0} start= {1} binPath= ""{2}""", lsServiceArg, lsStartType, lsPath)
            Dim loProcess As New Process

            loProcess.StartInfo = New ProcessStartInfo("sc.exe", lsCommand)
            loProcess.StartInfo.CreateNoWindow = True
            loProcess.StartInfo.Verb = "runas"
            loProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            ' The service must exist before the failure command below configures it, so this
            ' waits for sc.exe; its exit code is not read.
            loProcess.Start()
            loProcess.WaitForExit()
            loProcess.Dispose()
        Else
            ' For an existing service only the start type changes; the binary path stays as it
            ' was.
            Dim lsCommand As String = String.Format("config {0} start= {1}", lsServiceArg, lsStartType)

            Dim loProcess As New Process
            loProcess.StartInfo = New ProcessStartInfo("sc.exe", lsCommand)
            loProcess.StartInfo.CreateNoWindow = True
            loProcess.StartInfo.Verb = "runas"
            loProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            loProcess.Start()
            loProcess.Dispose()
        End If

        If pRestartOnFailure Then

            ' reset= 10 clears the failure count after 10 seconds without a failure. Each of the
            ' first three failures restarts the service after 10000 ms.
            Dim lsCommand As String = String.Format("failure {0} reset= 10 actions= restart/10000/restart/10000/restart/10000", lsServiceArg)

            Dim loProcess As New Process
            loProcess.StartInfo = New ProcessStartInfo("sc.exe", lsCommand)
            loProcess.StartInfo.CreateNoWindow = True
            loProcess.StartInfo.Verb = "runas"
            loProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            loProcess.Start()
            loProcess.Dispose()

        Else

            ' An empty actions list removes the restart actions, so a crashed service stays
            ' stopped.
            Dim lsCommand As String = String.Format("failure {0} reset= 10 actions= """"", lsServiceArg)

            Dim loProcess As New Process
            loProcess.StartInfo = New ProcessStartInfo("sc.exe", lsCommand)
            loProcess.StartInfo.CreateNoWindow = True
            loProcess.StartInfo.Verb = "runas"
            loProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            loProcess.Start()
            loProcess.Dispose()

        End If

        ' CreateSubKey opens the key when it already exists, so repeated runs overwrite the same
        ' values.
        Dim loSubKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(String.Format("SOFTWARE\TELMEDOR\ScanGWK\{0}\", pServiceName))
        loSubKey.SetValue("loglevel", MRegistry.ConvertLogLevel(pLogLevel), Microsoft.Win32.RegistryValueKind.String)
        loSubKey.SetValue("alias", pAlias, Microsoft.Win32.RegistryValueKind.String)
        ' Booleans and integers are stored as text, for example True and 1000. That is the form
        ' the registry constructor parses back with TryParse.
        loSubKey.SetValue("testtrigger", Me._testTrigger.ToString(), Microsoft.Win32.RegistryValueKind.String)
        loSubKey.SetValue("triggerinterval", Me._triggerInterval.ToString(), Microsoft.Win32.RegistryValueKind.String)

        ' Nothing is written as an empty string because RegistryKey.SetValue rejects a null value.
        If Not (IsNothing(pKunde)) Then
            loSubKey.SetValue("costumer", pKunde, Microsoft.Win32.RegistryValueKind.String)
        Else
            loSubKey.SetValue("costumer", "", Microsoft.Win32.RegistryValueKind.String)
        End If

        If Not (IsNothing(pLicenceKey)) Then
            loSubKey.SetValue("licencekey", pLicenceKey, Microsoft.Win32.RegistryValueKind.String)
        Else
            loSubKey.SetValue("licencekey", "", Microsoft.Win32.RegistryValueKind.String)
        End If

        'Hier die nicht mehr vorkommenden Scanner entfernen
        Dim loSubKeyScanner As Microsoft.Win32.RegistryKey = loSubKey.CreateSubKey("scanner")
        ' Collects the names of stored scanner keys that match no ScannerId in pScanners. The
        ' comparison uses Equals, so it is exact and case-sensitive.
        Dim liExistingScannerIDs As New List(Of String)
        For Each lsKey As String In loSubKeyScanner.GetSubKeyNames()
            Dim llFoundScanner As Boolean = False
            For Each loScanner As Scanner In pScanners
                If loScanner.ScannerId.Equals(lsKey) Then
                    llFoundScanner = True
                End If
            Next
            If llFoundScanner = False Then
                liExistingScannerIDs.Add(lsKey)
            End If
        Next

        For Each lsID In liExistingScannerIDs
            ' DeleteSubKey removes only keys that have no child keys; each scanner key written
            ' below holds values only.
            loSubKeyScanner.DeleteSubKey(lsID)
        Next

        For i As Integer = 0 To pScanners.Count - 1

            ' One subkey per scanner, named by its ScannerId. Its values are overwritten, so a
            ' scanner kept across runs keeps the same key.
            Dim loSubKeyDetailsScanner As Microsoft.Win32.RegistryKey = loSubKeyScanner.CreateSubKey(pScanners(i).ScannerId)
            If Not (IsNothing(pScanners(i).WebService)) Then
                loSubKeyDetailsScanner.SetValue("webservice", pScanners(i).WebService, Microsoft.Win32.RegistryValueKind.String)
            Else
                loSubKeyDetailsScanner.SetValue("webservice", "", Microsoft.Win32.RegistryValueKind.String)
            End If

            If Not (IsNothing(pScanners(i).BatchInputConfigPath)) Then
                loSubKeyDetailsScanner.SetValue("batchinputconfigpath", pScanners(i).BatchInputConfigPath, Microsoft.Win32.RegistryValueKind.String)
            Else
                loSubKeyDetailsScanner.SetValue("batchinputconfigpath", "", Microsoft.Win32.RegistryValueKind.String)
            End If

            If Not (IsNothing(pScanners(i).SapAccessConfigPath)) Then
                loSubKeyDetailsScanner.SetValue("sapaccessconfigpath", pScanners(i).SapAccessConfigPath, Microsoft.Win32.RegistryValueKind.String)
            Else
                loSubKeyDetailsScanner.SetValue("sapaccessconfigpath", "", Microsoft.Win32.RegistryValueKind.String)
            End If

            If Not (IsNothing(pScanners(i).IpAddress)) Then
                loSubKeyDetailsScanner.SetValue("ipaddress", pScanners(i).IpAddress, Microsoft.Win32.RegistryValueKind.String)
            Else
                loSubKeyDetailsScanner.SetValue("ipaddress", "", Microsoft.Win32.RegistryValueKind.String)
            End If

            If Not (IsNothing(pScanners(i).Port)) Then
                loSubKeyDetailsScanner.SetValue("port", pScanners(i).Port, Microsoft.Win32.RegistryValueKind.String)
            Else
                loSubKeyDetailsScanner.SetValue("port", "", Microsoft.Win32.RegistryValueKind.String)
            End If

            ' Access is stored by its enum name, for example BatchInput. On load,
            ' ConvertServiceAccess maps that text back because it matches BATCHINPUT when case is
            ' ignored.
            loSubKeyDetailsScanner.SetValue("access", pScanners(i).Access.ToString(), Microsoft.Win32.RegistryValueKind.String)

            loSubKey.Flush()

            loSubKeyDetailsScanner.Close()

        Next

        loSubKeyScanner.Close()
        loSubKey.Flush()
        loSubKey.Close()

    End Sub

    ''' <summary>
    ''' Loads a service's settings from HKLM. Because keys are opened with CreateSubKey, a missing
    ''' service key is created empty rather than reported. Alias, log level, trigger settings and
    ''' scanners come from the service key. Kunde comes from the base value CIDK, KundeName from
    ''' costumer and LicenceKey from licencekey.
    ''' </summary>
    Public Sub New(pServiceName As String)

        Me._servicename = pServiceName

        Dim loSubKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(String.Format("SOFTWARE\TELMEDOR\ScanGWK\{0}\", pServiceName))
        Dim loSubKeyBase As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\TELMEDOR\ScanGWK\")
        ' GetValue returns Nothing for a missing value, so ServiceAlias can be Nothing.
        Me._alias = loSubKey.GetValue("alias")

        Me._loglevel = MRegistry.ConvertLogLevel(CStr(loSubKey.GetValue("loglevel")))
        If IsNothing(Me._loglevel) Then
            Me._loglevel = MRegistry.ELogLevel.None
        End If

        Me._kunde = loSubKeyBase.GetValue("CIDK")
        Me._kundeName = loSubKeyBase.GetValue("costumer")
        Me._licencekey = loSubKeyBase.GetValue("licencekey")

        Dim llTestTrigger As Boolean
        ' TryParse accepts True or False in any letter case, which covers what the other
        ' constructor writes. A missing value or any other text turns the trigger off.
        If Boolean.TryParse(loSubKey.GetValue("testtrigger"), llTestTrigger) Then
            Me._testTrigger = llTestTrigger
        Else
            Me._testTrigger = False
        End If

        Dim liTriggerInterval As Integer
        ' A stored 0 or a negative number becomes 1. A missing or non-numeric value gives 1000 and
        ' also clears TestTrigger, so TestTrigger is True only when an interval was stored.
        If Integer.TryParse(loSubKey.GetValue("triggerinterval"), liTriggerInterval) Then
            Me._triggerInterval = Math.Max(liTriggerInterval, 1)
        Else
            Me._triggerInterval = 1000
            If (Me._testTrigger) Then
                Me._testTrigger = False
            End If
        End If

        ' Creates the scanner key when it is absent, so a service without scanners ends up with an
        ' empty list.
        Dim loSubKeyScanner As Microsoft.Win32.RegistryKey = loSubKey.CreateSubKey("scanner")
        If Not (IsNothing(loSubKeyScanner)) Then

            For Each lsSubKey As String In loSubKeyScanner.GetSubKeyNames()

                Dim loScanner As Scanner = Nothing
                Dim loSubKeyDetailsScanner As Microsoft.Win32.RegistryKey = loSubKeyScanner.CreateSubKey(lsSubKey)
                loScanner.ScannerId = lsSubKey
                loScanner.WebService = loSubKeyDetailsScanner.GetValue("webservice")
                loScanner.BatchInputConfigPath = loSubKeyDetailsScanner.GetValue("batchinputconfigpath")
                loScanner.SapAccessConfigPath = loSubKeyDetailsScanner.GetValue("sapaccessconfigpath")
                loScanner.IpAddress = loSubKeyDetailsScanner.GetValue("ipaddress")
                loScanner.Port = loSubKeyDetailsScanner.GetValue("port")
                ' A scanner stored without an access value defaults to BatchInput here. Text that
                ' ConvertServiceAccess does not recognise defaults to WebService instead.
                If Not (IsNothing(loSubKeyDetailsScanner.GetValue("access"))) Then
                    loScanner.Access = ServiceInformation.ConvertServiceAccess(loSubKeyDetailsScanner.GetValue("access").ToString())
                Else
                    loScanner.Access = EServiceAccess.BatchInput
                End If
                Me._scannerids.Add(loScanner)
            Next
        End If
        ' The keys stay open: under Mono all open keys of one name are one, so a close here would cut off
        ' another reader's scan mid-read, or the configuration program's MRegistry.regKey (the base key).

    End Sub

    ''' <summary>
    ''' Returns True for Nothing. Otherwise the four checks are combined with And, so a single
    ''' member that is not Nothing is enough to return False.
    ''' </summary>
    Public Shared Function IsNullOrEmpty(pServiceInformation As ServiceInformation) As Boolean

        If IsNothing(pServiceInformation) Then
            Return True
        End If

        Dim llLogLevel As Boolean = IsNothing(pServiceInformation.LogLevel)
        Dim llScannerIds As Boolean = IsNothing(pServiceInformation.ScannerIds)
        Dim llAlias As Boolean = IsNothing(pServiceInformation.ServiceAlias)
        Dim llServicename As Boolean = IsNothing(pServiceInformation.ServiceName)

        If llLogLevel And llScannerIds And llAlias And llServicename Then
            Return True
        End If

        Return False

    End Function

End Class
