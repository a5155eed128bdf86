<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInitInput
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
        Me.BasicTreeView1 = New Easy.Win.EasyBase.BasicTreeView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbStorage = New System.Windows.Forms.ComboBox()
        Me.EasyGrid1 = New Easy.Win.EasyGrid()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'BasicTreeView1
        '
        Me.BasicTreeView1.HideSelection = False
        Me.BasicTreeView1.Location = New System.Drawing.Point(8, 8)
        Me.BasicTreeView1.Name = "BasicTreeView1"
        Me.BasicTreeView1.Size = New System.Drawing.Size(180, 380)
        Me.BasicTreeView1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(196, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "仓库："
        '
        'cmbStorage
        '
        Me.cmbStorage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStorage.Location = New System.Drawing.Point(240, 8)
        Me.cmbStorage.Name = "cmbStorage"
        Me.cmbStorage.Size = New System.Drawing.Size(160, 20)
        Me.cmbStorage.TabIndex = 1
        '
        'EasyGrid1
        '
        Me.EasyGrid1.ColumnInfo = "Name:FMaterielCode;FieldName:FMaterielCode;Caption:商品代码;Visible:True;Width:80;Format:" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Name:FMaterielName;FieldName:FMaterielName;Caption:商品名称及规格;Visible:True;Width:120;Format:" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Name:FStorageName;FieldName:FStorageName;Caption:仓库名称;Visible:True;Width:80;Format:" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Name:FInitNumber;FieldName:FInitNumber;Caption:期初数量;Visible:True;Width:70;Format:" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Name:FInitMoney;FieldName:FInitMoney;Caption:期初金额;Visible:True;Width:70;Format:"
        Me.EasyGrid1.Location = New System.Drawing.Point(196, 36)
        Me.EasyGrid1.Name = "EasyGrid1"
        Me.EasyGrid1.Size = New System.Drawing.Size(480, 352)
        Me.EasyGrid1.SourceString = "Select b.FCode as FMaterielCode,b.FName as FMaterielName,c.FName as FStorageName,a.FInitNumber,a.FInitMoney " & _
            "from Materiel_Stock a inner join Base_Materiel b on a.FMaterielID=b.FID inner join Base_Storage c on a.FStorageID=c.FID Order by b.FCode,c.FCode"
        Me.EasyGrid1.TabIndex = 2
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(440, 396)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 3
        Me.btnAdd.Text = "添加"
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(520, 396)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 4
        Me.btnImport.Text = "导入"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(600, 396)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "关闭"
        '
        'frmInitInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(684, 428)
        Me.Controls.Add(Me.BasicTreeView1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbStorage)
        Me.Controls.Add(Me.EasyGrid1)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInitInput"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "期初数管理"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BasicTreeView1 As Easy.Win.EasyBase.BasicTreeView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbStorage As System.Windows.Forms.ComboBox
    Friend WithEvents EasyGrid1 As Easy.Win.EasyGrid
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
