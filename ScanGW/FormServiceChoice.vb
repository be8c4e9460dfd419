''' <summary>
''' Asked at start when a service is installed: the console test of the chosen service (Yes, its
''' name in Tag) or the configuration (No). It reads the service list only, never MRegistry, whose
''' key is fixed from the service name on first use.
''' </summary>
Public Class FormServiceChoice

    Private Sub FormServiceChoice_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        For Each name As String In Service1.GetAllServiceNames()
            ListBoxServices.Items.Add(name)
        Next
        If ListBoxServices.Items.Count > 0 Then
            ListBoxServices.SelectedIndex = 0
        End If
    End Sub

    Private Sub ButtonConsoleTest_Click(sender As Object, e As EventArgs) Handles ButtonConsoleTest.Click
        If ListBoxServices.SelectedIndex > -1 Then
            Me.Tag = ListBoxServices.SelectedItem.ToString()
            Me.DialogResult = DialogResult.Yes
        End If
    End Sub

    Private Sub ButtonConfiguration_Click(sender As Object, e As EventArgs) Handles ButtonConfiguration.Click
        Me.DialogResult = DialogResult.No
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
