''' <summary>
''' Lists the global parameters with their values, sets one or resets it to its default.
''' </summary>
Public Class FormGlobalParameters

    Private Sub FormGlobalParameters_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadParameters()
    End Sub

    ''' <summary>
    ''' Rebuilds the list from MRegistry on every call, clearing it first so a reload never adds
    ''' duplicate rows; the item text holds the parameter key and SubItems(1) its value.
    ''' </summary>
    Private Sub LoadParameters()
        ListViewParameters.Items.Clear()
        For Each parameter In MRegistry.GetGlobalParameters()
            ListViewParameters.Items.Add(parameter.Key).SubItems.Add(parameter.Value)
        Next
    End Sub

    Private Sub ListViewParameters_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListViewParameters.SelectedIndexChanged
        If ListViewParameters.SelectedItems.Count > 0 Then
            ' SubItems(1) is the value column filled in LoadParameters, copied into the text box
            ' so it can be edited.
            TextBoxValue.Text = ListViewParameters.SelectedItems(0).SubItems(1).Text
        End If
    End Sub

    Private Sub ButtonSet_Click(sender As Object, e As EventArgs) Handles ButtonSet.Click
        If ListViewParameters.SelectedItems.Count > 0 Then
            MRegistry.SetGlobalParameter(ListViewParameters.SelectedItems(0).Text, TextBoxValue.Text)
            ' The reload clears the list, so no row stays selected and Reset needs the row chosen
            ' again.
            LoadParameters()
        End If
    End Sub

    Private Sub ButtonReset_Click(sender As Object, e As EventArgs) Handles ButtonReset.Click
        If ListViewParameters.SelectedItems.Count > 0 Then
            ' Deletes the stored value, so after the reload the list shows the default again.
            MRegistry.DeleteGlobalParameter(ListViewParameters.SelectedItems(0).Text)
            LoadParameters()
        End If
    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub
End Class
