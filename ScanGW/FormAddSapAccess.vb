''' <summary>
''' Dialog for entering SAP connection settings. ShowDialog prefills the text boxes from a given
''' config, shows the form modally, and returns returnConf unless Cancel was pressed. Button1 fills
''' returnConf from Sap.Connect; Save writes every box back into it.
''' </summary>
Public Class FormAddSapAccess

    Private returnConf As Sap.SapConfig = Nothing
    Private cancel As Boolean = False


    ''' <summary>
    ''' Blocks until the form closes, and then reads the cancel flag and returnConf that the button
    ''' handlers set.
    ''' </summary>
    Public Overloads Function ShowDialog(pSapConfig As Sap.SapConfig) As Sap.SapConfig

        If Not IsNothing(pSapConfig) Then
            TextBoxApplicationServer.Text = pSapConfig.ApplicationServer
            TextBoxClient.Text = pSapConfig.Client
            TextBoxLanguage.Text = pSapConfig.Language
            TextBoxPassword.Text = pSapConfig.SapPassword
            TextBoxSystemNumber.Text = pSapConfig.SysNum
            TextBoxUser.Text = pSapConfig.Suser
        End If

        MyBase.ShowDialog()

        If cancel Then
            Return Nothing
        End If

        Return returnConf
    End Function

    Private Sub FormAddSapAccess_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim sapClass As Sap
        Dim sapConf As Sap.SapConfig
        sapClass = New Sap
        sapConf = sapClass.Connect()
        returnConf = sapConf

        ' The password box is not refreshed here; only the other five fields come from the
        ' connected config.
        If Not IsNothing(sapConf) Then
            TextBoxApplicationServer.Text = sapConf.ApplicationServer
            TextBoxClient.Text = sapConf.Client
            TextBoxLanguage.Text = sapConf.Language
            TextBoxSystemNumber.Text = sapConf.SysNum
            TextBoxUser.Text = sapConf.Suser
        End If

    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        cancel = True
        Me.Close()
    End Sub

    Private Sub ButtonSave_Click(sender As Object, e As EventArgs) Handles ButtonSave.Click

        ' Edits the object returned by Connect in place, so ShowDialog returns that instance with
        ' the user's edits.
        returnConf.ApplicationServer = TextBoxApplicationServer.Text
        returnConf.Client = TextBoxClient.Text
        returnConf.Language = TextBoxLanguage.Text
        returnConf.SysNum = TextBoxSystemNumber.Text
        returnConf.Suser = TextBoxUser.Text
        returnConf.SapPassword = TextBoxPassword.Text
        cancel = False
        Me.Close()

    End Sub
End Class
