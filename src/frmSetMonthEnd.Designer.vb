<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetMonthEnd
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

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetMonthEnd))
        Me.EasyGrid1 = New Easy.Win.EasyGrid()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnUnAccount = New System.Windows.Forms.Button()
        Me.txtEndDate = New C1.Win.C1Input.C1DateEdit()
        Me.btnAccount = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtStartDate = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkRecountPrice = New System.Windows.Forms.CheckBox()
        Me.btnRecountPrice = New System.Windows.Forms.Button()
        CType(Me.txtEndDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'EasyGrid1
        '
        Me.EasyGrid1.ColumnInfo = resources.GetString("EasyGrid1.ColumnInfo")
        Me.EasyGrid1.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.EasyGrid1.FootStyleInfo = resources.GetString("EasyGrid1.FootStyleInfo")
        Me.EasyGrid1.Location = New System.Drawing.Point(6, 20)
        Me.EasyGrid1.Name = "EasyGrid1"
        Me.EasyGrid1.RowNumberWidth = 32
        Me.EasyGrid1.ShowRowNumber = True
        Me.EasyGrid1.Size = New System.Drawing.Size(466, 166)
        Me.EasyGrid1.SourceString = "select * from Period Where FYear>0 Order by FYear,FMonth"
        Me.EasyGrid1.StyleInfo = resources.GetString("EasyGrid1.StyleInfo")
        Me.EasyGrid1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 93)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "本月截止日期:"
        '
        'btnUnAccount
        '
        Me.btnUnAccount.Location = New System.Drawing.Point(348, 192)
        Me.btnUnAccount.Name = "btnUnAccount"
        Me.btnUnAccount.Size = New System.Drawing.Size(124, 23)
        Me.btnUnAccount.TabIndex = 3
        Me.btnUnAccount.Text = "反月结最后月份"
        Me.btnUnAccount.UseVisualStyleBackColor = True
        '
        'txtEndDate
        '
        Me.txtEndDate.FormatType = C1.Win.C1Input.FormatTypeEnum.ShortDate
        Me.txtEndDate.Location = New System.Drawing.Point(105, 89)
        Me.txtEndDate.Name = "txtEndDate"
        Me.txtEndDate.Size = New System.Drawing.Size(126, 21)
        Me.txtEndDate.TabIndex = 4
        Me.txtEndDate.Tag = Nothing
        '
        'btnAccount
        '
        Me.btnAccount.Location = New System.Drawing.Point(348, 87)
        Me.btnAccount.Name = "btnAccount"
        Me.btnAccount.Size = New System.Drawing.Size(124, 23)
        Me.btnAccount.TabIndex = 3
        Me.btnAccount.Text = "月结"
        Me.btnAccount.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(358, 364)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(124, 23)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "关闭"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.EasyGrid1)
        Me.GroupBox1.Controls.Add(Me.btnUnAccount)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(481, 224)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "本帐套历史月份"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkRecountPrice)
        Me.GroupBox2.Controls.Add(Me.btnRecountPrice)
        Me.GroupBox2.Controls.Add(Me.txtStartDate)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.btnAccount)
        Me.GroupBox2.Controls.Add(Me.txtEndDate)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 233)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(481, 125)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "月结"
        '
        'txtStartDate
        '
        Me.txtStartDate.Location = New System.Drawing.Point(105, 62)
        Me.txtStartDate.Name = "txtStartDate"
        Me.txtStartDate.ReadOnly = True
        Me.txtStartDate.Size = New System.Drawing.Size(126, 21)
        Me.txtStartDate.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(15, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(457, 43)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "    注意:月结前请确认月结截止日前的所有数据已经审核，月结后，截止日期前的数据都将无法弃审和修改；可以使用【反月结最后月份】反月结。"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 66)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "本月起始日期:"
        '
        'chkRecountPrice
        '
        Me.chkRecountPrice.AutoSize = True
        Me.chkRecountPrice.Location = New System.Drawing.Point(237, 92)
        Me.chkRecountPrice.Name = "chkRecountPrice"
        Me.chkRecountPrice.Size = New System.Drawing.Size(96, 16)
        Me.chkRecountPrice.TabIndex = 15
        Me.chkRecountPrice.Text = "重算成本单价"
        Me.chkRecountPrice.UseVisualStyleBackColor = True
        '
        'btnRecountPrice
        '
        Me.btnRecountPrice.Location = New System.Drawing.Point(348, 58)
        Me.btnRecountPrice.Name = "btnRecountPrice"
        Me.btnRecountPrice.Size = New System.Drawing.Size(124, 23)
        Me.btnRecountPrice.TabIndex = 14
        Me.btnRecountPrice.Text = "重算当前成本价"
        Me.btnRecountPrice.UseVisualStyleBackColor = True
        '
        'frmSetMonthEnd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(503, 395)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetMonthEnd"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "月结"
        CType(Me.txtEndDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EasyGrid1 As Easy.Win.EasyGrid
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnUnAccount As System.Windows.Forms.Button
    Friend WithEvents txtEndDate As C1.Win.C1Input.C1DateEdit
    Friend WithEvents btnAccount As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtStartDate As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkRecountPrice As System.Windows.Forms.CheckBox
    Friend WithEvents btnRecountPrice As System.Windows.Forms.Button
End Class
