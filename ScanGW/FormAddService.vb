' Dialog that edits an existing scanner-gateway service or builds a new one, and hands the result
' back as a ServiceInformation. The constructor copies a given service's scanners into
' internalScanners and fills the controls. The Load handler then fixes the internal name, reads
' autostart and restart-on-failure from the live Windows service through sc, and picks a free
' default alias. While the dialog is open, every scanner edit goes into internalScanners, looked
' up by the case-insensitive ScannerId shown in ListBoxScanner. The ShowDialog overload builds a
' fresh ServiceInformation from the controls and that list, but only if the OK button cleared
' canceled, there is at least one scanner and the alias is not blank.
Imports System.ServiceProcess
''' <summary>
''' form to edit or create a new ScanGWK Service
''' </summary>
Public Class FormAddService


    ''' <summary>
    ''' internal list of scanners to add to the service
    ''' </summary>
    ''' <remarks></remarks>
    Private internalScanners As New List(Of Scanner)
	
	''' <summary>
    ''' instance of ServiceInformation (gets sent as param when opening this form to edit a existing one)
    ''' </summary>
    ''' <remarks></remarks>
    Private givenServiceInformation As ServiceInformation = Nothing
	
    ''' <summary>
    ''' created as "true" by default. gets set to false when the ok/save button is clicked
    ''' </summary>
    ''' <remarks></remarks>
    Private canceled As Boolean = True
    ''' <summary>
    ''' Internal service name. Load sets it to the existing ServiceName or to a generated one;
    ''' ShowDialog uses it for new services and Button3_Click passes it to the licence dialog.
    ''' </summary>
    Private preName As String
	
    ''' <summary>
    ''' Result of the licence dialog, passed unchanged into the ServiceInformation built by
    ''' ShowDialog.
    ''' </summary>
    Private response As String = Nothing
    ''' <summary>
    ''' Passed to FormLicence and into the ServiceInformation that ShowDialog builds.
    ''' </summary>
    Private kunde As String = Nothing
    ''' <summary>
    ''' Passing Nothing opens the dialog in create mode; a ServiceInformation opens it in edit mode,
    ''' with the button text changed to Save.
    ''' </summary>
    Public Sub New(ByVal pService As ServiceInformation)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        If Not IsNothing(pService) Then
            Me.ButtonAdd.Text = "Save"
            givenServiceInformation = pService
            ' A copy, so edits that end in Cancel leave the given service's scanners as they were.
            internalScanners = New List(Of Scanner)(pService.ScannerIds)
            RefreshScanners()
            Me.TextBoxServiceAlias.Text = pService.ServiceAlias
            ' Maps the stored level to combo item text. A level not listed here leaves no
            ' selection, and Load then falls back to index 0.
            Select Case pService.LogLevel
                Case MRegistry.ELogLevel.All
                    SelectValue("All")
                Case MRegistry.ELogLevel.Errors
                    SelectValue("Error")
                Case MRegistry.ELogLevel.Warnings
                    SelectValue("Warning")
                Case MRegistry.ELogLevel.Information
                    SelectValue("Information")
                Case MRegistry.ELogLevel.None
                    SelectValue("None")
            End Select

            Me.CheckBoxTestTrigger.Checked = pService.TestTrigger
            ' Shown as text; ShowDialog parses it back and uses 1000 if it is not an integer.
            Me.TextBoxTriggerInterval.Text = pService.TriggerInterval.ToString()

        End If

    End Sub

    ''' <summary>
    ''' Selects the first combo item whose text equals pValue, ignoring case. If nothing matches,
    ''' the selection stays as it was.
    ''' </summary>
    Private Sub SelectValue(ByVal pValue As String)
        For i As Integer = 0 To Me.ComboBoxLogLevel.Items.Count - 1
            If pValue.ToUpper() = Me.ComboBoxLogLevel.Items(i).ToString.ToUpper Then
                Me.ComboBoxLogLevel.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub


    ''' <summary>
    ''' opens a new dialog and returns it also
    ''' </summary>
    ''' <returns>the created Scannerobject</returns>
    ''' <remarks></remarks>
    Public Overloads Function ShowDialog() As ServiceInformation

        ' Blocks until the form closes. canceled is still True unless ButtonAdd_Click passed
        ' validation, so closing by Cancel or the window button yields Nothing.
        MyBase.ShowDialog()
        If Not canceled Then

            ' Both conditions are checked silently: an empty scanner list or a blank alias also
            ' returns Nothing, even after Save.
            If internalScanners.Count > 0 And Not String.IsNullOrWhiteSpace(Me.TextBoxServiceAlias.Text) Then
                Dim name As String
                ' Edit mode keeps the existing service name; create mode uses the generated
                ' preName from Load.
                If Not IsNothing(givenServiceInformation) Then
                    name = givenServiceInformation.ServiceName
                Else
                    name = preName
                End If
                Dim pTriggerInt As Integer = 0
                ' ButtonAdd_Click only validates the interval when the test trigger is checked, so
                ' with it unchecked, text such as "abc" reaches here and becomes 1000.
                If Not Int32.TryParse(TextBoxTriggerInterval.Text, pTriggerInt) Then
                    pTriggerInt = 1000
                End If

                Return New ServiceInformation(name, MRegistry.ConvertLogLevel(Me.ComboBoxLogLevel.Text), internalScanners, Me.TextBoxServiceAlias.Text, ServiceInformation.ConvertServiceAccess(Me.ComboBox1.Text), response, kunde, MRegistry.KundeName, Me.CheckBoxTestTrigger.Checked, pTriggerInt, CheckBoxRestartOnFailure.Checked, CheckBoxAutoStart.Checked)
            End If
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' executes command in cmd.exe
    ''' </summary>
    ''' <param name="command">command to execute</param>
    ''' <returns>cmd.exe output, not triggered to stdout</returns>
    Private Function ExecuteCommand(command As String) As String
        ' Runs the command through cmd /c with no window and captures only standard output;
        ' standard error is not redirected.
        Dim myProcessStartInfo As New ProcessStartInfo("cmd.exe", "/c " & command) With {
            .CreateNoWindow = True,
            .Verb = "runas",
            .WindowStyle = ProcessWindowStyle.Hidden,
            .RedirectStandardOutput = True,
            .UseShellExecute = False
        }
        Using proc As New Process With {
            .StartInfo = myProcessStartInfo
        }
        ' Polls every 50 ms, calling DoEvents so the dialog keeps painting and handling input
        ' while sc runs; the full output is read once the process has exited.
        proc.Start()

        While Not proc.HasExited
            Threading.Thread.Sleep(50)
            Application.DoEvents()
        End While
        Return proc.StandardOutput.ReadToEnd()
        End Using
    End Function

    ''' <summary>
    ''' true if the servicename holds no characters that cmd.exe would interpret
    ''' </summary>
    ''' <param name="serviceName">servicename</param>
    ''' <returns></returns>
    Private Function IsSafeServiceName(serviceName As String) As Boolean
        ' Rejects names containing any cmd metacharacter in the list, because the name is pasted
        ' into the command line. A Nothing name counts as acceptable.
        Return serviceName Is Nothing OrElse serviceName.IndexOfAny("&|<>^()""%!".ToCharArray()) < 0
    End Function

    ''' <summary>
    ''' checks if failure action is set for a given servicename
    ''' calls "sc qfailure {servicename}" in cmd
    ''' </summary>
    ''' <param name="serviceName">servicename</param>
    ''' <returns></returns>
    Private Function HasFailureSet(serviceName As String) As Boolean
        ' A rejected name reports False without running sc, so the checkbox shows unchecked.
        If Not IsSafeServiceName(serviceName) Then
            Return False
        End If
        ' Looks for the FAILURE_ACTIONS text in sc's output for this service.
        Return ExecuteCommand(String.Format("sc qfailure {0}", serviceName)).Contains("FAILURE_ACTIONS")
    End Function

    ''' <summary>
    ''' checks if startup value is set for given servicename
    ''' calls "sc qc {servicename}" in cmd
    ''' </summary>
    ''' <param name="serviceName"></param>
    ''' <returns></returns>
    Private Function IsAutostartEnabled(serviceName As String) As Boolean
        ' Same guard as HasFailureSet: a rejected name reads as not autostarting.
        If Not IsSafeServiceName(serviceName) Then
            Return False
        End If
        ' Looks for AUTO_START in the start type reported by sc's configuration output.
        Return ExecuteCommand(String.Format("sc qc {0}", serviceName)).Contains("AUTO_START")
    End Function

    ''' <summary>
    ''' Runs after the constructor, so it sees givenServiceInformation and any alias or log level
    ''' that edit mode already filled in.
    ''' </summary>
    Private Sub FormAddService_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not IsNothing(givenServiceInformation) Then
            If Not IsNothing(givenServiceInformation.ServiceName) Then
                preName = givenServiceInformation.ServiceName

                ' The checkboxes reflect the installed Windows service as it is now, not values
                ' stored in ServiceInformation.
                CheckBoxAutoStart.Checked = IsAutostartEnabled(preName)
                CheckBoxRestartOnFailure.Checked = HasFailureSet(preName)

                If Lizenz.CheckKey(givenServiceInformation.LicenceKey, givenServiceInformation.Kunde, givenServiceInformation.KundeName) = True Then
                    Me.Label1.Text = "Licenced"
                Else
                    Me.Label1.Text = "Not licenced"
                End If

            Else
                ' New name is SCANGWK followed by the 14-digit local time down to the second.
                preName = "SCANGWK" + Now.ToString("yyyyMMddHHmmss")
            End If
        Else
            preName = "SCANGWK" + Now.ToString("yyyyMMddHHmmss")
        End If

        Me.LabelInternalName.Text = preName

        ' Covers create mode and a log level that SelectValue could not match.
        If Me.ComboBoxLogLevel.SelectedIndex = -1 Then
            Me.ComboBoxLogLevel.SelectedIndex = 0
        End If

        ' Only when no alias is set: tries ScanGWK1, ScanGWK2, … until no existing service alias
        ' equals the candidate, ignoring case.
        If String.IsNullOrWhiteSpace(Me.TextBoxServiceAlias.Text) Then
            'SetAliasName
            Dim sInfos As List(Of ServiceInformation) = ServiceInformation.GetAllServiceInformation()
            Dim tDefault As String = "ScanGWK"
            Dim iDefaultLength As Integer = tDefault.Length

            tDefault += "1"

            Dim pAscending As Boolean = False
            Dim iTmp As Integer = 0
            Do While pAscending = False
                iTmp = 0
                For i As Integer = 0 To sInfos.Count - 1
                    ' iTmp counts aliases that differ from the candidate, so it equals
                    ' sInfos.Count only when the candidate is free. Example: with aliases ScanGWK1
                    ' and scanGWK2, ScanGWK1 and ScanGWK2 each fail, and ScanGWK3 is chosen.
                    If sInfos(i).ServiceAlias.ToUpper() <> tDefault.ToUpper() Then
                        iTmp += 1
                    End If
                Next
                If sInfos.Count = iTmp Then
                    pAscending = True
                Else
                    pAscending = False
                    ' Takes the digits after the 7-character prefix, adds one and rebuilds the
                    ' candidate.
                    tDefault = "ScanGWK" + (CInt(tDefault.Substring(iDefaultLength, tDefault.Length - iDefaultLength)) + 1).ToString()
                End If
            Loop
            Me.TextBoxServiceAlias.Text = tDefault
        End If

        ' The access combo stays disabled until at least one scanner exists.
        If internalScanners.Count > 0 Then
            Me.ComboBox1.Enabled = True
        End If

        Me.Button1.Select()

    End Sub

    ''' <summary>
    ''' opens a new FormAddScanner and adds that scanner to the internal list
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' FormAddScanner's own ShowDialog returns the new Scanner, or Nothing when it yields none.
        Dim form As New FormAddScanner
        Dim pScanner As Scanner = form.ShowDialog
        If Not IsNothing(pScanner) Then
            If Not IsNothing(pScanner.ScannerId) Then
                ' The list is not checked for an id already present, and every id-based lookup
                ' below stops at the first match.
                Me.internalScanners.Add(pScanner)
                Me.ComboBox1.Enabled = True
                RefreshScanners()
            End If
        End If

    End Sub

    ''' <summary>
    ''' iterates over the internal scanner list and fills the listbox
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshScanners()
        ' Clear resets the selection, so the first item is reselected afterwards. That fires
        ' SelectedIndexChanged, which syncs ComboBox1 with the selected scanner.
        Me.ListBoxScanner.Items.Clear()
        For i As Integer = 0 To Me.internalScanners.Count - 1
            Me.ListBoxScanner.Items.Add(Me.internalScanners.Item(i).ScannerId)
        Next
        If Me.ListBoxScanner.SelectedIndex < 0 And Me.ListBoxScanner.Items.Count > 0 Then
            Me.ListBoxScanner.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' removes an selected Scanner from the listbox
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Matches the selected text against ScannerIds, ignoring case, and removes the first
        ' match. Exit For is required because RemoveAt shortens the list while the loop bound was
        ' fixed at its start.
        If Me.ListBoxScanner.SelectedIndex > -1 Then
            For i As Integer = 0 To Me.internalScanners.Count - 1
                If Me.ListBoxScanner.SelectedItem.ToString.ToUpper = Me.internalScanners.Item(i).ScannerId.ToUpper Then
                    Me.internalScanners.RemoveAt(i)
                    RefreshScanners()
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' saves the inputdata and closes the form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ButtonAdd_Click(sender As Object, e As EventArgs) Handles ButtonAdd.Click

        ' Check if Test Trigger is checked and validate the entered interval
        Dim triggerInterval As Integer = 0
        ' The interval must parse and be above zero; for example "0" or "abc" shows the message
        ' and keeps the dialog open with canceled still True.
        If CheckBoxTestTrigger.Checked And (Not Integer.TryParse(TextBoxTriggerInterval.Text, triggerInterval) OrElse triggerInterval <= 0) Then
            MessageBox.Show("Test Trigger is activated but the entered interval is invalid. Please enter a valid interval for the Test Trigger.")
            Return
        End If

        canceled = False
        Close()
    End Sub

    ''' <summary>
    ''' Opens the batch input configuration of the selected scanner.
    ''' </summary>
    Private Sub ButtonBatchInput_Click(sender As Object, e As EventArgs) Handles ButtonBatchInput.Click
        ' Finds the selected scanner by id, lets FormBatchInput edit it, then stores whatever that
        ' dialog returns at the same list position.
        If Me.ListBoxScanner.SelectedIndex > -1 Then

            Dim pSName As String = Me.ListBoxScanner.Text
            Dim pScanner As Scanner = Nothing
            For zst As Integer = 0 To Me.internalScanners.Count - 1
                If Me.internalScanners.Item(zst).ScannerId.ToLower = pSName.ToLower Then
                    pScanner = Me.internalScanners(zst)
                    Exit For
                End If
            Next
            If Not IsNothing(pScanner) Then
                Dim form As New FormBatchInput
                Dim pScan As Scanner = form.ShowDialog(pScanner)
                ' IndexOf compares with the scanner's equality, so it finds the same object just
                ' located in the loop.
                Dim index As Integer = Me.internalScanners.IndexOf(pScanner)
                If index > -1 Then
                    Me.internalScanners.Item(index) = pScan
                Else
                    MsgBox("change couldnt be saved.")
                End If

            Else
                MsgBox("No valid scanner selected")
            End If
        End If
    End Sub

    ''' <summary>
    ''' get current selectedItem from the ListBoxScanner
    ''' </summary>
    ''' <returns>selected Scanner or Nothing if Nothing was selected</returns>
    ''' <remarks></remarks>
    Public Function GetSelectedScanner() As Scanner
        ' Returns the list element itself, not a copy of it, so callers that change its properties
        ' change internalScanners directly.
        GetSelectedScanner = Nothing
        If Me.ListBoxScanner.SelectedIndex > -1 Then

            For zst As Integer = 0 To Me.internalScanners.Count - 1
                ' Uses the listbox text, which is the ScannerId, rather than SelectedIndex to find
                ' the scanner.
                If Me.ListBoxScanner.Text.ToUpper = Me.internalScanners(zst).ScannerId.ToUpper Then
                    GetSelectedScanner = Me.internalScanners(zst)
                    Exit For
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' sets Scanner to a scanner with the same Scannerid in the internal list
    ''' </summary>
    ''' <param name="pScanner">Scanner to update</param>
    ''' <remarks></remarks>
    Public Sub SetSelectedScanner(ByVal pScanner As Scanner)
        ' Replaces the first entry whose id matches the selected text, ignoring case; nothing
        ' happens when no item is selected.
        If (Me.ListBoxScanner.SelectedIndex > -1) Then
            For iCount1 As Integer = 0 To Me.internalScanners.Count - 1
                If Me.ListBoxScanner.Text.ToUpper = Me.internalScanners.Item(iCount1).ScannerId.ToUpper Then
                    Me.internalScanners(iCount1) = pScanner
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same selection rule as the end of RefreshScanners.
    ''' </summary>
    Private Sub ListBoxScanner_ControlAdded(sender As Object, e As ControlEventArgs) Handles ListBoxScanner.ControlAdded
        If Me.ListBoxScanner.SelectedIndex < 0 And Me.ListBoxScanner.Items.Count > 0 Then
            Me.ListBoxScanner.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Same selection rule as the end of RefreshScanners.
    ''' </summary>
    Private Sub ListBoxScanner_ControlRemoved(sender As Object, e As ControlEventArgs) Handles ListBoxScanner.ControlRemoved
        If Me.ListBoxScanner.SelectedIndex < 0 And Me.ListBoxScanner.Items.Count > 0 Then
            Me.ListBoxScanner.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Shows the selected scanner's access mode: BatchInput is item 0, WebService is item 1, and
    ''' any other value shows item 0. When this changes the index, ComboBox1_SelectedIndexChanged
    ''' runs and writes the matching Access back onto the scanner.
    ''' </summary>
    Private Sub ListBoxScanner_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxScanner.SelectedIndexChanged
        Dim pScanner As Scanner = Me.GetSelectedScanner
        If Not IsNothing(pScanner) Then
            Select Case pScanner.Access
                Case EServiceAccess.BatchInput
                    Me.ComboBox1.SelectedIndex = 0
                Case EServiceAccess.WebService
                    Me.ComboBox1.SelectedIndex = 1
                Case Else
                    Me.ComboBox1.SelectedIndex = 0
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Writes the chosen mode onto the selected scanner and shows either the batch input button or
    ''' the web service field.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim pScanner As Scanner = Me.GetSelectedScanner
        If Not IsNothing(pScanner) Then
            Select Case Me.ComboBox1.SelectedIndex
                Case 0
                    pScanner.Access = EServiceAccess.BatchInput
                    Me.TextBoxWebservice.Visible = False
                    Me.LabelWebService.Visible = False
                    Me.ButtonBatchInput.Visible = True
                Case 1
                    pScanner.Access = EServiceAccess.WebService
                    Me.TextBoxWebservice.Visible = True
                    Me.LabelWebService.Visible = True
                    Me.ButtonBatchInput.Visible = False
                    Try
                        ' Setting the text fires TextBoxWebservice_TextChanged, which writes the
                        ' same value back into the scanner. If reading WebService throws, the box
                        ' keeps its previous text.
                        Me.TextBoxWebservice.Text = pScanner.WebService
                    Catch ex As Exception

                    End Try
                ' Any other index, including -1, is treated the same as WebService.
                Case Else
                    pScanner.Access = EServiceAccess.WebService
                    Me.TextBoxWebservice.Visible = True
                    Me.LabelWebService.Visible = True
                    Me.ButtonBatchInput.Visible = False
                    Try
                        Me.TextBoxWebservice.Text = pScanner.WebService
                    Catch ex As Exception

                    End Try
            End Select
            ' pScanner is already the list element, so this stores the same object back in the
            ' same slot.
            Call SetSelectedScanner(pScanner)
        End If
    End Sub

    ''' <summary>
    ''' Copies each edit of the web service text straight into the selected scanner in
    ''' internalScanners.
    ''' </summary>
    Private Sub TextBoxWebservice_TextChanged(sender As Object, e As EventArgs) Handles TextBoxWebservice.TextChanged
        If Me.ListBoxScanner.SelectedIndex > -1 Then
            Dim pScanner As Scanner = Me.GetSelectedScanner
            Dim index As Integer = Me.internalScanners.IndexOf(pScanner)
            pScanner.WebService = Me.TextBoxWebservice.Text
            Me.internalScanners.Item(index) = pScanner
        End If

    End Sub

    ''' <summary>
    ''' Setting canceled back to True makes ShowDialog return Nothing even if an earlier Save
    ''' attempt failed validation.
    ''' </summary>
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.canceled = True
        Me.Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        ' Opens the licence dialog for this service's internal name; its return value is kept in
        ' response for ShowDialog. The label then follows Lizenz.Licensed, not the key check used
        ' in Load.
        Dim pDialog As New FormLicence
        response = pDialog.ShowDialog(kunde, Me.preName)
        If Lizenz.Licensed = True Then
            Me.Label1.Text = "Licenced"
        Else
            Me.Label1.Text = "Not licenced"
        End If


    End Sub
End Class
