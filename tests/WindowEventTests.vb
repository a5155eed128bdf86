''' <summary>Base-data spelling, help and about, report drill-down.</summary>
Public Class WindowEventTests

    <SetUp>
    Public Sub Prepare()
        ' Each test starts from freshly seeded data.
        Seed()
    End Sub

    <Test>
    Public Sub SpellingFollowsShortNameOfClientsAndNameOfOtherClasses()
        ' For Client the spelling follows FShortName, giving initials. A change to FName alone
        ' leaves the spelling unset.
        Dim e As New Easy.Win.EasyBase.EventHandler.BasicItemPropChangedEventArgs With {.ItemClassID = "Client", .FieldName = "FShortName", .NewValue = "北京商贸"}
        EasyBase.EventHandler.RaiseBasicItemPropChanged(Nothing, e)
        Assert.That(e.DataEditor.ItemValue("FName_Spell"), [Is].EqualTo("BJSM"))
        e = New Easy.Win.EasyBase.EventHandler.BasicItemPropChangedEventArgs With {.ItemClassID = "Client", .FieldName = "FName", .NewValue = "北京"}
        EasyBase.EventHandler.RaiseBasicItemPropChanged(Nothing, e)
        Assert.That(e.DataEditor.ItemValue("FName_Spell"), [Is].Null)
        ' For other classes, such as "04", FName drives the spelling. Latin letters and digits
        ' pass through unchanged, so the result is SHA1.
        e = New Easy.Win.EasyBase.EventHandler.BasicItemPropChangedEventArgs With {.ItemClassID = "04", .FieldName = "FName", .NewValue = "上海A1"}
        EasyBase.EventHandler.RaiseBasicItemPropChanged(Nothing, e)
        Assert.That(e.DataEditor.ItemValue("FName_Spell"), [Is].EqualTo("SHA1"))
    End Sub

    <Test>
    Public Sub ImportFillsEmptySpellingsAndKeepsOthers()
        ' Client 901 has neither a short name nor a spelling. Storage 902 already has a spelling,
        ' which the import must not replace.
        Sql("delete from Base_Client Where FID=901", "insert into Base_Client(FID,FCode,FName) values (901,'C901','上海公司')",
            "delete from Base_Storage Where FID=902", "insert into Base_Storage(FID,FCode,FName,FName_Spell) values (902,'S902','北京仓','KEEP')")
        EasyBase.EventHandler.RaiseOnImportBasicDataItemComplete(Nothing, New Easy.Win.EasyBase.EventHandler.OnImportBasicDataItemCompleteEventArgs With {.ItemClassID = "Client", .ItemID = 901})
        EasyBase.EventHandler.RaiseOnImportBasicDataItemComplete(Nothing, New Easy.Win.EasyBase.EventHandler.OnImportBasicDataItemCompleteEventArgs With {.ItemClassID = "02", .ItemID = 902})
        ' After import, the empty short name takes FName and the empty spelling gets the initials
        ' SHGS. The || operator concatenates the two columns so both are checked at once.
        Assert.That(Value("Select FShortName||'/'||FName_Spell from Base_Client Where FID=901"), [Is].EqualTo("上海公司/SHGS"))
        Assert.That(Value("Select FName_Spell from Base_Storage Where FID=902"), [Is].EqualTo("KEEP"))
    End Sub

    <Test>
    Public Sub HelpFallsBackToTheFrameworkAndAboutShowsTheProgram()
        Dim help As New Easy.Win.EasyBill.EventHandler.CommandClickEventArgs
        ' With no help file, the handler shows one message prefixed with the program title,
        ' answered with OK.
        Assert.That(UI.Run(Sub() EasyBill.EventHandler.RaiseOnHelpClick(Nothing, help), "OK"), [Is].EqualTo({"中易通用进销存管理系统：没有找到帮助文件。"}))
        Dim about As New Easy.Win.EasyReport.EventHandler.CommandClickEventArgs
        Dim shown As String = ""
        ' The about form is read and then closed inside the callback. Otherwise the modal show
        ' would not return.
        UI.Run(Sub() EasyReport.EventHandler.RaiseOnAboutClick(Nothing, about), UI.Window(Sub(f)
                                                                                          shown = CType(f, frmAbout).lblName.Text & " " & CType(f, frmAbout).lblVersion.Text
                                                                                          f.Close()
                                                                                      End Sub))
        Assert.That(shown, [Is].EqualTo("中易通用进销存管理系统 版本：2018.3.5"))
        ' Both handlers set UnDoDefault, so the framework's own help and about actions do not also
        ' run.
        Assert.That(help.UnDoDefault And about.UnDoDefault, [Is].True)
    End Sub

    ''' <summary>Opens a summary report with one grid row, clicks 查看明细帐 on it and returns the
    ''' detail report's title, filter line and start date.</summary>
    Private Shared Function Drill(ByVal report As String, ByVal key As String, ByVal row As Integer) As String
        ' The parameters are built from the PeriodFilter template in edit mode and then given a
        ' one-month range. The detail report is expected to carry over the start date.
        Dim parameters As New Easy.Win.EasyWhere.ParameterCollection
        EasyWhere.SetInitParameter("PeriodFilter", Easy.Win.EasyWhere.ParameterTypeEnum.Edit, parameters)
        parameters("@startDate").Value = #12/1/2026#
        parameters("@endDate").Value = #12/31/2026#
        Dim detail As String = ""
        UI.Run(Sub() EasyReport.ShowReport(report, Easy.Win.EasyReport.FormShowConstants.Modal, Easy.Win.EasyReport.RetrieveAfterOpenEnum.None, , , , , parameters),
               UI.Window(Sub(f)
                             Dim grid = EasyReport.Grid(CType(f, Easy.Win.EasyReport.ReportForm))
                             ' Adds row + 1 rows that all carry the key, so the selected row at
                             ' index row has it. For example, row 2 adds three rows and selects
                             ' the third.
                             For i = 0 To row
                                 grid.Rows.Add()("FKey") = key
                             Next
                             grid.Row = row
                             ' The click opens the detail report as the next window. The summary
                             ' form is closed only after that report has been handled.
                             UI.ButtonOf(f, "明细帐").PerformClick()
                             f.Close()
                         End Sub),
               UI.Window(Sub(f)
                             Dim r = CType(f, Easy.Win.EasyReport.ReportForm)
                             ' Only the first space-separated part of the filter label is kept, so
                             ' the trailing text does not affect the result.
                             detail = f.Text & "|" & f.Controls("lblFilter").Text.Split(" "c)(0) & "|" & CDate(r.Parameters("@startDate").Value).ToString("yyyy-MM-dd")
                             f.Close()
                         End Sub))
        Return detail
    End Function

    <Test>
    Public Sub CashFlowLineOpensItsDetailWithTheSameDates()
        ' A BorrowIn line opens BorrowDetail filtered on the direction, with the same start date.
        Assert.That(Drill("CachFlow", "BorrowIn", 0), [Is].EqualTo("BorrowDetail|条件：a.FDirection='借入款'|2026-12-01"))
    End Sub

    <Test>
    Public Sub WorkingStatusAndBalanceSheetPickTheirDetails()
        ' Loss opens LossDetail with a negative-quantity filter. For the balance sheet the key is
        ' empty and row 2, the third row, opens Get_Borrow_InOut with an empty filter.
        Assert.That(Drill("WorkingStatus", "Loss", 0), [Is].EqualTo("LossDetail|条件：b.FNumber<0|2026-12-01"))
        Assert.That(Drill("BalanceSheet", "", 2), [Is].EqualTo("Get_Borrow_InOut|条件：|2026-12-01"))
    End Sub
End Class
