''' <summary>System initialization, the carry-forward into a new account set, the stocktake baseline.</summary>
Public Class AccountSetTests

    <SetUp>
    Public Sub Prepare()
        Seed()
    End Sub

    ''' <summary>
    ''' The window handler ticks the confirmation box, sets whether base data survives and clicks
    ''' OK; "Yes" and "OK" then answer the confirmation and the completion message, whose texts come
    ''' back in the returned list, as the first test checks.
    ''' </summary>
    Private Shared Function Initialize(ByVal keepBasicData As Boolean) As List(Of String)
        Return UI.Run(Sub() Menu("SysInitialize"), UI.Window(Sub(f)
                                                                 Dim w = CType(f, frmSysInitialize)
                                                                 w.chkConfirm.Checked = True
                                                                 w.chkKeepBasicData.Checked = keepBasicData
                                                                 w.btnOK.PerformClick()
                                                             End Sub), "Yes", "OK")
    End Function

    <Test>
    Public Sub SystemInitializationWipesBusinessDataAndKeepsBaseData()
        ' The seed covers each kind of data the initialization touches: a business bill, an extra
        ' period row, an opening payable on client 101 and a nonzero FMaxKey on every form.
        Sql("insert into Bill_StockInput_Base(FBillID,FBillNo,FBillType,FDate,FProviderID) values (1301,'RK1301','StockInput','2026-12-02',101)",
            "insert into Period(FPeriod,FYear,FMonth) values ('202610',2026,10)", "update Base_Client set FInitPayable=10 Where FID=101", "update t_m_form set FMaxKey='7'")
        Assert.That(Initialize(True), [Is].EqualTo({"系统将要进行初始化，初始化后数据不可恢复，确定要进行系统初始化？", "初始化完毕！"}))
        ' After the run, the stock-input bill is gone, Period holds exactly one row, client 101's
        ' outstanding payable is 0 and the max keys are reset to an empty string.
        Assert.That(Value("Select count(*) from Bill_StockInput_Base"), [Is].EqualTo(0))
        Assert.That(Value("Select count(*) from Period"), [Is].EqualTo(1))
        Assert.That(Value("Select FLessPayable from Base_Client Where FID=101"), [Is].EqualTo(0))
        Assert.That(Value("Select max(FMaxKey) from t_m_form"), [Is].EqualTo(""))
        ' A second run without keeping base data also empties the client and material tables.
        Initialize(False)
        Assert.That(Value("Select count(*) from Base_Client"), [Is].EqualTo(0))
        Assert.That(Value("Select count(*) from Base_Materiel"), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub BackupButtonWritesTheDatabaseToAFile()
        ' A GUID in the name keeps the backup file of each run apart.
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "backup" & Guid.NewGuid().ToString("N") & ".bak")
        ' The first handler clicks the backup button and closes the initialization form; the
        ' second fills the path into the TextBox of the file window and confirms, and "OK"
        ' dismisses the success message.
        Dim seen = UI.Run(Sub() Menu("SysInitialize"),
                          UI.Window(Sub(f)
                                        CType(f, frmSysInitialize).btnDBBackup.PerformClick()
                                        f.Close()
                                    End Sub),
                          UI.Window(Sub(f)
                                        UI.Find(Of TextBox)(f).Text = file
                                        UI.ButtonOf(f, "确定").PerformClick()
                                    End Sub), "OK")
        Assert.That(seen, [Is].EqualTo({"数据备份成功！"}))
        Assert.That(New IO.FileInfo(file).Length, [Is].GreaterThan(0))
    End Sub

    Private Shared Function CreateAccountDB(ByVal ParamArray answers As Object()) As List(Of String)
        Return UI.Run(Sub() Menu("CreateAccountDB"), New Object() {UI.Window(Sub(f)
                                                                                 ' The new account set starts on 2026-12-01, so
                                                                                 ' November is the month that has to be closed first.
                                                                                 UI.Find(Of DateTimePicker)(f).Value = #12/1/2026#
                                                                                 UI.ButtonOf(f, "确定").PerformClick()
                                                                             End Sub)}.Concat(answers).ToArray())
    End Function

    <Test>
    Public Sub NewAccountSetCarriesBalancesForward()
        ' November is marked closed (end date 2026-11-30), material 305 in storage 202 opens at 10
        ' pieces worth 100, and client 103 gets one checked input before the cut (RK1701, 5 for 50
        ' on 11-10) and one after it (RK1702, 2 for 20 on 12-05).
        Sql("delete from Period Where FYear<>0", "insert into Period(FPeriod,FYear,FMonth,FEndDate) values ('202611',2026,11,'2026-11-30')",
            "delete from Materiel_Stock Where FMaterielID=305", "insert into Materiel_Stock(FMaterielID,FStorageID,FInitNumber,FInitMoney) values (305,202,10,100)",
            "update Base_Client set FInitPayable=0 Where FID=103",
            "delete from Bill_StockInput_Base Where FBillID in (1701,1702)", "delete from Bill_StockInput_Detail Where FBillID in (1701,1702)",
            "insert into Bill_StockInput_Base(FBillID,FBillNo,FBillType,FDate,FCheck1,FStorageID,FProviderID,FMoney) values (1701,'RK1701','StockInput','2026-11-10',1,202,103,50),(1702,'RK1702','StockInput','2026-12-05',1,202,103,20)",
            "insert into Bill_StockInput_Detail(FBillID,FOrder,FMaterielID,FNumber,FPrice,FMoney) values (1701,1,305,5,10,50),(1702,1,305,2,10,20)")
        Assert.That(CreateAccountDB("OK"), [Is].EqualTo({"建立月结账套成功！"}))
        ' The new opening is 10+5=15 pieces and 100+50=150 money from the November input; the
        ' current stock is 15+2=17 because the December bill stays in the live set.
        Assert.That(Value("Select FInitNumber||'/'||FInitMoney||'/'||FStockNumber from Materiel_Stock Where FMaterielID=305 And FStorageID=202"), [Is].EqualTo("15/150/17"))
        ' The opening payable becomes the November bill's 50, and the outstanding payable adds
        ' December's 20, giving 70.
        Assert.That(Value("Select FInitPayable||'/'||FLessPayable from Base_Client Where FID=103"), [Is].EqualTo("50/70"))
        Assert.That(Value("Select string_agg(FBillNo,',') from Bill_StockInput_Base Where FBillID in (1701,1702)"), [Is].EqualTo("RK1702"))
        ' The closed month is kept in a separate catalog named after its end date; pooling is off
        ' so that the Close at the end releases the server connection instead of returning it to a
        ' pool.
        Dim history As New Easy.Win.EasyDBConnection("Data Source=" & Configuration.ConfigurationManager.AppSettings("DBServer") & ";Initial Catalog=EasyJXC_20261130;User ID=sa;Password=sa;Pooling=false")
        ' The archived set holds the state at 11-30: 15 pieces, and only the November bill.
        Assert.That(history.GetSingleValue("Select FStockNumber from Materiel_Stock Where FMaterielID=305 And FStorageID=202"), [Is].EqualTo(15))
        Assert.That(history.GetSingleValue("Select string_agg(FBillNo,',') from Bill_StockInput_Base Where FBillID in (1701,1702)"), [Is].EqualTo("RK1701"))
        history.Connection.Close()
    End Sub

    <Test>
    Public Sub NewAccountSetRefusedWhileThePreviousMonthIsOpen()
        ' Deleting every period with a nonzero year leaves November unclosed, so the new account
        ' set is refused.
        Sql("delete from Period Where FYear<>0")
        Assert.That(CreateAccountDB("OK"), [Is].EqualTo({"2026年度11月份还没有月结！"}))
    End Sub

    ''' <summary>
    ''' After picking the storage and date, btnDown computes and saves the baseline; when more than
    ''' two answers are given, btnDelSel is also clicked and the third answer confirms the deletion.
    ''' </summary>
    Private Shared Function SavePointStock(ByVal storage As Integer, ByVal day As Date, ByVal ParamArray answers As Object()) As List(Of String)
        Return UI.Run(Sub() Menu("cmdSavePointStock"), New Object() {UI.Window(Sub(f)
                                                                                   Dim w = CType(f, frmSavePointStock)
                                                                                   w.DataComboBox1.Value = storage
                                                                                   w.EasyDatePicker1.Value = day
                                                                                   w.btnDown.PerformClick()
                                                                                   If answers.Length > 2 Then w.btnDelSel.PerformClick()
                                                                                   w.Close()
                                                                               End Sub)}.Concat(answers).ToArray())
    End Function

    ''' <summary>No baselines; material 306 in storage 201: opening 8 / 80, an input of 2 / 20 on 2026-12-08.</summary>
    Private Shared Sub OpeningAndOneInputOf306()
        ' Materiel_Stock_Check is emptied completely so that each test starts without any
        ' baseline.
        Sql("delete from Materiel_Stock_Check", "delete from Materiel_Stock Where FMaterielID=306", "insert into Materiel_Stock(FMaterielID,FStorageID,FInitNumber,FInitMoney) values (306,201,8,80)",
            "delete from Bill_StockInput_Base Where FBillID=1801", "delete from Bill_StockInput_Detail Where FBillID=1801",
            "insert into Bill_StockInput_Base(FBillID,FBillNo,FBillType,FDate,FCheck1,FStorageID,FProviderID,FMoney) values (1801,'RK1801','StockInput','2026-12-08',1,201,101,20)",
            "insert into Bill_StockInput_Detail(FBillID,FOrder,FMaterielID,FNumber,FPrice,FMoney) values (1801,1,306,2,10,20)")
    End Sub

    <Test>
    Public Sub StocktakeBaselineSavesOneStoragesClosingStock()
        OpeningAndOneInputOf306()
        DayFirst(Sub() Assert.That(SavePointStock(201, #12/10/2026#, "Yes", "OK"), [Is].EqualTo({"确定计算并保存指定仓库指定日期的结存数据？", "下发完毕！"})))
        ' On 12-10 the 12-08 input has already arrived, so the baseline is 8+2=10 pieces and
        ' 80+20=100 money.
        Assert.That(Value("Select FStockNumber||'/'||FStockMoney||'/'||FDate from Materiel_Stock_Check Where FMaterielID=306 And FStorageID=201"), [Is].EqualTo("10/100/2026-12-10"))
        ' The extra "Yes" deletes the selection after saving, which leaves storage 201 with no
        ' baseline row at all.
        SavePointStock(201, #12/5/2026#, "Yes", "OK", "Yes")
        Assert.That(Value("Select count(*) from Materiel_Stock_Check Where FStorageID=201"), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub SecondBaselineOfAStorageReplacesItsOldDate()
        OpeningAndOneInputOf306()
        SavePointStock(201, #12/10/2026#, "Yes", "OK")
        SavePointStock(201, #12/5/2026#, "Yes", "OK")
        ' A single row remains: the 12-05 baseline replaces the 12-10 one, and because it comes
        ' before the 12-08 input it holds only the opening 8.
        Assert.That(Value("Select string_agg(FDate||':'||FStockNumber,',') from Materiel_Stock_Check Where FMaterielID=306"), [Is].EqualTo("2026-12-05:8"))
    End Sub
End Class
