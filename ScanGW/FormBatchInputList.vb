' Lists the batch-input definitions stored as .BDC files in a per-user application-data folder and
' shows which service scanners refer to the selected one. LoadBatchInputs rebuilds the list box
' and a hashtable that maps each loaded object to its file path, and refreshes the service
' information. The selection handler uses that path to find matching scanner entries. Deleting a
' file triggers a full reload.
Imports System.IO

Public Class FormBatchInputList
    ''' <summary>
    ''' Keys are the loaded BDC_data objects and values are their file paths; the list box holds the
    ''' same objects, so SelectedItem can look up its path directly.
    ''' </summary>
    Dim batchInputs As New Hashtable
    Dim allServiceInformation As List(Of ServiceInformation)

    Private Sub LoadBatchInputs()
        ListBoxBatchInput.Items.Clear()
        ListBoxBatchInputAssociation.Items.Clear()
        batchInputs.Clear()

        Dim tmpInit As String = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TELMEDOR", "ScanGWK")
        If Not Directory.Exists(tmpInit) Then
            'config path does not Exist, create it.
            Directory.CreateDirectory(tmpInit)
        End If
        allServiceInformation = ServiceInformation.GetAllServiceInformation()


        Dim files() As String
        files = Directory.GetFiles(System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TELMEDOR", "ScanGWK"))
        For i As Integer = 0 To files.Length - 1
            ' The extension check ignores case, so both "a.bdc" and "A.BDC" are loaded.
            If files(i).ToUpper.EndsWith(".BDC") Then
                Dim tmpBDC As BDC_data = BDC_CollectionSerialized.LoadXML(files(i))

                ListBoxBatchInput.Items.Add(tmpBDC)
                batchInputs.Add(tmpBDC, files(i))
            End If
        Next

        ' After the clear the index is -1, so setting it to 0 raises SelectedIndexChanged and
        ' fills the association list.
        If ListBoxBatchInput.SelectedIndex < 0 And ListBoxBatchInput.Items.Count > 0 Then
            ListBoxBatchInput.SelectedIndex = 0
        End If

    End Sub

    Private Sub FormBatchInputList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadBatchInputs()
    End Sub

    Private Sub ListBoxBatchInput_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxBatchInput.SelectedIndexChanged
        ListBoxBatchInputAssociation.Items.Clear()
        If ListBoxBatchInput.SelectedIndex > -1 Then
            Dim selectedPath As String = batchInputs(ListBoxBatchInput.SelectedItem).ToString

            For i As Integer = 0 To allServiceInformation.Count - 1
                For i2 As Integer = 0 To allServiceInformation(i).ScannerIds.Count - 1
                    ' Paths match only as whole strings, ignoring case.
                    If allServiceInformation(i).ScannerIds(i2).BatchInputConfigPath.ToUpper = selectedPath.ToUpper Then

                        ListBoxBatchInputAssociation.Items.Add(allServiceInformation(i).ServiceAlias & " - " & allServiceInformation(i).ScannerIds(i2).ScannerId)
                    End If
                Next
            Next
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If ListBoxBatchInput.SelectedIndex > -1 Then
            Dim selectedBdc As BDC_data = CType(ListBoxBatchInput.SelectedItem, BDC_data)

            If Not IsNothing(selectedBdc) Then
                Dim tmpPath As String = CStr(batchInputs(selectedBdc))
                ' The list is reloaded only when the file still exists; otherwise it stays
                ' unchanged.
                If System.IO.File.Exists(tmpPath) Then
                    System.IO.File.Delete(tmpPath)
                    LoadBatchInputs()
                End If
            End If

        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
