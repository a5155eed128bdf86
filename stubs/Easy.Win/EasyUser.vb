' Stand-in for Easy.Win: the user host (trial check, login, account sets, keys, rights, public values,
' scripts, backup). Plain: it lets the program run and raises the framework's events.
Imports System.Configuration

Namespace Easy.Win.EasyUser

    Public Class EasyUser
        Private ReadOnly mEvents As New EventHandler
        Private mConnection As EasyDBConnection
        Private mAccount As EasyDBConnection
        Private mUserID As Integer
        Private mRealName As String

        Public Property LoginFormText As String
        Public Property ProgramName As String
        Public Property SoftKey As String
        Public Property UKey As String
        Public Property TryDays As Integer
        Public Property TryAdvancePromptDays As Integer
        Public Property ProgramVersion As String
        Public Property AccountAction As Boolean
        Public Property DBName As String
        Public Property StandAloneBySN As Boolean
        Public Property ClientNameShow As Boolean
        Public Property RegisterDateShow As Boolean
        Public Property ScriptEnable As Boolean

        Public ReadOnly Property EventHandler As EventHandler
            Get
                Return mEvents
            End Get
        End Property

        Public ReadOnly Property Connection As EasyDBConnection
            Get
                Return mConnection
            End Get
        End Property

        Public ReadOnly Property ConnectionAccount As EasyDBConnection
            Get
                Return mAccount
            End Get
        End Property

        Public ReadOnly Property LoginUserID As Integer
            Get
                Return mUserID
            End Get
        End Property

        Public Function GetLoginUserRealName() As String
            Return mRealName
        End Function

        ''' <summary>The script engine of the last start or exit script.</summary>
        Public ReadOnly Property ScriptEngine As ScriptEngine

        Private ReadOnly Property ServerName As String
            Get
                Return ConfigurationManager.AppSettings("DBServer")
            End Get
        End Property

        Private Function ConnectionString(ByVal db As String) As String
            Return "Data Source=" & ServerName & ";Initial Catalog=" & db & ";User ID=sa;Password=sa;Pooling=false"
        End Function

        ''' <summary>The software key (UKey) is a device; there is none here, so it is never found.</summary>
        Private Function FindUKey() As Boolean
            Return False
        End Function

        ''' <summary>Without a key the program runs TryDays days from its first use on this machine.</summary>
        Private Function CheckTrial() As Boolean
            If FindUKey() Then Return True
            Dim folder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Easy.Win")
            Dim file = IO.Path.Combine(folder, SoftKey & ".first")
            IO.Directory.CreateDirectory(folder)
            If Not IO.File.Exists(file) Then IO.File.WriteAllText(file, Date.Today.ToString("yyyy-MM-dd"))
            Dim first = Date.ParseExact(IO.File.ReadAllText(file).Trim(), "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            Dim used = CInt((Date.Today - first).TotalDays)
            If used < 0 OrElse used >= TryDays Then
                MsgBox(ProgramName & "的试用期已满" & TryDays & "天，不能继续使用！", MsgBoxStyle.Exclamation, LoginFormText)
                Return False
            End If
            If TryDays - used <= TryAdvancePromptDays Then
                MsgBox(ProgramName & "的试用期还剩" & (TryDays - used) & "天。", MsgBoxStyle.Information, LoginFormText)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Trial check, connection to DBName (ConnectDBError on failure, one more try when handled),
        ''' then the login dialog. EASYWIN_LOGIN=user:password answers the dialog without typing.
        ''' </summary>
        Public Function Login(ByVal showSplash As Boolean) As Boolean
            If Not CheckTrial() Then Return False
            Dim live As EasyDBConnection
            Try
                live = New EasyDBConnection(ConnectionString(DBName))
            Catch ex As SqlClient.SqlException
                Dim args As New EventHandler.ConnectDBErrorEventArgs With {.DBServerName = ServerName}
                mEvents.RaiseConnectDBError(Me, args)
                If Not args.Handled Then
                    MsgBox("连接数据库失败：" & ex.Message, MsgBoxStyle.Exclamation, LoginFormText)
                    Return False
                End If
                live = New EasyDBConnection(ConnectionString(DBName))
            End Try
            Dim sets As New List(Of String) From {DBName}
            For Each r As DataRow In live.Query("Select FDBName from t_AccountSet Order by FEndDate desc").Rows
                sets.Add(CStr(r(0)))
            Next
            Dim user As String = "", password As String = "", chosen As String = DBName
            Dim auto = Environment.GetEnvironmentVariable("EASYWIN_LOGIN")
            If auto <> "" Then
                Dim parts = auto.Split(":"c)
                user = parts(0)
                password = If(parts.Length > 1, parts(1), "")
            ElseIf Not LoginDialog.Ask(LoginFormText, sets, user, password, chosen) Then
                Return False
            End If
            Dim row = live.Query("Select FUserID,FRealName from t_User Where FName=@p0 And FPassword=@p1", user, password)
            If row.Rows.Count = 0 Then
                MsgBox("用户名或密码不正确！", MsgBoxStyle.Exclamation, LoginFormText)
                Return False
            End If
            mUserID = CInt(row.Rows(0)(0))
            mRealName = CStr(row.Rows(0)(1))
            mAccount = live
            mConnection = If(chosen = DBName, live, New EasyDBConnection(ConnectionString(chosen)))
            Return True
        End Function

        Public Function IsDBServer(ByVal name As String) As Boolean
            Return name = ServerName
        End Function

        ''' <summary>Creates the database and runs fileBase.sql on it.</summary>
        Public Function InstallDB(ByVal dbName As String, ByVal fileBase As String, ByVal dataFolder As String) As Boolean
            Try
                Dim master As New EasyDBConnection(ConnectionString("master"))
                master.Execute("CREATE DATABASE " & dbName)
                master.Close()
                Dim db As New EasyDBConnection(ConnectionString(dbName))
                db.Execute(IO.File.ReadAllText(fileBase & ".sql"))
                db.Close()
                Return True
            Catch ex As Exception
                MsgBox("安装数据库失败：" & ex.Message, MsgBoxStyle.Exclamation, LoginFormText)
                Return False
            End Try
        End Function

        Public Function GetServerDate() As Date
            Return CDate(mConnection.GetSingleValue("Select getdate()"))
        End Function

        ''' <summary>The next free key of a table, counted in t_DBKey.</summary>
        Public Function GetDBKey(ByVal table As String, ByVal field As String) As Integer
            Dim t = mConnection.Query("Select FMaxKey from t_DBKey Where FTableName=@p0 And FFieldName=@p1", table, field)
            Dim kept = If(t.Rows.Count = 0, 0, Val(t.Rows(0)(0) & ""))
            Dim used = Val(mConnection.GetSingleValue("Select max(" & field & ") from " & table) & "")
            Dim key = CInt(Math.Max(kept, used)) + 1
            If mConnection.Exec("Update t_DBKey set FMaxKey=@p0 Where FTableName=@p1 And FFieldName=@p2", CStr(key), table, field) = 0 Then
                mConnection.Exec("Insert into t_DBKey(FTableName,FFieldName,FMaxKey)Values(@p1,@p2,@p0)", CStr(key), table, field)
            End If
            Return key
        End Function

        ''' <summary>The next bill number of a template, counted in t_m_form.FMaxKey.</summary>
        Public Function GetBillNo(ByVal templateID As String) As String
            Dim t = mConnection.Query("Select FMaxKey from t_m_form Where FTemplateID=@p0", templateID)
            Dim number = If(t.Rows.Count = 0, 0, CInt(Val(t.Rows(0)(0) & ""))) + 1
            mConnection.Exec("Update t_m_form set FMaxKey=@p0 Where FTemplateID=@p1", CStr(number), templateID)
            Return Format(number, "000000")
        End Function

        Public Function ReadPublicValue(ByVal key As String, ByVal defaultValue As Object) As Object
            Dim t = mConnection.Query("Select FValue from t_PublicValue Where FKey=@p0", key)
            If t.Rows.Count = 0 OrElse IsDBNull(t.Rows(0)(0)) Then Return defaultValue
            Return t.Rows(0)(0)
        End Function

        Public Sub SavePublicValue(ByVal key As String, ByVal value As Object)
            If mConnection.Exec("Update t_PublicValue set FValue=@p0 Where FKey=@p1", CStr(value), key) = 0 Then
                mConnection.Exec("Insert into t_PublicValue(FKey,FValue)Values(@p1,@p0)", CStr(value), key)
            End If
        End Sub

        Private Function IsAdministrator() As Boolean
            Return mConnection.Query("Select 1 from t_User Where FUserID=@p0 And FAdmin=1", mUserID).Rows.Count > 0
        End Function

        Private Function HasRight(ByVal right As String) As Boolean
            Return IsAdministrator() OrElse mConnection.Query("Select 1 from t_UserRight Where FUserID=@p0 And FRight=@p1", mUserID, right).Rows.Count > 0
        End Function

        Public Function CheckIsAdministrator(Optional ByVal userID As Integer = 0, Optional ByVal showMessage As Boolean = True) As Boolean
            If IsAdministrator() Then Return True
            If showMessage Then MsgBox("对不起，只有系统管理员才能执行此操作！", MsgBoxStyle.Exclamation, "提示")
            Return False
        End Function

        Public Function CheckEnabledExtend(ByVal id As String) As Boolean
            Return HasRight("Extend." & id)
        End Function

        Public Function CheckEnabledBillCommand(ByVal templateID As String, ByVal command As String) As Boolean
            Return HasRight(templateID & "." & command)
        End Function

        Private Sub RunScript()
            If Not ScriptEnable Then Exit Sub
            _ScriptEngine = New ScriptEngine
            mEvents.RaiseOnBeforeVBAEngineCompile(Me, New EventHandler.OnBeforeVBAEngineCompileEventArgs With {.Engine = _ScriptEngine})
        End Sub

        Public Sub RunApplicationStartScript()
            RunScript()
        End Sub

        Public Sub RunApplicationExitScript()
            RunScript()
        End Sub

        ''' <summary>
        ''' Asks the new period's start date, copies the live set to a history set, raises the
        ''' carry-forward inside a transaction, then keeps each set's bills on its side of the date.
        ''' </summary>
        Public Sub CreateAccountDB()
            Dim picker As New DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "yyyy-MM-dd", .Value = Date.Today}
            If Not InputDialog.Ask("建立月结账套", "新账套起始日期：", picker) Then Exit Sub
            Dim startDate = picker.Value.Date
            Dim before As New EventHandler.BeforeCreateAccountDBEventArgs With {.StartDate = startDate}
            mEvents.RaiseBeforeCreateAccountDB(Me, before)
            If before.Cancel Then Exit Sub
            Dim histName = DBName & "_" & Format(startDate.AddDays(-1), "yyyyMMdd")
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), histName & ".bak")
            Dim hist As EasyDBConnection
            Dim progress As New Form With {.Text = "建立月结账套", .Width = 360, .Height = 90, .StartPosition = FormStartPosition.CenterScreen}
            Dim label As New Label With {.Dock = DockStyle.Fill}
            progress.Controls.Add(label)
            Try
                mConnection.Execute("BACKUP DATABASE " & DBName & " TO DISK='" & DB.SQLEncode(file) & "'")
                mConnection.Execute("RESTORE DATABASE " & histName & " FROM DISK='" & DB.SQLEncode(file) & "'")
                hist = New EasyDBConnection(ConnectionString(histName))
            Catch ex As Exception
                MsgBox("建立月结账套失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End Try
            progress.Show()
            mConnection.BeginTrans()
            Try
                mEvents.RaiseOnAfterCreateAccountDB(Me, New EventHandler.AfterCreateAccountDBEventArgs(label) With {.StartDate = startDate, .ConnectionHistoryAccount = hist})
                mConnection.CommitTrans()
            Catch ex As Exception
                mConnection.RollbackTrans()
                progress.Close()
                hist.Close()
                MsgBox("建立月结账套失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End Try
            progress.Close()
            mConnection.Exec("Insert into t_AccountSet(FDBName,FEndDate)Values(@p0,@p1)", histName, startDate.AddDays(-1))
            For Each r As DataRow In mConnection.GetDataTable("Select FUpdateTableName from t_m_form Where FUpdateTableName<>''").Rows
                Dim baseTable = CStr(r(0))
                Dim detail = baseTable.Replace("_Base", "_Detail")
                For Each side In {New With {.Cnn = mConnection, .Op = "<"}, New With {.Cnn = hist, .Op = ">="}}
                    side.Cnn.Exec("Delete from " & detail & " Where FBillID in (Select FBillID from " & baseTable & " Where FDate" & side.Op & "@p0)", startDate)
                    side.Cnn.Exec("Delete from " & baseTable & " Where FDate" & side.Op & "@p0", startDate)
                Next
            Next
            hist.Close()
            MsgBox("建立月结账套成功！", MsgBoxStyle.Information, "提示")
        End Sub

        ''' <summary>Asks a file name and backs the live database up to it.</summary>
        Public Sub DBBackup()
            Dim box As New TextBox With {.Text = IO.Path.Combine(IO.Path.GetTempPath(), DBName & "_" & Format(Date.Today, "yyyyMMdd") & ".bak")}
            If Not InputDialog.Ask("数据备份", "备份文件：", box) Then Exit Sub
            Try
                mAccount.Execute("BACKUP DATABASE " & DBName & " TO DISK='" & DB.SQLEncode(box.Text) & "'")
                MsgBox("数据备份成功！", MsgBoxStyle.Information, "提示")
            Catch ex As Exception
                MsgBox("数据备份失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            End Try
        End Sub

        ''' <summary>The stand-in has no skins.</summary>
        Public Sub SetSkin(ByVal form As Form)
        End Sub

        ''' <summary>The framework's help window, plainly.</summary>
        Public Sub Help(ByVal owner As Object, ByVal topic As String)
            MsgBox(topic & "：没有找到帮助文件。", MsgBoxStyle.Information, "帮助")
        End Sub
    End Class

    ''' <summary>Keeps the global objects that the script engine is given; no VBA engine is rebuilt.</summary>
    Public Class ScriptEngine
        Public Property AppName As String
        Public ReadOnly Property GlobalObjects As New Dictionary(Of String, Object)

        Public Sub AddGlobalObject(ByVal name As String, ByVal obj As Object, ByVal typeName As String)
            GlobalObjects(name) = obj
        End Sub
    End Class

    Public Class EventHandler
        Public Event OnBeforeVBAEngineCompile(ByVal sender As Object, ByVal e As OnBeforeVBAEngineCompileEventArgs)
        Public Event ConnectDBError(ByVal sender As Object, ByVal e As ConnectDBErrorEventArgs)
        Public Event BeforeCreateAccountDB(ByVal sender As Object, ByVal e As BeforeCreateAccountDBEventArgs)
        Public Event OnAfterCreateAccountDB(ByVal sender As Object, ByVal e As AfterCreateAccountDBEventArgs)
        Public Event OnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event OnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)

        Public Sub RaiseOnBeforeVBAEngineCompile(ByVal sender As Object, ByVal e As OnBeforeVBAEngineCompileEventArgs)
            RaiseEvent OnBeforeVBAEngineCompile(sender, e)
        End Sub

        Public Sub RaiseConnectDBError(ByVal sender As Object, ByVal e As ConnectDBErrorEventArgs)
            RaiseEvent ConnectDBError(sender, e)
        End Sub

        Public Sub RaiseBeforeCreateAccountDB(ByVal sender As Object, ByVal e As BeforeCreateAccountDBEventArgs)
            RaiseEvent BeforeCreateAccountDB(sender, e)
        End Sub

        Public Sub RaiseOnAfterCreateAccountDB(ByVal sender As Object, ByVal e As AfterCreateAccountDBEventArgs)
            RaiseEvent OnAfterCreateAccountDB(sender, e)
        End Sub

        Public Sub RaiseOnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent OnHelpClick(sender, e)
        End Sub

        Public Sub RaiseOnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent OnAboutClick(sender, e)
        End Sub

        Public Class OnBeforeVBAEngineCompileEventArgs
            Inherits System.EventArgs
            Public Property Engine As ScriptEngine
        End Class

        Public Class ConnectDBErrorEventArgs
            Inherits System.EventArgs
            Public Property DBServerName As String
            Public Property Handled As Boolean
        End Class

        Public Class BeforeCreateAccountDBEventArgs
            Inherits System.EventArgs
            Public Property StartDate As Date
            Public Property Cancel As Boolean
        End Class

        Public Class AfterCreateAccountDBEventArgs
            Inherits System.EventArgs
            Private ReadOnly mProgress As Label

            Public Sub New(ByVal progress As Label)
                mProgress = progress
            End Sub

            Public Property StartDate As Date
            Public Property ConnectionHistoryAccount As EasyDBConnection

            ''' <summary>Shown while the carry-forward runs.</summary>
            Public Property ProgressText As String
                Get
                    Return mProgress.Text
                End Get
                Set(ByVal value As String)
                    mProgress.Text = value
                    mProgress.Refresh()
                End Set
            End Property
        End Class

        Public Class CommandClickEventArgs
            Inherits System.EventArgs
            Public Property CommandName As String
            Public Property UnDoDefault As Boolean
        End Class
    End Class

    ''' <summary>The plain login dialog: user, password and account set.</summary>
    Friend Class LoginDialog
        Friend Shared Function Ask(ByVal title As String, ByVal sets As List(Of String), ByRef user As String, ByRef password As String, ByRef chosen As String) As Boolean
            Dim userBox As New TextBox, passBox As New TextBox With {.UseSystemPasswordChar = True}
            Dim setBox As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
            setBox.Items.AddRange(sets.ToArray())
            setBox.SelectedIndex = 0
            Dim panel As New TableLayoutPanel With {.ColumnCount = 2, .Dock = DockStyle.Fill}
            For Each pair In {New With {.L = "用户名：", .C = CType(userBox, Control)}, New With {.L = "密码：", .C = CType(passBox, Control)}, New With {.L = "账套：", .C = CType(setBox, Control)}}
                panel.Controls.Add(New Label With {.Text = pair.L, .AutoSize = True})
                panel.Controls.Add(pair.C)
            Next
            If Not InputDialog.Ask(title, "", panel) Then Return False
            user = userBox.Text
            password = passBox.Text
            chosen = CStr(setBox.SelectedItem)
            Return True
        End Function
    End Class

    ''' <summary>A small dialog around one editor with OK and Cancel.</summary>
    Friend Class InputDialog
        Friend Shared Function Ask(ByVal title As String, ByVal prompt As String, ByVal editor As Control) As Boolean
            Using f As New Form With {.Text = title, .Width = 360, .Height = 200, .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterScreen, .MaximizeBox = False, .MinimizeBox = False}
                Dim ok As New Button With {.Text = "确定", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
                Dim cancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Bottom}
                editor.Dock = If(TypeOf editor Is TableLayoutPanel, DockStyle.Fill, DockStyle.Top)
                f.Controls.Add(editor)
                If prompt <> "" Then f.Controls.Add(New Label With {.Text = prompt, .Dock = DockStyle.Top})
                f.Controls.Add(cancel)
                f.Controls.Add(ok)
                f.AcceptButton = ok
                f.CancelButton = cancel
                Return f.ShowDialog() = DialogResult.OK
            End Using
        End Function
    End Class

End Namespace
