Imports Args = Easy.Win.EasyBill.EventHandler

''' <summary>Payment allocation on a payment voucher, and picking order lines.</summary>
Public Class AllocationTests
    ''' <summary>
    ''' The payment voucher that every test works on; SetUp rebuilds it for provider 104.
    ''' </summary>
    Private dw As Easy.Win.EasyBill.DataWindow
    ''' <summary>
    ''' Message texts shown during the last Save call.
    ''' </summary>
    Private Seen As List(Of String)

    <SetUp>
    Public Sub TwoOutstandingInputs()
        Seed()
        ' Provider 104 has 30 of unapportioned payment. RK1001 has 100 outstanding and RK1002 has
        ' 260-60=200; RK1003 is unchecked and RK1004 is fully paid, so neither should be listed.
        Sql("update Base_Client set FUnApportionPayMoney=30 Where FID=104", "delete from Bill_StockInput_Base Where FProviderID=104",
            "insert into Bill_StockInput_Base(FBillID,FBillNo,FBillType,FDate,FCheck1,FProviderID,FMoney,FPayMoney) values " &
            "(1001,'RK1001','StockInput','2026-12-02',1,104,100,0),(1002,'RK1002','StockInput','2026-12-03',1,104,260,60),(1003,'RK1003','StockInput','2026-12-04',0,104,50,0),(1004,'RK1004','StockInput','2026-12-01',1,104,80,80)")
        dw = Bill("StockPay", "FProviderID", 104, "FType", 1, "FDate", Date.Today)
        ' Raising the partner-change event is what fills the grid with the provider's outstanding
        ' bills.
        EasyBill.EventHandler.RaiseBaseItemValueChanged(Nothing, New Args.BaseItemValueChangedEventArgs With {.TemplateID = "StockPay", .Name = "FProviderID", .DataWindow = dw})
    End Sub

    Private Function Command(ByVal name As String, ByVal ParamArray answers As Object()) As List(Of String)
        Return UI.Run(Sub() EasyBill.EventHandler.RaiseCommandClick(Nothing, New Args.CommandClickEventArgs With {.TemplateID = dw.TemplateID, .CommandName = name, .DataWindow = dw}), answers)
    End Function

    Private Function Save(ByVal total As Double, ByVal money As Double(), ByVal ParamArray answers As Object()) As Args.BeforeSaveEventArgs
        dw.BaseItemValue("FTotalMoney") = total
        For i = 0 To money.Length - 1
            dw.Grid.Item(i, "FMoney") = money(i)
        Next
        Dim e As New Args.BeforeSaveEventArgs With {.TemplateID = dw.TemplateID, .DataWindow = dw}
        Seen = UI.Run(Sub() EasyBill.EventHandler.RaiseBeforeSave(Nothing, e), answers)
        Return e
    End Function

    <Test>
    Public Sub PartnerChangeListsOutstandingBillsAndAutoApportionFillsOldestFirst()
        Assert.That(Rows(dw.Grid, "FBillNo"), [Is].EqualTo({"RK1001", "RK1002"}))
        Assert.That(Rows(dw.Grid, "FLessMoney"), [Is].EqualTo({100, 200}))
        Assert.That(dw.BaseItemValue("FLessAbleMoney"), [Is].EqualTo(30))
        ' The rows receive 100 and 150 although the total is negative, so the size of the amount
        ' is spread, oldest bill first.
        dw.BaseItemValue("FTotalMoney") = -250
        Command("cmdAutoApportion")
        Assert.That(Rows(dw.Grid, "FMoney"), [Is].EqualTo({100, 150}))
    End Sub

    <Test>
    Public Sub ExactPoolStopsAtItsRowAndSetAllTakesEverything()
        dw.BaseItemValue("FTotalMoney") = 100
        Command("cmdAutoApportion")
        Assert.That(Rows(dw.Grid, "FMoney"), [Is].EqualTo({100, 0}))
        Command("cmdSetAll")
        Assert.That(Rows(dw.Grid, "FMoney"), [Is].EqualTo({100, 200}))
        ' Setting every row to its full outstanding amount gives 100+200=300; less the 30 already
        ' available, 270 remains to be paid.
        Assert.That(dw.BaseItemValue("FMoney"), [Is].EqualTo(270))
    End Sub

    <Test>
    Public Sub OtherTypesApportionTheirAmountOverReturnedBills()
        ' Two returned inputs with negative amounts are what type 2 lists instead of the
        ' outstanding bills.
        Sql("insert into Bill_StockInput_Base(FBillID,FBillNo,FBillType,FDate,FCheck1,FProviderID,FMoney,FPayMoney) values (1005,'RK1005','StockInput','2026-12-05',1,104,-100,0),(1006,'RK1006','StockInput','2026-12-06',1,104,-200,0)")
        dw.BaseItemValue("FType") = 2
        EasyBill.EventHandler.RaiseBaseItemValueChanged(Nothing, New Args.BaseItemValueChangedEventArgs With {.TemplateID = "StockPay", .Name = "FType", .DataWindow = dw})
        Assert.That(Rows(dw.Grid, "FLessMoney"), [Is].EqualTo({-100, -200}))
        dw.BaseItemValue("FMoney") = 150
        Command("cmdAutoApportion")
        ' The 150 is spread over the returns in order: the whole -100 first, then -50 of the -200.
        Assert.That(Rows(dw.Grid, "FMoney"), [Is].EqualTo({-100, -50}))
    End Sub

    <Test>
    Public Sub RetrieveAsksFirstAndCommandsFollowTheMode()
        dw.Grid.Item(0, "FMoney") = 5
        ' Answering "No" keeps the grid, including the edited 5; "Yes" clears the allocation and
        ' lists the two bills again.
        Assert.That(Command("cmdRetrive", "No"), [Is].EqualTo({"执行重新检索结算单将清除当前已检索到的数据，确定执行？"}))
        Assert.That(dw.Grid.Item(0, "FMoney"), [Is].EqualTo(5))
        Command("cmdRetrive", "Yes")
        Assert.That(dw.Grid.Item(0, "FMoney"), [Is].Null)
        Assert.That(dw.Grid.Rows.Count, [Is].EqualTo(2))
        ' In date-query mode, none of the three allocation commands may be enabled.
        Dim e As New Args.SetCommandStateEventArgs With {.TemplateID = "SaleGather", .OperateMode = Easy.Win.EasyBill.OperateModeEnum.DateQuery}
        EasyBill.EventHandler.RaiseSetCommandState(Nothing, e)
        Assert.That(e.Commands("cmdRetrive").Enabled Or e.Commands("cmdSetAll").Enabled Or e.Commands("cmdAutoApportion").Enabled, [Is].False)
    End Sub

    <Test>
    Public Sub SaveKeepsASurplusAsAdvanceOnlyWhenEveryRowIsCovered()
        ' A total of 350 against rows of 100+150 leaves 100 over while RK1002 is not fully
        ' covered, so the save is cancelled.
        Assert.That(Save(350, {100, 150}, "OK").Cancel, [Is].True)
        Assert.That(Seen, [Is].EqualTo({"还有多余的可用分摊金额！"}))
        ' With every row covered, the 50 surplus prompts a question: "No" cancels the save, "Yes"
        ' keeps the surplus as an advance.
        Assert.That(Save(350, {100, 200}, "No").Cancel, [Is].True)
        Assert.That(Save(350, {100, 200}, "Yes").Cancel, [Is].False)
        Assert.That(Seen, [Is].EqualTo({"50.00元不能分摊到采购入库单上，是否作为预付款？"}))
        ' A total of 250 cannot cover the 300 allotted to the rows.
        Assert.That(Save(250, {100, 200}, "OK").Cancel, [Is].True)
        Assert.That(Seen, [Is].EqualTo({"可用总额不够分摊！"}))
        ' An exact match saves with no message, and the row allotted 0 is dropped from the grid.
        Assert.That(Save(100, {100, 0}).Cancel, [Is].False)
        Assert.That(Rows(dw.Grid, "FBillNo"), [Is].EqualTo({"RK1001"}))
    End Sub

    <Test>
    Public Sub OtherTypesAreStoredNegative()
        Dim refund = Bill("SaleGather", "FType", 2, "FMoney", 150, "FDate", Date.Today)
        EasyBill.EventHandler.RaiseBeforeSave(Nothing, New Args.BeforeSaveEventArgs With {.TemplateID = "SaleGather", .DataWindow = refund})
        Assert.That(refund.BaseItemValue("FMoney"), [Is].EqualTo(-150))
    End Sub

    <Test>
    Public Sub OrderLinesOfTheProviderFillTheGrid()
        ' Order DD1101 belongs to provider 104 and DD1102 to provider 101; only DD1101's two lines
        ' should reach the grid.
        Sql("delete from Bill_StockOrder_Base Where FBillID in (1101,1102)", "delete from Bill_StockOrder_Detail Where FBillID in (1101,1102)",
            "insert into Bill_StockOrder_Base(FBillID,FBillNo,FBillType,FDate,FCheck1,FProviderID) values (1101,'DD1101','StockOrder','2026-12-01',1,104),(1102,'DD1102','StockOrder','2026-12-01',1,101)",
            "insert into Bill_StockOrder_Detail(FBillID,FOrder,FMaterielID,FNumber,FPrice,FMoney) values (1101,1,301,3,2,6),(1101,2,302,4,1,4),(1102,1,303,1,1,1)")
        dw = Bill("StockInput", "FProviderID", 104)
        Command("cmdSelOrderDetail", UI.Window(Sub(f) UI.ButtonOf(f, "确定").PerformClick()))
        Assert.That(Rows(dw.Grid, "FMaterielID"), [Is].EqualTo({301, 302}))
        Assert.That(Rows(dw.Grid, "FNumber"), [Is].EqualTo({3, 4}))
    End Sub
End Class
