Imports Args = Easy.Win.EasyBill.EventHandler

''' <summary>Approval rules, generated vouchers and save rules.</summary>
Public Class ApprovalTests

    ''' <summary>
    ''' Runs before each test. It reseeds the base rows and resets the shared
    ''' EasyBill.BatchProcessing flag to False, because GeneratedVoucherCannotBeHandledByHand sets
    ''' it to True and the flag outlives a single test.
    ''' </summary>
    <SetUp>
    Public Sub Prepare()
        Seed()
        EasyBill.BatchProcessing = False
        ' Sets material 302 in storage 201 to an opening quantity of 3, which is below the 5 that
        ' Sale() asks for. It also rebuilds stock input 1401 as a 1000 purchase from provider 104
        ' and first deletes every payment voucher and detail row tied to 104 or 1401, so the
        ' payment tests only find the vouchers they create themselves.
        Sql("delete from Materiel_Stock Where FMaterielID=302 And FStorageID=201", "insert into Materiel_Stock(FMaterielID,FStorageID,FInitNumber) values (302,201,3)",
            "delete from Bill_StockInput_Base Where FBillID=1401", "delete from Bill_StockPay_Base Where FProviderID=104", "delete from Bill_StockPay_Detail Where FStockInputBillID=1401",
            "insert into Bill_StockInput_Base(FBillID,FBillNo,FBillType,FDate,FProviderID,FMoney) values (1401,'RK1401','StockInput','2026-12-10',104,1000)")
    End Sub

    ''' <summary>Raises one bill event on a data window; returns the message boxes' texts.</summary>
    Private Shared Function Raise(ByVal raiser As Action(Of Object, Args.CancelEventArgs), ByVal e As Args.CancelEventArgs, ByVal ParamArray answers As Object()) As List(Of String)
        ' The raiser is called with a Nothing sender inside UI.Run. Each message box takes the
        ' next entry of answers, and the test fails if any answer is left unused. The box texts
        ' come back in the order the boxes appeared.
        Return UI.Run(Sub() raiser(Nothing, e), answers)
    End Function

    ''' <summary>
    ''' Builds event args of type T from the window's template ID, the given bill ID (0 when it is
    ''' left out) and the window itself. The New constraint lets this one helper make
    ''' CancelEventArgs, BeforeSaveEventArgs, BeforeUnCheckEventArgs and BeforeDeleteEventArgs.
    ''' </summary>
    Private Shared Function Ev(Of T As {Args.CancelEventArgs, New})(ByVal dw As Easy.Win.EasyBill.DataWindow, Optional ByVal billID As Integer = 0) As T
        Return New T With {.TemplateID = dw.TemplateID, .BillID = billID, .DataWindow = dw}
    End Function

    ''' <summary>
    ''' A sale from storage 201, dated inside the period that starts 2026-12-01, with one row for 5
    ''' of material 302 (code M2). Stock is 3, so row 1 is short by 2.
    ''' </summary>
    Private Shared Function Sale() As Easy.Win.EasyBill.DataWindow
        Dim dw = Bill("SaleOutput", "FStorageID", 201, "FDate", #12/10/2026#)
        Dim row = dw.Grid.Rows.Add()
        row("FMaterielID") = 302
        row("FMaterielCode") = "M2"
        row("FNumber") = 5
        Return dw
    End Function

    <Test>
    Public Sub ShortStockIsRefusedWhenNegativeStockIsNotAllowed()
        ' "0" turns a shortage into a plain refusal. The value is set back to "1" at the end so
        ' later tests see negative stock allowed.
        EasyUser.SavePublicValue("Allow负库存", "0")
        Dim e = Ev(Of Args.CancelEventArgs)(Sale())
        ' One "OK" answers the single refusal box, whose text names row 1 and code M2.
        Assert.That(Raise(AddressOf EasyBill.EventHandler.RaiseBeforeCheck1, e, "OK"), [Is].EqualTo({"对不起，第1行商品代码[M2]的指定仓库的库存量不够！"}))
        Assert.That(e.Cancel, [Is].True)
        EasyUser.SavePublicValue("Allow负库存", "1")
    End Sub

    <Test>
    Public Sub ShortStockIsPromptedOrIgnoredWhenAllowed()
        ' With prompting on, a shortage asks whether to ignore it. Answering "No" keeps the event
        ' cancelled.
        EasyUser.SavePublicValue("PromptFor负库存", "1")
        Dim e = Ev(Of Args.CancelEventArgs)(Sale())
        Assert.That(Raise(AddressOf EasyBill.EventHandler.RaiseBeforeCheck1, e, "No"), [Is].EqualTo({"对不起，第1行商品代码[M2]的指定仓库的库存量不够，是否忽略？"}))
        Assert.That(e.Cancel, [Is].True)
        ' Fresh args are needed because the previous e is already cancelled.
        e = Ev(Of Args.CancelEventArgs)(Sale())
        Raise(AddressOf EasyBill.EventHandler.RaiseBeforeCheck1, e, "Yes")
        Assert.That(e.Cancel, [Is].False)
        ' With prompting off again, the same short row shows no box. Cancel on the reused e,
        ' already False after "Yes", must stay False.
        EasyUser.SavePublicValue("PromptFor负库存", "0")
        Assert.That(Raise(AddressOf EasyBill.EventHandler.RaiseBeforeCheck1, e), [Is].Empty)
        Assert.That(e.Cancel, [Is].False)
    End Sub

    <Test>
    Public Sub DatesBeforeThePeriodAreRefusedForApprovalAndSave()
        ' 2026-11-30 is one day before the period start 2026-12-01 set by Seed.
        Dim dw = Bill("StockInput", "FDate", #11/30/2026#)
        Dim check = Ev(Of Args.CancelEventArgs)(dw)
        ' Approval and save refuse with different message texts. Only the prefixes are compared
        ' because the rest of each text holds the formatted start date.
        Assert.That(Raise(AddressOf EasyBill.EventHandler.RaiseBeforeCheck1, check, "OK")(0), [Does].StartWith("业务日期不能小于本月起始日期【"))
        Dim save = Ev(Of Args.BeforeSaveEventArgs)(dw)
        Assert.That(Raise(AddressOf EasyBill.EventHandler.RaiseBeforeSave, save, "OK")(0), [Does].StartWith("日期不能小于本月起始日期{"))
        ' Non-short-circuit And on two Booleans, so both events must have been cancelled.
        Assert.That(check.Cancel And save.Cancel, [Is].True)
    End Sub

    <Test>
    Public Sub SaveConfirmsFutureDatesAndChecksAccountAndStorages()
        ' A date five days after today with no payment: answering "No" to the confirmation leaves
        ' the save cancelled.
        Dim e = Ev(Of Args.BeforeSaveEventArgs)(Bill("StockInput", "FDate", Date.Today.AddDays(5), "FCurPayMoney", 0))
        Assert.That(Raise(AddressOf EasyBill.EventHandler.RaiseBeforeSave, e, "No"), [Is].EqualTo({"日期大于当前日期，是否忽略？"}))
        Assert.That(e.Cancel, [Is].True)
        ' A payment of 10 with account 0 is refused until an account is given.
        e = Ev(Of Args.BeforeSaveEventArgs)(Bill("StockInput", "FDate", Date.Today, "FCurPayMoney", 10, "FAccountID", 0))
        Assert.That(Raise(AddressOf EasyBill.EventHandler.RaiseBeforeSave, e, "OK"), [Is].EqualTo({"请指定本次付款的帐户！"}))
        ' A move bill whose out and in storage are both 201.
        e = Ev(Of Args.BeforeSaveEventArgs)(Bill("MoveBill", "FDate", Date.Today, "FStorageOutID", 201, "FStorageInID", 201))
        Assert.That(Raise(AddressOf EasyBill.EventHandler.RaiseBeforeSave, e, "OK"), [Is].EqualTo({"调入调出仓库不能相同！"}))
        Assert.That(e.Cancel, [Is].True)
    End Sub

    ''' <summary>
    ''' A stock input window whose header matches bill 1401 from Prepare (provider 104, money 1000,
    ''' RK1401) in open period "000000". payBillID is the existing voucher (0 for none), and payment
    ''' is the amount paid now from account 401.
    ''' </summary>
    Private Shared Function Input(ByVal payBillID As Integer, ByVal payment As Double) As Easy.Win.EasyBill.DataWindow
        Return Bill("StockInput", "FPayBillID", payBillID, "FCurPayMoney", payment, "FAccountID", 401, "FProviderID", 104, "FDate", #12/10/2026#, "FMakeDate", #12/10/2026#, "FBillNo", "RK1401", "FMoney", 1000, "FPeriod", "000000")
    End Function

    <Test>
    Public Sub ApprovedInputWritesItsPaymentVoucherWhichFollowsIt()
        ' Approval runs under day-first dates. The stored voucher date must still read 2026-12-10,
        ' not 2026-10-12.
        DayFirst(Sub() Raise(AddressOf EasyBill.EventHandler.RaiseAfterCheck1, Ev(Of Args.CancelEventArgs)(Input(0, 400), 1401)))
        ' Approval writes the new voucher's ID back onto bill 1401.
        Dim pay = CInt(Value("Select FPayBillID from Bill_StockInput_Base Where FBillID=1401"))
        Assert.That(Value("Select FCheck1||'/'||FMoney||'/'||FAccountID||'/'||FDate from Bill_StockPay_Base Where FBillID=" & pay), [Is].EqualTo("1/400/401/2026-12-10"))
        ' The detail row holds input money 1000, earlier payments 0, outstanding 1000 and this
        ' payment 400.
        Assert.That(Value("Select FInputMoney||'/'||FPayMoney||'/'||FLessMoney||'/'||FMoney from Bill_StockPay_Detail Where FBillID=" & pay), [Is].EqualTo("1000/0/1000/400"))
        ' The same window, now carrying pay as FPayBillID, drives the unapprove, disable,
        ' undisable and delete events that follow.
        Dim dw = Input(pay, 400)
        Raise(AddressOf EasyBill.EventHandler.RaiseAfterUnCheck1, Ev(Of Args.CancelEventArgs)(dw, 1401))
        Raise(AddressOf EasyBill.EventHandler.RaiseAfterDisable, Ev(Of Args.CancelEventArgs)(dw, 1401))
        ' Unapproving the input unapproves the voucher, and disabling the input disables it,
        ' giving "0/1".
        Assert.That(Value("Select FCheck1||'/'||FDisabled from Bill_StockPay_Base Where FBillID=" & pay), [Is].EqualTo("0/1"))
        Raise(AddressOf EasyBill.EventHandler.RaiseAfterUnDisable, Ev(Of Args.CancelEventArgs)(dw, 1401))
        Assert.That(Value("Select FDisabled from Bill_StockPay_Base Where FBillID=" & pay), [Is].EqualTo(0))
        Raise(AddressOf EasyBill.EventHandler.RaiseAfterDelete, Ev(Of Args.CancelEventArgs)(dw, 1401))
        Assert.That(Value("Select count(*) from Bill_StockPay_Base Where FBillID=" & pay), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub ReapprovalKeepsTheVoucherNumberAndNoPaymentRemovesIt()
        ' The first approval creates the voucher. Reapproving with pay and 300 must update that
        ' same voucher, keeping its number and changing its money to 300.
        Raise(AddressOf EasyBill.EventHandler.RaiseAfterCheck1, Ev(Of Args.CancelEventArgs)(Input(0, 400), 1401))
        Dim pay = CInt(Value("Select FPayBillID from Bill_StockInput_Base Where FBillID=1401"))
        Dim number = Value("Select FBillNo from Bill_StockPay_Base Where FBillID=" & pay)
        Raise(AddressOf EasyBill.EventHandler.RaiseAfterCheck1, Ev(Of Args.CancelEventArgs)(Input(pay, 300), 1401))
        Assert.That(Value("Select FBillNo||'/'||FMoney from Bill_StockPay_Base Where FBillID=" & pay), [Is].EqualTo(number & "/300"))
        ' Reapproving with a payment of 0 deletes the voucher and resets FPayBillID on 1401 to 0.
        Raise(AddressOf EasyBill.EventHandler.RaiseAfterCheck1, Ev(Of Args.CancelEventArgs)(Input(pay, 0), 1401))
        Assert.That(Value("Select count(*) from Bill_StockPay_Base Where FBillID=" & pay), [Is].EqualTo(0))
        Assert.That(Value("Select FPayBillID from Bill_StockInput_Base Where FBillID=1401"), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub GeneratedVoucherCannotBeHandledByHand()
        Raise(AddressOf EasyBill.EventHandler.RaiseAfterCheck1, Ev(Of Args.CancelEventArgs)(Input(0, 400), 1401))
        Dim pay = CInt(Value("Select FPayBillID from Bill_StockInput_Base Where FBillID=1401"))
        ' A payment window opened on the generated voucher's ID.
        Dim voucher = Bill("StockPay", "FDate", #12/10/2026#, "FPeriod", "000000")
        Dim seen As New List(Of String)
        ' Each of the four before-events is answered with "OK" and must cancel.
        For Each raiser In New Action(Of Object, Args.CancelEventArgs)() {AddressOf EasyBill.EventHandler.RaiseBeforeCheck1, AddressOf EasyBill.EventHandler.RaiseBeforeEdit, AddressOf EasyBill.EventHandler.RaiseBeforeDisable, AddressOf EasyBill.EventHandler.RaiseBeforeUnDisable}
            Dim e = Ev(Of Args.CancelEventArgs)(voucher, pay)
            seen.AddRange(Raise(raiser, e, "OK"))
            Assert.That(e.Cancel, [Is].True)
        Next
        Dim unCheck = Ev(Of Args.BeforeUnCheckEventArgs)(voucher, pay)
        ' RaiseBeforeUnCheck1 takes BeforeUnCheckEventArgs, so the lambda casts to fit Action(Of
        ' Object, CancelEventArgs).
        seen.AddRange(Raise(Sub(s, e) EasyBill.EventHandler.RaiseBeforeUnCheck1(s, CType(e, Args.BeforeUnCheckEventArgs)), unCheck, "OK"))
        ' With batch processing on, delete must cancel without any box. An unexpected box would be
        ' recorded by UI.Run and break the Empty check.
        EasyBill.BatchProcessing = True
        Dim delete = Ev(Of Args.BeforeDeleteEventArgs)(voucher, pay)
        Assert.That(Raise(Sub(s, e) EasyBill.EventHandler.RaiseBeforeDelete(s, CType(e, Args.BeforeDeleteEventArgs)), delete), [Is].Empty)
        Assert.That(unCheck.Cancel And delete.Cancel, [Is].True)
        ' Each text is compared from after its first full-width comma. The five refusals must come
        ' in raising order: approve, edit, disable, undisable, unapprove.
        Assert.That(seen.Select(Function(m) m.Substring(m.IndexOf("，") + 1)), [Is].EqualTo({"不能审核！", "不能修改！", "不能作废！", "不能反作废！", "不能反审核！"}))
    End Sub

    <Test>
    Public Sub UnapprovalIsRefusedForAClosedPeriodOrAPaidInput()
        ' Period "202611" marks a closed month, so unapproval is refused.
        Dim closed = Ev(Of Args.BeforeUnCheckEventArgs)(Bill("StockInput", "FPeriod", "202611"), 1401)
        Assert.That(Raise(Sub(s, e) EasyBill.EventHandler.RaiseBeforeUnCheck1(s, CType(e, Args.BeforeUnCheckEventArgs)), closed, "OK"), [Is].EqualTo({"当前数据已经月结，不能反审核！"}))
        ' A detail row of voucher 99 paying 10 against input 1401 makes the input count as paid
        ' even though its own FPayBillID is 0.
        Sql("insert into Bill_StockPay_Detail(FBillID,FOrder,FStockInputBillID,FMoney) values (99,1,1401,10)")
        Dim paid = Ev(Of Args.BeforeUnCheckEventArgs)(Bill("StockInput", "FPeriod", "000000", "FPayBillID", 0), 1401)
        Assert.That(Raise(Sub(s, e) EasyBill.EventHandler.RaiseBeforeUnCheck1(s, CType(e, Args.BeforeUnCheckEventArgs)), paid, "OK"), [Is].EqualTo({"当前入库单已存在付款记录，不能反审核！"}))
        ' The paid refusal must also set ManualCheckRelationData.
        Assert.That(closed.Cancel And paid.Cancel And paid.ManualCheckRelationData, [Is].True)
    End Sub

    <Test>
    Public Sub ApprovedCountWritesALossBillFromTheDifferingRows()
        Sql("delete from Bill_StorageCheck_Base Where FBillID=1402", "insert into Bill_StorageCheck_Base(FBillID,FBillNo,FBillType,FDate,FStorageID) values (1402,'PD1402','CheckBill','2026-12-10',201)")
        Dim dw = Bill("CheckBill", "FLossBillID", 0, "FStorageID", 201, "FDate", #12/10/2026#, "FMakeDate", #12/10/2026#, "FBillNo", "PD1402")
        ' Material 301 has no difference. Material 302 is short by 2, worth -20, at a price of 10.
        For Each r In {New Object() {301, 0, 0, 10}, New Object() {302, -2, -20, 10}}
            Dim row = dw.Grid.Rows.Add()
            row("FMaterielID") = r(0) : row("FMarginNumber") = r(1) : row("FMarginMoney") = r(2) : row("FPrice") = r(3)
        Next
        Raise(AddressOf EasyBill.EventHandler.RaiseAfterCheck1, Ev(Of Args.CancelEventArgs)(dw, 1402))
        Dim loss = Value("Select FLossBillID from Bill_StorageCheck_Base Where FBillID=1402")
        Assert.That(Value("Select FCheck1||'/'||FStorageID from Bill_Loss_Base Where FBillID=" & loss), [Is].EqualTo("1/201"))
        ' string_agg over all detail rows gives exactly one entry. Only the differing row is
        ' written, keeping its count order of 2, with -2 and -20.
        Assert.That(Value("Select string_agg(FOrder||':'||FMaterielID||':'||FNumber||':'||FMoney,',') from Bill_Loss_Detail Where FBillID=" & loss), [Is].EqualTo("2:302:-2:-20"))
    End Sub
End Class
