''' <summary>
''' Runs a remote SAP function that executes a transaction from a table of screen instructions,
''' using the late-bound COM collection "SAP.Functions". Add binds the collection to the connection
''' held by server and keeps the returned function object in msapRFC.
''' SetParamsCALL_TRANSACTION_FROM_TABLE then fills I_TCODE, I_MODE, I_UPDATE and T_BDCDATA on that
''' object, calls it, and joins the rows of T_BDCMESSAGES into one result string. Each instruction's
''' FVAL first passes through interpret, which swaps placeholders for the caller's value, the
''' current time or date, or a regex match taken from that value. Add must have succeeded first,
''' because the setter works on the object Add stored.
''' </summary>
Public Class ClassRFC

    ''' <summary>
    ''' Function object from the last successful Add; isOK and the setter depend on it.
    ''' </summary>
    Private msapRFC
    ''' <summary>
    ''' Function collection created in the constructor and bound to a connection in Add.
    ''' </summary>
    Private msapRFCC
    Event FetchInProgress(ByVal lngRecord As Long, ByVal blnCancel As Boolean)
    Event FetchComplete(ByVal lngRecords As Long)
    Event BAPIStatus(ByVal strType As String, ByVal strMessage As String)

    Public Sub New()
        ' Late-bound COM creation, so it throws if the component is not registered on the machine.
        msapRFCC = CreateObject("SAP.Functions")
    End Sub

    ''' <summary>
    ''' True once Add has stored a function object; nothing in this class sets it back to Nothing.
    ''' </summary>
    ReadOnly Property isOK() As Boolean
        Get
            If Not msapRFC Is Nothing Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Function Add(ByVal strRFCName As String) As Boolean
        Try
            If server.IsConnected Then
                msapRFCC.Connection = server.Connection2
                ' The object returned here is the one the setter fills and calls.
                msapRFC = msapRFCC.Add(strRFCName)
                msapRFCC.Add(strRFCName)
                Add = True
            Else
                MsgBox("clsRFCNotConnected")
                Add = False
            End If
        Catch ex As Exception
            ' Any failure, including a COM error for an unknown function name, yields False with
            ' no message.
            Add = False
        End Try
    End Function

    Sub remove(ByVal strRFCName As String)
        msapRFCC.Remove(strRFCName)
    End Sub

    Function SetParamsCALL_TRANSACTION_FROM_TABLE(ByVal bdc_data As BDC_data, ByVal XValue As String, Optional ByVal mode As String = "N", Optional update As String = "A") As String

        Dim msapImportTcode
        Dim msapImportMode
        Dim msapImportUpdate
        Dim msapTable
        Dim msapTable2

        'Tcode importieren
        If msapRFC.Exception.ToString() <> "" Then
            MsgBox("RFC Exception raised: " & msapRFC.Exception.ToString())
        End If

        msapImportTcode = msapRFC.Exports("I_TCODE")
        msapImportMode = msapRFC.Exports("I_MODE")
        msapImportUpdate = msapRFC.Exports("I_UPDATE")
        msapTable = msapRFC.Tables("T_BDCDATA")
        msapTable2 = msapRFC.Tables("T_BDCMESSAGES")
        msapTable2.refresh
        'Parameter übergeben
        If msapRFC.Exception.ToString() <> "" Then
            MsgBox("RFC Exception raised: " & msapRFC.Exception.ToString())
        End If
        msapImportTcode.value = bdc_data.TCode
        msapImportMode.value = mode
        msapImportUpdate.value = update

        'Tabelle füllen
        Dim RowC As Integer = 1
        For Each bdc_instruction As BDCInstruction In bdc_data.AllInstructions
            msapTable.Rows.Add
            msapTable.Rows(RowC).value("PROGRAM") = bdc_instruction.PROGRAM
            msapTable.Rows(RowC).value("DYNPRO") = bdc_instruction.DYNPRO
            msapTable.Rows(RowC).value("DYNBEGIN") = bdc_instruction.DYNBEGIN
            msapTable.Rows(RowC).value("FNAM") = bdc_instruction.FNAM
            ' For example, FVAL "%VALUE%" with XValue "4711" puts "4711" into the field.
            Dim FVAL As String = interpret(bdc_instruction.FVAL, XValue)
            msapTable.Rows(RowC).value("FVAL") = FVAL
            RowC = RowC + 1
        Next

        'RFC ausführen
        If msapRFC.Exception.ToString() <> "" Then
            MsgBox("RFC Exception raised: " & msapRFC.Exception.ToString())
        End If

        msapRFC.Call

        'Returnwerte abholen
        SetParamsCALL_TRANSACTION_FROM_TABLE = "Called "
        If msapRFC.Exception.ToString() <> "" Then
            ' On an exception, its text replaces the whole result and the message rows are not
            ' read.
            SetParamsCALL_TRANSACTION_FROM_TABLE = "RFC Exception raised: " & msapRFC.Exception.ToString()
        Else
            If Not IsNothing(msapTable2) Then
                Dim i As Object
                For i = 1 To msapTable2.RowCount
                    SetParamsCALL_TRANSACTION_FROM_TABLE &= " "
                    SetParamsCALL_TRANSACTION_FROM_TABLE &= msapTable2.Rows(i).Value("MSGTYP")
                    SetParamsCALL_TRANSACTION_FROM_TABLE &= " "
                    SetParamsCALL_TRANSACTION_FROM_TABLE &= msapTable2.Rows(i).Value("MSGID")
                    SetParamsCALL_TRANSACTION_FROM_TABLE &= " "
                    SetParamsCALL_TRANSACTION_FROM_TABLE &= msapTable2.Rows(i).Value("MSGNR")
                    SetParamsCALL_TRANSACTION_FROM_TABLE &= " "
                    SetParamsCALL_TRANSACTION_FROM_TABLE &= msapTable2.Rows(i).Value("MSGV1")
                    SetParamsCALL_TRANSACTION_FROM_TABLE &= " "
                    SetParamsCALL_TRANSACTION_FROM_TABLE &= msapTable2.Rows(i).Value("MSGV2")
                    SetParamsCALL_TRANSACTION_FROM_TABLE &= " "
                    SetParamsCALL_TRANSACTION_FROM_TABLE &= msapTable2.Rows(i).Value("MSGV3")
                    SetParamsCALL_TRANSACTION_FROM_TABLE &= " "
                    SetParamsCALL_TRANSACTION_FROM_TABLE &= msapTable2.Rows(i).Value("MSGV4")
                Next
            End If
        End If

        ' Drops the COM references to the parameters and tables before returning.
        msapImportTcode = Nothing
        msapImportMode = Nothing
        msapImportUpdate = Nothing
        msapTable = Nothing
        msapTable2 = Nothing
        Return SetParamsCALL_TRANSACTION_FROM_TABLE

    End Function

    Public Shared Function interpret(FVAL As String, XValue As String) As String
        Try
            ' Exact tokens are tested before the length check, which keeps Substring(0, 7) below
            ' from failing on short strings.
            If FVAL = "%VALUE%" Then
                Return XValue
            ElseIf FVAL = "%TIME%" Then
                Return DateTime.Now.ToString("HH:mm:ss")
            ElseIf FVAL = "%MTIME%" Then
                Return DateTime.Now.ToString("HH:mm")
            ElseIf FVAL = "%DATE%" Then
                ' Gives day.month.year with two-digit day and month; %SDATE% gives yearmonthday
                ' without separators.
                Return Format(Today.Day, "00") & "." & Format(Month(Today), "00") & "." & Year(Today)
            ElseIf FVAL = "%SDATE%" Then
                Return Year(Today) & Format(Month(Today), "00") & Format(Today.Day, "00")
            ElseIf FVAL.Length < 7 Then
                Return FVAL
            ElseIf FVAL.Substring(0, 7) = "%REGEX%" Then
                ' Returns the first match of the pattern in XValue, or an empty string when
                ' nothing matches.
                Dim regex As String = FVAL.Substring(7, FVAL.Length - 7)
                Return (System.Text.RegularExpressions.Regex.Match(XValue, regex)).Value
            ElseIf FVAL.Substring(0, 7) = "%REGEX:" Then
                ' For "%REGEX:2%\d+" the text after the prefix is "2%\d+", the "%" is at index 1,
                ' the group becomes 2 and the pattern "\d+" starts at 8 + 1 = 9; with XValue "10
                ' 20 30" this returns the third match, "30".
                Dim index As Integer = FVAL.Substring(7, FVAL.Length - 7).IndexOf("%")
                Dim group As Integer = FVAL.Substring(7, index)
                Dim regex As String = FVAL.Substring(8 + index, FVAL.Length - (8 + index))
                Return (System.Text.RegularExpressions.Regex.Matches(XValue, regex))(group).Value
            Else
                Return FVAL
            End If
        Catch ex As Exception
            ' A bad pattern, a missing "%" or an index beyond the match count lands here, and the
            ' field receives "********".
            LogEntry(ex.Message, LogTypes.LogTypeError)
            Return "********"
        End Try
    End Function
End Class
