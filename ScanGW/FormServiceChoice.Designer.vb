<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormServiceChoice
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormServiceChoice))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListBoxServices = New System.Windows.Forms.ListBox()
        Me.ButtonConsoleTest = New System.Windows.Forms.Button()
        Me.ButtonConfiguration = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(360, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Installed services:"
        '
        'ListBoxServices
        '
        Me.ListBoxServices.Location = New System.Drawing.Point(12, 28)
        Me.ListBoxServices.Name = "ListBoxServices"
        Me.ListBoxServices.Size = New System.Drawing.Size(360, 160)
        Me.ListBoxServices.TabIndex = 1
        Me.ListBoxServices.FormattingEnabled = True
        '
        'ButtonConsoleTest
        '
        Me.ButtonConsoleTest.Location = New System.Drawing.Point(12, 203)
        Me.ButtonConsoleTest.Name = "ButtonConsoleTest"
        Me.ButtonConsoleTest.Size = New System.Drawing.Size(110, 23)
        Me.ButtonConsoleTest.TabIndex = 2
        Me.ButtonConsoleTest.Text = "Console test"
        Me.ButtonConsoleTest.UseVisualStyleBackColor = True
        '
        'ButtonConfiguration
        '
        Me.ButtonConfiguration.Location = New System.Drawing.Point(128, 203)
        Me.ButtonConfiguration.Name = "ButtonConfiguration"
        Me.ButtonConfiguration.Size = New System.Drawing.Size(110, 23)
        Me.ButtonConfiguration.TabIndex = 3
        Me.ButtonConfiguration.Text = "Configuration"
        Me.ButtonConfiguration.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(297, 203)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 4
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'FormServiceChoice
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 238)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonConfiguration)
        Me.Controls.Add(Me.ButtonConsoleTest)
        Me.Controls.Add(Me.ListBoxServices)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FormServiceChoice"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ScanGW"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBoxServices As System.Windows.Forms.ListBox
    Friend WithEvents ButtonConsoleTest As System.Windows.Forms.Button
    Friend WithEvents ButtonConfiguration As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
