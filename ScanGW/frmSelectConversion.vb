Imports System.Text.RegularExpressions
''' <summary>
''' The result is read from contype and regextxt after the dialog closes. "-" marks Cancel, also
''' for a close by the window frame.
''' </summary>
Public Class frmSelectConversion
    Public contype As String = "-"
    Public regextxt As String

    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        contype = "%VALUE%"
        regextxt = ""
        Me.Close()
    End Sub

    Private Sub btnRegex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegex.Click
        contype = "%REGEX%"
        regextxt = txtRegEx.Text
        Me.Close()
    End Sub

    Private Sub btnRegExN_Click(sender As Object, e As EventArgs) Handles btnRegExN.Click
        Dim matn As Integer
        ' The box is 1-based and the stored index 0-based: "3" gives matn 2 and contype
        ' "%REGEX:2%".
        matn = Val(txtRegExN.Text) - 1
        ' Zero, negative, empty or non-numeric input falls back to the first match and resets the
        ' box to 1.
        If matn < 0 Then
            MsgBox("First Match number = 1")
            txtRegExN.Text = 1
            matn = 0
        End If
        contype = "%REGEX:" & matn & "%"
        regextxt = txtRegEx.Text
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        contype = "-"
        regextxt = ""
        Me.Close()
    End Sub

    Private Sub btnDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDate.Click
        contype = "%DATE%"
        regextxt = ""
        Me.Close()
    End Sub

    Private Sub btnTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTime.Click
        contype = "%TIME%"
        regextxt = ""
        Me.Close()
    End Sub

    Private Sub btnSDATE_Click(sender As Object, e As EventArgs) Handles btnSDATE.Click
        contype = "%SDATE%"
        regextxt = ""
        Me.Close()
    End Sub

    Private Sub btnMTIME_Click(sender As Object, e As EventArgs) Handles btnMTIME.Click
        contype = "%MTIME%"
        regextxt = ""
        Me.Close()
    End Sub

    Private Sub frmSelectConversion_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub
End Class
