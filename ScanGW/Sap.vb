' Wraps a late-bound COM function control and its connection object to log on to and off a
' back-end system, and stores connection settings as XML files. The constructor creates both
' objects once, and every Connect overload writes to or reads from that same connection and sets
' the connected flag that IsConnected exposes. Settings travel through the nested SapConfig
' structure. Connect(path) loads one with LoadFromFile, Connect(config) applies one directly, the
' parameterless Connect reads one back after an interactive logon, and SaveData captures the live
' properties into a timestamped file through SaveToFile.
Imports System.IO
Imports System.Xml.Serialization

Public Class Sap

    ''' <summary>
    ''' The COM control created in New; the connection object below is taken from it, and
    ''' FunctionControl hands it out.
    ''' </summary>
    Private _functioncontrol As Object
    ''' <summary>
    ''' Taken from the function control once in New. Every Connect, SaveData and Disconnect call
    ''' acts on this single instance, and Connection and Connection2 both return it.
    ''' </summary>
    Private _sapconnection As Object

    ''' <summary>
    ''' Backing fields for the plain string properties further down; nothing in this class copies
    ''' them to or from _sapconnection.
    ''' </summary>
    Private _client As String = String.Empty
    Private _user As String = String.Empty
    Private _password As String = String.Empty
    Private _language As String = String.Empty
    Private _hostname As String = String.Empty
    Private _systemnumber As String = String.Empty
    ''' <summary>
    ''' Set by the Connect overloads that return Boolean and by Disconnect. The parameterless
    ''' Connect and the rethrow path for missing login information leave it unchanged.
    ''' </summary>
    Private _connected As Boolean = False

    Public Sub New()
        ' CreateObject resolves the ProgID at run time, so constructing a Sap throws if that COM
        ' class is not registered on the machine.
        _functioncontrol = CreateObject("SAP.Functions")
        _sapconnection = _functioncontrol.Connection
    End Sub

    ''' <summary>
    ''' Loads settings from an XML file written by SaveToFile, copies the six logon fields onto the
    ''' connection and logs on. Read or parse errors from LoadFromFile are not caught here and reach
    ''' the caller, and stored fields such as Destination or Rout are not applied.
    ''' </summary>
    Public Function Connect(pPath As String) As Boolean

        Dim lSapConfig As SapConfig = SapConfig.LoadFromFile(pPath)

        _sapconnection.user = lSapConfig.Suser
        _sapconnection.password = lSapConfig.SapPassword
        _sapconnection.client = lSapConfig.Client
        _sapconnection.systemnumber = lSapConfig.SysNum
        _sapconnection.applicationserver = lSapConfig.ApplicationServer
        _sapconnection.language = lSapConfig.Language

        ' Any late-bound result other than False counts as success. The second argument True is
        ' the same value Connect(silent) passes when silent is set.
        If _sapconnection.logon(0, True) <> False Then
            _connected = True
            Return True
        Else
            _connected = False
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same steps as the path overload, but with settings already in memory, such as a structure
    ''' returned by the parameterless Connect or by LoadFromFile.
    ''' </summary>
    Public Function Connect(pSapConfig As SapConfig) As Boolean

        _sapconnection.user = pSapConfig.Suser
        _sapconnection.password = pSapConfig.SapPassword
        _sapconnection.client = pSapConfig.Client
        _sapconnection.systemnumber = pSapConfig.SysNum
        _sapconnection.applicationserver = pSapConfig.ApplicationServer
        _sapconnection.language = pSapConfig.Language

        If _sapconnection.logon(0, True) <> False Then
            _connected = True
            Return True
        Else
            _connected = False
            Return False
        End If
    End Function

    ''' <summary>
    ''' Logs on with False as the second argument and, on success, reads the logon fields back into
    ''' a new SapConfig. On failure no Return runs, so the caller gets the default structure with
    ''' every field Nothing, which SapConfig.IsEmpty reports as True.
    ''' </summary>
    Public Function Connect() As SapConfig

        If _sapconnection.logon(0, False) <> False Then
            Return New SapConfig With {
                .Suser = _sapconnection.User,
                .SapPassword = _sapconnection.Password,
                .Client = _sapconnection.Client,
                .SysNum = _sapconnection.SystemNumber,
                .ApplicationServer = _sapconnection.ApplicationServer,
                .Language = _sapconnection.Language,
                .Sys = _sapconnection.System,
                .SysId = _sapconnection.SystemId
            }
        End If
    End Function

    ''' <summary>
    ''' Logs on with whatever settings are already on the connection, with silent choosing the
    ''' second logon argument. Both outcomes of a silent attempt and a failed interactive attempt
    ''' are written with LogEntry. Caught errors are reported and shown, then fall through to the
    ''' final Return False.
    ''' </summary>
    Public Function Connect(silent As Boolean, Optional FromSavedData As Boolean = False) As Boolean
        Try
            If silent Then
                If _sapconnection.logon(0, True) <> False Then
                    LogEntry("Sap.Connect(silent=" & CStr(silent) & ",FromSavedData=" & CStr(FromSavedData) & "): Success, host: " & _sapconnection.applicationserver & ", sysnumber: " & _sapconnection.systemnumber, LogTypes.LogTypInformation)
                    _connected = True
                    Return True
                Else
                    LogEntry("Sap.Connect(silent=" & CStr(silent) & ",FromSavedData=" & CStr(FromSavedData) & "): Failed, host: " & _sapconnection.applicationserver & ", sysnumber: " & _sapconnection.systemnumber, LogTypes.LogTypInformation)
                    _connected = False
                    Return False
                End If
            Else
                If _sapconnection.logon(0, False) <> False Then
                    _connected = True
                    Return True
                Else
                    _connected = False
                    LogEntry("Sap.Connect(silent=" & CStr(silent) & ",FromSavedData=" & CStr(FromSavedData) & "): Failed", LogTypes.LogTypInformation)
                    Return False
                End If
            End If
        Catch ex As ArgumentException
            _connected = False
            ReportException(ex)
            MsgBox(ex.Message)
        Catch ex As Exception
            ' An exception whose message is exactly Login Information Missing is rethrown as a new
            ' Exception with the same text, so callers can match on that message. The original
            ' exception type and stack trace are not carried along.
            If ex.Message = "Login Information Missing" Then
                Throw New Exception("Login Information Missing")
            Else
                _connected = False
                ReportException(ex)
                ' Shows the literal text SapUnknownError, not the exception message.
                MsgBox("SapUnknownError")
            End If
        End Try
        ' Reached only after a caught ArgumentException or another exception that was not
        ' rethrown.
        Return False
    End Function

    ''' <summary>
    ''' Copies the connection's current properties into a new file and returns what SaveToFile
    ''' reports.
    ''' </summary>
    Public Function SaveData() As Boolean

        ' Location is left unset here; LoadFromFile fills it in from the path when the file is
        ' read back.
        Dim lSapConfig As New SapConfig

        lSapConfig.Client = _sapconnection.Client
        lSapConfig.ApplicationServer = _sapconnection.ApplicationServer
        ' Unlike the Connect overloads, this copies all sixteen connection fields, including the
        ' gateway, group, message server and router values.
        lSapConfig.Destination = _sapconnection.Destination
        lSapConfig.Gw = _sapconnection.GatewayHost
        lSapConfig.Gws = _sapconnection.GatewayService
        lSapConfig.GroupName = _sapconnection.GroupName
        lSapConfig.GroupSel = _sapconnection.GroupSelection
        lSapConfig.Host = _sapconnection.HostName
        lSapConfig.Language = _sapconnection.Language
        lSapConfig.Message = _sapconnection.MessageServer
        lSapConfig.SapPassword = _sapconnection.Password
        lSapConfig.Rout = _sapconnection.SAPRouter
        lSapConfig.Sys = _sapconnection.System
        lSapConfig.SysId = _sapconnection.SystemID
        lSapConfig.SysNum = _sapconnection.SystemNumber
        lSapConfig.Suser = _sapconnection.User

        ' Builds the same path SaveToFile uses by default:
        ' sap_<server>_<user>_<yyyyMMddHHmmss>.sapc under a fixed subfolder of the roaming
        ' application data folder. Two saves for the same server and user within one second
        ' resolve to the same name, and the later save replaces the earlier file.
        Return lSapConfig.SaveToFile(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TELMEDOR", "ScanGWK", "sap_" & lSapConfig.ApplicationServer & "_" & lSapConfig.Suser & "_" & Now.ToString("yyyyMMddHHmmss") & ".sapc"))
    End Function


    ''' <summary>
    ''' Logs off and clears the connected flag. It returns False on every call, so the result does
    ''' not show whether logoff worked.
    ''' </summary>
    Public Function Disconnect() As Boolean
        _sapconnection.logoff()
        _connected = False
        Return False
    End Function

    ''' <summary>
    ''' Field bag that XmlSerializer maps field by field to elements of the same name. Because it is
    ''' a structure, passing or returning it copies every field.
    ''' </summary>
    Public Structure SapConfig

        ''' <summary>
        ''' Not a connection setting. LoadFromFile overwrites it with the path the structure was
        ''' read from, and neither the Connect overloads nor IsEmpty read it.
        ''' </summary>
        Public Location As String
        Public Client As String
        Public ApplicationServer As String
        Public Destination As String
        Public Gw As String
        Public Gws As String
        Public GroupName As String
        Public GroupSel As String
        Public Host As String
        Public Language As String
        Public Message As String
        Public SapPassword As String
        Public Rout As String
        Public Sys As String
        Public SysId As String
        Public SysNum As String
        Public Suser As String

        ''' <summary>
        ''' With no path given, it names the file the same way SaveData does. Any failure, from
        ''' creating the folder to writing, is caught and turned into False, so the caller learns
        ''' only that saving failed.
        ''' </summary>
        Public Function SaveToFile(Optional pPath As String = Nothing) As Boolean
            If IsNothing(pPath) Then
                pPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TELMEDOR", "ScanGWK", "sap_" & Me.ApplicationServer & "_" & Me.Suser & "_" & Now.ToString("yyyyMMddHHmmss") & ".sapc")
            End If

            Try
                Dim lDirectory As String = System.IO.Path.GetDirectoryName(pPath)
                ' FileStream does not create missing folders, so the target directory is made
                ' first.
                If Not Directory.Exists(lDirectory) Then
                    Directory.CreateDirectory(lDirectory)
                End If

                ' An existing file of the same name is removed first, so the new content replaces
                ' it entirely.
                If File.Exists(pPath) Then
                    File.Delete(pPath)
                End If

                Dim writer As XmlSerializer = New XmlSerializer(GetType(SapConfig))
                Using myFileStream As FileStream = New FileStream(pPath, FileMode.Create)
                    ' Me is the structure instance, so Location is written along with the
                    ' connection fields if it holds a value.
                    writer.Serialize(myFileStream, Me)
                    myFileStream.Close()
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Opens the file read-only and deserializes it. Nothing here catches errors, so a missing
        ''' file, a locked file or XML that is not a SapConfig throws to the caller. Fields absent
        ''' from the file stay Nothing.
        ''' </summary>
        Public Shared Function LoadFromFile(pPath As String) As SapConfig
            Dim writer As XmlSerializer = New XmlSerializer(GetType(SapConfig))
            Dim result As SapConfig
            Using myFileStream As FileStream = New FileStream(pPath, FileMode.Open, FileAccess.Read)
                result = CType(writer.Deserialize(myFileStream), SapConfig)
                myFileStream.Close()
            End Using
            ' Assigned after deserializing, so Location always names the file actually read,
            ' whatever value was stored inside it.
            result.Location = pPath
            Return result
        End Function

        ''' <summary>
        ''' Returns True only when every field except Location is Nothing. IsNothing tests the
        ''' reference, so a field holding an empty string counts as set. For example, the default
        ''' structure from a failed parameterless Connect gives True, and setting only Client makes
        ''' it False.
        ''' </summary>
        Public Shared Function IsEmpty(pSapConfig As SapConfig) As Boolean
            Dim lClient As Boolean = IsNothing(pSapConfig.Client)
            Dim lApplicationServer As Boolean = IsNothing(pSapConfig.ApplicationServer)
            Dim lDestination As Boolean = IsNothing(pSapConfig.Destination)
            Dim lGw As Boolean = IsNothing(pSapConfig.Gw)
            Dim lGws As Boolean = IsNothing(pSapConfig.Gws)
            Dim lGroupName As Boolean = IsNothing(pSapConfig.GroupName)
            Dim lGroupSel As Boolean = IsNothing(pSapConfig.GroupSel)
            Dim lHost As Boolean = IsNothing(pSapConfig.Host)
            Dim lLanguage As Boolean = IsNothing(pSapConfig.Language)
            Dim lMessage As Boolean = IsNothing(pSapConfig.Message)
            Dim lPassword As Boolean = IsNothing(pSapConfig.SapPassword)
            Dim lRout As Boolean = IsNothing(pSapConfig.Rout)
            Dim lSys As Boolean = IsNothing(pSapConfig.Sys)
            Dim lSysId As Boolean = IsNothing(pSapConfig.SysId)
            Dim lSysNum As Boolean = IsNothing(pSapConfig.SysNum)
            Dim lSuser As Boolean = IsNothing(pSapConfig.Suser)

            If lClient And lApplicationServer And lDestination And lGw And lGws And lGroupName And lGroupSel And lHost And lLanguage And lMessage And lPassword And lRout And lSys And lSysId And lSysNum And lSuser Then
                Return True
            Else
                Return False
            End If
        End Function
    End Structure

    ''' <summary>
    ''' These properties only store strings in their backing fields; changing them does not alter
    ''' the connection or what Connect uses.
    ''' </summary>
    Public Property Client As String
        Get
            Return _client
        End Get
        Set(value As String)
            _client = value
        End Set
    End Property

    Public Property User As String
        Get
            Return _user
        End Get
        Set(value As String)
            _user = value
        End Set
    End Property

    Public Property Password As String
        Get
            Return _password
        End Get
        Set(value As String)
            _password = value
        End Set
    End Property

    Public Property Language As String
        Get
            Return _language
        End Get
        Set(value As String)
            _language = value
        End Set
    End Property

    Public Property Hostname As String
        Get
            Return _hostname
        End Get
        Set(value As String)
            _hostname = value
        End Set
    End Property

    Public Property Systemnumber As String
        Get
            Return _systemnumber
        End Get
        Set(value As String)
            _systemnumber = value
        End Set
    End Property

    ''' <summary>
    ''' Reports the last value Connect or Disconnect stored, not a live check of the connection.
    ''' </summary>
    Public ReadOnly Property IsConnected As Boolean
        Get
            Return _connected
        End Get
    End Property

    ''' <summary>
    ''' Connection and Connection2 return the same late-bound object as _sapconnection, so changes
    ''' made through either one are seen by this class.
    ''' </summary>
    Public ReadOnly Property Connection As Object
        Get
            Return _sapconnection
        End Get
    End Property

    Public ReadOnly Property Connection2 As Object
        Get
            Return _sapconnection
        End Get
    End Property

    Public ReadOnly Property FunctionControl As Object
        Get
            Return _functioncontrol
        End Get
    End Property
End Class
