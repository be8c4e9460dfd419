' Stand-in for the SAP GUI's RFC control "SAP.Functions" (no COM, no SAP system here). It holds only
' what ScanGW calls late-bound: the Connection with its logon data, Logon and Logoff; Add and
' Remove of functions; a function's Exports, Tables, Call and Exception. A silent logon accepts a
' connection that names an application server and a user (a plain sign-in stand-in); a logon that is
' not silent stands in for the SAP Logon dialog and takes the first system of landscape.ini (or the
' file SAP_LANDSCAPE names). CALL_TRANSACTION_FROM_TABLE writes what it received to the journal
' (SAP_RFC_JOURNAL, else ~/.scangw/sap-rfc-journal.txt) and answers messages computed from it.
Imports System.Runtime.InteropServices

Namespace SAP

    <ComVisible(True), ProgId("SAP.Functions")>
    Public Class Functions
        Private ReadOnly _functions As New Dictionary(Of String, [Function])(StringComparer.OrdinalIgnoreCase)

        Public Property Connection As Object = New Connection()

        ''' <summary>
        ''' The real control reads a module's interface from the SAP system it is logged on to. Here
        ''' no logon is needed and any name is accepted, but every name other than
        ''' CALL_TRANSACTION_FROM_TABLE gives a Function whose Call fails with FU_NOT_FOUND.
        ''' </summary>
        Public Function Add(name As String) As Object
            If Not _functions.ContainsKey(name) Then
                _functions(name) = New [Function](name, Connection)
            End If
            Return _functions(name)
        End Function

        Public Sub Remove(name As String)
            _functions.Remove(name)
        End Sub
    End Class

    Public Class Connection
        Public Property User As String = ""
        Public Property Password As String = ""
        Public Property Client As String = ""
        Public Property SystemNumber As String = ""
        Public Property ApplicationServer As String = ""
        Public Property Language As String = ""
        Public Property System As String = ""
        Public Property SystemId As String = ""
        Public Property Destination As String = ""
        Public Property GatewayHost As String = ""
        Public Property GatewayService As String = ""
        Public Property GroupName As String = ""
        Public Property GroupSelection As String = ""
        Public Property HostName As String = ""
        Public Property MessageServer As String = ""
        Public Property SAPRouter As String = ""
        Public Property IsConnected As Boolean

        ''' <summary>
        ''' The real control checks user and password against the SAP system. Here a silent logon
        ''' succeeds whenever ApplicationServer and User are not empty, and Password is never read.
        ''' </summary>
        Public Function Logon(window As Object, silent As Boolean) As Boolean
            If Not silent Then
                Dim first = Landscape().FirstOrDefault()
                If first Is Nothing Then Return False
                For Each entry In first
                    CallByName(Me, entry.Key, CallType.Let, entry.Value)
                Next
            End If
            IsConnected = ApplicationServer <> "" AndAlso User <> ""
            Return IsConnected
        End Function

        Public Sub Logoff()
            IsConnected = False
        End Sub

        Private Shared Function Landscape() As List(Of Dictionary(Of String, String))
            Dim file As String = Environment.GetEnvironmentVariable("SAP_LANDSCAPE")
            If String.IsNullOrEmpty(file) Then file = Path.Combine(Path.GetDirectoryName(GetType(Connection).Assembly.Location), "landscape.ini")
            Dim systems As New List(Of Dictionary(Of String, String))
            For Each line In IO.File.ReadAllLines(file).Select(Function(l) l.Trim())
                If line.StartsWith("[") Then
                    systems.Add(New Dictionary(Of String, String))
                ElseIf line.Contains("=") AndAlso Not line.StartsWith(";") AndAlso systems.Count > 0 Then
                    systems.Last()(line.Substring(0, line.IndexOf("="c))) = line.Substring(line.IndexOf("="c) + 1)
                End If
            Next
            Return systems
        End Function
    End Class

    Public Class Parameter
        Public Property Value As Object = ""
    End Class

    Public Class Row
        Private ReadOnly _values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Property Value(column As String) As Object
            Get
                Dim result As Object = ""
                _values.TryGetValue(column, result)
                Return result
            End Get
            Set(v As Object)
                _values(column) = v
            End Set
        End Property
    End Class

    ''' <summary>Rows are counted from 1, as in the control.</summary>
    Public Class Rows
        Inherits List(Of Row)

        Public Overloads Function Add() As Row
            Dim row As New Row()
            MyBase.Add(row)
            Return row
        End Function

        Default Public Overloads ReadOnly Property Item(index As Integer) As Row
            Get
                Return MyBase.Item(index - 1)
            End Get
        End Property
    End Class

    Public Class Table
        Public ReadOnly Property Rows As New Rows()

        Public ReadOnly Property RowCount As Integer
            Get
                Return Rows.Count
            End Get
        End Property

        Public Sub Refresh()
            Rows.Clear()
        End Sub
    End Class

    Public Class [Function]
        Private ReadOnly _name As String
        Private ReadOnly _connection As Object
        Private ReadOnly _exports As New Dictionary(Of String, Parameter)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _tables As New Dictionary(Of String, Table)(StringComparer.OrdinalIgnoreCase)

        Public Property Exception As String = ""

        Friend Sub New(name As String, connection As Object)
            _name = name
            _connection = connection
            If Not _name.Equals("CALL_TRANSACTION_FROM_TABLE", StringComparison.OrdinalIgnoreCase) Then
                Exception = "FU_NOT_FOUND: function module " & _name & " not found"
            End If
        End Sub

        Public ReadOnly Property Exports(name As String) As Parameter
            Get
                If Not _exports.ContainsKey(name) Then _exports(name) = New Parameter()
                Return _exports(name)
            End Get
        End Property

        Public ReadOnly Property Tables(name As String) As Table
            Get
                If Not _tables.ContainsKey(name) Then _tables(name) = New Table()
                Return _tables(name)
            End Get
        End Property

        ''' <summary>
        ''' The real call runs the transaction in SAP; here nothing runs. Even the error answer for
        ''' a missing transaction code returns True, with the error only in T_BDCMESSAGES.
        ''' </summary>
        Public Function [Call]() As Boolean
            If Exception <> "" Then Return False
            If Not _connection.IsConnected Then
                Exception = "COMMUNICATION_FAILURE: not logged on"
                Return False
            End If
            Dim tcode As String = CStr(Exports("I_TCODE").Value)
            Dim data As Rows = Tables("T_BDCDATA").Rows
            Dim journal As String = Environment.GetEnvironmentVariable("SAP_RFC_JOURNAL")
            If String.IsNullOrEmpty(journal) Then journal = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".scangw", "sap-rfc-journal.txt")
            Directory.CreateDirectory(Path.GetDirectoryName(journal))
            Dim lines As New List(Of String) From {
                String.Format("{0:s} {1} I_TCODE={2} I_MODE={3} I_UPDATE={4} user={5}@{6}/{7}", Now, _name, tcode, Exports("I_MODE").Value, Exports("I_UPDATE").Value, _connection.User, _connection.ApplicationServer, _connection.Client)}
            For Each r In data
                lines.Add(String.Format("  {0}|{1}|{2}|{3}|{4}", r.Value("PROGRAM"), r.Value("DYNPRO"), r.Value("DYNBEGIN"), r.Value("FNAM"), r.Value("FVAL")))
            Next
            File.AppendAllLines(journal, lines)

            ' The messages answer what came in: an error without a transaction code, else one
            ' message per screen and one with the count of fields set.
            Dim messages As Rows = Tables("T_BDCMESSAGES").Rows
            messages.Clear()
            If String.IsNullOrWhiteSpace(tcode) Then
                AddMessage(messages, "E", "00", "002", "I_TCODE", "", "", "")
                Return True
            End If
            For Each screen In data.Where(Function(r) CStr(r.Value("DYNBEGIN")) = "X")
                AddMessage(messages, "S", "00", "344", CStr(screen.Value("PROGRAM")), CStr(screen.Value("DYNPRO")), "", "")
            Next
            Dim fields As Integer = data.Where(Function(r) CStr(r.Value("DYNBEGIN")) <> "X").Count()
            AddMessage(messages, "S", "00", "001", tcode, fields.ToString(), "", "")
            Return True
        End Function

        Private Shared Sub AddMessage(messages As Rows, typ As String, id As String, nr As String, v1 As String, v2 As String, v3 As String, v4 As String)
            Dim row As Row = messages.Add()
            row.Value("MSGTYP") = typ
            row.Value("MSGID") = id
            row.Value("MSGNR") = nr
            row.Value("MSGV1") = v1
            row.Value("MSGV2") = v2
            row.Value("MSGV3") = v3
            row.Value("MSGV4") = v4
        End Sub
    End Class
End Namespace
