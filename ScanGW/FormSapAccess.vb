Imports System.IO

''' <summary>
''' Lists the SAP access configs (*.sapc) and adds, edits and deletes them.
''' </summary>
Public Class FormSapAccess
    ''' <summary>
    ''' Kept parallel to ListBoxSapAccess: both are filled in the same loop and order, so a list box
    ''' index picks the config at the same index here.
    ''' </summary>
    Private sapConfigs As New List(Of Sap.SapConfig)

    Private Sub FormSapAccess_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RefreshConfigs()
    End Sub

    Public Sub RefreshConfigs()
        ' Both lists are cleared together so their indexes stay aligned.
        sapConfigs.Clear()
        ListBoxSapAccess.Items.Clear()
        Dim pfad = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TELMEDOR", "ScanGWK")
        ' Directory.GetFiles throws on a missing folder, so the folder is created before it is
        ' read.
        If Not Directory.Exists(pfad) Then
            Directory.CreateDirectory(pfad)
        End If
        For Each file As String In Directory.GetFiles(pfad)
            ' The suffix check is case-insensitive through ToUpper, so "a.SapC" is listed too; any
            ' other file in the folder is skipped.
            If file.ToUpper.EndsWith(".SAPC") Then
                Dim sapCfg = Sap.SapConfig.LoadFromFile(file)
                ' Each entry reads SysId, " - ", Suser, for example "TST - SCANUSER".
                ListBoxSapAccess.Items.Add(sapCfg.SysId & " - " & sapCfg.Suser)
                sapConfigs.Add(sapCfg)
            End If
        Next
    End Sub

    Private Sub ButtonAdd_Click(sender As Object, e As EventArgs) Handles ButtonAdd.Click
        ' A null config opens the dialog for a new one; only a non-empty result is saved, and the
        ' folder is reread either way.
        Dim sapConfig As Sap.SapConfig = New FormAddSapAccess().ShowDialog(CType(Nothing, Sap.SapConfig))
        If Not Sap.SapConfig.IsEmpty(sapConfig) Then
            sapConfig.SaveToFile()
        End If
        RefreshConfigs()
    End Sub

    Private Sub ButtonEdit_Click(sender As Object, e As EventArgs) Handles ButtonEdit.Click
        If ListBoxSapAccess.SelectedIndex > -1 Then
            Dim selected As Sap.SapConfig = sapConfigs(ListBoxSapAccess.SelectedIndex)
            Dim sapConfig As Sap.SapConfig = New FormAddSapAccess().ShowDialog(selected)
            If Not Sap.SapConfig.IsEmpty(sapConfig) Then
                ' The dialog hands back a new config with its six fields; the selected config takes
                ' them and keeps its other fields.
                selected.ApplicationServer = sapConfig.ApplicationServer
                selected.Client = sapConfig.Client
                selected.Language = sapConfig.Language
                selected.SysNum = sapConfig.SysNum
                selected.Suser = sapConfig.Suser
                selected.SapPassword = sapConfig.SapPassword
                ' Writes back to the file the config was loaded from.
                selected.SaveToFile(selected.Location)
            End If
            RefreshConfigs()
        End If
    End Sub

    Private Sub ButtonDelete_Click(sender As Object, e As EventArgs) Handles ButtonDelete.Click
        If ListBoxSapAccess.SelectedIndex > -1 Then
            ' Deletes the file behind the selected entry; rereading the folder then drops it from
            ' both lists.
            File.Delete(sapConfigs(ListBoxSapAccess.SelectedIndex).Location)
            RefreshConfigs()
        End If
    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub
End Class
