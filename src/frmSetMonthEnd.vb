''' <summary>
''' Closes and reopens accounting months in the Period table, where the row with FPeriod '000000'
''' holds the start date of the still-open period. Load shows the closed periods and proposes an end
''' date. Closing adds a yyyyMM row, moves the open start past the end date and stamps FPeriod on
''' bill rows of forms that define an FPeriod field. Reopening undoes only the newest closed month.
''' Each path that writes runs in one Cnn transaction, and RecountPrice joins whichever transaction
''' is current.
''' </summary>
Public Class frmSetMonthEnd

    Private Sub frmSetMonthEnd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyGrid1.Connection = Cnn
        EasyGrid1.Retrieve()
        ' Scrolls to the last row so the newest closed period is visible.
        EasyGrid1.ScrollToRow(EasyGrid1.Rows.Count - 1)
        '获得期初期
        If CnnAccount Is Cnn Then
            ' The proposed end date comes from the PeriodDay parameter in t_r_syspara, and Val
            ' turns a missing or non-numeric value into 0.
            Me.txtStartDate.Text = Cnn.GetSingleValue("Select FStartDate from Period Where FPeriod='000000'")
            Dim intPeriodDay As Int32 = Val(Cnn.GetSingleValue("Select FValue from t_r_syspara Where FKey='PeriodDay'"))
            ' With 0 the end is the last day of the start month, so a start in a 30-day month ends
            ' on day 30. Otherwise the end is day PeriodDay of the month reached by adding
            ' PeriodDay days: a start on day 26 with PeriodDay 25 lands in the next month, so the
            ' end is day 25 of that month.
            If intPeriodDay = 0 Then
                Me.txtEndDate.Value = CDate(Me.txtStartDate.Text).Year & "-" & CDate(Me.txtStartDate.Text).Month & "-" & Date.DaysInMonth(CDate(Me.txtStartDate.Text).Year, CDate(Me.txtStartDate.Text).Month)
            Else
                Me.txtEndDate.Value = CDate(Me.txtStartDate.Text).AddDays(intPeriodDay).Year & "-" & CDate(Me.txtStartDate.Text).AddDays(intPeriodDay).Month & "-" & intPeriodDay
            End If
        Else
            ' When CnnAccount is a different connection than Cnn, reopening and the controls in
            ' GroupBox2 are disabled, so only viewing and closing remain.
            btnUnAccount.Enabled = False
            GroupBox2.Enabled = False
        End If
        ' The checkbox is restored from the saved preference, which is written back only after a
        ' successful close.
        Me.chkRecountPrice.Checked = EasyUser.ReadPublicValue("RecountPrice", "0") = "1"

    End Sub

    Private Sub btnAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccount.Click
        Dim sPeriod As String
        ' The end date must be strictly later than the start; equal dates are rejected.
        If Me.txtEndDate.Value <= CDate(Me.txtStartDate.Text) Then
            MsgBox("月结截止日期必须大于起始日期！", MsgBoxStyle.Exclamation, "提示")
            Me.txtEndDate.Focus()
            Exit Sub
        End If

        ' The key is the year and month of the end date, so each calendar month can be closed at
        ' most once, which the next check enforces.
        sPeriod = Format(Me.txtEndDate.Value, "yyyyMM")
        If Cnn.GetSingleValue("Select count(*) from Period Where FPeriod='" & sPeriod & "'") > 0 Then
            MsgBox(Year(CDate(Me.txtEndDate.Value)) & "年度" & Month(CDate(Me.txtEndDate.Value)) & "月份的月结数据已经存在，请检查您设定的月结截止日期！", MsgBoxStyle.Exclamation, "提示")
            Me.txtEndDate.Focus()
            Exit Sub
        End If
        If MsgBox("确定进行" & Year(CDate(Me.txtEndDate.Value)) & "年度" & Month(CDate(Me.txtEndDate.Value)) & "月份的月结操作，截止日期为[" & Me.txtEndDate.Value & "]？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then Exit Sub
        ' Candidate forms are visible class-0 templates with an update table, in FIndex order.
        ' Both loops keep only templates that have an FPeriod field.
        Dim tblForm As DataTable = Cnn.GetDataTable("Select FTemplateID,FTemplateName,FUpdateTableName from t_m_form Where FClass=0 And FVisible=1 And FUpdateTableName<>'' Order by FIndex")
        Dim row As DataRow
        For Each row In tblForm.Rows
            If Cnn.GetSingleValue("Select count(*) from t_m_ctl_base Where FTemplateID='" & row("FTemplateID") & "' And FFieldName='FPeriod'") > 0 Then
                ' Any row of this bill type inside the range with FCheck1=0 and FDisabled=0 aborts
                ' the close before anything is written. The message names the first such form in
                ' FIndex order.
                If Cnn.GetSingleValue("Select count(*) from " & row("FUpdateTableName") & " Where FBillType='" & row("FTemplateID") & "' And FDate between '" & Format(CDate(Me.txtStartDate.Text), "yyyy-MM-dd") & "' And '" & Format(Me.txtEndDate.Value, "yyyy-MM-dd") & "' And FCheck1=0 And FDisabled=0") > 0 Then
                    MsgBox("区间内还有未审核的" & row("FTemplateName") & "，请检查！", MsgBoxStyle.Exclamation, "提示")
                    Exit Sub
                End If
            End If
        Next

        Cnn.BeginTrans()
        Try
            Cnn.Execute("Insert Into Period(FPeriod,FYear,FMonth,FStartDate,FEndDate,FCreateDate,FCreator)Values('" & sPeriod & "'," & Year(CDate(Me.txtEndDate.Value)) & "," & Month(CDate(Me.txtEndDate.Value)) & ",'" & Format(CDate(Me.txtStartDate.Text), "yyyy-MM-dd") & "','" & Format(Me.txtEndDate.Value, "yyyy-MM-dd") & "',getdate(),'" & Replace(EasyUser.GetLoginUserRealName, "'", "''") & "')")
            ' The next open period starts the day after this end date, so closes chain without
            ' gaps or overlaps.
            Cnn.Execute("Update Period set FStartDate='" & Format(Me.txtEndDate.Value.AddDays(1), "yyyy-MM-dd") & "' Where FPeriod='000000'")
            For Each row In tblForm.Rows
                If Cnn.GetSingleValue("Select count(*) from t_m_ctl_base Where FTemplateID='" & row("FTemplateID") & "' And FFieldName='FPeriod'") > 0 Then
                    ' Stamps every row of the update table dated within the range, without
                    ' filtering on FBillType.
                    Cnn.Execute("Update " & row("FUpdateTableName") & " set FPeriod='" & sPeriod & "' Where FDate between '" & Format(CDate(Me.txtStartDate.Text), "yyyy-MM-dd") & "' And '" & Format(Me.txtEndDate.Value, "yyyy-MM-dd") & "'")
                End If
            Next
            If Me.chkRecountPrice.Checked Then
                ' Runs inside the same transaction, so a failure in the price recalculation also
                ' undoes the period insert and the stamping.
                Me.RecountPrice(Me.txtStartDate.Text, Me.txtEndDate.Value, sPeriod)
            End If
            Cnn.CommitTrans()
            MsgBox(Year(CDate(Me.txtEndDate.Value)) & "年度" & Month(CDate(Me.txtEndDate.Value)) & "月份的月结操作成功！", MsgBoxStyle.Information, "提示")
            EasyUser.SavePublicValue("RecountPrice", IIf(Me.chkRecountPrice.Checked, 1, 0))
            Me.Close()
        Catch ex As Exception
            ' Rolls back every write in the close and leaves the form open with its dates
            ' unchanged.
            Cnn.RollbackTrans()
            MsgBox("月结操作失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
        tblForm.Dispose()
        tblForm = Nothing
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnUnAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnAccount.Click
        ' FYear>0 skips the open-period row, and ordering by FEndDate descending picks the latest
        ' closed month, so months can only be reopened newest-first.
        Dim row As DataRow = Cnn.GetSingleRow("Select FYear,FMonth,FStartDate from Period Where FYear>0 Order by FEndDate desc")
        If Not row Is Nothing Then
            If MsgBox("确定反月结" & row("FYear") & "年度" & row("FMonth") & "月份的数据？", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                Cnn.BeginTrans()
                Try
                    ' Rebuilds the same key as a close: year 2 digits of month padded, so month 3
                    ' becomes year followed by "03".
                    Dim sPeriod As String = row("FYear") & Format(row("FMonth"), "00")
                    Cnn.Execute("Delete from Period Where FPeriod='" & sPeriod & "'")
                    ' The open period starts again from the reopened month's start date.
                    Cnn.Execute("Update Period set FStartDate='" & Format(row("FStartDate"), "yyyy-MM-dd") & "' Where FPeriod='000000'")
                    Dim tblForm As DataTable = Cnn.GetDataTable("Select FTemplateID,FTemplateName,FUpdateTableName from t_m_form Where FClass=0 And FVisible=1 And FUpdateTableName<>'' Order by FIndex")
                    Dim rowForm As DataRow
                    For Each rowForm In tblForm.Rows
                        If Cnn.GetSingleValue("Select count(*) from t_m_ctl_base Where FTemplateID='" & rowForm("FTemplateID") & "' And FFieldName='FPeriod'") > 0 Then
                            ' Rows stamped with the reopened key go back to the open-period key
                            ' '000000'.
                            Cnn.Execute("Update " & rowForm("FUpdateTableName") & " set FPeriod='000000' Where FPeriod='" & sPeriod & "'")
                        End If
                    Next
                    tblForm.Dispose()
                    tblForm = Nothing
                    If Me.chkRecountPrice.Checked Then
                        ' Recalculates from the reopened start up to the server's current date,
                        ' because the open period now covers that span.
                        Me.RecountPrice(row("FStartDate"), EasyUser.GetServerDate, "000000")
                    End If
                    Cnn.CommitTrans()
                    MsgBox(row("FYear") & "年度" & row("FMonth") & "月份的数据反月结成功！", MsgBoxStyle.Information, "提示")
                    EasyGrid1.RefreshData()
                    ' After the commit, the start and proposed end are derived again by the same
                    ' rules Load uses.
                    Me.txtStartDate.Text = Cnn.GetSingleValue("Select FStartDate from Period Where FYear=0 And FMonth=0")
                    Dim intPeriodDay As Int32 = Val(Cnn.GetSingleValue("Select FValue from t_r_syspara Where FKey='PeriodDay'"))
                    If intPeriodDay = 0 Then
                        Me.txtEndDate.Value = CDate(Me.txtStartDate.Text).Year & "-" & CDate(Me.txtStartDate.Text).Month & "-" & Date.DaysInMonth(CDate(Me.txtStartDate.Text).Year, CDate(Me.txtStartDate.Text).Month)
                    Else
                        Me.txtEndDate.Value = CDate(Me.txtStartDate.Text).AddDays(intPeriodDay).Year & "-" & CDate(Me.txtStartDate.Text).AddDays(intPeriodDay).Month & "-" & intPeriodDay
                    End If
                Catch ex As Exception
                    Cnn.RollbackTrans()
                    MsgBox("反月结失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                End Try
            End If
        End If
    End Sub

    Private Sub RecountPrice(ByVal StartDate As Date, ByVal EndDate As Date, ByVal Period As String)
        ' DeriveParameters asks the server for the procedure's parameter list over the current
        ' connection and transaction. Only @startDate and @endDate are filled, as yyyy-MM-dd
        ' strings.
        Dim cmd As New SqlClient.SqlCommand("ReCalculatePrice")
        cmd.Connection = Cnn.Connection
        cmd.Transaction = Cnn.Transaction
        cmd.CommandType = CommandType.StoredProcedure
        SqlClient.SqlCommandBuilder.DeriveParameters(cmd)
        cmd.Parameters("@startDate").Value = Format(StartDate, "yyyy-MM-dd")
        cmd.Parameters("@endDate").Value = Format(EndDate, "yyyy-MM-dd")
        cmd.ExecuteNonQuery()
    End Sub

    Private Sub btnRecountPrice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRecountPrice.Click
        ' Recalculates the still-open period, from its start date to the server date, in a
        ' transaction of its own that is rolled back if the procedure fails.
        If MsgBox("确定要重算当前期成本单价码？", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
            Dim sStartDate As Date = CDate(Me.txtStartDate.Text)
            Cnn.BeginTrans()
            Try
                Me.RecountPrice(sStartDate, EasyUser.GetServerDate, "000000")
                Cnn.CommitTrans()
                MsgBox("当前期成本单价重算成功！", MsgBoxStyle.Information, "提示")
            Catch ex As Exception
                Cnn.RollbackTrans()
                MsgBox("当前期成本单价重算失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            End Try
        End If
    End Sub
End Class
