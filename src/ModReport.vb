' Adds a detail-ledger drill-down to three summary reports and opens the matching detail report
' when it is clicked. AfterLoad adds the cmdShowDetail command to the CachFlow, WorkingStatus and
' BalanceSheet report forms. CommandClick catches that command and works out which detail report
' to open. For CachFlow and WorkingStatus it reads the FKey cell from the grid; for BalanceSheet
' it reads the grid's row index. Every branch then builds a fresh parameter collection, copies the
' source report's @startDate and @endDate into it, and opens the detail report modally. Both
' handlers run only after ReportEvent has been assigned an EventHandler instance.
Option Explicit On
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
''' <summary>
''' A module, so ReportEvent and both handlers are shared by the whole program rather than owned by
''' a form.
''' </summary>
Module ModReport
#Region "报表回调函数 ----------------------------------"
    ''' <summary>
    ''' WithEvents plus the Handles clauses below wire both handlers to whatever EventHandler is
    ''' stored here. While this field is Nothing, no report event reaches this module. Assigning a
    ''' new instance moves the subscriptions to that instance.
    ''' </summary>
    Friend WithEvents ReportEvent As EventHandler
    ''---报表加载完成一个时发生---
    Private Sub ReportEvent_AfterLoad(ByVal sender As Object, ByVal e As EventHandler.LoadEventArgs) Handles ReportEvent.AfterLoad
        ' Holds the loaded form's command set only for the duration of the AddCommand call, then
        ' it is released.
        Dim Commands As Commands
        Select Case e.ReportID
            Case "CachFlow", "WorkingStatus", "BalanceSheet"
                ' The command set is looked up from the sender form, so the new command belongs to
                ' that one report window and not to any other open report.
                Commands = EasyReport.Commands(CType(sender, ReportForm))
                ' The new command is placed at the menu position of cmdShowTree and the toolbar
                ' position of cmdPreview. Those two commands are looked up by name, so they must
                ' already exist on the form when this runs. Its icon is the first image in
                ' frmMain.ImageList2, so that list must hold at least one image. The name
                ' cmdShowDetail must match the CommandName tested in CommandClick, or clicks on it
                ' will do nothing.
                Commands.AddCommand(1, "cmdShowDetail", "查看明细帐", Commands("cmdShowTree").MenuIndex, False, "明细帐", "查看明细帐", Commands("cmdPreview").ButtonIndex, False, Nothing, False, -1, frmMain.ImageList2.Images(0))
                Commands = Nothing
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Runs for every command click on any report. Only cmdShowDetail on the three summary reports
    ''' is handled here; every other report ID or command name passes through untouched.
    ''' </summary>
    Private Sub ReportEvent_CommandClick(ByVal sender As Object, ByVal e As EventHandler.CommandClickEventArgs) Handles ReportEvent.CommandClick
        ' One variable is reused by every branch. Each branch creates a new collection, so no
        ' values carry over from an earlier click.
        Dim Parameters As ParameterCollection
        ' Dispatches first on which summary report raised the click and then on the command name.
        ' The detail report to open is chosen from the clicked grid position.
        Select Case e.ReportID
            Case "CachFlow"
                ' The inner Select is needed because other built-in commands of the same report
                ' also raise CommandClick.
                Select Case e.CommandName
                    Case "cmdShowDetail"
                        ' The row argument is left out and only the FKey column is named. The
                        ' returned key decides which detail report opens. Any key not listed below
                        ' falls through the Select, and the click has no effect.
                        Dim fk As String = EasyReport.Grid(CType(sender, ReportForm))(, "FKey")
                        ' Several keys share one target report and differ only in the where clause
                        ' passed to ShowReport. BorrowIn and BorrowBackOut both open BorrowDetail,
                        ' and LendBackIn and LendOut both open LendDetail.
                        Select Case fk
                            ' Every branch below follows the same steps: create the collection,
                            ' initialise it from a named parameter definition, copy the two dates,
                            ' open modally, then release the collection.
                            Case "Gather"
                                '销售收款表
                                Parameters = New ParameterCollection
                                ' SetInitParameter fills the empty collection from the
                                ' PeriodFilter definition. That definition must contain both
                                ' @startDate and @endDate, because the next lines index those keys
                                ' directly.
                                EasyWhere.SetInitParameter("PeriodFilter", ParameterTypeEnum.Edit, Parameters)
                                ' The date range comes from the filter of the report the user
                                ' clicked in, so the detail report covers the same period as the
                                ' summary row.
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                ' InputValue and Descript are set to the same value as Value. This
                                ' keeps the value shown in the detail report's filter consistent
                                ' with the value actually used.
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                ' Modal display means this call returns only after the detail
                                ' window closes. The Nothing assignment below therefore runs after
                                ' the child report is finished. RetrieveAfterOpenEnum.None is
                                ' passed for the retrieve-after-open setting.
                                EasyReport.ShowReport("GatherList", Easy.Win.EasyReport.FormShowConstants.Modal, RetrieveAfterOpenEnum.None, , , , , Parameters)
                                ' Releases this handler's reference to the collection; the opened
                                ' report was given it as an argument.
                                Parameters = Nothing
                            ' Opens BorrowDetail with the where clause a.FDirection='借入款' passed
                            ' in the sixth argument. That clause limits the detail rows to this
                            ' direction.
                            Case "BorrowIn"
                                '收回借款
                                Parameters = New ParameterCollection
                                EasyWhere.SetInitParameter("PeriodFilter", ParameterTypeEnum.Edit, Parameters)
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                ' The quoted direction value must match the stored FDirection text
                                ' exactly, or the detail report shows no rows.
                                EasyReport.ShowReport("BorrowDetail", Easy.Win.EasyReport.FormShowConstants.Modal, RetrieveAfterOpenEnum.None, , , "a.FDirection='借入款'",,Parameters)
                                Parameters = Nothing
                            ' Opens LendDetail restricted to a.FDirection='收回借款'. LendOut below
                            ' opens the same report with a different direction value.
                            Case "LendBackIn"
                                '收回借款
                                Parameters = New ParameterCollection
                                EasyWhere.SetInitParameter("PeriodFilter", ParameterTypeEnum.Edit, Parameters)
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                EasyReport.ShowReport("LendDetail", FormShowConstants.Modal, RetrieveAfterOpenEnum.None,,, "a.FDirection='收回借款'",, Parameters)
                                Parameters = Nothing
                            ' Unlike the other CachFlow branches, this one initialises from the
                            ' ExpensesDetail definition instead of PeriodFilter. It still relies
                            ' on that definition exposing @startDate and @endDate.
                            Case "OtherIn"
                                '其他收入
                                Parameters = New ParameterCollection
                                EasyWhere.SetInitParameter("ExpensesDetail", ParameterTypeEnum.Edit, Parameters)
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                ' No where clause is passed, so OtherInDetail applies only the
                                ' copied date range.
                                EasyReport.ShowReport("OtherInDetail", FormShowConstants.Modal, RetrieveAfterOpenEnum.None,,,,,Parameters)
                                Parameters = Nothing
                            ' Same period-only drill-down as Gather, but it opens PayList.
                            Case "Pay"
                                '支付货款
                                Parameters = New ParameterCollection
                                EasyWhere.SetInitParameter("PeriodFilter", ParameterTypeEnum.Edit, Parameters)
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                EasyReport.ShowReport("PayList", FormShowConstants.Modal, RetrieveAfterOpenEnum.None,,,,,Parameters)
                                Parameters = Nothing
                            ' Opens LendDetail filtered to a.FDirection='借出款'. For example, a
                            ' LendOut click and a LendBackIn click over the same dates open the
                            ' same report but show different rows.
                            Case "LendOut"
                                '借出款
                                Parameters = New ParameterCollection
                                EasyWhere.SetInitParameter("PeriodFilter", ParameterTypeEnum.Edit, Parameters)
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                EasyReport.ShowReport("LendDetail", FormShowConstants.Modal, RetrieveAfterOpenEnum.None,,, "a.FDirection='借出款'",, Parameters)
                                Parameters = Nothing
                            ' Opens BorrowDetail filtered to a.FDirection='还借款', the other
                            ' direction value of the BorrowIn branch.
                            Case "BorrowBackOut"
                                '支付借款
                                Parameters = New ParameterCollection
                                EasyWhere.SetInitParameter("PeriodFilter", ParameterTypeEnum.Edit, Parameters)
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                EasyReport.ShowReport("BorrowDetail", Easy.Win.EasyReport.FormShowConstants.Modal, RetrieveAfterOpenEnum.None, , ,"a.FDirection='还借款'", , Parameters)
                                Parameters = Nothing
                            ' Uses the ExpensesDetail definition and opens the ExpensesDetail
                            ' report with no extra where clause.
                            Case "OtherOut"
                                '其他支出
                                Parameters = New ParameterCollection
                                EasyWhere.SetInitParameter("ExpensesDetail", ParameterTypeEnum.Edit, Parameters)
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                EasyReport.ShowReport("ExpensesDetail", FormShowConstants.Modal, RetrieveAfterOpenEnum.None,,,,,Parameters)
                                Parameters = Nothing
                        End Select


                End Select
            ' Uses the same FKey dispatch as CachFlow, but with its own set of keys. Here
            ' SaleGather, not Gather, leads to GatherList.
            Case "WorkingStatus"
                Select Case e.CommandName
                    Case "cmdShowDetail"
                        ' A separate fk is declared here. Each Case block has its own scope, so
                        ' this does not clash with the CachFlow declaration.
                        Dim fk As String = EasyReport.Grid(CType(sender, ReportForm))(, "FKey")
                        Select Case fk
                            ' Same steps and the same GatherList target as the CachFlow Gather
                            ' branch. Only the key name that selects it differs.
                            Case "SaleGather"
                                '销售收款表
                                Parameters = New ParameterCollection
                                EasyWhere.SetInitParameter("PeriodFilter", ParameterTypeEnum.Edit, Parameters)
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                EasyReport.ShowReport("GatherList", Easy.Win.EasyReport.FormShowConstants.Modal, RetrieveAfterOpenEnum.None,,,,, Parameters)
                                Parameters = Nothing
                            ' Profit and Loss both open LossDetail and differ only in the sign
                            ' test on b.FNumber.
                            Case "Profit"
                                '盈利详情表
                                Parameters = New ParameterCollection
                                EasyWhere.SetInitParameter("PeriodFilter", ParameterTypeEnum.Edit, Parameters)
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                ' b.FNumber>0 keeps only positive rows. A row with FNumber 0
                                ' matches neither this clause nor the Loss clause, so it is never
                                ' shown by either drill-down.
                                EasyReport.ShowReport("LossDetail", FormShowConstants.Modal, RetrieveAfterOpenEnum.None,,, "b.FNumber>0",, Parameters)
                                Parameters = Nothing
                            ' The same OtherInDetail drill-down as the CachFlow OtherIn key,
                            ' initialised from ExpensesDetail.
                            Case "OtherIn"
                                '其他收入
                                Parameters = New ParameterCollection
                                EasyWhere.SetInitParameter("ExpensesDetail", ParameterTypeEnum.Edit, Parameters)
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                EasyReport.ShowReport("OtherInDetail", FormShowConstants.Modal, RetrieveAfterOpenEnum.None,,,,,Parameters)
                                Parameters = Nothing
                            ' The counterpart of Profit. The strict b.FNumber<0 test means, for
                            ' example, a row at -5 appears here and a row at 0 does not.
                            Case "Loss"
                                '亏损详情表
                                Parameters = New ParameterCollection
                                EasyWhere.SetInitParameter("PeriodFilter", ParameterTypeEnum.Edit, Parameters)
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                EasyReport.ShowReport("LossDetail", FormShowConstants.Modal, RetrieveAfterOpenEnum.None,, , "b.FNumber<0",, Parameters)
                                Parameters = Nothing
                            ' The same ExpensesDetail drill-down as the CachFlow OtherOut key.
                            Case "OtherOut"
                                '其他支出
                                Parameters = New ParameterCollection
                                EasyWhere.SetInitParameter("ExpensesDetail", ParameterTypeEnum.Edit, Parameters)
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                EasyReport.ShowReport("ExpensesDetail", FormShowConstants.Modal, RetrieveAfterOpenEnum.None,,,,,Parameters)
                                Parameters = Nothing
                        End Select


                End Select
            ' The balance sheet has no FKey lookup and dispatches on the grid's current row index
            ' instead. Each position from 0 to 5 is bound to its own detail report.
            Case "BalanceSheet"
                Select Case e.CommandName
                    Case "cmdShowDetail"
                        ' Because the choice depends only on position, adding, removing or
                        ' reordering rows in the balance sheet changes which detail report each
                        ' row opens. Rows past 5 fall through the Select and do nothing.
                        Select Case EasyReport.Grid(CType(sender, ReportForm)).Row
                            Case 0  '流动资产合计，资产负债表
                                Parameters = New ParameterCollection
                                ' These branches use ParameterTypeEnum.View where the cash-flow
                                ' branches use Edit. Each definition name equals the target report
                                ' ID.
                                EasyWhere.SetInitParameter("Total", ParameterTypeEnum.View, Parameters)
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                ' No where clause is passed, so Total is limited only by the
                                ' copied date range.
                                EasyReport.ShowReport("Total", FormShowConstants.Modal, RetrieveAfterOpenEnum.None,,,,,Parameters)
                                Parameters = Nothing
                            ' Opens AccountTotal for the same period. The initialisation and
                            ' date-copying steps are the same as for row 0.
                            Case 1  '余额合计，应收账款合计
                                Parameters = New ParameterCollection
                                EasyWhere.SetInitParameter("AccountTotal", ParameterTypeEnum.View, Parameters)
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                EasyReport.ShowReport("AccountTotal", FormShowConstants.Modal, RetrieveAfterOpenEnum.None,,,,,Parameters)
                                Parameters = Nothing
                            ' Opens Get_Borrow_InOut using its own parameter definition of the
                            ' same name.
                            Case 2  '借入款合计，预付账款
                                Parameters = New ParameterCollection
                                ' The Get_Borrow_InOut definition must contain both @startDate and
                                ' @endDate for the following assignments to succeed.
                                EasyWhere.SetInitParameter("Get_Borrow_InOut", ParameterTypeEnum.View, Parameters)
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                EasyReport.ShowReport("Get_Borrow_InOut", FormShowConstants.Modal, RetrieveAfterOpenEnum.None,,,,,Parameters)
                                Parameters = Nothing
                            ' Opens Get_Lend_InOut, mirroring row 2 with the lend-side definition
                            ' and report.
                            Case 3 '借出款，预收账款
                                Parameters = New ParameterCollection
                                EasyWhere.SetInitParameter("Get_Lend_InOut", ParameterTypeEnum.View, Parameters)
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                EasyReport.ShowReport("Get_Lend_InOut", FormShowConstants.Modal, RetrieveAfterOpenEnum.None,,,,,Parameters)
                                Parameters = Nothing
                            ' Opens GatherTotal for the summary's period, using the View-type
                            ' definition.
                            Case 4  '应收款收款总计
                                Parameters = New ParameterCollection
                                EasyWhere.SetInitParameter("GatherTotal", ParameterTypeEnum.View, Parameters)
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                EasyReport.ShowReport("GatherTotal", FormShowConstants.Modal, RetrieveAfterOpenEnum.None,,,,,Parameters)
                                Parameters = Nothing
                            ' The last mapped row; any row index above 5 opens nothing.
                            Case 5  '应付款付款总计
                                Parameters = New ParameterCollection
                                EasyWhere.SetInitParameter("PayTotal", ParameterTypeEnum.View, Parameters)
                                Parameters("@startDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@startDate").Value
                                Parameters("@startDate").InputValue = Parameters("@startDate").Value
                                Parameters("@startDate").Descript = Parameters("@startDate").Value
                                Parameters("@endDate").Value = EasyReport.FilterParameters(CType(sender, ReportForm))("@endDate").Value
                                Parameters("@endDate").InputValue = Parameters("@endDate").Value
                                Parameters("@endDate").Descript = Parameters("@endDate").Value
                                EasyReport.ShowReport("PayTotal", FormShowConstants.Modal, RetrieveAfterOpenEnum.None,,,,,Parameters)
                                ' Ends the last branch. When no key or row matches, Parameters
                                ' stays Nothing and no report opens.
                                Parameters =Nothing
                        End Select
                End Select
        End Select
    End Sub
#End Region '报表回调函数 ---------------------------------
End Module
