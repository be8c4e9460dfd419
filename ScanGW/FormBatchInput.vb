' A Windows Forms dialog that edits a Scanner's batch-input recording. It loads tab-separated
' recorder lines or a saved XML .bdc file into bdcd, shows the steps in a grid, lets the user
' attach and test conversion rules on a step's value, and saves the result to a path stored on the
' scanner. Open it through ShowDialog(pScanner), because Load, SaveFile and RefreshConfigs all
' read _scanner. The text import runs on a separate STA thread and hands every change to bdcd and
' the grid back to the UI thread with Invoke. SAP access configs fill ComboBox1 and the parallel
' sapConfigs list, so a combo index selects the config whose Location is written to the scanner.
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Threading

''' <summary>
''' Interface to caputere the batch import configuration and to handle import from
''' BDC transaction recorder export file
''' </summary>
Public Class FormBatchInput
    ''' <summary>
    ''' This object is the grid's data source. Loading a .bdc file replaces it with a new object, so
    ''' rebuildGrid must run afterwards to rebind the grid.
    ''' </summary>
    Dim bdcd As New BDC_data
    Private WithEvents dataRFC As New ClassRFC
    Private config As BDC_data_struct
    Private _scanner As Scanner
#Region "Actions on Control Elements"

    ''' <summary>
    ''' Kept index-aligned with ComboBox1.Items: RefreshConfigs clears and fills both together, and
    ''' SelectedIndexChanged relies on item i matching config i.
    ''' </summary>
    Private sapConfigs As New List(Of Sap.SapConfig)

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Test call 
        If Not server.IsConnected Then
            server.Connect(False, False)
        End If
        If server.IsConnected Then
            Dim fn As String = MRegistry.GetGlobalParameter(MRegistry.GlobalParameter.CALL_TRANSACTION_FROM_TABLE)

            ' The RFC function name comes from the registry and is registered only for this call.
            ' The remove below runs whether or not Add succeeded.
            If dataRFC.Add(fn) Then
                Dim result As String
                ' Sends the current instructions with the text box content as the test input, and
                ' shows the returned message.
                result = dataRFC.SetParamsCALL_TRANSACTION_FROM_TABLE(bdcd, txtValue.Text, "N", "A")
                lblReturnMsg.Text = result
            End If
            dataRFC.remove(fn)
        End If
    End Sub

    Sub OpenFileDialog()
        OpenFileDialog1.FileName = "*.txt" ' Standardname

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            ' The form may have been closed while the dialog was open: there is nothing to fill.
            If Not IsHandleCreated Then Return

            ' The grid is bound to bdcd, so it is cleared on the UI thread, not on this worker
            ' thread.
            Me.Invoke(New MethodInvoker(Sub()
                                            bdcd.Clear()
                                        End Sub))
            Dim fileName As String
            fileName = OpenFileDialog1.FileName

            Try
                Using sr As New StreamReader(fileName)
                    Dim line As String
                    line = sr.ReadLine()
                    Do Until line Is Nothing
                        ' Invoke waits for the UI thread, so the captured line still holds the
                        ' current text when InterpretLine runs, before the next ReadLine replaces
                        ' it.
                        Me.Invoke(New MethodInvoker(Sub()
                                                        InterpretLine(line, bdcd)
                                                    End Sub))
                        line = sr.ReadLine()
                    Loop
                End Using
            Catch e As Exception
                ' Lines added before the failure stay in bdcd. The grid rebuild below still shows
                ' them.
                LogEntry("Opening File Error, " & e.Message, LogTypes.LogTypeError)
            End Try

        End If
        ' This runs even when the dialog is cancelled, so the grid is rebuilt from the current
        ' data, unless the form has been closed meanwhile.
        If Not IsHandleCreated Then Return
        Me.Invoke(New MethodInvoker(Sub()
                                        rebuildGrid()
                                    End Sub))
    End Sub

    Private Sub btnImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImport.Click
        ' The file dialog needs a single-threaded apartment, which a new thread does not have by
        ' default.
        Dim MyThread As New Thread(AddressOf OpenFileDialog)
        MyThread.SetApartmentState(ApartmentState.STA)
        MyThread.Start()
    End Sub

#End Region

