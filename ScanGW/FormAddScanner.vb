' A dialog for adding a scanner: the user either picks a reader from a network search or types an
' address by hand, and the overloaded ShowDialog turns the form's fields into a Scanner once the
' window closes. Load runs the search and hides the inputs, and a one-shot timer shows them five
' seconds later. CheckBox1 switches between the search list and the manual address group. In
' manual mode the Add handler probes the address through TestIpEndPoint, and it stores the chosen
' name in returnScannerName before clearing isCanceled. ShowDialog reads those two fields only
' after the modal loop returns.
Imports TELMEDOR.Lib.Scanner
Imports System.Net

Public Class FormAddScanner

    ' Only the Add handler clears it, so a close by the window frame counts as cancel.
    Dim isCanceled As Boolean = True

    Dim _syncContext As WindowsFormsSynchronizationContext = Nothing


    ''' <summary>
    ''' Returns Nothing when the dialog is cancelled, or when list mode has empty combo text;
    ''' because this check runs after closing, the caller must reopen the dialog to retry. In list
    ''' mode the id is the name box, or the IP text when the name is blank.
    ''' </summary>
    Public Overloads Function ShowDialog() As Scanner
        MyBase.ShowDialog()

        If Not isCanceled Then
            If CheckBox1.Checked = False AndAlso String.IsNullOrWhiteSpace(ComboBoxScannerId.Text) Then
                MsgBox("The ScannerId-Value is empty. Please try again.")
                Return Nothing
            Else
                Dim newScanner As Scanner = Nothing
                If CheckBox1.Checked Then
                    ' In manual mode the id comes only from returnScannerName, which the Add
                    ' handler sets before it closes the form.
                    newScanner.ScannerId = returnScannerName
                    newScanner.IpAddress = TextBoxIpAddress.Text
                    newScanner.Port = TextBoxPort.Text
                Else
                    newScanner.ScannerId = If(Not String.IsNullOrWhiteSpace(TextBoxName.Text), TextBoxName.Text, TextBoxIpAddress.Text)
                    newScanner.IpAddress = TextBoxIpAddress.Text
                    newScanner.Port = TextBoxPort.Text
                End If
                Return newScanner
            End If
        Else
            Return Nothing
        End If
    End Function


    Private Sub FormAddScanner_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _syncContext = WindowsFormsSynchronizationContext.Current

        ' The inputs stay hidden so nothing can be chosen until Timer1 reveals them.
        ComboBoxScannerId.Visible = False
        ButtonAdd.Visible = False
        ButtonCancel.Visible = False
        LabelScannerId.Visible = False
        CheckBox1.Visible = False
        GroupBox1.Visible = False

        ' The search runs on the UI thread inside Load. Its items are later used by TestIpEndPoint
        ' to look up names and by the selection handler to fill the text boxes.
        For Each foundScanner As KeyenceScanner.KeyenceScanner In KeyenceScanner.KeyenceScanner.DiscoverScannersStatic()
            ComboBoxScannerId.Items.Add(foundScanner)
        Next

        Timer1.Interval = 5000
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' In list mode this closes without checks, because ShowDialog does the validation. In manual
    ''' mode an unreachable scanner needs a typed name plus a Yes; answering No, or Cancel at the
    ''' name prompt, leaves the dialog open.
    ''' </summary>
    Private Sub ButtonAdd_Click(sender As Object, e As EventArgs) Handles ButtonAdd.Click

        If CheckBox1.Checked Then
            Dim scannerName As String = String.Empty

            ' Silent, so an unparsable IP shows no message here and is treated like a failed
            ' connection.
            If Not TestIpEndPoint(TextBoxIpAddress.Text, TextBoxPort.Text, scannerName, True) Then
                If String.IsNullOrWhiteSpace(TextBoxName.Text) Then
                    MessageBox.Show("Cannot connect to scanner to receive scanner name and none is manually provided. Please Enter the correct scanner name.")
                    TextBoxName.Focus()
                    Return
                End If
                Dim userWantsToSave As DialogResult = MessageBox.Show("Cannot connect to the scanner. Do you want to save anyway? Make sure to that the given scanner name is correct!", "Connection Error", MessageBoxButtons.YesNo)
                If userWantsToSave = DialogResult.Yes Then
                    returnScannerName = TextBoxName.Text
                    isCanceled = False
                    Close()
                End If
                Return
            End If

            If String.IsNullOrWhiteSpace(TextBoxName.Text) Then
                Dim userWantsDefaultName As DialogResult = MessageBox.Show($"No custom name is provided. Do you want to use the scanners default name '{scannerName}'?",
                                                                           "Custom Scanner Name", MessageBoxButtons.OKCancel)

                If userWantsDefaultName = DialogResult.Cancel Then
                    Return
                ElseIf userWantsDefaultName = DialogResult.OK Then
                    ' This is the name found by the search, or the IP text when the address was
                    ' not among the search results.
                    returnScannerName = scannerName
                End If
            Else
                returnScannerName = TextBoxName.Text
            End If

            isCanceled = False
            Close()
        Else
            isCanceled = False
            Close()
        End If

    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        isCanceled = True
        Close()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Disabling the timer first makes this tick run only once.
        Timer1.Enabled = False
        ComboBoxScannerId.Visible = True
        ButtonAdd.Visible = True
        ButtonCancel.Visible = True
        LabelScannerId.Visible = True
        CheckBox1.Visible = True
        GroupBox1.Visible = True
        Label1.Visible = False
    End Sub

    ''' <summary>
    ''' Exactly one input source is enabled at a time: the list, or the manual group.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If Me.CheckBox1.Checked Then
            ComboBoxScannerId.Enabled = False
            GroupBox1.Enabled = True
        Else
            ComboBoxScannerId.Enabled = True
            GroupBox1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This connection test is not silent, so an invalid IP is reported. On success the name box is
    ''' overwritten with the name found.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim sIpAddress As String = TextBoxIpAddress.Text
        Dim sPort As String = TextBoxPort.Text
        Dim sName As String = String.Empty

        If TestIpEndPoint(sIpAddress, sPort, sName) Then
            TextBoxName.Text = sName
            MessageBox.Show("Scanner " + sName + " found!")
        Else
            MessageBox.Show("Cannot connect!")
        End If
    End Sub

    ''' <summary>
    ''' This is written only by the Add handler in manual mode and is read by ShowDialog.
    ''' </summary>
    Dim returnScannerName As String = String.Empty

    ''' <summary>
    ''' Returns True only when Connect succeeds on the parsed address, and scannerName is written
    ''' only in that case.
    ''' </summary>
    Private Function TestIpEndPoint(ByVal sipAddress As String, ByVal sport As String, ByRef scannerName As String, Optional silent As Boolean = False) As Boolean
        Dim parsedAddress As IPAddress = Nothing
        Dim port As Int32 = 0

        If Not IPAddress.TryParse(sipAddress, parsedAddress) Then
            If Not silent Then
                MessageBox.Show("Invalid IP-Address!")
            End If
            Return False
        End If

        ' A blank or non-numeric port becomes 0.
        If String.IsNullOrWhiteSpace(sport) OrElse Not Int32.TryParse(sport, port) Then
            port = 0
        End If

        Dim keyScanner As KeyenceScanner.KeyenceScanner = New KeyenceScanner.KeyenceScanner() With {.IpAddress = parsedAddress.ToString}
        Dim success As Boolean = False
        If keyScanner.Connect() Then
            success = True
            ' The connection only proves the scanner is reachable, so it is closed at once.
            keyScanner.Disconnect()
            ' The name of the reader the search found at this address, else the address itself.
            Dim found = ComboBoxScannerId.Items.OfType(Of KeyenceScanner.KeyenceScanner)().FirstOrDefault(Function(s) s.IpAddress = keyScanner.IpAddress)
            scannerName = If(found IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(found.Name), found.Name, keyScanner.IpAddress)
        End If
        Return success
    End Function

    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs) Handles GroupBox1.Enter

    End Sub

    Private Sub ComboBoxScannerId_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxScannerId.SelectedIndexChanged

        ' All three boxes are cleared first so values from an earlier choice do not linger; the
        ' port stays empty because search items supply only an address and a name.
        TextBoxIpAddress.Clear()
        TextBoxPort.Clear()
        TextBoxName.Clear()

        If Not ComboBoxScannerId.SelectedItem Is Nothing Then
            ' Items that are not KeyenceScanner objects leave the boxes empty.
            Dim myScanner As KeyenceScanner.KeyenceScanner = TryCast(ComboBoxScannerId.SelectedItem, KeyenceScanner.KeyenceScanner)
            If myScanner IsNot Nothing Then
                TextBoxIpAddress.Text = myScanner.IpAddress
                TextBoxName.Text = myScanner.Name
            End If
        End If
    End Sub
End Class
