<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetPara
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtStartDate = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPeriodDay = New System.Windows.Forms.NumericUpDown()
        Me.chkAllow = New System.Windows.Forms.CheckBox()
        Me.chkPrompt = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.txtPeriodDay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "本月起始日期："
        '
        'txtStartDate
        '
        Me.txtStartDate.CustomFormat = "yyyy-MM-dd"
        Me.txtStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtStartDate.Location = New System.Drawing.Point(130, 16)
        Me.txtStartDate.Name = "txtStartDate"
        Me.txtStartDate.Size = New System.Drawing.Size(126, 21)
        Me.txtStartDate.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "月结日(0为月末)："
        '
        'txtPeriodDay
        '
        Me.txtPeriodDay.Location = New System.Drawing.Point(130, 46)
        Me.txtPeriodDay.Maximum = New Decimal(New Integer() {28, 0, 0, 0})
        Me.txtPeriodDay.Name = "txtPeriodDay"
        Me.txtPeriodDay.Size = New System.Drawing.Size(60, 21)
        Me.txtPeriodDay.TabIndex = 1
        '
        'chkAllow
        '
        Me.chkAllow.AutoSize = True
        Me.chkAllow.Location = New System.Drawing.Point(18, 80)
        Me.chkAllow.Name = "chkAllow"
        Me.chkAllow.TabIndex = 2
        Me.chkAllow.Text = "允许负库存出库"
        '
        'chkPrompt
        '
        Me.chkPrompt.AutoSize = True
        Me.chkPrompt.Location = New System.Drawing.Point(18, 106)
        Me.chkPrompt.Name = "chkPrompt"
        Me.chkPrompt.TabIndex = 3
        Me.chkPrompt.Text = "出现负库存时提示"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(110, 140)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(195, 140)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "放弃(&C)"
        '
        'frmSetPara
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(284, 176)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtStartDate)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtPeriodDay)
        Me.Controls.Add(Me.chkAllow)
        Me.Controls.Add(Me.chkPrompt)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetPara"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "期间设置"
        CType(Me.txtPeriodDay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPeriodDay As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAllow As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrompt As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
