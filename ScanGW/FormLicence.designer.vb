<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLicence
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormLicence))
        Me.LabelKunde = New System.Windows.Forms.Label()
        Me.LabelPassword = New System.Windows.Forms.Label()
        Me.TextBoxKunde = New System.Windows.Forms.TextBox()
        Me.TextBoxLicenseKey = New System.Windows.Forms.TextBox()
        Me.ButtonActivate = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.TextBoxKundeName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LabelKunde
        '
        Me.LabelKunde.AutoSize = True
        Me.LabelKunde.Location = New System.Drawing.Point(18, 23)
        Me.LabelKunde.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelKunde.Name = "LabelKunde"
        Me.LabelKunde.Size = New System.Drawing.Size(51, 20)
        Me.LabelKunde.TabIndex = 0
        Me.LabelKunde.Text = "CIDK:"
        '
        'LabelPassword
        '
        Me.LabelPassword.AutoSize = True
        Me.LabelPassword.Location = New System.Drawing.Point(18, 101)
        Me.LabelPassword.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelPassword.Name = "LabelPassword"
        Me.LabelPassword.Size = New System.Drawing.Size(94, 20)
        Me.LabelPassword.TabIndex = 1
        Me.LabelPassword.Text = "License Key"
        '
        'TextBoxKunde
        '
        Me.TextBoxKunde.Location = New System.Drawing.Point(172, 18)
        Me.TextBoxKunde.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TextBoxKunde.Name = "TextBoxKunde"
        Me.TextBoxKunde.Size = New System.Drawing.Size(189, 26)
        Me.TextBoxKunde.TabIndex = 2
        '
        'TextBoxLicenseKey
        '
        Me.TextBoxLicenseKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxLicenseKey.Location = New System.Drawing.Point(173, 96)
        Me.TextBoxLicenseKey.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TextBoxLicenseKey.Name = "TextBoxLicenseKey"
        Me.TextBoxLicenseKey.Size = New System.Drawing.Size(739, 26)
        Me.TextBoxLicenseKey.TabIndex = 3
        '
        'ButtonActivate
        '
        Me.ButtonActivate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonActivate.Location = New System.Drawing.Point(800, 149)
        Me.ButtonActivate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ButtonActivate.Name = "ButtonActivate"
        Me.ButtonActivate.Size = New System.Drawing.Size(112, 35)
        Me.ButtonActivate.TabIndex = 4
        Me.ButtonActivate.Text = "Activate"
        Me.ButtonActivate.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(18, 149)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(112, 35)
        Me.ButtonCancel.TabIndex = 5
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'TextBoxKundeName
        '
        Me.TextBoxKundeName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxKundeName.Location = New System.Drawing.Point(173, 54)
        Me.TextBoxKundeName.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TextBoxKundeName.Name = "TextBoxKundeName"
        Me.TextBoxKundeName.Size = New System.Drawing.Size(739, 26)
        Me.TextBoxKundeName.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 59)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 20)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Customer Name:"
        '
        'FormLicence
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(931, 213)
        Me.Controls.Add(Me.TextBoxKundeName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonActivate)
        Me.Controls.Add(Me.TextBoxLicenseKey)
        Me.Controls.Add(Me.TextBoxKunde)
        Me.Controls.Add(Me.LabelPassword)
        Me.Controls.Add(Me.LabelKunde)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FormLicence"
        Me.Text = "Licence"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabelKunde As Label
    Friend WithEvents LabelPassword As Label
    Friend WithEvents TextBoxKunde As TextBox
    Friend WithEvents TextBoxLicenseKey As TextBox
    Friend WithEvents ButtonActivate As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents TextBoxKundeName As TextBox
    Friend WithEvents Label1 As Label
End Class
