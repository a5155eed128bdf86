Public Class frmMain

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        ' Binds every handler of ModProc, and hands the report events to ModReport.
        ModProc.Active()
        ModReport.ReportEvent = EasyReport.EventHandler
    End Sub

    ''' <summary>Each menu item raises EasyMenu's CommandClick with its own name as the command.</summary>
    Private Sub MenuCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SysInitialize.Click, MatInitMgr.Click, SetPeriod.Click, MonthEnd.Click, CreateAccountDB.Click, cmdSavePointStock.Click
        EasyMenu.EventHandler.RaiseCommandClick(Me, New Easy.Win.MainMenu.EventHandler.CommandClickEventArgs With {.CommandName = CType(sender, ToolStripMenuItem).Name})
    End Sub
End Class