#Region "Helper functions"

    Private Sub InterpretLine(xline As String, bdcd As BDC_data)
        Dim aline() As String
        ' The line must have at least five tab-separated columns. A shorter line throws inside
        ' Invoke, and the Try in OpenFileDialog catches it, which ends the import at that line.
        aline = Regex.Split(xline, ControlChars.Tab)
        Dim prog As String = aline(0).Trim
        Dim dynpro As String = aline(1).Trim
        Dim dynbegin As String = aline(2).Trim
        Dim fnam As String = aline(3).Trim
        Dim fval As String = aline(4).Trim
        bdcd.Add(prog, dynpro, dynbegin, fnam, fval)
        ' A step whose DYNBEGIN is "T" carries the transaction code in its field name, so the last
        ' such line sets TCode.
        If dynbegin = "T" Then
            bdcd.TCode = fnam
        End If

    End Sub

    ''' <summary>
    ''' Resetting DataSource makes the grid show the current bdcd object, including one that was
    ''' just replaced.
    ''' </summary>
    Private Sub rebuildGrid()
        Me.gridBDCdata.DataSource = bdcd.AllInstructions
        Me.gridBDCdata.Refresh()
        Me.txtTrx.Text = bdcd.TCode
    End Sub


    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveFile()
        Me.Close()
    End Sub

    Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        OpenFileDialog1.FileName = "*.bdc" ' Standardname

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            bdcd.Clear()
            Dim fileName As String
            fileName = OpenFileDialog1.FileName
            bdcd = BDC_CollectionSerialized.LoadXML(fileName)
            rebuildGrid()
        End If
    End Sub

    Private Sub FormBatchInput_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Creates the folder before RefreshConfigs reads it, because GetFiles throws when the
        ' folder is missing.
        Dim pfad = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TELMEDOR", "ScanGWK")
        If Not IO.Directory.Exists(pfad) Then
            IO.Directory.CreateDirectory(pfad)
        End If
        Dim fn As String = _scanner.BatchInputConfigPath

        If Not String.IsNullOrWhiteSpace(fn) Then
            If File.Exists(fn) Then
                bdcd = BDC_CollectionSerialized.LoadXML(fn)
                rebuildGrid()
            End If
        End If
        txtValue.Text = "Test value " & Now
        RefreshConfigs()
        Dim sapaccess = _scanner.SapAccessConfigPath
        If Not String.IsNullOrWhiteSpace(sapaccess) Then
            Dim SapConfig As Sap.SapConfig = Sap.SapConfig.LoadFromFile(sapaccess)
            ' Selects the first config whose Location starts with the stored one, ignoring case.
            ' Setting SelectedIndex raises SelectedIndexChanged, which writes that Location back
            ' to the scanner.
            For i = 0 To Me.ComboBox1.Items.Count - 1
                If Me.sapConfigs(i).Location.ToString.ToUpper.StartsWith(SapConfig.Location.ToUpper) Then
                    ComboBox1.SelectedIndex = i
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub btnSetValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetValue.Click
        Dim index As Integer = Me.gridBDCdata.CurrentRowIndex
        ' Without a marked line (nothing imported yet) there is no value to replace.
        If index < 0 Then Return
        Dim x As String
        Dim sfrm As New frmSelectConversion
        sfrm.ShowDialog()
        x = sfrm.contype
        If x <> "-" Then
            ' Column 4 holds the field value. Here it becomes the conversion type followed by the
            ' regex text. A type of "-" from the dialog leaves the value as it was.
            gridBDCdata.Item(index, 4) = sfrm.contype & sfrm.regextxt
        End If
        sfrm.Dispose()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim index As Integer = Me.gridBDCdata.CurrentRowIndex
        If index < 0 Then Return
        Dim x As String
        ' Applies the stored conversion rule to the test value, so the rule can be checked without
        ' calling SAP.
        x = ClassRFC.interpret(CStr(gridBDCdata.Item(index, 4)), txtValue.Text)
        MsgBox("Conversion result: " & x)

    End Sub

    Private Sub btnImportHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportHelp.Click
        System.Diagnostics.Process.Start("http://docs.example/de/component/content/article/2-uncategorised/31-birecord")
    End Sub

#End Region

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns the same Scanner that was passed in. SaveFile and the combo box change its two
    ''' config paths while the form is open.
    ''' </summary>
    Public Overloads Function ShowDialog(pScanner As Scanner) As Scanner
        _scanner = pScanner
        MyBase.ShowDialog()

        Return _scanner
    End Function

    Private Sub SaveFile()
        Dim pfad = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TELMEDOR", "ScanGWK")
        ' The default name is the scanner id, an underscore, a 14-digit year-to-second timestamp
        ' and ".bdc". An existing configured file is reused instead, so later saves overwrite it.
        Dim fn = Path.Combine(pfad, _scanner.ScannerId & "_" & Now.ToString("yyyyMMddHHmmss") & ".bdc")
        If File.Exists(_scanner.BatchInputConfigPath) Then
            fn = _scanner.BatchInputConfigPath
        End If

        If Not IO.Directory.Exists(pfad) Then
            IO.Directory.CreateDirectory(pfad)
        End If

        ' The transaction code comes from the text box, so a manual edit there overrides the code
        ' set by the import.
        bdcd.TCode = Me.txtTrx.Text
        BDC_CollectionSerialized.SaveXML(bdcd, fn)
        _scanner.BatchInputConfigPath = fn
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim sa As New FormSapAccess()
        sa.ShowDialog()
        RefreshConfigs()
    End Sub

    Public Sub RefreshConfigs()
        sapConfigs.Clear()
        ComboBox1.Items.Clear()
        Dim pfad = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TELMEDOR", "ScanGWK")
        ' Only files ending in ".SAPC", in any case, are loaded. Their order here decides the
        ' combo box order.
        Dim files = Directory.GetFiles(pfad)
        For index As Integer = 0 To files.Length - 1
            If files(index).ToUpper.EndsWith(".SAPC") Then
                Dim sapCfg = Sap.SapConfig.LoadFromFile(files(index))
                ComboBox1.Items.Add(sapCfg.SysId & " - " & sapCfg.Suser)
                sapConfigs.Add(sapCfg)
            End If
        Next

        Dim sapaccess = _scanner.SapAccessConfigPath

        If Not String.IsNullOrWhiteSpace(sapaccess) Then
            Dim sapCfg = Sap.SapConfig.LoadFromFile(sapaccess)
            For i = 0 To Me.ComboBox1.Items.Count - 1
                If Me.sapConfigs(i).Location.ToString.ToUpper.StartsWith(sapCfg.Location.ToUpper) Then
                    ComboBox1.SelectedIndex = i
                    Exit For
                End If
            Next
        End If


    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.SelectedIndex > -1 Then
            ' Stores the chosen config's file location on the scanner. A cleared selection (-1)
            ' leaves the stored path unchanged.
            _scanner.SapAccessConfigPath = sapConfigs.Item(ComboBox1.SelectedIndex).Location
        End If
    End Sub
End Class
