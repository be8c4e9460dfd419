''' <summary>
''' On load, shows the customer name, calls Lizenz.CheckKey with LicenceKey, Kunde and KundeName,
''' and then reads Lizenz.TestLicense to choose between the test and the regular licence wording
''' before the expiry date. The close button just closes the form.
''' </summary>
Public Class formAbout

    Private Sub FormAbout_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        LabelCompany.Text = "Customer: " & KundeName
        Lizenz.CheckKey(LicenceKey, Kunde, KundeName)
        If Lizenz.TestLicense Then
            LabelLicense.Text = "TEST License:  valid until " & CStr(Lizenz.ExpireDate)
        Else
            LabelLicense.Text = "License:  valid until " & CStr(Lizenz.ExpireDate)
        End If
    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub
End Class
