''' <summary>
''' Shows a modal licence dialog whose customer number, customer name and licence key boxes start
''' with the values held by MRegistry. The ShowDialog overload stores the service name, waits for
''' the form to close, then returns the entered key and writes the customer number into pKunde only
''' after Activate; Cancel or closing the window otherwise returns Nothing and leaves pKunde
''' unchanged. Activate saves all three values to MRegistry and passes them with the service name to
''' Lizenz.Initialize.
''' </summary>
Public Class FormLicence
    Private response As String = Nothing
    Private kunde As String = Nothing
    Private kundeName As String = Nothing
    Private ServiceName As String = Nothing
    Private canceled As Boolean = False

    Public Function ShowDialog(ByRef pKunde As String, pServiceName As String) As String
        ServiceName = pServiceName
        MyBase.ShowDialog()
        If canceled Then
            Return Nothing
        End If
        If IsNothing(response) = False Then
            pKunde = kunde
            Return response
        End If
        Return Nothing
    End Function

    Private Sub FormLicence_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBoxKunde.Text = MRegistry.Kunde
        TextBoxKundeName.Text = MRegistry.KundeName
        TextBoxLicenseKey.Text = MRegistry.LicenceKey
    End Sub

    Private Sub ButtonActivate_Click(sender As Object, e As EventArgs) Handles ButtonActivate.Click
        response = TextBoxLicenseKey.Text
        MRegistry.LicenceKey = response
        kunde = TextBoxKunde.Text
        MRegistry.Kunde = kunde
        kundeName = TextBoxKundeName.Text
        MRegistry.KundeName = kundeName

        Lizenz.Initialize(TextBoxKunde.Text, response, ServiceName, kundeName, False)
        Me.Close()
    End Sub


    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        canceled = True
        Me.Close()
    End Sub
End Class
