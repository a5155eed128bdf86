<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMaterielInitImport
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkOverWrite = New System.Windows.Forms.CheckBox
        Me.btnGetExcelFile = New System.Windows.Forms.Button
        Me.txtImportFile = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkAppend = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkOverWrite
        '
        Me.chkOverWrite.AutoSize = True
        Me.chkOverWrite.Location = New System.Drawing.Point(406, 44)
        Me.chkOverWrite.Name = "chkOverWrite"
        Me.chkOverWrite.Size = New System.Drawing.Size(96, 16)
        Me.chkOverWrite.TabIndex = 16
        Me.chkOverWrite.Text = "更新已存在的"
        Me.chkOverWrite.UseVisualStyleBackColor = True
        '
        'btnGetExcelFile
        '
        Me.btnGetExcelFile.Location = New System.Drawing.Point(511, 15)
        Me.btnGetExcelFile.Name = "btnGetExcelFile"
        Me.btnGetExcelFile.Size = New System.Drawing.Size(32, 23)
        Me.btnGetExcelFile.TabIndex = 12
        Me.btnGetExcelFile.Text = "..."
        Me.btnGetExcelFile.UseVisualStyleBackColor = True
        '
        'txtImportFile
        '
        Me.txtImportFile.Location = New System.Drawing.Point(83, 17)
        Me.txtImportFile.Name = "txtImportFile"
        Me.txtImportFile.ReadOnly = True
        Me.txtImportFile.Size = New System.Drawing.Size(422, 21)
        Me.txtImportFile.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 12)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "导入文件:"
        '
        'chkAppend
        '
        Me.chkAppend.AutoSize = True
        Me.chkAppend.Checked = True
        Me.chkAppend.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAppend.Location = New System.Drawing.Point(352, 44)
        Me.chkAppend.Name = "chkAppend"
        Me.chkAppend.Size = New System.Drawing.Size(48, 16)
        Me.chkAppend.TabIndex = 17
        Me.chkAppend.Text = "追加"
        Me.chkAppend.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(83, 66)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(419, 80)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "说明"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(407, 47)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "导入Excel文件必须具有可以唯一标识货物的代码或者名称，以及期初仓库代码或者名称，且第一行必" & _
            "须为标题行，分别是""货物代码""、""货物名称及规格""、""仓库代码""、""仓库名称""、""期初数量""、" & _
            """期初金额""。"
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(325, 189)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 19
        Me.btnImport.Text = "导入"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(427, 189)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 20
        Me.btnClose.Text = "关闭"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(18, 167)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(487, 16)
        Me.ProgressBar1.TabIndex = 21
        '
        'frmMaterielInitImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(561, 224)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkAppend)
        Me.Controls.Add(Me.chkOverWrite)
        Me.Controls.Add(Me.btnGetExcelFile)
        Me.Controls.Add(Me.txtImportFile)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMaterielInitImport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "货物期初数导入"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkOverWrite As System.Windows.Forms.CheckBox
    Friend WithEvents btnGetExcelFile As System.Windows.Forms.Button
    Friend WithEvents txtImportFile As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkAppend As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
End Class
