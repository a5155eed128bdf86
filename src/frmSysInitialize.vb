''' <summary>
''' Clears the business data from the database. The OK button is enabled only while the confirmation
''' box is ticked, and the clear runs only after the user answers Yes to a warning. All deletes and
''' updates run in a single transaction, so any exception rolls back every step and shows the error
''' message. The tables listed in t_m_DBTable are emptied, along with stock, stock checks, periods
''' with a non-zero year, messages, locks and logs, and the stored key values are reset to empty
''' strings. If basic data is not kept, items, item groups and each item-class table are emptied as
''' well; otherwise only the account and client balances are set to zero.
''' </summary>
Public Class frmSysInitialize

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If MsgBox("系统将要进行初始化，初始化后数据不可恢复，确定要进行系统初始化？", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Cnn.BeginTrans()
            Dim OldTimeout As Integer = Cnn.CommandTimeout
            ' Zero lifts the command time limit for the long deletes; the previous value in OldTimeout
            ' is restored after either commit or rollback.
            Cnn.CommandTimeout = 0
            Try
                Dim dt As DataTable = Cnn.GetDataTable("Select FSQLTableName from t_m_DBTable")
                Dim row As DataRow
                For Each row In dt.Rows
                    Cnn.Execute("Delete from " & row.Item("FSQLTableName"))
                Next
                Cnn.Execute("Delete from Materiel_Stock")
                Cnn.Execute("Delete from Materiel_Stock_Check")
                Cnn.Execute("Delete from Period Where FYear<>0")
                If Not Me.chkKeepBasicData.Checked Then
                    Cnn.Execute("Delete from t_Item")
                    Cnn.Execute("Delete from t_ItemGroup")
                    dt = Cnn.GetDataTable("Select FSQLTableName from t_ItemClass")
                    For Each row In dt.Rows
                        Cnn.Execute("Delete from " & row.Item("FSQLTableName"))
                    Next
                Else
                    Cnn.Execute("Update Base_Account set FInitMoney=0,FMoney=0")
                    Cnn.Execute("Update Base_Client set FInitPayable=0,FLessPayable=0,FInitReceivable=0,FLessReceivable=0,FInitBorrow=0,FLessBorrow=0,FInitLend=0,FLessLend=0")
                End If
                Cnn.Execute("update t_m_form set FMaxKey=''")
                Cnn.Execute("update t_DBKey set FMaxKey=''")

                Cnn.Execute("Delete from t_Message")
                Cnn.Execute("Delete from t_LockData")
                Cnn.Execute("Delete from t_OperateLog")

                Cnn.CommitTrans()
                MsgBox("初始化完毕！", MsgBoxStyle.Information)
                Me.Close()
            Catch Ex As Exception
                Cnn.RollbackTrans()
                MsgBox("初始化失败，错误信息：" & Ex.Message, MsgBoxStyle.Exclamation)
            End Try
            Cnn.CommandTimeout = OldTimeout
        Else
            Return
        End If
    End Sub

    Private Sub chkConfirm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConfirm.CheckedChanged
        Me.btnOK.Enabled = Me.chkConfirm.Checked
    End Sub

    Private Sub frmSysInitialize_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
    End Sub

    Private Sub btnDBBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDBBackup.Click
        EasyUser.DBBackup()
    End Sub
End Class
