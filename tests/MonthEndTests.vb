
''' <summary>Period settings and month-end.</summary>
Public Class MonthEndTests

    ''' <summary>
    ''' Each test starts with no closed periods and the open period starting 2026-11-01 with
    ''' PeriodDay 0. November holds approved purchase 1601 (10 of material 303 at 10) and approved
    ''' sale 1602 (4 of 303 at 20), and no stock row for 303.
    ''' </summary>
    <SetUp>
    Public Sub OpenNovember()
        Seed()
        Sql("delete from Period Where FYear<>0", "update Period set FStartDate='2026-11-01' Where FPeriod='000000'", "update t_r_syspara set FValue='0' Where FKey='PeriodDay'",
            "delete from Bill_StockInput_Base Where FDate<'2026-12-01'", "delete from Bill_SaleOutput_Base Where FDate<'2026-12-01'", "delete from Bill_StockInput_Detail Where FBillID=1601", "delete from Bill_SaleOutput_Detail Where FBillID=1602",
            "delete from Materiel_Stock Where FMaterielID=303",
            "insert into Bill_StockInput_Base(FBillID,FBillNo,FBillType,FDate,FCheck1,FStorageID,FProviderID,FMoney) values (1601,'RK1601','StockInput','2026-11-05',1,201,101,100)",
            "insert into Bill_StockInput_Detail(FBillID,FOrder,FMaterielID,FNumber,FPrice,FMoney) values (1601,1,303,10,10,100)",
            "insert into Bill_SaleOutput_Base(FBillID,FBillNo,FBillType,FDate,FCheck1,FStorageID,FClientID,FMoney) values (1602,'XS1602','SaleOutput','2026-11-20',1,201,102,80)",
            "insert into Bill_SaleOutput_Detail(FBillID,FOrder,FMaterielID,FNumber,FPrice,FMoney) values (1602,1,303,4,20,80)")
    End Sub

    ''' <summary>
    ''' Removes closed periods and the November bills and puts the period start back on 2026-12-01,
    ''' the date the approval tests rely on.
    ''' </summary>
    <TearDown>
    Public Sub BackToDecember()
        Sql("delete from Period Where FYear<>0", "update Period set FStartDate='2026-12-01' Where FPeriod='000000'", "delete from Bill_StockInput_Base Where FBillID in (1601,1603)", "delete from Bill_SaleOutput_Base Where FBillID=1602")
    End Sub

    ''' <summary>
    ''' The menu opens frmSetMonthEnd, which takes the first answer (the action). The message
    ''' answers follow it in the order the boxes appear.
    ''' </summary>
    Private Shared Function MonthEnd(ByVal action As Action(Of frmSetMonthEnd), ByVal ParamArray answers As Object()) As List(Of String)
        Return UI.Run(Sub() Menu("MonthEnd"), New Object() {UI.Window(Sub(f) action(CType(f, frmSetMonthEnd)))}.Concat(answers).ToArray())
    End Function

    <Test>
    Public Sub SetPeriodSavesStartDayAndNegativeStockOptions()
        ' Sets the start to 2026-12-01, the period day to 25, negative stock disallowed and
        ' prompting on. The stored values are checked afterwards.
        UI.Run(Sub() Menu("SetPeriod"), UI.Window(Sub(f)
                                                      Dim w = CType(f, frmSetPara)
                                                      w.txtStartDate.Value = #12/1/2026#
                                                      w.txtPeriodDay.Value = 25
                                                      w.chkAllow.Checked = False
                                                      w.chkPrompt.Checked = True
                                                      w.btnOK.PerformClick()
                                                  End Sub))
        Assert.That(Value("Select FStartDate from Period Where FPeriod='000000'"), [Is].EqualTo(#12/1/2026#))
        Assert.That(Value("Select FValue from t_r_syspara Where FKey='PeriodDay'"), [Is].EqualTo("25"))
        Assert.That(EasyUser.ReadPublicValue("Allow负库存", "1"), [Is].EqualTo("0"))
        Assert.That(EasyUser.ReadPublicValue("PromptFor负库存", "0"), [Is].EqualTo("1"))
        ' Restores the two stock options expected by ApprovalTests.
        EasyUser.SavePublicValue("Allow负库存", "1")
        EasyUser.SavePublicValue("PromptFor负库存", "0")
    End Sub

    <Test>
    Public Sub CloseWithRecountThenReopen()
        ' With PeriodDay 0 the suggested end is 11/30/2026. "Yes" confirms the close and "OK"
        ' dismisses the result box.
        DayFirst(Sub() MonthEnd(Sub(w)
                                    Assert.That(w.txtEndDate.Value, [Is].EqualTo(#11/30/2026#))
                                    w.chkRecountPrice.Checked = True
                                    w.btnAccount.PerformClick()
                                End Sub, "Yes", "OK"))
        ' The closed period spans November 1 to 30, the open period moves on to December 1, and
        ' bill 1601 is tagged 202611.
        Assert.That(Value("Select FStartDate||'/'||FEndDate from Period Where FPeriod='202611'"), [Is].EqualTo("2026-11-01/2026-11-30"))
        Assert.That(Value("Select FStartDate from Period Where FPeriod='000000'"), [Is].EqualTo(#12/1/2026#))
        Assert.That(Value("Select FPeriod from Bill_StockInput_Base Where FBillID=1601"), [Is].EqualTo("202611"))
        ' Cost 40 is 4 sold × unit price 10 (100 / 10) from the November purchase.
        Assert.That(Value("Select FCostMoney from Bill_SaleOutput_Detail Where FBillID=1602"), [Is].EqualTo(40))
        ' Reopening removes the closed period, moves the start back to November 1 and returns 1601
        ' to "000000".
        MonthEnd(Sub(w)
                     w.btnUnAccount.PerformClick()
                     w.Close()
                 End Sub, "Yes", "OK")
        Assert.That(Value("Select count(*) from Period Where FYear>0"), [Is].EqualTo(0))
        Assert.That(Value("Select FStartDate from Period Where FPeriod='000000'"), [Is].EqualTo(#11/1/2026#))
        Assert.That(Value("Select FPeriod from Bill_StockInput_Base Where FBillID=1601"), [Is].EqualTo("000000"))
    End Sub

    <Test>
    Public Sub RefusesEarlyEndUnapprovedBillsAndAClosedMonth()
        ' Three presses in one window. An end of 10-31, before the start, is refused with "OK". An
        ' end of 11-30 with unapproved bill 1603 is confirmed with "Yes", then refused with "OK".
        ' After 1603 is deleted, the inserted 202611 row makes the last press a refusal with "OK".
        Dim seen = MonthEnd(Sub(w)
                     w.txtEndDate.Value = "2026-10-31"
                     w.btnAccount.PerformClick()
                     w.txtEndDate.Value = "2026-11-30"
                     Sql("insert into Bill_StockInput_Base(FBillID,FBillNo,FBillType,FDate,FCheck1,FStorageID) values (1603,'RK1603','StockInput','2026-11-06',0,201)")
                     w.btnAccount.PerformClick()
                     Sql("delete from Bill_StockInput_Base Where FBillID=1603", "insert into Period(FPeriod,FYear,FMonth) values ('202611',2026,11)")
                     w.btnAccount.PerformClick()
                     w.Close()
                 End Sub, "OK", "Yes", "OK", "OK")
        Assert.That(seen, [Is].EqualTo({"月结截止日期必须大于起始日期！", "确定进行2026年度11月份的月结操作，截止日期为[11/30/2026]？", "区间内还有未审核的采购入库单，请检查！",
                                       "2026年度11月份的月结数据已经存在，请检查您设定的月结截止日期！"}))
        ' Only the row inserted by the test exists, so nothing was closed.
        Assert.That(Value("Select count(*) from Period Where FYear>0"), [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub FailedRecountRollsTheCloseBack()
        ' Swaps ReCalculatePrice for a function that raises an error, keeping the real one under
        ' another name. The Finally block restores it even when the month-end throws.
        Sql("alter function ReCalculatePrice(timestamp,timestamp) rename to ReCalculatePrice_Kept",
            "create function ReCalculatePrice(startdate timestamp, enddate timestamp) returns void language plpgsql as $$ begin raise exception 'recount failed'; end $$")
        Dim seen As List(Of String)
        Try
            seen = MonthEnd(Sub(w)
                         w.chkRecountPrice.Checked = True
                         w.btnAccount.PerformClick()
                         w.Close()
                     End Sub, "Yes", "OK")
        Finally
            Sql("drop function ReCalculatePrice(timestamp,timestamp)", "alter function ReCalculatePrice_Kept(timestamp,timestamp) rename to ReCalculatePrice")
        End Try
        ' The second box, after the "Yes" confirmation, reports the failure with the database
        ' error text.
        Assert.That(seen(1), [Does].StartWith("月结操作失败，信息：").And.Contains("recount failed"))
        ' No period was written and 1601 is still "000000", so the close was rolled back.
        Assert.That(Value("Select count(*) from Period Where FYear>0"), [Is].EqualTo(0))
        Assert.That(Value("Select FPeriod from Bill_StockInput_Base Where FBillID=1601"), [Is].EqualTo("000000"))
    End Sub
End Class
