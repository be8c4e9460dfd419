''' <summary>
''' Holds a shared Sap instance and message-box helpers for logging, reporting exceptions and
''' passing text through a translation step that returns its input unchanged.
''' </summary>
Module Module1


    Public server As Sap = New Sap()

    Public Enum LogTypes
        LogTypeError = 0
        LogTypAlarm
        LogTypWarning
        LogTypInformation
    End Enum

    ''' <summary>
    ''' Letters follow the LogTypes order, so a LogTypes value used as an index picks its letter,
    ''' e.g. LogTypWarning (2) gives "W".
    ''' </summary>
    Private sLogTypes As String() = {"E", "A", "W", "I"}

    Public Sub LogEntry(ByVal text As String, ByVal type As LogTypes)
        Try
            MsgBox(text)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Function translate(ByVal text As String) As String
        Return text


    End Function

    Public Sub ReportException(ByVal argumentex As Exception)
        MsgBox(argumentex.Message)
    End Sub

End Module
