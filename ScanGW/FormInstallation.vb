''' <summary>
''' Shown at start when no service is installed: offers to add the first one.
''' </summary>
Public Class FormInstallation

    Private Sub ButtonAddService_Click(sender As Object, e As EventArgs) Handles ButtonAddService.Click
        Dim addService = New FormAddService(Nothing)
        addService.ShowDialog()
        Me.Close()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub
End Class
