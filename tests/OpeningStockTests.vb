Imports NPOI.HSSF.UserModel

''' <summary>Opening stock, added by hand and imported from an .xls file.</summary>
Public Class OpeningStockTests

    ''' <summary>
    ''' Clears stock rows for 301 and 302, then adds 301 in storage 202 with opening quantity 1 and
    ''' money 10. This is the existing pair that the add and import tests run into.
    ''' </summary>
    <SetUp>
    Public Sub Clean()
        Seed()
        Sql("delete from Materiel_Stock Where FMaterielID in (301,302)", "insert into Materiel_Stock(FMaterielID,FStorageID,FInitNumber,FInitMoney) values (301,202,1,10)")
    End Sub

    ''' <summary>
    ''' Each argument is one sheet row. Strings become text cells and all other values are converted
    ''' to Double. The file gets a unique name under the temp folder, and its path is returned.
    ''' </summary>
    Private Shared Function Workbook(ByVal ParamArray rows As Object()()) As String
        Dim book As New HSSFWorkbook()
        Dim sheet = book.CreateSheet("期初")
        For r = 0 To rows.Length - 1
            Dim row = sheet.CreateRow(r)
            For c = 0 To rows(r).Length - 1
                If TypeOf rows(r)(c) Is String Then row.CreateCell(c).SetCellValue(CStr(rows(r)(c))) Else row.CreateCell(c).SetCellValue(CDbl(rows(r)(c)))
            Next
        Next
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "期初" & Guid.NewGuid().ToString("N") & ".xls")
        Using file = IO.File.Create(path)
            book.Write(file)
        End Using
        Return path
    End Function

    ''' <summary>
    ''' Shows the import dialog modally. The first answer fills the file path and both checkboxes
    ''' and presses import, then closes the dialog if it is still open so ShowDialog returns. The
    ''' remaining answers go to the boxes.
    ''' </summary>
    Private Shared Function Import(ByVal path As String, ByVal append As Boolean, ByVal overwrite As Boolean, ByVal ParamArray answers As Object()) As List(Of String)
        Return UI.Run(Sub()
                          Using dlg As New frmMaterielInitImport()
                              dlg.ShowDialog()
                          End Using
                      End Sub, New Object() {UI.Window(Sub(f)
                                                           Dim w = CType(f, frmMaterielInitImport)
                                                           w.txtImportFile.Text = path
                                                           w.chkAppend.Checked = append
                                                           w.chkOverWrite.Checked = overwrite
                                                           w.btnImport.PerformClick()
                                                           If w.Visible Then w.Close()
                                                       End Sub)}.Concat(answers).ToArray())
    End Function

    <Test>
    Public Sub AddARowAndImportAWorkbook()
        Dim path = Workbook({"商品代码", "仓库代码", "期初数量", "期初金额"}, {"M1", "S1", 7, 70})
        ' Three windows answer in order: the opening stock list, the add dialog and the import
        ' dialog. "Yes" and "OK" then answer the import's confirmation and result.
        Dim seen = UI.Run(Sub() Menu("MatInitMgr"),
            UI.Window(Sub(f)
                          Dim w = CType(f, frmInitInput)
                          ' The selected storage 201 carries into the add dialog, as the check in
                          ' the add dialog shows.
                          w.cmbStorage.SelectedValue = 201
                          w.btnAdd.PerformClick()
                          w.btnImport.PerformClick()
                          ' Three rows: the existing 301/202, the added 302/201 and the imported
                          ' 301/201.
                          Assert.That(w.EasyGrid1.Rows.Count, [Is].EqualTo(3))
                          w.Close()
                      End Sub),
            UI.Window(Sub(f)
                          Dim w = CType(f, frmMaterielInitAdd)
                          Assert.That(w.cmbStorage.Value, [Is].EqualTo(201))
                          w.cmbMateriel.Value = 302
                          w.txtInitNumber.Value = "6"
                          w.txtInitMoney.Value = "60"
                          w.btnOK.PerformClick()
                      End Sub),
            UI.Window(Sub(f)
                          Dim w = CType(f, frmMaterielInitImport)
                          w.txtImportFile.Text = path
                          w.btnImport.PerformClick()
                      End Sub), "Yes", "OK")
        Assert.That(seen, [Is].EqualTo({"确定导入？", "成功导入或更新1条期初数据！"}))
        ' The added quantity 6 is also stored as the stock number.
        Assert.That(Value("Select FStockNumber from Materiel_Stock Where FMaterielID=302 And FStorageID=201"), [Is].EqualTo(6))
        Assert.That(Value("Select FInitMoney from Materiel_Stock Where FMaterielID=301 And FStorageID=201"), [Is].EqualTo(70))
    End Sub

    <Test>
    Public Sub AddingAnExistingPairOrNothingIsRefused()
        ' The add dialog is given a parent list form directly, which is disposed after the run.
        Dim pForm As New frmInitInput()
        Dim seen = UI.Run(Sub()
                              Using dlg As New frmMaterielInitAdd With {.pForm = pForm}
                                  dlg.ShowDialog()
                              End Using
                          End Sub, UI.Window(Sub(f)
                                                 Dim w = CType(f, frmMaterielInitAdd)
                                                 ' The first press with no material is refused. The
                                                 ' second uses the existing 301/202 pair and is
                                                 ' refused too, leaving its quantity at 1.
                                                 w.btnOK.PerformClick()
                                                 w.cmbMateriel.Value = 301
                                                 w.cmbStorage.Value = 202
                                                 w.btnOK.PerformClick()
                                                 w.Close()
                                             End Sub), "OK", "OK")
        pForm.Dispose()
        Assert.That(seen, [Is].EqualTo({"请指定货物！", "该货物的该仓库的期初信息已经存在！"}))
        Assert.That(Value("Select FInitNumber from Materiel_Stock Where FMaterielID=301 And FStorageID=202"), [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub ImportNamesMissingColumns()
        ' seen(0) is the confirmation answered "Yes", so seen(1) holds the missing-column message:
        ' first the money column, then both the code and name columns.
        Dim seen = Import(Workbook({"商品名称及规格", "仓库名称", "期初数量"}, {"螺丝", "二号仓", 5}), True, True, "Yes", "OK")
        Assert.That(seen(1), [Is].EqualTo("缺少[期初金额]列！"))
        seen = Import(Workbook({"仓库名称", "期初数量", "期初金额"}, {"二号仓", 5, 50}), True, True, "Yes", "OK")
        Assert.That(seen(1), [Is].EqualTo("缺少[商品代码]或者[商品名称及规格]列！"))
    End Sub

    <Test>
    Public Sub AppendAndOverwriteBoxesDecideWhatIsWritten()
        ' Three rows: 301/202, which exists; 302/202, which is new; and an unknown material, which
        ' is never counted.
        Dim path = Workbook({"商品名称及规格", "仓库名称", "期初数量", "期初金额"}, {"螺丝", "二号仓", 5, 50}, {"螺母", "二号仓", 2, 20}, {"没有的商品", "二号仓", 9, 90})
        ' With neither box ticked nothing is written. Append alone writes only the new 302 row and
        ' leaves 301 at quantity 1. Overwrite alone then updates both known rows, giving 2.
        Assert.That(Import(path, False, False, "Yes", "OK")(1), [Is].EqualTo("成功导入或更新0条期初数据！"))
        Assert.That(Import(path, True, False, "Yes", "OK")(1), [Is].EqualTo("成功导入或更新1条期初数据！"))
        Assert.That(Value("Select FInitNumber from Materiel_Stock Where FMaterielID=301 And FStorageID=202"), [Is].EqualTo(1))
        Assert.That(Import(path, False, True, "Yes", "OK")(1), [Is].EqualTo("成功导入或更新2条期初数据！"))
        ' After overwrite, 301/202 carries the workbook's 50.
        Assert.That(Value("Select FStockMoney from Materiel_Stock Where FMaterielID=301 And FStorageID=202"), [Is].EqualTo(50))
    End Sub
End Class
