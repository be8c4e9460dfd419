<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormGlobalParameters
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormGlobalParameters))
        Me.ListViewParameters = New System.Windows.Forms.ListView()
        Me.LabelValue = New System.Windows.Forms.Label()
        Me.TextBoxValue = New System.Windows.Forms.TextBox()
        Me.ButtonSet = New System.Windows.Forms.Button()
        Me.ButtonReset = New System.Windows.Forms.Button()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ListViewParameters
        '
        Me.ListViewParameters.Location = New System.Drawing.Point(12, 12)
        Me.ListViewParameters.Name = "ListViewParameters"
        Me.ListViewParameters.Size = New System.Drawing.Size(460, 173)
        Me.ListViewParameters.TabIndex = 0
        Me.ListViewParameters.FullRowSelect = True
        Me.ListViewParameters.HideSelection = False
        Me.ListViewParameters.MultiSelect = False
        Me.ListViewParameters.View = System.Windows.Forms.View.Details
        Me.ListViewParameters.Columns.Add("Name", 220)
        Me.ListViewParameters.Columns.Add("Value", 220)
        '
        'LabelValue
        '
        Me.LabelValue.Location = New System.Drawing.Point(12, 197)
        Me.LabelValue.Name = "LabelValue"
        Me.LabelValue.Size = New System.Drawing.Size(40, 13)
        Me.LabelValue.TabIndex = 1
        Me.LabelValue.Text = "Value:"
        '
        'TextBoxValue
        '
        Me.TextBoxValue.Location = New System.Drawing.Point(58, 194)
        Me.TextBoxValue.Name = "TextBoxValue"
        Me.TextBoxValue.Size = New System.Drawing.Size(414, 20)
        Me.TextBoxValue.TabIndex = 2
        '
        'ButtonSet
        '
        Me.ButtonSet.Location = New System.Drawing.Point(12, 233)
        Me.ButtonSet.Name = "ButtonSet"
        Me.ButtonSet.Size = New System.Drawing.Size(75, 23)
        Me.ButtonSet.TabIndex = 3
        Me.ButtonSet.Text = "Set"
        Me.ButtonSet.UseVisualStyleBackColor = True
        '
        'ButtonReset
        '
        Me.ButtonReset.Location = New System.Drawing.Point(93, 233)
        Me.ButtonReset.Name = "ButtonReset"
        Me.ButtonReset.Size = New System.Drawing.Size(110, 23)
        Me.ButtonReset.TabIndex = 4
        Me.ButtonReset.Text = "Reset to default"
        Me.ButtonReset.UseVisualStyleBackColor = True
        '
        'ButtonClose
        '
        Me.ButtonClose.Location = New System.Drawing.Point(397, 233)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(75, 23)
        Me.ButtonClose.TabIndex = 5
        Me.ButtonClose.Text = "Close"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'FormGlobalParameters
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 268)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.ButtonReset)
        Me.Controls.Add(Me.ButtonSet)
        Me.Controls.Add(Me.TextBoxValue)
        Me.Controls.Add(Me.LabelValue)
        Me.Controls.Add(Me.ListViewParameters)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FormGlobalParameters"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Parameters"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ListViewParameters As System.Windows.Forms.ListView
    Friend WithEvents LabelValue As System.Windows.Forms.Label
    Friend WithEvents TextBoxValue As System.Windows.Forms.TextBox
    Friend WithEvents ButtonSet As System.Windows.Forms.Button
    Friend WithEvents ButtonReset As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
End Class
