' Sets up the login component and, once login succeeds, gives the main connection, the account
' connection and the logged-in user ID to each shared service object and the menu. It then shows
' the main form modally. The public fields are shared state that forms use directly, as
' frmSysInitialize does with Cnn. The start script and the exit script run on either side of that
' modal form. Handlers on the user component's events add these objects to the script engine
' before it compiles, and try to install the database when a connection fails.
Option Strict On

Friend Module ModMain

    Public Cnn As Easy.Win.EasyDBConnection
    Public CnnAccount As Easy.Win.EasyDBConnection
    Public EasyUser As New Easy.Win.EasyUser.EasyUser
    Public EasyBase As New Easy.Win.EasyBase.EasyBase
    Public EasyBill As New Easy.Win.EasyBill.EasyBill
    Public EasyWhere As New Easy.Win.EasyWhere.EasyWhere
    Public EasyReport As New Easy.Win.EasyReport.EasyReport
    Public EasyPrint As New Easy.Win.EasyPrint.EasyPrint
    Public UserID As Integer
    Public EasyFc As New Easy.Win.EasyFC
    Public EasyMenu As New Easy.Win.MainMenu.EasyMenu
    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to the component's event handler object,
    ''' which is read from EasyUser as the module initializes.
    ''' </summary>
    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler = EasyUser.EventHandler
    Public frmMain As frmMain

    <STAThread()> Public Sub Main()
        EasyUser.LoginFormText = "进销存管理系统"
        EasyUser.ProgramName = "中易通用进销存管理系统"
        EasyUser.SoftKey = "通用进销存管理"
        EasyUser.UKey = "B0799D5F"
        EasyUser.TryDays = 60
        EasyUser.TryAdvancePromptDays = 10
        EasyUser.ProgramVersion = "2018.3.5"
        EasyUser.AccountAction = True
        EasyUser.DBName = "EasyJXC"
        EasyUser.StandAloneBySN = True
        EasyUser.ClientNameShow = False
        EasyUser.RegisterDateShow = True
        EasyUser.ScriptEnable = True
        ' If login fails or is cancelled, Main returns without creating any form, so the
        ' application ends.
        If EasyUser.Login(True) Then
            Cnn = EasyUser.Connection
            CnnAccount = EasyUser.ConnectionAccount
            UserID = EasyUser.LoginUserID
            EasyBase.ConnectionMain = Cnn
            EasyBase.ConnectionAccount = CnnAccount
            EasyBase.UserID = UserID
            EasyBill.ConnectionMain = Cnn
            EasyBill.ConnectionAccount = CnnAccount
            EasyBill.UserID = UserID
            EasyWhere.ConnectionMain = Cnn
            EasyWhere.ConnectionAccount = CnnAccount
            EasyWhere.UserID = UserID
            EasyReport.ConnectionMain = Cnn
            EasyReport.ConnectionAccount = CnnAccount
            EasyReport.UserID = UserID
            EasyPrint.Connection = Cnn
            EasyPrint.UserID = UserID
            EasyMenu.UserID = UserID
            EasyMenu.Connection = Cnn

            EasyUser.RunApplicationStartScript()
            frmMain = New frmMain
            frmMain.Text = EasyUser.ProgramName
            ' ShowDialog blocks until the main form closes, so the exit script runs only after
            ' that.
            frmMain.ShowDialog()
            EasyUser.RunApplicationExitScript()

        End If
    End Sub

    Private Sub UserEvent_OnBeforeVBAEngineCompile(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.OnBeforeVBAEngineCompileEventArgs) Handles UserEvent.OnBeforeVBAEngineCompile
        e.Engine.AppName = System.Windows.Forms.Application.ProductName
        ' The connections are read from EasyUser, not from the module fields, so the script
        ' globals do not depend on Main having copied them yet.
        e.Engine.AddGlobalObject("Cnn", EasyUser.Connection, "object")
        e.Engine.AddGlobalObject("CnnAccount", EasyUser.ConnectionAccount, "object")
        e.Engine.AddGlobalObject("EasyBase", EasyBase, "object")
        e.Engine.AddGlobalObject("EasyUser", EasyUser, "object")
        e.Engine.AddGlobalObject("EasyFc", EasyFc, "object")
        e.Engine.AddGlobalObject("EasyBill", EasyBill, "object")
        e.Engine.AddGlobalObject("EasyReport", EasyReport, "object")
        e.Engine.AddGlobalObject("EasyWhere", EasyWhere, "object")
        e.Engine.AddGlobalObject("EasyPrint", EasyPrint, "object")
    End Sub

    Private Sub UserEvent_ConnectDBError(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.ConnectDBErrorEventArgs) Handles UserEvent.ConnectDBError
        ' Installation is tried only when the named server is recognised. e.Handled receives the
        ' result of InstallDB, which uses the Data folder under the startup path.
        If EasyUser.IsDBServer(e.DBServerName) Then
            e.Handled = EasyUser.InstallDB("EasyJXC", Application.StartupPath & "\Data\EasyJXC", Application.StartupPath & "\Data\")
        End If
    End Sub

End Module
