' Starts the application by configuring the login component, running the login, and then giving
' the main connection, the account connection and the logged-in user ID to each shared component
' before showing the main form modally. The startup and exit scripts run before and after the main
' form's lifetime. One event handler registers the shared components as global objects in the
' script engine. Another handles a failed database connection by trying to install the database
' from the application's Data folder.
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyBill
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyPrint
Imports Easy.Win.MainMenu

Module ModMain
    Public Cnn As Easy.Win.EasyDBConnection
    Public CnnAccount As Easy.Win.EasyDBConnection
    ''' <summary>
    ''' Declared before UserEvent, so this instance already exists when that field's initializer
    ''' reads its EventHandler, because module field initializers run in declaration order.
    ''' </summary>
    Public EasyUser As New Easy.Win.EasyUser.EasyUser
    Public EasyBase As New Easy.Win.EasyBase.EasyBase
    Public EasyBill As New Easy.Win.EasyBill.EasyBill
    Public EasyWhere As New Easy.Win.EasyWhere.EasyWhere
    Public EasyReport As New Easy.Win.EasyReport.EasyReport
    Public EasyPrint As New Easy.Win.EasyPrint.EasyPrint
    ''' <summary>
    ''' Zero until a login succeeds, as are the two connections above, which stay Nothing.
    ''' </summary>
    Public UserID As Integer
    Public EasyFc As New Easy.Win.EasyFC
    Public EasyMenu As New Easy.Win.MainMenu.EasyMenu

    Public frmMain As frmMain

    Sub Main()
        '程序的基本设置
        '1、请将软件加密锁中保存的软件名称修改为“通用进销存管理”
        '2、本段代码可以放入“控制面板”里“fzfgk”项目的主窗口里，不能重复设置
        '-------------------------------------------------------------------------
        With EasyUser
            .LoginFormText = "进销存管理系统"   '登录窗体上登录页面上的标题
            .ProgramName = "Contoso通用进销存管理系统"    '软件的完整名称
            .SoftKey = "通用进销存管理"     '在加密锁里登记的软件名称
            .UKey = "8A34C536"              '是UKey的软件在您手里的号码
            .TryDays = 60                    '试用期
            .TryAdvancePromptDays = 10      '试用到期前多少天提醒，需要键入注册码了
            .ProgramVersion = "2016.3.4"      '软件版本
            .AccountAction = True
            ' ConnectDBError also uses this name to build the install path, so the files in the
            ' Data folder must match it.
            .DBName = "EasyJXC"    '用来登录数据库的数据库名，必须和实际对应
            .StandAloneBySN = True     '单机机器码的方式
            .ClientNameShow = False         '用户名是否在登录页面显示，如果只要主用户登录，就设置为 True
            .RegisterDateShow = True
            .ScriptEnable = True
        End With
        '------------------------------------------------------------------------------

        '以上我们看到本程序默认就要求登录的时候输入用户名和密码。
        '如果只有账套用户登录才允许使用本程序，您只要简单地将 EasyUser.ClientNameShow = False 改为 True 
        '以下一行是用户登录的入口，固定用这行代码就行了
        If EasyUser.Login(True) Then
            ' Components are wired only after a successful login. If login fails, Main returns
            ' without creating any form.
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

            ' EasyPrint and EasyMenu receive only the main connection, not the account connection.
            EasyPrint.Connection = Cnn
            EasyPrint.UserID = UserID

            EasyMenu.UserID = UserID
            EasyMenu.Connection = Cnn

            ' Runs after every component is wired so that scripts can use them. ShowDialog blocks,
            ' so the exit script runs only after the main form closes.
            EasyUser.RunApplicationStartScript()
            frmMain = New frmMain
            frmMain.Text = EasyUser.ProgramName
            frmMain.ShowDialog()
            EasyUser.RunApplicationExitScript()
        End If
    End Sub

    ''' <summary>
    ''' Binds to EasyUser's event source so that the Handles clauses below receive its events.
    ''' </summary>
    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler = EasyUser.EventHandler

    Private Sub UserEvent_OnBeforeVBAEngineCompile(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.OnBeforeVBAEngineCompileEventArgs) Handles UserEvent.OnBeforeVBAEngineCompile
        '本事件在运行VBA的时候首先调用
        '在这里可以向VBA引擎中添加常用的全局对象
        '用户可以利用全局对象访问程序中自定义的窗体、自定义的函数
        'VBA中也可以访问系统API和其他组件的功能
        '用户可以参考本过程中的语法添加自定义的全局对象
        e.Engine.AppName = Windows.Forms.Application.ProductName '设置当前应用程序对象名称

        ' These names are the identifiers scripts use. The connections are read from EasyUser
        ' rather than from the module fields Cnn and CnnAccount.
        e.Engine.AddGlobalObject("Cnn", EasyUser.Connection, "object")
        e.Engine.AddGlobalObject("CnnAccount", EasyUser.ConnectionAccount, "object")
        e.Engine.AddGlobalObject("EasyBase", EasyBase, "object")
        e.Engine.AddGlobalObject("EasyUser", EasyUser, "object")
        '向 VBA 引擎中添加“EasyFc”全局对象
        '在 VBA 中用户可以利用 EasyFc 运行 FC 工程
        e.Engine.AddGlobalObject("EasyFc", EasyFc, "object")

        '向 VBA 引擎中添加“EasyBill”全局对象
        e.Engine.AddGlobalObject("EasyBill", EasyBill, "object")
        e.Engine.AddGlobalObject("EasyReport", EasyReport, "object")

        '向VBA引擎中添加EasyWhere全局对象
        '在VBA中用户可以利用EasyWhere编制器查询语句，提供统计、查询、转为WHERE子句的功能
        e.Engine.AddGlobalObject("EasyWhere", EasyWhere, "object")
        e.Engine.AddGlobalObject("EasyPrint", EasyPrint, "object")
    End Sub

    Private Sub UserEvent_ConnectDBError(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.ConnectDBErrorEventArgs) Handles UserEvent.ConnectDBError
        '本事件在连接数据库错误的时候被触发
        '系统会自动区分是用户登录连接的错误还是连接账套数据库的错误
        '本事件给用户定义在数据库连接出错时，自动安装数据库的功能
        '请使用下面的表达式判断连接失败的数据库是不是服务器上的数据库
        If EasyUser.IsDBServer(e.DBServerName) Then
            ' Handled takes the install result, and only a failure on a database server triggers
            ' it. With DBName "EasyJXC", the second argument is StartupPath\Data\EasyJXC and the
            ' third is StartupPath\Data\.
            e.Handled = EasyUser.InstallDB(EasyUser.DBName, Windows.Forms.Application.StartupPath & "\Data\" & EasyUser.DBName, Windows.Forms.Application.StartupPath & "\Data\")
        End If
    End Sub

End Module
