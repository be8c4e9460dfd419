' Lists entries of the event log named by sLog as message and write time, optionally only those of
' one service. A ServiceInformation given to the constructor turns that filter on; Load registers
' the event source if needed, sizes the window and fills the list, and Button1 reloads it on
' demand.
Imports System.Diagnostics

Public Class FormLog
    Private sSource As String = "Keyence Scanner Service"
    Private sLog As String = "KeyenceScanner"
    Private sEvent As String = "Service Events"
    Private _information As ServiceInformation = Nothing

    Public Sub New(Optional pServiceInformation As ServiceInformation = Nothing)
        Me.InitializeComponent()
        If IsNothing(pServiceInformation) = False Then
            _information = pServiceInformation
            Label1.Text = "Filter: " + pServiceInformation.ServiceAlias
        Else
            Label1.Text = "All entries"
        End If
    End Sub

    Private Sub FormLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Setting Size raises Resize, which lays the list out for this 400 by 400 window.
        Me.Size = New System.Drawing.Size(400, 400)

        ' CreateEventSource also creates the sLog log when it is missing, so LoadLog can find it
        ' by display name.
        If EventLog.SourceExists(sSource) = False Then
            EventLog.CreateEventSource(sSource, sLog)
        End If
        Me.LoadLog()
    End Sub

    Private Sub FormLog_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' At 400 by 400 the list becomes 360 by 316, and each column gets 360 / 2 - 2 = 178
        ' pixels.
        ListView1.Size = New System.Drawing.Size(Me.Size.Width - 40, Me.Size.Height - 60 - 24)
        ListView1.Columns(0).Width = CInt((ListView1.Width / 2) - 2)
        ListView1.Columns(1).Width = CInt((ListView1.Width / 2) - 2)
    End Sub

    Sub LoadLog()
        ListView1.Items.Clear()
        Dim tEventLogs() As EventLog = EventLog.GetEventLogs()


        Dim tEventLog As EventLog = Nothing
        ' The first log whose display name equals sLog is read; if none matches, the list stays
        ' empty.
        For ii As Integer = 0 To tEventLogs.Count - 1
            If tEventLogs(ii).LogDisplayName = sLog Then
                tEventLog = tEventLogs(ii)
                Exit For
            End If
        Next

        If IsNothing(tEventLog) = False Then
            For ii As Integer = 0 To tEventLog.Entries.Count - 1
                ' Without a filter every entry is shown unchanged, its time formatted as
                ' day.month.year with a 24-hour clock.
                If IsNothing(_information) Then
                    ListView1.Items.Add(tEventLog.Entries(ii).Message).SubItems.Add(tEventLog.Entries(ii).TimeWritten.ToString("dd.MM.yyyy HH:mm:ss"))
                Else
                    ' Case-insensitive prefix test: for service name "ScanA", the message "SCANA
                    ' started" matches and is shown as "started".
                    If tEventLog.Entries(ii).Message.ToUpper.StartsWith(_information.ServiceName.ToUpper) Then
                        Dim tMessage As String = tEventLog.Entries(ii).Message
                        ' The leading name is cut off, in whatever case it was written, and then
                        ' the single separator character that followed it, if any.
                        tMessage = tMessage.Substring(_information.ServiceName.Length)
                        If tMessage.Length > 0 Then tMessage = tMessage.Substring(1)
                        ListView1.Items.Add(tMessage).SubItems.Add(tEventLog.Entries(ii).TimeWritten.ToString("dd.MM.yyyy HH:mm:ss"))

                    End If
                End If
            Next
        End If
        ' Every returned EventLog is disposed, the one read included, only after its entries have
        ' been copied into the list.
        For Each log As EventLog In tEventLogs
            log.Dispose()
        Next

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        LoadLog()
    End Sub
End Class
