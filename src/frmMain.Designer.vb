<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuSystem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SysInitialize = New System.Windows.Forms.ToolStripMenuItem()
        Me.MatInitMgr = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetPeriod = New System.Windows.Forms.ToolStripMenuItem()
        Me.MonthEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateAccountDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdSavePointStock = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSystem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.TabIndex = 0
        '
        'mnuSystem
        '
        Me.mnuSystem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SysInitialize, Me.MatInitMgr, Me.SetPeriod, Me.MonthEnd, Me.CreateAccountDB, Me.cmdSavePointStock})
        Me.mnuSystem.Name = "mnuSystem"
        Me.mnuSystem.Text = "系统(&S)"
        '
        'menu commands: each item's Name is the command name that EasyMenu's CommandClick carries
        '
        Me.SysInitialize.Name = "SysInitialize"
        Me.SysInitialize.Text = "系统初始化"
        Me.MatInitMgr.Name = "MatInitMgr"
        Me.MatInitMgr.Text = "期初数管理"
        Me.SetPeriod.Name = "SetPeriod"
        Me.SetPeriod.Text = "期间设置"
        Me.MonthEnd.Name = "MonthEnd"
        Me.MonthEnd.Text = "月结"
        Me.CreateAccountDB.Name = "CreateAccountDB"
        Me.CreateAccountDB.Text = "建立月结账套"
        Me.cmdSavePointStock.Name = "cmdSavePointStock"
        Me.cmdSavePointStock.Text = "盘点下发"
        '
        'ImageList2: one blank placeholder picture
        '
        Me.ImageList2.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList2.Images.Add(New System.Drawing.Bitmap(16, 16))
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 560)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuSystem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SysInitialize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MatInitMgr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetPeriod As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MonthEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateAccountDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdSavePointStock As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
End Class
