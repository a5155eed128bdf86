Imports Args = Easy.Win.EasyBill.EventHandler

''' <summary>The stock count bill and the price adjustment.</summary>
Public Class StockCountTests
    ''' <summary>
    ''' The check bill under test, reopened by Baseline before every test, so each test starts from
    ''' the seeded rows.
    ''' </summary>
    Private dw As Easy.Win.EasyBill.DataWindow

    <SetUp>
    Public Sub Baseline()
        Seed()
        ' Seeds storage 202 with book figures of 5 units worth 50 for materiel 301, plus an input
        ' bill 1201 with entered counts 4 for 301 and 1 for 302. Each insert follows a delete, so
        ' reruns do not duplicate rows.
        Sql("delete from Materiel_Stock_Check Where FStorageID=202", "insert into Materiel_Stock_Check(FMaterielID,FStorageID,FDate,FStockNumber,FStockMoney) values (301,202,'2026-12-10',5,50)",
            "delete from Bill_StorageCheckInput_Base Where FBillID=1201", "delete from Bill_StorageCheckInput_Detail Where FBillID=1201",
            "insert into Bill_StorageCheckInput_Base(FBillID,FBillNo,FBillType,FDate,FCheck1,FStorageID) values (1201,'PL1201','CheckInput','2026-12-10',1,202)",
            "insert into Bill_StorageCheckInput_Detail(FBillID,FOrder,FMaterielID,FNumber,FMoney) values (1201,1,301,4,40),(1201,2,302,1,10)")
        ' The bill's storage and date match the seeded rows, which is how the read commands find
        ' them.
        dw = Bill("CheckBill", "FStorageID", 202, "FDate", #12/10/2026#)
    End Sub

    Private Function Command(ByVal name As String, ByVal ParamArray answers As Object()) As List(Of String)
        ' Raises the command the way the bill framework would, for template CheckBill and this
        ' test's data window. UI.Run feeds the given answers to any dialogs that appear and
        ' returns the messages they showed.
        Return UI.Run(Sub() EasyBill.EventHandler.RaiseCommandClick(Nothing, New Args.CommandClickEventArgs With {.TemplateID = "CheckBill", .CommandName = name, .DataWindow = dw}), answers)
    End Function

    Private Sub MaterielChosen(ByVal bill As Easy.Win.EasyBill.DataWindow, ByVal row As Integer, ByVal materiel As Integer)
        ' The cell is set before the event is raised, so the handler already sees the materiel in
        ' the grid. The column index is looked up by name.
        bill.Grid.Item(row, "FMaterielID") = materiel
        EasyBill.EventHandler.RaiseGridItemChanged(Nothing, New Args.GridItemChangedEventArgs With {.TemplateID = bill.TemplateID, .DataWindow = bill, .Grid = bill.Grid, .Row = row, .Col = bill.Grid.Cols.IndexOf("FMaterielID", True), .NewValue = materiel})
    End Sub

    <Test>
    Public Sub CountTakesBaselineBookFiguresAndEnteredCounts()
        ' The point-stock dialog is accepted with its confirm button, which leaves one row with a
        ' book count of 5.
        Command("cmdGetPointStock", UI.Window(Sub(f) UI.ButtonOf(f, "确定").PerformClick()))
        Assert.That(Rows(dw.Grid, "FAccountNumber"), [Is].EqualTo({5}))
        ' Zeroing the book count shows that cmdReadAccount reloads both figures from the stock
        ' table rather than keeping the grid's value.
        dw.Grid.Item(0, "FAccountNumber") = 0
        Command("cmdReadAccount")
        Assert.That(dw.Grid.Item(0, "FAccountMoney"), [Is].EqualTo(50))
        Assert.That(dw.Grid.Item(0, "FAccountNumber"), [Is].EqualTo(5))
        ' Reading input leaves exactly the two detail rows of bill 1201, in FOrder order.
        Command("cmdReadInput")
        Assert.That(Rows(dw.Grid, "FMaterielID"), [Is].EqualTo({301, 302}))
        Assert.That(Rows(dw.Grid, "FStockNumber"), [Is].EqualTo({4, 1}))
        ' A new third row gets the book money of 301, which is 50, as soon as its materiel is
        ' chosen.
        dw.Grid.Rows.Add()
        MaterielChosen(dw, 2, 301)
        Assert.That(dw.Grid.Item(2, "FAccountMoney"), [Is].EqualTo(50))
    End Sub

    <Test>
    Public Sub ChangingTheStorageAsksBeforeClearingRows()
        ' One entered row gives the storage change something to clear.
        dw.Grid.Rows.Add()("FMaterielID") = 301
        Dim e As New Args.BaseItemBeforeValueChangedEventArgs With {.TemplateID = "CheckBill", .Name = "FStorageID", .NewValue = 201, .DataWindow = dw}
        ' Answering "No" sets Cancel and keeps the row. The same args object is reused below, so
        ' Cancel is reset before "Yes" lets the change through and empties the grid.
        Dim seen = UI.Run(Sub() EasyBill.EventHandler.RaiseBaseItemBeforeValueChanged(Nothing, e), "No")
        Assert.That(seen, [Is].EqualTo({"更改盘点仓库将清除表格内所有已输入的盘点数据，是否更改？"}))
        Assert.That(e.Cancel And dw.Grid.Rows.Count = 1, [Is].True)
        e.Cancel = False
        UI.Run(Sub() EasyBill.EventHandler.RaiseBaseItemBeforeValueChanged(Nothing, e), "Yes")
        Assert.That(e.Cancel Or dw.Grid.Rows.Count > 0, [Is].False)
    End Sub

    <Test>
    Public Sub PriceAdjustmentTakesTheCurrentStock()
        ' Initial stock of 12 units for 303 at storage 202. Choosing the materiel on the
        ' adjustment bill copies that current stock into FNumber.
        Sql("delete from Materiel_Stock Where FMaterielID=303 And FStorageID=202", "insert into Materiel_Stock(FMaterielID,FStorageID,FInitNumber,FInitMoney) values (303,202,12,120)")
        Dim tjd = Bill("TJD", "FStorageID", 202)
        tjd.Grid.Rows.Add()
        MaterielChosen(tjd, 0, 303)
        Assert.That(tjd.Grid.Item(0, "FNumber"), [Is].EqualTo(12))
    End Sub
End Class
