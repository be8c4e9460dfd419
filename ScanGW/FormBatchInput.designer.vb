<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBatchInput
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormBatchInput))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.gridBDCdata = New System.Windows.Forms.DataGrid()
        Me.txtTrx = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblReturnMsg = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.btnSetValue = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.btnImportHelp = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Button3 = New System.Windows.Forms.Button()
        CType(Me.gridBDCdata, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 15)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(112, 22)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Test BI call"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(18, 168)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(105, 31)
        Me.btnImport.TabIndex = 1
        Me.btnImport.Text = "Import BDC data"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(656, 20)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(105, 25)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'txtValue
        '
        Me.txtValue.Location = New System.Drawing.Point(238, 15)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(306, 20)
        Me.txtValue.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(133, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(94, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Value [%VALUE%]"
        '
        'gridBDCdata
        '
        Me.gridBDCdata.DataMember = ""
        Me.gridBDCdata.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridBDCdata.Location = New System.Drawing.Point(238, 115)
        Me.gridBDCdata.Name = "gridBDCdata"
        Me.gridBDCdata.Size = New System.Drawing.Size(641, 406)
        Me.gridBDCdata.TabIndex = 7
        '
        'txtTrx
        '
        Me.txtTrx.Location = New System.Drawing.Point(240, 85)
        Me.txtTrx.Name = "txtTrx"
        Me.txtTrx.Size = New System.Drawing.Size(303, 20)
        Me.txtTrx.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(133, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Trans Action Code"
        '
        'lblReturnMsg
        '
        Me.lblReturnMsg.AutoSize = True
        Me.lblReturnMsg.Location = New System.Drawing.Point(237, 38)
        Me.lblReturnMsg.Name = "lblReturnMsg"
        Me.lblReturnMsg.Size = New System.Drawing.Size(84, 13)
        Me.lblReturnMsg.TabIndex = 10
        Me.lblReturnMsg.Text = "Return message"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'btnSetValue
        '
        Me.btnSetValue.Location = New System.Drawing.Point(12, 467)
        Me.btnSetValue.Name = "btnSetValue"
        Me.btnSetValue.Size = New System.Drawing.Size(215, 25)
        Me.btnSetValue.TabIndex = 11
        Me.btnSetValue.Text = "Replace Value for marked Line"
        Me.btnSetValue.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(12, 498)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(215, 25)
        Me.Button2.TabIndex = 12
        Me.Button2.Text = "Simulate Replacement for  marked Line"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'btnImportHelp
        '
        Me.btnImportHelp.Location = New System.Drawing.Point(127, 168)
        Me.btnImportHelp.Name = "btnImportHelp"
        Me.btnImportHelp.Size = New System.Drawing.Size(53, 31)
        Me.btnImportHelp.TabIndex = 13
        Me.btnImportHelp.Text = "help"
        Me.btnImportHelp.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(767, 20)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(112, 25)
        Me.btnClose.TabIndex = 14
        Me.btnClose.Text = "Quit"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 222)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "SAP Access:"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(18, 238)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox1.TabIndex = 16
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(18, 265)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(121, 23)
        Me.Button3.TabIndex = 17
        Me.Button3.Text = "Edit SAP Access"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'FormBatchInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(896, 535)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnImportHelp)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.btnSetValue)
        Me.Controls.Add(Me.lblReturnMsg)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtTrx)
        Me.Controls.Add(Me.gridBDCdata)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.Button1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormBatchInput"
        Me.Text = "Batch Input Configuration"
        CType(Me.gridBDCdata, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gridBDCdata As System.Windows.Forms.DataGrid
    Friend WithEvents txtTrx As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblReturnMsg As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnSetValue As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents btnImportHelp As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label3 As Label
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Button3 As Button
End Class
