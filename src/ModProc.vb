' Applies this application's business rules to the Easy.Win framework by handling events from its
' bill, base-data, report, user and main-menu event sources. Each handler branches on the template
' ID, item class or command name in its event arguments and works through the shared Cnn
' connection, so it reads and writes inside whatever transaction the framework holds. Checking a
' stock-input or sale-output bill creates or rebuilds a linked payment or gather bill, and
' checking a stock-count bill does the same for a loss bill. The before-events then block manual
' check, edit, delete and disable of those generated bills, and the after-events keep them in step
' with their source bill. Creating a new account set carries stock, payables, receivables,
' borrowings, lendings and cash balances forward into both databases.
Imports C1.C1Excel
Imports C1.Win.C1FlexGrid
Imports Easy.Win
Imports Easy.Win.EasyBill
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyBase
Imports Easy.Win.MainMenu
Module ModProc
#Region "EasyBill控件事件"
    ''' <summary>
    ''' Bound to the bill library's shared EventHandler instance when the module's fields are
    ''' initialised. Every BillEvent_* handler below listens on this one object, so the rules run
    ''' for every bill form that raises events through it, with the template ID telling the forms
    ''' apart.
    ''' </summary>
    Private WithEvents BillEvent As Easy.Win.EasyBill.EventHandler = EasyBill.EventHandler
    ''' <summary>
    ''' The report library's shared handler. Only the help and about handlers use it.
    ''' </summary>
    Private WithEvents ReportEvent As Easy.Win.EasyReport.EventHandler = EasyReport.EventHandler
    ''' <summary>
    ''' The user library's shared handler. It carries the account-set creation events and the help
    ''' and about clicks.
    ''' </summary>
    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler = EasyUser.EventHandler
    ''' <summary>
    ''' The base-data library's shared handler. It is used for name-spelling upkeep, import
    ''' completion, help and about.
    ''' </summary>
    Private WithEvents BaseEvent As Easy.Win.EasyBase.EventHandler = EasyBase.EventHandler
#End Region

    ''' <summary>
    ''' Has an empty body. Calling it is still the first access to the module, and that runs the
    ''' field initialisers above, which attach every Handles clause in this module.
    ''' </summary>
    Public Sub Active()

    End Sub

#Region "EasyBase基本信息删除前事件"
    Private Sub BaseEvent_BasicBeforeDelete(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.BasicDeleteEventArgs) Handles BaseEvent.BasicBeforeDelete

    End Sub
#End Region

#Region "EasyBase基本信息属性改变事件"
    ''' <summary>
    ''' Keeps FName_Spell in the open editor in step with the field that feeds it. For clients that
    ''' field is FShortName; for item classes 02, 04, Expense, IncomeType and Comment it is FName.
    ''' Changes to any other field or item class leave the spelling alone.
    ''' </summary>
    Private Sub BaseEvent_BasicItemPropChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.BasicItemPropChangedEventArgs) Handles BaseEvent.BasicItemPropChanged
        Select Case e.ItemClassID
            Case "Client"
                Select Case e.FieldName
                    Case "FShortName"
                        ' The spelling comes from the new value being entered, not from the stored
                        ' record, so it matches what the user has just typed.
                        e.DataEditor.ItemValue("FName_Spell") = EasyFC.GetChineseSpell(e.NewValue)
                End Select
            Case "02", "04", "Expense", "IncomeType", "Comment"
                Select Case e.FieldName
                    Case "FName"
                        ' The same recalculation for the generic item classes. It is driven by
                        ' FName because these tables carry no short name here.
                        e.DataEditor.ItemValue("FName_Spell") = EasyFC.GetChineseSpell(e.NewValue)
                End Select
        End Select
    End Sub
#End Region

#Region "EasyBase导入基本信息完成事件"
    ''' <summary>
    ''' Runs once per imported item and fills FName_Spell only when the stored spelling is null or
    ''' empty. A spelling that came in with the import is left untouched.
    ''' </summary>
    Private Sub BaseEvent_OnImportBasicDataItemComplete(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.OnImportBasicDataItemCompleteEventArgs) Handles BaseEvent.OnImportBasicDataItemComplete
        Dim TableName As String
        Select Case e.ItemClassID
            Case "Client"
                ' isnull turns a null spelling into an empty string, so null and blank both count
                ' as missing.
                If Cnn.GetSingleValue("Select isnull(FName_Spell,'') from Base_Client Where FID=" & e.ItemID) = "" Then
                    ' A client with no short name gets its full name copied in first. The spelling
                    ' below is read from FShortName, so this update has to come before it.
                    If Cnn.GetSingleValue("Select isnull(FShortName,'') from Base_Client Where FID=" & e.ItemID) = "" Then
                        Cnn.Execute("Update Base_Client set FShortName=FName Where FID=" & e.ItemID)
                    End If
                    ' Reads FShortName back after the possible copy above and converts it. Single
                    ' quotes in the result are doubled so the text stays inside the SQL string
                    ' literal.
                    Cnn.Execute("Update Base_Client set FName_Spell='" & Replace(EasyFC.GetChineseSpell(Cnn.GetSingleValue("Select FShortName from Base_Client Where FID=" & e.ItemID)), "'", "''") & "' Where FID=" & e.ItemID)
                End If
            Case "02", "04", "Expense", "IncomeType", "Comment"
                ' Looks up the physical table for the item class in t_ItemClass, so one branch
                ' serves all five classes. Each of those tables must have FID, FName and
                ' FName_Spell columns.
                TableName = Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & e.ItemClassID & "'")
                If Cnn.GetSingleValue("Select isnull(FName_Spell,'') from " & TableName & " Where FID=" & e.ItemID) = "" Then
                    ' The same quote-doubling as for clients, with the spelling taken from FName
                    ' of the looked-up table.
                    Cnn.Execute("Update " & TableName & " set FName_Spell='" & Replace(EasyFC.GetChineseSpell(Cnn.GetSingleValue("Select FName from " & TableName & " Where FID=" & e.ItemID)), "'", "''") & "' Where FID=" & e.ItemID)
                End If
        End Select
    End Sub
#End Region

#Region "帮助"
    ''' <summary>
    ''' UnDoDefault is set after the help file opens, which stops the library from running its own
    ''' help action for this click.
    ''' </summary>
    Private Sub BillEvent_OnHelpClick(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CommandClickEventArgs) Handles BillEvent.OnHelpClick
        OpenHelp()
        e.UnDoDefault = True
    End Sub
#End Region

#Region "EasyBill基本信息改变值事件"
    ''' <summary>
    ''' When the supplier or type of a StockPay bill changes, or the client or type of a SaleGather
    ''' bill, the settlement grid is rebuilt from scratch for the new selection.
    ''' </summary>
    Private Sub BillEvent_BaseItemValueChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.BaseItemValueChangedEventArgs) Handles BillEvent.BaseItemValueChanged
        Select Case e.TemplateID
            Case "StockPay"
                Select Case e.Name
                    Case "FProviderID", "FType"
                        Dim Grid As EasyGrid
                        Dim dtGrid As DataTable
                        Grid = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid
                        ' Redraw is switched off while the rows are cleared and refilled and
                        ' switched back on at the end of the branch, so the grid repaints once.
                        Grid.Redraw = False
                        ' The old rows belong to the previous supplier or type, so they are all
                        ' removed before the new list is loaded.
                        Grid.Rows.DeleteAll()
                        ' FLessAbleMoney is loaded from the supplier's FUnApportionPayMoney, with
                        ' null read as 0. For type 1 this amount is later added to the pool that
                        ' is shared out over the rows.
                        CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FLessAbleMoney") = Cnn.GetSingleValue("Select isnull(FUnApportionPayMoney,0) from Base_Client Where FID=" & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FProviderID"))
                        ' Type 1 lists every checked stock-input bill of the supplier whose
                        ' outstanding amount, rounded to 2 decimals, is not zero. Any other type
                        ' adds a.FMoney<0, so only negative bills appear. Example: FMoney 100 with
                        ' FPayMoney null gives FLessMoney 100 and is listed; FMoney 100 with
                        ' FPayMoney 100 gives 0 and is left out.
                        If CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FType") = 1 Then
                            dtGrid = Cnn.GetDataTable("Select a.FBillNo,a.FBillID,a.FDate,a.FMoney as FStockMoney,a.FPayMoney,Round(a.FMoney-isnull(a.FPayMoney,0),2) as FLessMoney From Bill_StockInput_Base a Where a.FProviderID=" & _
                                CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FProviderID") & _
                                " And a.FCheck1 =1 And Round(a.FMoney-isnull(a.FPayMoney,0),2)<>0 Order By a.FDate")
                            ' The rows arrive ordered by FDate. cmdAutoApportion depends on that
                            ' order to settle the oldest bills first.
                            EasyBill.FillGrid(Grid, dtGrid, Nothing, True, False, False, True)
                            dtGrid.Dispose()
                            dtGrid = Nothing
                        Else
                            dtGrid = Cnn.GetDataTable("Select a.FBillNo,a.FBillID,a.FDate,a.FMoney as FStockMoney,a.FPayMoney,Round(a.FMoney-isnull(a.FPayMoney,0),2) as FLessMoney From Bill_StockInput_Base a Where a.FProviderID=" & _
                                CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FProviderID") & _
                                " And a.FCheck1 =1 And Round(a.FMoney-isnull(a.FPayMoney,0),2)<>0 And a.FMoney<0 Order By a.FDate")
                            EasyBill.FillGrid(Grid, dtGrid, Nothing, True, False, False, True)
                            dtGrid.Dispose()
                            dtGrid = Nothing
                        End If
                        Grid.Redraw = True
                End Select
            ' Mirrors the StockPay branch for receipts. It uses the client,
            ' FUnApportionGatherMoney and sale-output bills, and FGatherMoney stands for the paid
            ' part.
            Case "SaleGather"
                Select Case e.Name
                    Case "FClientID", "FType"
                        Dim Grid As EasyGrid
                        Dim dtGrid As DataTable
                        Grid = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid
                        Grid.Redraw = False
                        Grid.Rows.DeleteAll()
                        ' Same as the StockPay branch, but the unallocated amount comes from the
                        ' client's FUnApportionGatherMoney.
                        CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FLessAbleMoney") = Cnn.GetSingleValue("Select isnull(FUnApportionGatherMoney,0) from Base_Client Where FID=" & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FClientID"))
                        If CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FType") = 1 Then
                            ' Type 1 lists all checked, not fully settled sale-output bills of the
                            ' client, oldest first. The Else branch below keeps only bills with a
                            ' negative amount.
                            dtGrid = Cnn.GetDataTable("Select a.FBillNo,a.FBillID,a.FDate,a.FMoney as FSaleMoney,a.FGatherMoney,Round(a.FMoney-isnull(a.FGatherMoney,0),2) as FLessMoney From Bill_SaleOutput_Base a Where a.FClientID=" & _
                                CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FClientID") & " And a.FCheck1 =1 And Round(a.FMoney-isnull(a.FGatherMoney,0),2)<>0 Order By a.FDate")
                            EasyBill.FillGrid(Grid, dtGrid, Nothing, True, False, False, True)
                            dtGrid.Dispose()
                            dtGrid = Nothing
                        Else
                            dtGrid = Cnn.GetDataTable("Select a.FBillNo,a.FBillID,a.FDate,a.FMoney as FSaleMoney,a.FGatherMoney,Round(a.FMoney-isnull(a.FGatherMoney,0),2) as FLessMoney From Bill_SaleOutput_Base a Where a.FClientID=" & _
                                CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FClientID") & " And a.FCheck1 =1 And Round(a.FMoney-isnull(a.FGatherMoney,0),2)<>0 And a.FMoney<0 Order By a.FDate")
                            EasyBill.FillGrid(Grid, dtGrid, Nothing, True, False, False, True)
                            dtGrid.Dispose()
                            dtGrid = Nothing
                        End If
                        Grid.Redraw = True
                End Select
        End Select
    End Sub
#End Region

#Region "EasyBill命令点击事件"
    ''' <summary>
    ''' Handles the custom toolbar commands of several templates. The template ID selects the bill
    ''' type and the command name selects the action.
    ''' </summary>
    Private Sub BillEvent_CommandClick(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CommandClickEventArgs) Handles BillEvent.CommandClick
        Select Case e.TemplateID
            Case "StockInput"
                Select Case e.CommandName
                    Case "cmdSelOrderDetail"
                        ' Opens the StockOrderData selection with a filter that limits it to the
                        ' current supplier. The rows that come back are filled into the bill grid.
                        Dim dtGrid = EasyBill.SelCustomData("StockOrderData", "a.FProviderID=" & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FProviderID"), Nothing, Nothing, Nothing, True)
                        ' When SelCustomData returns Nothing, the grid is left as it is.
                        If Not dtGrid Is Nothing Then
                            EasyBill.FillGrid(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid, dtGrid, Nothing, True, False, False, True)
                            dtGrid.Dispose()
                            dtGrid = Nothing
                        End If
                End Select
            Case "SaleOutput"
                Select Case e.CommandName
                    Case "cmdSelOrderDetail"
                        ' The same selection for sale orders, filtered to the current client.
                        Dim dtGrid = EasyBill.SelCustomData("SaleOrderData", "a.FClientID=" & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FClientID"), Nothing, Nothing, Nothing, True)
                        If Not dtGrid Is Nothing Then
                            EasyBill.FillGrid(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid, dtGrid, Nothing, True, False, False, True)
                            dtGrid.Dispose()
                            dtGrid = Nothing
                        End If
                End Select
            Case "CheckBill"
                Select Case e.CommandName
                    Case "cmdGetPointStock"
                        ' Pulls the items to be counted for the bill's storage through the
                        ' PointStock selection. The status bar shows a loading message while the
                        ' grid fills and returns to the ready text afterwards.
                        Dim dtGrid = EasyBill.SelCustomData("PointStock", "a.FStorageID=" & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FStorageID"), Nothing, Nothing, Nothing, True)
                        If Not dtGrid Is Nothing Then
                            EasyBill.StatusBarStatusText(sender) = "正在读取需盘点的商品数据..."
                            EasyBill.FillGrid(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid, dtGrid, Nothing, True, False, False, True)
                            dtGrid.Dispose()
                            dtGrid = Nothing
                            EasyBill.StatusBarStatusText(sender) = "就绪"
                        End If
                    ' Fills the book figures for every row from Materiel_Stock_Check, matched on
                    ' storage, material and the bill date formatted yyyy-MM-dd. Each row makes two
                    ' single-value queries, one for the quantity and one for the money.
                    Case "cmdReadAccount"
                        Dim StorageID As Integer = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FStorageID")
                        Dim FDate As String = Format(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FDate"), "yyyy-MM-dd")
                        With CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid
                            For I = 0 To .Rows.Count - 1
                                .Item(I, "FAccountNumber") = Cnn.GetSingleValue("Select FStockNumber from Materiel_Stock_Check Where FStorageID=" & StorageID & " And FMaterielID=" & .Item(I, "FMaterielID") & " And FDate='" & FDate & "'")
                                .Item(I, "FAccountMoney") = Cnn.GetSingleValue("Select FStockMoney from Materiel_Stock_Check Where FStorageID=" & StorageID & " And FMaterielID=" & .Item(I, "FMaterielID") & " And FDate='" & FDate & "'")
                            Next
                        End With
                    ' Merges the checked stock-count input bills of the same storage and date into
                    ' the grid. The figures are summed per material, with null quantities and
                    ' money counted as 0.
                    Case "cmdReadInput"
                        Dim Grid As EasyGrid = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid
                        ' Editing is turned off while rows are written from code and turned on
                        ' again after the merge.
                        Grid.AllowEditing = False
                        Dim dtGroup = Cnn.GetDataTable("Select b.FMaterielID,sum(IsNull(b.FNumber,0)) as FStockNumber,sum(isnull(b.FMoney,0)) as FStockMoney from Bill_StorageCheckInput_Base a inner join Bill_StorageCheckInput_Detail b on a.FBillID=b.FBillID" & _
                            " Where a.FStorageID=" & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FStorageID") & " And a.FDate='" & Format(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FDate"), "yyyy-MM-dd") & "' And a.FCheck1=1 Group By b.FMaterielID")
                        Dim Row As EasyGrid.RowCollection.Row
                        ' A material already in the grid has its FStockNumber and FStockMoney
                        ' overwritten; any other material gets a new row. Example: two checked
                        ' input bills with 3 and 5 of material 7 set the row for material 7 to
                        ' FStockNumber 8.
                        For Each dr As DataRow In dtGroup.Rows
                            ' The search starts at row 0 and looks in the FMaterielID column. A
                            ' negative result means no match.
                            Dim RowIndex As Integer = Grid.FindRow(dr.Item("FMaterielID"), 0, "FMaterielID", False, True, True)
                            If RowIndex >= 0 Then
                                Grid.Item(RowIndex, "FStockNumber") = dr.Item("FStockNumber")
                                Grid.Item(RowIndex, "FStockMoney") = dr.Item("FStockMoney")
                            Else
                                Row = Grid.Rows.Add()
                                Row.Item("FMaterielID") = dr.Item("FMaterielID")
                                Row.Item("FStockNumber") = dr.Item("FStockNumber")
                                Row.Item("FStockMoney") = dr.Item("FStockMoney")
                                Row = Nothing
                            End If
                        Next
                        dtGroup.Dispose()
                        dtGroup = Nothing
                        Grid.AllowEditing = True
                        Grid = Nothing
                End Select
            Case "StockPay", "SaleGather"
                Select Case e.CommandName
                    ' Reloads the settlement grid the same way BaseItemValueChanged does, after
                    ' asking for confirmation because the rows already loaded are discarded.
                    ' Answering No changes nothing.
                    Case "cmdRetrive"
                        If MsgBox("执行重新检索结算单将清除当前已检索到的数据，确定执行？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                            Dim Grid As EasyGrid = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid
                            Grid.Redraw = False
                            Grid.Rows.DeleteAll()
                            ' Type 1 loads every outstanding checked bill; any other type loads
                            ' only negative bills. In both cases FLessAbleMoney is refreshed from
                            ' the counterparty before the rows are loaded.
                            If CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FType") = 1 Then
                                Dim dtGrid As DataTable
                                If e.TemplateID = "StockPay" Then
                                    CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FLessAbleMoney") = Cnn.GetSingleValue("Select isnull(FUnApportionPayMoney,0) from Base_Client Where FID=" & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FProviderID"))
                                    dtGrid = Cnn.GetDataTable("Select a.FBillNo,a.FBillID,a.FDate,a.FMoney as FStockMoney,a.FPayMoney,Round(a.FMoney-isnull(a.FPayMoney,0),2) as FLessMoney From Bill_StockInput_Base a Where a.FProviderID=" & _
                                        CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FProviderID") & " And a.FCheck1 =1 And Round(a.FMoney-isnull(a.FPayMoney,0),2)<>0 Order By a.FDate")
                                Else
                                    CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FLessAbleMoney") = Cnn.GetSingleValue("Select isnull(FUnApportionGatherMoney,0) from Base_Client Where FID=" & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FClientID"))
                                    dtGrid = Cnn.GetDataTable("Select a.FBillNo,a.FBillID,a.FDate,a.FMoney as FSaleMoney,a.FGatherMoney,Round(a.FMoney-isnull(a.FGatherMoney,0),2) as FLessMoney From Bill_SaleOutput_Base a Where a.FClientID=" & _
                                        CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FClientID") & " And a.FCheck1 =1 And Round(a.FMoney-isnull(a.FGatherMoney,0),2)<>0 Order By a.FDate")
                                End If
                                CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid.Rows.DeleteAll()
                                EasyBill.FillGrid(Grid, dtGrid, Nothing, True, False, False, True)
                                dtGrid.Dispose()
                                dtGrid = Nothing
                            Else
                                ' The non-type-1 path adds a.FMoney<0, so only negative bills are
                                ' offered for settlement.
                                Dim dtMinus As DataTable
                                If e.TemplateID = "StockPay" Then
                                    CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FLessAbleMoney") = Cnn.GetSingleValue("Select isnull(FUnApportionPayMoney,0) from Base_Client Where FID=" & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FProviderID"))
                                    dtMinus = Cnn.GetDataTable("Select a.FBillNo,a.FBillID,a.FDate,a.FMoney as FStockMoney,a.FPayMoney,Round(a.FMoney-isnull(a.FPayMoney,0),2) as FLessMoney From Bill_StockInput_Base a Where a.FProviderID=" & _
                                        CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FProviderID") & " And a.FCheck1 =1 And Round(a.FMoney-isnull(a.FPayMoney,0),2)<>0 And a.FMoney<0 Order By a.FDate")
                                Else
                                    CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FLessAbleMoney") = Cnn.GetSingleValue("Select isnull(FUnApportionGatherMoney,0) from Base_Client Where FID=" & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FClientID"))
                                    dtMinus = Cnn.GetDataTable("Select a.FBillNo,a.FBillID,a.FDate,a.FMoney as FSaleMoney,a.FGatherMoney,Round(a.FMoney-isnull(a.FGatherMoney,0),2) as FLessMoney From Bill_SaleOutput_Base a Where a.FClientID=" & _
                                        CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FClientID") & " And a.FCheck1 =1 And Round(a.FMoney-isnull(a.FGatherMoney,0),2)<>0 And a.FMoney<0 Order By a.FDate")
                                End If
                                EasyBill.FillGrid(Grid, dtMinus, Nothing, True, False, False, True)
                                dtMinus.Dispose()
                                dtMinus = Nothing
                            End If
                            Grid.Redraw = True
                        End If
                    ' Sets each row's FMoney to its whole outstanding FLessMoney, then derives the
                    ' header amount from the footer value of the FMoney column.
                    Case "cmdSetAll"
                        Dim Grid As EasyGrid = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid
                        For I = 0 To Grid.Rows.Count - 1
                            Grid.Item(I, "FMoney") = Grid.Item(I, "FLessMoney")
                        Next
                        ' For type 1 the already unallocated FLessAbleMoney is taken off the
                        ' footer value. Example: rows of 100 and 200 with a summed footer of 300
                        ' and FLessAbleMoney 50 give a header FMoney of 250. Any other type copies
                        ' the footer value unchanged.
                        If CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FType") = 1 Then
                            CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FMoney") = Grid.Cols("FMoney").Footer1Value - CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FLessAbleMoney")
                        Else
                            CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FMoney") = Grid.Cols("FMoney").Footer1Value
                        End If
                        Grid = Nothing
                    ' Shares out the available amount over the listed bills in grid order.
                    Case "cmdAutoApportion"
                        Dim Grid As EasyGrid = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid
                        ' Every row is zeroed first. The allocation loop can stop early, and rows
                        ' after the stopping point must not keep amounts from an earlier run.
                        For I = 0 To Grid.Rows.Count - 1
                            Grid.Item(I, "FMoney") = 0
                        Next
                        Dim Money As Double
                        Dim Sign As Integer = 1
                        ' For type 1 the pool is the absolute value of FTotalMoney. For any other
                        ' type it is the absolute value of the bill's own FMoney, and the listed
                        ' rows owe negative amounts, so they are counted with Sign -1.
                        Select Case CShort(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FType"))
                            Case 1
                                Money = Math.Abs(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FTotalMoney"))
                            Case Else
                                Money = Math.Abs(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FMoney"))
                                Sign = -1
                        End Select

                        ' Greedy allocation over the rows in grid order, which is oldest bill
                        ' first because the lists are loaded ordered by FDate. Money is what is
                        ' left after covering this row. While it stays above zero the row takes
                        ' its whole outstanding amount; otherwise the row takes what was left
                        ' before it, and the loop stops. Example: pool 250 and rows outstanding
                        ' 100 and 200: the first row gets 100 and leaves 150; the second gives
                        ' -50, so it gets -50 + 200 = 150 and the loop ends. If the pool runs out
                        ' exactly (Money = 0), that row still gets its full amount through the
                        ' Else branch and later rows stay at 0. With Sign -1, pool 150 and rows
                        ' outstanding -100 and -200 give -100 and -50.
                        For I = 0 To Grid.Rows.Count - 1
                            Money = Money - Sign * Grid.Item(I, "FLessMoney")
                            If Money > 0 Then
                                Grid.Item(I, "FMoney") = Grid.Item(I, "FLessMoney")
                            Else
                                Grid.Item(I, "FMoney") = Sign * Money + Grid.Item(I, "FLessMoney")
                                Exit For
                            End If
                        Next
                        Grid = Nothing
                End Select
        End Select
    End Sub
#End Region

#Region "EasyReport帮助点击事件"
    ''' <summary>
    ''' The report-side help click. It opens help and stops the library's own help action.
    ''' </summary>
    Private Sub ReportEvent_OnHelpClick(ByVal sender As Object, ByVal e As Easy.Win.EasyReport.EventHandler.CommandClickEventArgs) Handles ReportEvent.OnHelpClick
        OpenHelp()
        e.UnDoDefault = True
    End Sub
#End Region

#Region "建立月结账套后事件"
    ''' <summary>
    ''' Runs after a new account set is created. It fills the history account set through
    ''' e.ConnectionHistoryAccount and the current set through Cnn from stored procedures that
    ''' report opening and remaining balances from e.StartDate on. Stock, payables, receivables,
    ''' borrowings, lendings and cash accounts are handled one after another.
    ''' </summary>
    Private Sub UserEvent_OnAfterCreateAccountDB(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.AfterCreateAccountDBEventArgs) Handles UserEvent.OnAfterCreateAccountDB
        ' One GET_Materiel_InOut call is made per storage, so the stock figures are rebuilt
        ' storage by storage.
        Dim dtStorage As DataTable = Cnn.GetDataTable("Select FID,FName from Base_Storage")
        ' The Materiel_Stock trigger is disabled for the row-by-row updates and enabled again
        ' after the last storage has been processed.
        Cnn.Execute("ALTER TABLE Materiel_Stock Disable TRIGGER t_I_SynEditOnMaterielStock")
        For Each dr As DataRow In dtStorage.Rows
            ' Progress text names the storage being processed.
            e.ProgressText = "正在统计【" & dr.Item("FName") & "】的库存数据..."
            Dim cmd As New SqlClient.SqlCommand("GET_Materiel_InOut")
            ' The command uses Cnn's connection and its pending transaction. ADO.NET refuses to
            ' run a command on a connection with an open local transaction unless that transaction
            ' is assigned.
            cmd.Connection = Cnn.Connection
            cmd.Transaction = Cnn.Transaction
            cmd.CommandType = CommandType.StoredProcedure
            ' A timeout of 0 removes the time limit, because the procedure can run for a long time
            ' over a large date range.
            cmd.CommandTimeout = 0
            ' DeriveParameters fetches the procedure's parameter list from the server, so the
            ' values below can be set by name. Each name must exist in the procedure or the
            ' indexer fails.
            SqlClient.SqlCommandBuilder.DeriveParameters(cmd)
            cmd.Parameters("@ID").Value = 0
            cmd.Parameters("@NodeKey").Value = ""
            cmd.Parameters("@StockID").Value = dr.Item("FID")
            cmd.Parameters("@startDate").Value = e.StartDate
            ' The range runs from e.StartDate to the fixed end date literal, so the procedure
            ' covers everything from the start of the new period onward.
            cmd.Parameters("@endDate").Value = "2999-12-31"

            Dim dt As New DataTable
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dt)
            ' A 1-based counter that feeds the i/n progress text. It is incremented after the text
            ' has been written.
            Dim I As Integer = 1
            For Each InOut As DataRow In dt.Rows
                e.ProgressText = "正在更新【" & dr.Item("FName") & "】的库存结转数据" & I & "/" & dt.Rows.Count & "..."
                I = I + 1
                ' The history set takes Before_Number and Before_Money as its closing stock.
                ' Example: Before_Number 10 and Less_Number 14 give the history set FStockNumber
                ' 10.
                e.ConnectionHistoryAccount.Execute("Update Materiel_Stock set FStockNumber=" & InOut.Item("Before_Number") & ",FStockMoney=" & InOut.Item("Before_Money") & _
                    " Where FMaterielID=" & InOut.Item("FMaterielID") & " And FStorageID=" & dr.Item("FID"))
                ' The current set takes the Before figures as its opening balance and the Less
                ' figures as its current stock. With the numbers above that gives FInitNumber 10
                ' and FStockNumber 14.
                Cnn.Execute("Update Materiel_Stock set FInitNumber=" & InOut.Item("Before_Number") & ",FInitMoney=" & InOut.Item("Before_Money") & _
                    ",FStockNumber=" & InOut.Item("Less_Number") & ",FStockMoney=" & InOut.Item("Less_Money") & _
                    " Where FMaterielID=" & InOut.Item("FMaterielID") & " And FStorageID=" & dr.Item("FID"))
            Next
            dt.Dispose()
            dt = Nothing
            cmd.Dispose()
            cmd = Nothing
            da.Dispose()
            da = Nothing
        Next
        dtStorage.Dispose()
        dtStorage = Nothing
        Cnn.Execute("ALTER TABLE Materiel_Stock Enable TRIGGER t_I_SynEditOnMaterielStock")

        ' Payables come next. The Base_Client trigger is disabled here and stays disabled through
        ' the payable, receivable, borrow and lend updates, until it is enabled after the lend
        ' loop.
        e.ProgressText = "正在统计应付款..."
        Cnn.Execute("ALTER TABLE Base_Client Disable TRIGGER t_I_SynEditOnClient")

        ' Same call pattern as the stock procedure, with an empty @CustomFilter and no storage
        ' parameter. The rows are keyed by FProviderID.
        Dim cmdPay As New SqlClient.SqlCommand("GET_Pay_InOut")
        cmdPay.Connection = Cnn.Connection
        cmdPay.Transaction = Cnn.Transaction
        cmdPay.CommandType = CommandType.StoredProcedure
        cmdPay.CommandTimeout = 0
        SqlClient.SqlCommandBuilder.DeriveParameters(cmdPay)
        cmdPay.Parameters("@ID").Value = 0
        cmdPay.Parameters("@NodeKey").Value = ""
        cmdPay.Parameters("@CustomFilter").Value = ""
        cmdPay.Parameters("@startDate").Value = e.StartDate
        cmdPay.Parameters("@endDate").Value = "2999-12-31"

        Dim dtPay As New DataTable
        Dim daPay As New SqlClient.SqlDataAdapter(cmdPay)
        daPay.Fill(dtPay)
        Dim J As Integer = 1
        For Each PayIn As DataRow In dtPay.Rows
            e.ProgressText = "正在更新结转应付款数据" & J & "/" & dtPay.Rows.Count & "..."
            J = J + 1
            ' History FLessPayable gets the balance at the start of the period. The current set
            ' gets that value as FInitPayable and Less_Money as its current FLessPayable.
            e.ConnectionHistoryAccount.Execute("Update Base_Client set FLessPayable=" & PayIn.Item("Before_LessMoney") & _
                    " Where FID=" & PayIn.Item("FProviderID"))
            Cnn.Execute("Update Base_Client set FInitPayable=" & PayIn.Item("Before_LessMoney") & _
                ",FLessPayable=" & PayIn.Item("Less_Money") & _
                " Where FID=" & PayIn.Item("FProviderID"))
        Next
        dtPay.Dispose()
        dtPay = Nothing
        cmdPay.Dispose()
        cmdPay = Nothing
        daPay.Dispose()
        daPay = Nothing

        ' Receivables follow the same pattern through GET_Gather_InOut, with rows keyed by
        ' FClientID.
        e.ProgressText = "正在统计应收款..."
        Dim cmdGather As New SqlClient.SqlCommand("GET_Gather_InOut")
        cmdGather.Connection = Cnn.Connection
        cmdGather.Transaction = Cnn.Transaction
        cmdGather.CommandType = CommandType.StoredProcedure
        cmdGather.CommandTimeout = 0
        SqlClient.SqlCommandBuilder.DeriveParameters(cmdGather)
        cmdGather.Parameters("@ID").Value = 0
        cmdGather.Parameters("@NodeKey").Value = ""
        cmdGather.Parameters("@CustomFilter").Value = ""
        cmdGather.Parameters("@startDate").Value = e.StartDate
        cmdGather.Parameters("@endDate").Value = "2999-12-31"

        Dim dtGather As New DataTable
        Dim daGather As New SqlClient.SqlDataAdapter(cmdGather)
        daGather.Fill(dtGather)
        Dim K As Integer = 1
        For Each GatherIn As DataRow In dtGather.Rows
            e.ProgressText = "正在更新结转应收款数据" & K & "/" & dtGather.Rows.Count & "..."
            K = K + 1
            ' History FLessReceivable gets Before_LessMoney. The current set gets it as
            ' FInitReceivable and Less_Money as FLessReceivable.
            e.ConnectionHistoryAccount.Execute("Update Base_Client set FLessReceivable=" & GatherIn.Item("Before_LessMoney") & _
                    " Where FID=" & GatherIn.Item("FClientID"))
            Cnn.Execute("Update Base_Client set FInitReceivable=" & GatherIn.Item("Before_LessMoney") & _
                ",FLessReceivable=" & GatherIn.Item("Less_Money") & _
                " Where FID=" & GatherIn.Item("FClientID"))
        Next
        dtGather.Dispose()
        dtGather = Nothing
        cmdGather.Dispose()
        cmdGather = Nothing
        daGather.Dispose()
        daGather = Nothing

        ' Borrowings through GET_Borrow_InOut write FLessBorrow in the history set and FInitBorrow
        ' and FLessBorrow in the current set, keyed by FClientID.
        Dim cmdBorrow As New SqlClient.SqlCommand("GET_Borrow_InOut")
        cmdBorrow.Connection = Cnn.Connection
        cmdBorrow.Transaction = Cnn.Transaction
        cmdBorrow.CommandType = CommandType.StoredProcedure
        cmdBorrow.CommandTimeout = 0
        SqlClient.SqlCommandBuilder.DeriveParameters(cmdBorrow)
        cmdBorrow.Parameters("@ID").Value = 0
        cmdBorrow.Parameters("@NodeKey").Value = ""
        cmdBorrow.Parameters("@CustomFilter").Value = ""
        cmdBorrow.Parameters("@startDate").Value = e.StartDate
        cmdBorrow.Parameters("@endDate").Value = "2999-12-31"

        Dim dtBorrow As New DataTable
        Dim daBorrow As New SqlClient.SqlDataAdapter(cmdBorrow)
        daBorrow.Fill(dtBorrow)
        Dim L As Integer = 1
        For Each BorrowIn As DataRow In dtBorrow.Rows
            e.ProgressText = "正在更新结转借入款数据" & L & "/" & dtBorrow.Rows.Count & "..."
            L = L + 1
            e.ConnectionHistoryAccount.Execute("Update Base_Client set FLessBorrow=" & BorrowIn.Item("Before_LessMoney") & _
                    " Where FID=" & BorrowIn.Item("FClientID"))
            Cnn.Execute("Update Base_Client set FInitBorrow=" & BorrowIn.Item("Before_LessMoney") & _
                ",FLessBorrow=" & BorrowIn.Item("Less_Money") & _
                " Where FID=" & BorrowIn.Item("FClientID"))
        Next
        dtBorrow.Dispose()
        dtBorrow = Nothing
        cmdBorrow.Dispose()
        cmdBorrow = Nothing
        daBorrow.Dispose()
        daBorrow = Nothing

        ' Lendings through GET_Lend_InOut write FLessLend and FInitLend the same way, keyed by
        ' FClientID.
        Dim cmdLend As New SqlClient.SqlCommand("GET_Lend_InOut")
        cmdLend.Connection = Cnn.Connection
        cmdLend.Transaction = Cnn.Transaction
        cmdLend.CommandType = CommandType.StoredProcedure
        cmdLend.CommandTimeout = 0
        SqlClient.SqlCommandBuilder.DeriveParameters(cmdLend)
        cmdLend.Parameters("@ID").Value = 0
        cmdLend.Parameters("@NodeKey").Value = ""
        cmdLend.Parameters("@CustomFilter").Value = ""
        cmdLend.Parameters("@startDate").Value = e.StartDate
        cmdLend.Parameters("@endDate").Value = "2999-12-31"

        Dim dtLend As New DataTable
        Dim daLend As New SqlClient.SqlDataAdapter(cmdLend)
        daLend.Fill(dtLend)
        Dim M As Integer = 1
        For Each LendIn As DataRow In dtLend.Rows
            e.ProgressText = "正在更新结转借出款数据" & M & "/" & dtLend.Rows.Count & "..."
            M = M + 1
            e.ConnectionHistoryAccount.Execute("Update Base_Client set FLessLend=" & LendIn.Item("Before_LessMoney") & _
                    " Where FID=" & LendIn.Item("FClientID"))
            Cnn.Execute("Update Base_Client set FInitLend=" & LendIn.Item("Before_LessMoney") & _
                ",FLessLend=" & LendIn.Item("Less_Money") & _
                " Where FID=" & LendIn.Item("FClientID"))
        Next
        dtLend.Dispose()
        dtLend = Nothing
        cmdLend.Dispose()
        cmdLend = Nothing
        daLend.Dispose()
        daLend = Nothing
        ' Base_Client's trigger is enabled only here, after all four client-balance passes have
        ' finished.
        Cnn.Execute("ALTER TABLE Base_Client Enable TRIGGER t_I_SynEditOnClient")

        ' Cash and bank accounts are carried forward with the Base_Account trigger disabled for
        ' the duration, as with the stock and client tables.
        Cnn.Execute("ALTER TABLE Base_Account Disable TRIGGER t_I_SynEditOnAccount")

        ' GET_Account_InOut takes no @CustomFilter. Its rows are keyed by FAccountID.
        Dim cmdAccInOut As New SqlClient.SqlCommand("GET_Account_InOut")
        cmdAccInOut.Connection = Cnn.Connection
        cmdAccInOut.Transaction = Cnn.Transaction
        cmdAccInOut.CommandType = CommandType.StoredProcedure
        cmdAccInOut.CommandTimeout = 0
        SqlClient.SqlCommandBuilder.DeriveParameters(cmdAccInOut)
        cmdAccInOut.Parameters("@ID").Value = 0
        cmdAccInOut.Parameters("@NodeKey").Value = ""
        cmdAccInOut.Parameters("@startDate").Value = e.StartDate
        cmdAccInOut.Parameters("@endDate").Value = "2999-12-31"

        Dim dtAccInOut As New DataTable
        Dim daAccInOut As New SqlClient.SqlDataAdapter(cmdAccInOut)
        daAccInOut.Fill(dtAccInOut)
        Dim N As Integer = 1
        For Each AccInOut As DataRow In dtAccInOut.Rows
            e.ProgressText = "正在更新结转现金银行余额数据" & N & "/" & dtAccInOut.Rows.Count & "..."
            N = N + 1
            ' History FMoney becomes the balance at the start of the period. The current set
            ' stores that value as FInitMoney and Less_Money as FMoney.
            e.ConnectionHistoryAccount.Execute("Update Base_Account set FMoney=" & AccInOut.Item("Before_LessMoney") & _
                    " Where FID=" & AccInOut.Item("FAccountID"))
            Cnn.Execute("Update Base_Account set FInitMoney=" & AccInOut.Item("Before_LessMoney") & _
                ",FMoney=" & AccInOut.Item("Less_Money") & _
                " Where FID=" & AccInOut.Item("FAccountID"))
        Next
        dtAccInOut.Dispose()
        dtAccInOut = Nothing
        cmdAccInOut.Dispose()
        cmdAccInOut = Nothing
        daAccInOut.Dispose()
        daAccInOut = Nothing
        Cnn.Execute("ALTER TABLE Base_Account Enable TRIGGER t_I_SynEditOnAccount")
    End Sub
#End Region

#Region "建立月结账套前事件"
    ''' <summary>
    ''' Runs before an account set is created and sets e.Cancel to stop the creation if the prior
    ''' month is not closed or unchecked bills come before the start date.
    ''' </summary>
    Private Sub UserEvent_BeforeCreateAccountDB(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.BeforeCreateAccountDBEventArgs) Handles UserEvent.BeforeCreateAccountDB
        ' The day before StartDate fixes the month that must already have a Period row. A start on
        ' the first of a month checks the previous month, and a start in January checks December
        ' of the year before.
        If (Cnn.GetSingleValue("Select count(*) from Period Where FYear=" & e.StartDate.AddDays(-1).Year & " And FMonth=" & e.StartDate.AddDays(-1).Month)) = 0 Then
            MsgBox(e.StartDate.AddDays(-1).Year & "年度" & e.StartDate.AddDays(-1).Month & "月份还没有月结！", MsgBoxStyle.Exclamation, "提示")
            ' Cancel is set without leaving the method, so the unchecked-bill scan below still
            ' runs and can show a second message.
            e.Cancel = True
        End If
        ' Only visible form templates of class 0 that have an update table are scanned, in FIndex
        ' order.
        Dim dtForm = Cnn.GetDataTable("Select FTemplateID,FTemplateName,FUpdateTableName from t_m_form Where FClass=0 And FVisible=1 And FUpdateTableName<>'' Order by FIndex")
        For Each dr As DataRow In dtForm.Rows
            ' A template counts only if its controls include an FPeriod field. Its update table is
            ' then searched for rows of that template dated before StartDate that are neither
            ' checked nor disabled.
            If Cnn.GetSingleValue("Select count(*) from t_m_ctl_base Where FTemplateID='" & dr.Item("FTemplateID") & "' And FFieldName='FPeriod'") > 0 Then
                If Cnn.GetSingleValue("Select count(*) from " & dr.Item("FUpdateTableName") & " Where FBillType='" & dr.Item("FTemplateID") & "' And FDate<'" & Format(e.StartDate, "yyyy-MM-dd") & "' And FCheck1=0 And FDisabled=0") > 0 Then
                    MsgBox("结转日期前还有未审核的" & dr.Item("FTemplateName") & "，请检查！", MsgBoxStyle.Exclamation, "提示")
                    e.Cancel = True
                    ' The first template with such a bill cancels the creation and ends the scan,
                    ' so only one message is shown.
                    Exit Sub
                End If
            End If
        Next
    End Sub
#End Region

#Region "EasyUser帮助点击事件"
    Private Sub UserEvent_OnHelpClick(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.CommandClickEventArgs) Handles UserEvent.OnHelpClick
        OpenHelp()
        e.UnDoDefault = True
    End Sub
#End Region

#Region "EasyBase帮助点击事件"
    ''' <summary>
    ''' The base-data help click. UnDoDefault is set before the help opens, which has the same
    ''' effect because the library reads it only after the handler returns.
    ''' </summary>
    Private Sub BaseEvent_OnHelpClick(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.CommandClickEventArgs) Handles BaseEvent.OnHelpClick
        e.UnDoDefault = True
        OpenHelp()
    End Sub
#End Region

#Region "打开帮助"
    ''' <summary>
    ''' Opens the help file next to the executable with the shell's default handler when it exists.
    ''' Otherwise it falls back to EasyUser.Help for the main form and program name. Dir returns an
    ''' empty string when the file is missing.
    ''' </summary>
    Public Sub OpenHelp()
        If Dir(Application.StartupPath & "\通用进销存管理系统帮助.chm") <> "" Then
            Process.Start(Application.StartupPath & "\通用进销存管理系统帮助.chm")
        Else
            EasyUser.Help(frmMain, EasyUser.ProgramName)
        End If
    End Sub
#End Region

#Region "EasyBill关于菜单点击事件"
    ''' <summary>
    ''' Shows the program's own modal about dialog, disposes it when it closes, and stops the bill
    ''' library's default about box.
    ''' </summary>
    Private Sub BillEvent_OnAboutClick(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CommandClickEventArgs) Handles BillEvent.OnAboutClick
        Dim dlg As New frmAbout()
        dlg.ShowDialog()
        dlg.Dispose()
        dlg = Nothing
        e.UnDoDefault = True
    End Sub
#End Region

#Region "EasyBase关于菜单点击事件"
    ''' <summary>
    ''' The same about dialog for the base-data screens.
    ''' </summary>
    Private Sub BaseEvent_OnAboutClick(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.CommandClickEventArgs) Handles BaseEvent.OnAboutClick
        Dim dlg As New frmAbout()
        dlg.ShowDialog()
        dlg.Dispose()
        dlg = Nothing
        e.UnDoDefault = True
    End Sub
#End Region

#Region "EasyReport关于菜单点击事件"
    ''' <summary>
    ''' The same about dialog for the report screens.
    ''' </summary>
    Private Sub ReportEvent_OnAboutClick(ByVal sender As Object, ByVal e As Easy.Win.EasyReport.EventHandler.CommandClickEventArgs) Handles ReportEvent.OnAboutClick
        Dim dlg As New frmAbout()
        dlg.ShowDialog()
        dlg.Dispose()
        dlg = Nothing
        e.UnDoDefault = True
    End Sub
#End Region

#Region "EasyUser关于菜单点击事件"
    ''' <summary>
    ''' The same about dialog for the user-management screens.
    ''' </summary>
    Private Sub UserEvent_OnAboutClick(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.CommandClickEventArgs) Handles UserEvent.OnAboutClick
        Dim dlg As New frmAbout()
        dlg.ShowDialog()
        dlg.Dispose()
        dlg = Nothing
        e.UnDoDefault = True
    End Sub
#End Region

#Region "EasyBill表单审核前事件"
    ''' <summary>
    ''' The gate a bill must pass before it is checked: a date floor, a stock check for outgoing
    ''' bills, and a lock on generated bills.
    ''' </summary>
    Private Sub BillEvent_BeforeCheck1(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CancelEventArgs) Handles BillEvent.BeforeCheck1
        ' Only bills whose template has an FPeriod editor are subject to the date floor. FDate
        ' must not come before FStartDate of the Period row with FYear=0.
        If Not CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemEditor("FPeriod") Is Nothing AndAlso CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FDate") < Cnn.GetSingleValue("Select FStartDate from Period Where FYear=0") Then
            MsgBox("业务日期不能小于本月起始日期【" & Cnn.GetSingleValue("Select FStartDate from Period Where FYear=0") & "】！", MsgBoxStyle.Exclamation, "提示")
            e.Cancel = True
            Exit Sub
        End If
        Select Case e.TemplateID
            Case "SaleOutput", "YieldOutput", "OtherOutput"
                ' The negative-stock policy is read from public settings. Allow defaults to "1",
                ' while Prompt has no default, so it is on only when it is stored as "1".
                Dim Allow As Boolean = EasyUser.ReadPublicValue("Allow负库存", "1") = "1"
                Dim Prompt As Boolean = EasyUser.ReadPublicValue("PromptFor负库存", Nothing) = "1"
                ' Three outcomes. Allow with Prompt asks for each short row and cancels on No.
                ' Allow without Prompt does not check stock at all. Not allowed cancels at the
                ' first short row.
                If Allow Then
                    If Prompt Then
                        Dim StorageID As Integer = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FStorageID")
                        With CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid
                            For I = 0 To .Rows.Count - 1
                                ' A row is short when the stored FStockNumber for its material in
                                ' the bill's storage is below the row's FNumber. Example: stock 5
                                ' and FNumber 8 is short.
                                If Cnn.GetSingleValue("Select FStockNumber from Materiel_Stock Where FMaterielID=" & .Item(I, "FMaterielID") & " And FStorageID=" & StorageID) < .Item(I, "FNumber") Then
                                    ' The grid scrolls to the offending row before the question,
                                    ' so the user sees which line is meant. The message counts
                                    ' rows from 1.
                                    .ScrollToRow(I)
                                    If MsgBox("对不起，第" & (I + 1) & "行商品代码[" & .Item(I, "FMaterielCode") & "]的指定仓库的库存量不够，是否忽略？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then
                                        e.Cancel = True
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End With
                    End If
                Else
                    Dim StorageID As Integer = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FStorageID")
                    With CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid
                        For I = 0 To .Rows.Count - 1
                            ' Strict mode. The first short row cancels the check with no option to
                            ' continue.
                            If Cnn.GetSingleValue("Select FStockNumber from Materiel_Stock Where FMaterielID=" & .Item(I, "FMaterielID") & " And FStorageID=" & StorageID) < .Item(I, "FNumber") Then
                                .ScrollToRow(I)
                                MsgBox("对不起，第" & (I + 1) & "行商品代码[" & .Item(I, "FMaterielCode") & "]的指定仓库的库存量不够！", MsgBoxStyle.Exclamation, "提示")
                                e.Cancel = True
                                Exit Sub
                            End If
                        Next
                    End With
                End If
            Case "StockPay"
                ' A payment bill that a stock-input bill points to through FPayBillID was
                ' generated automatically and cannot be checked here. AfterCheck1 sets FCheck1 on
                ' such bills by direct SQL instead.
                If Cnn.GetSingleValue("Select count(*) from Bill_StockInput_Base Where FPayBillID=" & e.BillID) > 0 Then
                    ' In batch processing the message is skipped, but the bill is still cancelled.
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前付款单是由采购入库单自动生成的，不能审核！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
            Case "SaleGather"
                ' The same lock for gather bills generated from sale-output bills through
                ' FGatherBillID.
                If Cnn.GetSingleValue("Select count(*) from Bill_SaleOutput_Base Where FGatherBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前收款单是由销售出库单自动生成的，不能审核！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
            Case "LossBill"
                ' The same lock for loss bills generated from stock-count bills through
                ' FLossBillID.
                If Cnn.GetSingleValue("Select count(*) from Bill_StorageCheck_Base Where FLossBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前损溢单是由盘点单自动生成的，不能审核！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
        End Select
    End Sub
#End Region

#Region "EasyBill表单反审批前事件"
    ''' <summary>
    ''' Blocks unchecking when the bill's period is closed or when other bills depend on it, and
    ''' locks generated bills as BeforeCheck1 does.
    ''' </summary>
    Private Sub BillEvent_BeforeUnCheck1(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.BeforeUnCheckEventArgs) Handles BillEvent.BeforeUnCheck1
        ' For templates with an FPeriod editor, any FPeriod value other than "000000" is treated
        ' as closed and the bill cannot be unchecked.
        If Not CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemEditor("FPeriod") Is Nothing AndAlso CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FPeriod") <> "000000" Then
            MsgBox("当前数据已经月结，不能反审核！", MsgBoxStyle.Exclamation, "提示")
            e.Cancel = True
            Exit Sub
        End If
        Select Case e.TemplateID
            Case "StockInput"
                ' Sets ManualCheckRelationData, then applies the rule below: the input bill cannot
                ' be unchecked while a payment bill other than its own generated one refers to it.
                e.ManualCheckRelationData = True
                ' Detail lines belonging to the generated payment bill are excluded through
                ' FBillID<>FPayBillID. Example: with generated bill 12, a detail in bill 15 that
                ' refers to this input blocks the uncheck, while a detail only in bill 12 does
                ' not.
                If Cnn.GetSingleValue("Select count(*) from Bill_StockPay_Detail Where FBillID<>" & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FPayBillID") & " And FStockInputBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前入库单已存在付款记录，不能反审核！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
            Case "SaleOutput"
                e.ManualCheckRelationData = True
                ' The same rule for sale-output bills, using gather detail lines and
                ' FGatherBillID.
                If Cnn.GetSingleValue("Select count(*) from Bill_SaleGather_Detail Where FBillID<>" & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FGatherBillID") & " And FSaleOutBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前销售单已存在收款记录，不能反审核！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
            Case "StockPay"
                If Cnn.GetSingleValue("Select count(*) from Bill_StockInput_Base Where FPayBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前付款单是由采购入库单自动生成的，不能反审核！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
            Case "SaleGather"
                If Cnn.GetSingleValue("Select count(*) from Bill_SaleOutput_Base Where FGatherBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前收款单是由销售出库单自动生成的，不能反审核！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
            Case "CheckBill"
                ' Stock-count bills only set ManualCheckRelationData. Their generated loss bill is
                ' unchecked in AfterUnCheck1.
                e.ManualCheckRelationData = True
            Case "LossBill"
                If Cnn.GetSingleValue("Select count(*) from Bill_StorageCheck_Base Where FLossBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前损溢单是由盘点单自动生成的，不能反审核！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
        End Select
    End Sub
#End Region

#Region "EasyBill表单保存前事件"
    ''' <summary>
    ''' Validation before any bill is saved. Cancel can be set more than once here because the
    ''' template checks still run after a failed date check.
    ''' </summary>
    Private Sub BillEvent_BeforeSave(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.BeforeSaveEventArgs) Handles BillEvent.BeforeSave
        ' The lowest allowed date is FStartDate of the Period row whose FPeriod is '000000'. The
        ' message shows that date in braces.
        Dim Pre As Date = Cnn.GetSingleValue("Select FStartDate from Period Where FPeriod='000000'")
        If CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FDate") < Pre Then
            MsgBox("日期不能小于本月起始日期{" & Pre & "}！", MsgBoxStyle.Exclamation, "提示")
            e.Cancel = True
        ElseIf CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FDate") > EasyUser.GetServerDate Then
            If MsgBox("日期大于当前日期，是否忽略？", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "提示") = MsgBoxResult.No Then
                e.Cancel = True
            End If
        End If
        Select Case e.TemplateID
            Case "StockInput"
                ' Money paid now, FCurPayMoney greater than 0, requires a payment account.
                ' AfterCheck1 writes FAccountID into the generated payment bill.
                If CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FCurPayMoney") > 0 AndAlso CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FAccountID") = 0 Then
                    MsgBox("请指定本次付款的帐户！", MsgBoxStyle.Exclamation, "提示")
                    e.Cancel = True
                End If
            Case "SaleOutput"
                ' The same account rule for money received now on sale-output bills.
                If CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FCurGatherMoney") > 0 AndAlso CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FAccountID") = 0 Then
                    MsgBox("请指定本次收款的帐户！", MsgBoxStyle.Exclamation, "提示")
                    e.Cancel = True
                End If
            Case "StockPay"
                ' For type 1 the total available, FTotalMoney, is compared with the footer value
                ' of the allocated FMoney column before the save.
                If CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FType") = 1 Then
                    With CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid
                        ' A surplus is accepted only when every row is fully covered, so
                        ' FLessMoney is not above FMoney anywhere. The leftover is then confirmed
                        ' as prepayment, with the amount formatted #,##0.00.
                        If CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FTotalMoney") > .Cols("FMoney").Footer1Value Then
                            For I = 0 To .Rows.Count - 1
                                If .Item(I, "FLessMoney") > .Item(I, "FMoney") Then
                                    MsgBox("还有多余的可用分摊金额！", MsgBoxStyle.Exclamation, "提示")
                                    e.Cancel = True
                                    Exit Sub
                                End If
                            Next
                            If MsgBox(Format(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FTotalMoney") - .Cols("FMoney").Footer1Value, "#,##0.00") & "元不能分摊到采购入库单上，是否作为预付款？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then
                                e.Cancel = True
                                Exit Sub
                            End If
                        ElseIf CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FTotalMoney") < .Cols("FMoney").Footer1Value Then
                            MsgBox("可用总额不够分摊！", MsgBoxStyle.Exclamation, "提示")
                            e.Cancel = True
                            Exit Sub
                        End If
                        For I As Integer = 0 To .Rows.Count - 1
                            If I <= .Rows.Count - 1 AndAlso .Item(I, "FMoney") = 0 Then
                                .Rows.Delete(I)
                                I = I - 1
                            End If
                        Next
                    End With
                Else
                    ' Bills that are not type 1 are always saved with a negative header amount. 30
                    ' and -30 both become -30.
                    CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FMoney") = Math.Abs(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FMoney")) * -1
                End If
            Case "SaleGather"
                If CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FType") = 1 Then
                    With CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid
                        ' Same surplus and shortfall checks as StockPay, with the surplus offered
                        ' as a receipt in advance.
                        If CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FTotalMoney") > .Cols("FMoney").Footer1Value Then
                            For I = 0 To .Rows.Count - 1
                                If .Item(I, "FLessMoney") > .Item(I, "FMoney") Then
                                    MsgBox("还有多余的可用分摊金额！", MsgBoxStyle.Exclamation, "提示")
                                    e.Cancel = True
                                    Exit Sub
                                End If
                            Next
                            If MsgBox(Format(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FTotalMoney") - .Cols("FMoney").Footer1Value, "#,##0.00") & "元不能分摊到销售出库单上，是否作为预收款？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then
                                e.Cancel = True
                                Exit Sub
                            End If
                        ElseIf CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FTotalMoney") < .Cols("FMoney").Footer1Value Then
                            MsgBox("可用总额不够分摊！", MsgBoxStyle.Exclamation, "提示")
                            e.Cancel = True
                            Exit Sub
                        End If
                        ' Same deletion of zero rows with a guarded, stepped-back index as in
                        ' StockPay.
                        For I As Integer = 0 To .Rows.Count - 1
                            If I <= .Rows.Count - 1 AndAlso .Item(I, "FMoney") = 0 Then
                                .Rows.Delete(I)
                                I = I - 1
                            End If
                        Next
                    End With
                Else
                    ' Non-type-1 receipt bills are also forced to a negative FMoney.
                    CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FMoney") = Math.Abs(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FMoney")) * -1
                End If
            Case "MoveBill"
                ' A transfer bill must name different storages for the outgoing and incoming side.
                If CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FStorageOutID") = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FStorageInID") Then
                    MsgBox("调入调出仓库不能相同！", MsgBoxStyle.Exclamation)
                    e.Cancel = True
                End If
        End Select
    End Sub
#End Region

#Region "EasyBill表单删除前事件"
    ''' <summary>
    ''' Before a bill is deleted, generated bills are locked, and the source templates set
    ''' ManualCheckRelationData.
    ''' </summary>
    Private Sub BillEvent_BeforeDelete(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.BeforeDeleteEventArgs) Handles BillEvent.BeforeDelete
        Select Case e.TemplateID
            Case "StockPay"
                If Cnn.GetSingleValue("Select count(*) from Bill_StockInput_Base Where FPayBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前付款单是由采购入库单自动生成的，不能删除！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
            Case "SaleGather"
                If Cnn.GetSingleValue("Select count(*) from Bill_SaleOutput_Base Where FGatherBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前收款单是由销售出库单自动生成的，不能删除！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
            Case "CheckBill", "StockInput", "SaleOutput"
                ' Stock-count, stock-input and sale-output bills set ManualCheckRelationData.
                ' AfterDelete then removes the bill each of them generated.
                e.ManualCheckRelationData = True
            Case "LossBill"
                If Cnn.GetSingleValue("Select count(*) from Bill_StorageCheck_Base Where FLossBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前损溢单是由盘点单自动生成的，不能删除！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
        End Select
    End Sub
#End Region

#Region "EasyBill表单删除后事件"
    ''' <summary>
    ''' After a source bill is deleted, the bill it generated is deleted with it, first the base row
    ''' and then the detail rows. Any error cancels, rolls back the shared transaction and reports
    ''' the message unless batch processing is active.
    ''' </summary>
    Private Sub BillEvent_AfterDelete(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CancelEventArgs) Handles BillEvent.AfterDelete
        Select Case e.TemplateID
            Case "StockInput"
                Dim FBillID As Integer = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FPayBillID")
                ' A link ID of 0 means nothing was generated, so there is nothing to remove.
                If FBillID > 0 Then
                    Try
                        Cnn.Execute("Delete from Bill_StockPay_Base Where FBillID=" & FBillID)
                        Cnn.Execute("Delete from Bill_StockPay_Detail Where FBillID=" & FBillID)
                    Catch ex As Exception
                        e.Cancel = True
                        Cnn.RollbackTrans()
                        If EasyBill.BatchProcessing = False Then
                            MsgBox("删除自动生成的付款单时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation)
                        End If
                    End Try
                End If
            Case "SaleOutput"
                Dim FBillID As Integer = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FGatherBillID")
                If FBillID > 0 Then
                    Try
                        Cnn.Execute("Delete from Bill_SaleGather_Base Where FBillID=" & FBillID)
                        Cnn.Execute("Delete from Bill_SaleGather_Detail Where FBillID=" & FBillID)
                    Catch ex As Exception
                        e.Cancel = True
                        Cnn.RollbackTrans()
                        If EasyBill.BatchProcessing = False Then
                            MsgBox("删除自动生成的收款单时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation)
                        End If
                    End Try
                End If
            Case "CheckBill"
                ' Stock-count bills remove their generated loss bill the same way.
                Dim FBillID As Integer = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FLossBillID")
                If FBillID > 0 Then
                    Try
                        Cnn.Execute("Delete from Bill_Loss_Base Where FBillID=" & FBillID)
                        Cnn.Execute("Delete from Bill_Loss_Detail Where FBillID=" & FBillID)
                    Catch ex As Exception
                        e.Cancel = True
                        Cnn.RollbackTrans()
                        If EasyBill.BatchProcessing = False Then
                            MsgBox("删除自动生成的损溢单时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation)
                        End If
                    End Try
                End If
        End Select
    End Sub
#End Region

#Region "EasyBill表单作废前事件"
    ''' <summary>
    ''' Disabling a generated bill directly is refused. Disabling its source bill carries the change
    ''' over through AfterDisable instead.
    ''' </summary>
    Private Sub BillEvent_BeforeDisable(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CancelEventArgs) Handles BillEvent.BeforeDisable
        Select Case e.TemplateID
            Case "StockPay"
                If Cnn.GetSingleValue("Select count(*) from Bill_StockInput_Base Where FPayBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前付款单是由采购入库单自动生成的，不能作废！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
            Case "SaleGather"
                If Cnn.GetSingleValue("Select count(*) from Bill_SaleOutput_Base Where FGatherBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前收款单是由销售出库单自动生成的，不能作废！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
            Case "LossBill"
                If Cnn.GetSingleValue("Select count(*) from Bill_StorageCheck_Base Where FLossBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前损溢单是由盘点单自动生成的，不能作废！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
        End Select
    End Sub
#End Region

#Region "EasyBill表单编辑前事件"
    ''' <summary>
    ''' Editing a generated bill is refused. Its content is rebuilt whenever its source bill is
    ''' checked again.
    ''' </summary>
    Private Sub BillEvent_BeforeEdit(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CancelEventArgs) Handles BillEvent.BeforeEdit
        Select Case e.TemplateID
            Case "StockPay"
                If Cnn.GetSingleValue("Select count(*) from Bill_StockInput_Base Where FPayBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前付款单是由采购入库单自动生成的，不能修改！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
            Case "SaleGather"
                If Cnn.GetSingleValue("Select count(*) from Bill_SaleOutput_Base Where FGatherBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前收款单是由销售出库单自动生成的，不能修改！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
            Case "LossBill"
                If Cnn.GetSingleValue("Select count(*) from Bill_StorageCheck_Base Where FLossBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前损溢单是由盘点单自动生成的，不能修改！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
        End Select
    End Sub
#End Region

#Region "EasyBill表单反作废前事件"
    ''' <summary>
    ''' Re-enabling a generated bill directly is refused. AfterUnDisable carries the change over
    ''' from the source bill.
    ''' </summary>
    Private Sub BillEvent_BeforeUnDisable(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CancelEventArgs) Handles BillEvent.BeforeUnDisable
        Select Case e.TemplateID
            Case "StockPay"
                If Cnn.GetSingleValue("Select count(*) from Bill_StockInput_Base Where FPayBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前付款单是由采购入库单自动生成的，不能反作废！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
            Case "SaleGather"
                If Cnn.GetSingleValue("Select count(*) from Bill_SaleOutput_Base Where FGatherBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前收款单是由销售出库单自动生成的，不能反作废！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
            Case "LossBill"
                If Cnn.GetSingleValue("Select count(*) from Bill_StorageCheck_Base Where FLossBillID=" & e.BillID) > 0 Then
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("当前损溢单是由盘点单自动生成的，不能反作废！", MsgBoxStyle.Exclamation)
                    End If
                    e.Cancel = True
                End If
        End Select
    End Sub
#End Region

#Region "EasyBill单元格内容变更事件"
    ''' <summary>
    ''' Fills derived row values as soon as a grid cell changes.
    ''' </summary>
    Private Sub BillEvent_GridItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.GridItemChangedEventArgs) Handles BillEvent.GridItemChanged
        Select Case e.TemplateID
            Case "CheckBill"
                ' On stock-count bills, choosing a material loads its book quantity and money from
                ' Materiel_Stock_Check for the bill's storage. Unlike cmdReadAccount there is no
                ' date filter here, and when no row is found the cells stay unchanged.
                If e.Col = e.Grid.Cols.IndexOf("FMaterielID", True) Then
                    Dim dr As DataRow = Cnn.GetSingleRow("Select FStockNumber,FStockMoney from Materiel_Stock_Check Where FMaterielID=" & e.NewValue & " And FStorageID=" & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FStorageID"))
                    If Not dr Is Nothing Then
                        e.Grid.Item(e.Row, "FAccountNumber") = dr.Item("FStockNumber")
                        e.Grid.Item(e.Row, "FAccountMoney") = dr.Item("FStockMoney")
                    End If
                End If
            Case "TJD"
                Select Case e.Col
                    Case e.Grid.Cols.IndexOf("FMaterielID", True)
                        ' On TJD bills, choosing a material sets FNumber to the current stock of
                        ' that material in the bill's storage.
                        e.Grid.Item(e.Row, "FNumber") = Cnn.GetSingleValue("Select FStockNumber from Materiel_Stock Where FMaterielID=" & e.NewValue & " And FStorageID=" & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FStorageID"))
                End Select
        End Select
    End Sub
#End Region

#Region "EasyBill主表项值发生改变前事件"
    ''' <summary>
    ''' Runs before a header value changes and can cancel the change.
    ''' </summary>
    Private Sub BillEvent_BaseItemBeforeValueChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.BaseItemBeforeValueChangedEventArgs) Handles BillEvent.BaseItemBeforeValueChanged
        Select Case e.TemplateID
            Case "CheckBill"
                If e.Name = "FStorageID" Then
                    ' The grid counts as holding count data when it has more than one row, or a
                    ' single row whose material is above 0. A lone blank row can therefore be
                    ' replaced without a question.
                    If (CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid.Rows.Count = 1 AndAlso CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid.Item(0, "FMaterielID") > 0) Or CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid.Rows.Count > 1 Then
                        If MsgBox("更改盘点仓库将清除表格内所有已输入的盘点数据，是否更改？", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                            ' Yes clears every row so the counts cannot mix storages; No cancels
                            ' the storage change.
                            CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid.Rows.DeleteAll()
                        Else
                            e.Cancel = True
                        End If
                    End If
                End If
        End Select
    End Sub
#End Region

#Region "EasyBill表单设置命令状态事件"
    ''' <summary>
    ''' The three settlement commands are disabled only in DateQuery mode and enabled in every other
    ''' mode.
    ''' </summary>
    Private Sub BillEvent_SetCommandState(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.SetCommandStateEventArgs) Handles BillEvent.SetCommandState
        Select Case e.TemplateID
            Case "StockPay", "SaleGather"
                e.Commands("cmdRetrive").Enabled = e.OperateMode <> OperateModeEnum.DateQuery
                e.Commands("cmdSetAll").Enabled = e.OperateMode <> OperateModeEnum.DateQuery
                e.Commands("cmdAutoApportion").Enabled = e.OperateMode <> OperateModeEnum.DateQuery
        End Select
    End Sub
#End Region

#Region "EasyBill表单作废后事件"
    ''' <summary>
    ''' Disabling a source bill sets FDisabled=1 on the base row of the bill it generated. Failures
    ''' roll back the shared transaction as in AfterDelete.
    ''' </summary>
    Private Sub BillEvent_AfterDisable(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CancelEventArgs) Handles BillEvent.AfterDisable
        Select Case e.TemplateID
            Case "StockInput"
                Dim FBillID As Integer = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FPayBillID")
                If FBillID > 0 Then
                    Try
                        Cnn.Execute("Update Bill_StockPay_Base set FDisabled=1 Where FBillID=" & FBillID)
                    Catch ex As Exception
                        e.Cancel = True
                        Cnn.RollbackTrans()
                        If EasyBill.BatchProcessing = False Then
                            MsgBox("作废自动生成的付款单时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation)
                        End If
                    End Try
                End If
            Case "SaleOutput"
                Dim FBillID As Integer = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FGatherBillID")
                If FBillID > 0 Then
                    Try
                        Cnn.Execute("Update Bill_SaleGather_Base set FDisabled=1 Where FBillID=" & FBillID)
                    Catch ex As Exception
                        e.Cancel = True
                        Cnn.RollbackTrans()
                        If EasyBill.BatchProcessing = False Then
                            MsgBox("作废自动生成的收款单时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation)
                        End If
                    End Try
                End If
            Case "CheckBill"
                Dim FBillID As Integer = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FLossBillID")
                If FBillID > 0 Then
                    Try
                        Cnn.Execute("Update Bill_Loss_Base set FDisabled=1 Where FBillID=" & FBillID)
                    Catch ex As Exception
                        e.Cancel = True
                        Cnn.RollbackTrans()
                        If EasyBill.BatchProcessing = False Then
                            MsgBox("作废自动生成的损溢单时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation)
                        End If
                    End Try
                End If
        End Select
    End Sub
#End Region

#Region "EasyBill表单反作废后事件"
    ''' <summary>
    ''' Re-enabling a source bill clears FDisabled on the generated bill in the same way.
    ''' </summary>
    Private Sub BillEvent_AfterUnDisable(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CancelEventArgs) Handles BillEvent.AfterUnDisable
        Select Case e.TemplateID
            Case "StockInput"
                Dim FBillID As Integer = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FPayBillID")
                If FBillID > 0 Then
                    Try
                        Cnn.Execute("Update Bill_StockPay_Base set FDisabled=0 Where FBillID=" & FBillID)
                    Catch ex As Exception
                        e.Cancel = True
                        Cnn.RollbackTrans()
                        If EasyBill.BatchProcessing = False Then
                            MsgBox("反作废自动生成的付款单时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation)
                        End If
                    End Try
                End If
            Case "SaleOutput"
                Dim FBillID As Integer = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FGatherBillID")
                If FBillID > 0 Then
                    Try
                        Cnn.Execute("Update Bill_SaleGather_Base set FDisabled=0 Where FBillID=" & FBillID)
                    Catch ex As Exception
                        e.Cancel = True
                        Cnn.RollbackTrans()
                        If EasyBill.BatchProcessing = False Then
                            MsgBox("反作废自动生成的收款单时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation)
                        End If
                    End Try
                End If
            Case "CheckBill"
                Dim FBillID As Integer = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FLossBillID")
                If FBillID > 0 Then
                    Try
                        Cnn.Execute("Update Bill_Loss_Base set FDisabled=0 Where FBillID=" & FBillID)
                    Catch ex As Exception
                        e.Cancel = True
                        Cnn.RollbackTrans()
                        If EasyBill.BatchProcessing = False Then
                            MsgBox("反作废自动生成的损溢单时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation)
                        End If
                    End Try
                End If
        End Select
    End Sub
#End Region

#Region "EasyBill表单审批成功后事件"
    ''' <summary>
    ''' After a source bill is checked, the bill it generates is created or rebuilt from the current
    ''' figures, and the link ID is written back to the source.
    ''' </summary>
    Private Sub BillEvent_AfterCheck1(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CancelEventArgs) Handles BillEvent.AfterCheck1
        Select Case e.TemplateID
            Case "StockInput"
                Dim FBillID As Integer = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FPayBillID")
                Dim FBillNo As String
                ' A payment bill exists only while the money paid now is not zero. When it drops
                ' to zero, the ElseIf branch below removes an existing generated bill and resets
                ' the link.
                If CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FCurPayMoney") <> 0 Then
                    Try
                        ' A new generated bill gets a fresh key from GetDBKey and a number from
                        ' the StockPay number series.
                        If FBillID = 0 Then
                            FBillID = EasyUser.GetDBKey("Bill_StockPay_Base", "FBillID")
                            FBillNo = EasyUser.GetBillNo("StockPay")
                        Else
                            ' Rechecking keeps the existing ID and bill number. The old base and
                            ' detail rows are deleted and inserted again, so the bill's identity
                            ' stays the same.
                            FBillNo = Cnn.GetSingleValue("Select FBillNo from Bill_StockPay_Base Where FBillID=" & FBillID)
                            Cnn.Execute("Delete from Bill_StockPay_Base Where FBillID=" & FBillID)
                            Cnn.Execute("Delete from Bill_StockPay_Detail Where FBillID=" & FBillID)
                        End If
                        ' The base row is inserted unchecked, with FMaker and FChecker1 set to the
                        ' logged-in user, the server date as the check date, and a comment naming
                        ' the source bill. Quotes are doubled in every text value.
                        Dim sqlBase As String = "Insert into Bill_StockPay_Base(FBillID,FBillNo,FBillType,FDate,FProviderID,FAccountID,FMoney,FMaker,FMakeDate,FDisabled,FCheck1,FChecker1,FCheckDate1,FComment)Values(" & _
                            FBillID & ",'" & Replace(FBillNo, "'", "''") & "','StockPay','" & Format(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FDate"), "yyyy-MM-dd") & "'," & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FProviderID") & "," & _
                            CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FAccountID") & "," & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FCurPayMoney") & ",'" & _
                            Replace(EasyUser.GetLoginUserRealName, "'", "''") & "','" & Format(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FMakeDate"), "yyyy-MM-dd HH:mm:ss") & "',0,0,'" & _
                            Replace(EasyUser.GetLoginUserRealName, "'", "''") & "','" & Format(EasyUser.GetServerDate, "yyyy-MM-dd") & "','由采购入库单" & _
                            Replace(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FBillNo") & "", "'", "''") & "自动生成的付款单，不能对它修改或删除！')"
                        Cnn.Execute(sqlBase)
                        ' A single detail row with FOrder 1 points at this input bill. Example: a
                        ' bill of 1000 with 400 paid now gives FInputMoney 1000, FPayMoney 0,
                        ' FLessMoney 1000 and FMoney 400.
                        Dim sqlDetail As String = "Insert into Bill_StockPay_Detail(FBillID,FOrder,FStockInputBillID,FInputMoney,FPayMoney,FLessMoney,FMoney)values(" & _
                            FBillID & ",1," & e.BillID & "," & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FMoney") & _
                            ",0," & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FMoney") & "," & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FCurPayMoney") & ")"
                        Cnn.Execute(sqlDetail)
                        ' The payment bill is marked checked only after its detail row exists, and
                        ' the link is written back to the input bill last.
                        Cnn.Execute("Update Bill_StockPay_Base Set FCheck1=1 Where FBillID=" & FBillID)
                        Cnn.Execute("Update Bill_StockInput_Base set FPayBillID=" & FBillID & " Where FBillID=" & e.BillID)
                    Catch ex As Exception
                        ' Any failure cancels the check, rolls back the shared transaction, and
                        ' shows the error unless batch processing is active.
                        e.Cancel = True
                        Cnn.RollbackTrans()
                        If EasyBill.BatchProcessing = False Then
                            MsgBox("自动生成付款单时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation)
                        End If
                    End Try
                ElseIf FBillID > 0 Then
                    ' Money paid now is zero but a generated bill still exists, so it is deleted
                    ' and FPayBillID returns to 0.
                    Cnn.Execute("Delete from Bill_StockPay_Base Where FBillID=" & FBillID)
                    Cnn.Execute("Delete from Bill_StockPay_Detail Where FBillID=" & FBillID)
                    Cnn.Execute("Update Bill_StockInput_Base set FPayBillID=0 Where FBillID=" & e.BillID)
                End If
            Case "SaleOutput"
                ' The sale-output branch mirrors the stock-input one, with FCurGatherMoney,
                ' FGatherBillID and the SaleGather number series.
                Dim FBillID As Integer = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FGatherBillID")
                Dim FBillNo As String
                If CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FCurGatherMoney") <> 0 Then
                    Try
                        If FBillID = 0 Then
                            FBillID = EasyUser.GetDBKey("Bill_SaleGather_Base", "FBillID")
                            FBillNo = EasyUser.GetBillNo("SaleGather")
                        Else
                            FBillNo = Cnn.GetSingleValue("Select FBillNo from Bill_SaleGather_Base Where FBillID=" & FBillID)
                            Cnn.Execute("Delete from Bill_SaleGather_Base Where FBillID=" & FBillID)
                            Cnn.Execute("Delete from Bill_SaleGather_Detail Where FBillID=" & FBillID)
                        End If
                        Dim sqlBase As String = "Insert into Bill_SaleGather_Base(FBillID,FBillNo,FBillType,FDate,FClientID,FAccountID,FMoney,FMaker,FMakeDate,FDisabled,FCheck1,FChecker1,FCheckDate1,FComment)Values(" & _
                            FBillID & ",'" & Replace(FBillNo, "'", "''") & "','SaleGather','" & Format(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FDate"), "yyyy-MM-dd") & "'," & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FClientID") & "," & _
                            CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FAccountID") & "," & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FCurGatherMoney") & ",'" & _
                            Replace(EasyUser.GetLoginUserRealName, "'", "''") & "','" & Format(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FMakeDate"), "yyyy-MM-dd HH:mm:ss") & "',0,0,'" & _
                            Replace(EasyUser.GetLoginUserRealName, "'", "''") & "','" & Format(EasyUser.GetServerDate, "yyyy-MM-dd") & "','由销售出库单" & _
                            Replace(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FBillNo") & "", "'", "''") & "自动生成的收款单，不能对它修改或删除！')"
                        Cnn.Execute(sqlBase)
                        ' Single gather detail row: FSaleMoney and FLessMoney are the bill's
                        ' FMoney, FGatherMoney is 0, and FMoney is the amount received now.
                        Dim sqlDetail As String = "Insert into Bill_SaleGather_Detail(FBillID,FOrder,FSaleOutBillID,FSaleMoney,FGatherMoney,FLessMoney,FMoney)values(" & _
                            FBillID & ",1," & e.BillID & "," & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FMoney") & _
                            ",0," & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FMoney") & "," & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FCurGatherMoney") & ")"
                        Cnn.Execute(sqlDetail)
                        Cnn.Execute("Update Bill_SaleGather_Base Set FCheck1=1 Where FBillID=" & FBillID)
                        Cnn.Execute("Update Bill_SaleOutput_Base set FGatherBillID=" & FBillID & " Where FBillID=" & e.BillID)
                    Catch ex As Exception
                        e.Cancel = True
                        Cnn.RollbackTrans()
                        If EasyBill.BatchProcessing = False Then
                            MsgBox("自动生成收款单时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation)
                        End If
                    End Try
                ElseIf FBillID > 0 Then
                    Cnn.Execute("Delete from Bill_SaleGather_Base Where FBillID=" & FBillID)
                    Cnn.Execute("Delete from Bill_SaleGather_Detail Where FBillID=" & FBillID)
                    Cnn.Execute("Update Bill_SaleOutput_Base set FGatherBillID=0 Where FBillID=" & e.BillID)
                End If
            Case "CheckBill"
                ' Stock-count bills build a loss bill on every check, with no money condition. A
                ' reused ID keeps its bill number, as in the branches above.
                Dim FBillID As Integer = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FLossBillID")
                Dim FBillNo As String
                Try
                    If FBillID = 0 Then
                        FBillID = EasyUser.GetDBKey("Bill_Loss_Base", "FBillID")
                        FBillNo = EasyUser.GetBillNo("LossBill")
                    Else
                        FBillNo = Cnn.GetSingleValue("Select FBillNo from Bill_Loss_Base Where FBillID=" & FBillID)
                        Cnn.Execute("Delete from Bill_Loss_Base Where FBillID=" & FBillID)
                        Cnn.Execute("Delete from Bill_Loss_Detail Where FBillID=" & FBillID)
                    End If
                    Dim sqlBase As String = "Insert into Bill_Loss_Base(FBillID,FBillNo,FBillType,FDate,FStorageID,FMaker,FMakeDate,FDisabled,FCheck1,FChecker1,FCheckDate1,FRemark)Values(" & _
                        FBillID & ",'" & Replace(FBillNo, "'", "''") & "','LossBill','" & Format(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FDate"), "yyyy-MM-dd") & "'," & CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FStorageID") & ",'" & _
                        Replace(EasyUser.GetLoginUserRealName, "'", "''") & "','" & Format(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FMakeDate"), "yyyy-MM-dd HH:mm:ss") & "',0,0,'" & _
                        Replace(EasyUser.GetLoginUserRealName, "'", "''") & "','" & Format(EasyUser.GetServerDate, "yyyy-MM-dd") & "','由盘点单" & _
                        Replace(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FBillNo") & "", "'", "''") & "自动生成的损溢单，不能对它修改或删除！')"
                    Cnn.Execute(sqlBase)
                    With CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid
                        For I = 0 To .Rows.Count - 1
                            ' Only rows with a non-zero margin quantity or margin money become
                            ' loss lines. If no row qualifies, the base row is still created
                            ' without detail.
                            If .Item(I, "FMarginNumber") <> 0 Or .Item(I, "FMarginMoney") <> 0 Then
                                ' FOrder is the grid row index plus 1, so skipped rows leave gaps.
                                ' Example: margins on rows 0 and 2 give FOrder 1 and 3.
                                Dim sqlDetail As String = "Insert into Bill_Loss_Detail(FBillID,FOrder,FMaterielID,FNumber,FPrice,FMoney)values(" & _
                                    FBillID & "," & (I + 1) & "," & .Item(I, "FMaterielID") & _
                                    "," & .Item(I, "FMarginNumber") & "," & .Item(I, "FPrice") & "," & .Item(I, "FMarginMoney") & ")"
                                Cnn.Execute(sqlDetail)
                            End If
                        Next
                    End With
                    ' As with the other generated bills, the check flag and the back-link are
                    ' written after all detail rows.
                    Cnn.Execute("Update Bill_Loss_Base Set FCheck1=1 Where FBillID=" & FBillID)
                    Cnn.Execute("Update Bill_StorageCheck_Base set FLossBillID=" & FBillID & " Where FBillID=" & e.BillID)
                Catch ex As Exception
                    e.Cancel = True
                    Cnn.RollbackTrans()
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("自动生成损溢单时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation)
                    End If
                End Try
        End Select

    End Sub
#End Region

#Region "EasyBill表单反审批成功后事件"
    ''' <summary>
    ''' Unchecking a source bill sets FCheck1=0 on the bill it generated. Failures roll back the
    ''' shared transaction as elsewhere.
    ''' </summary>
    Private Sub BillEvent_AfterUnCheck1(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CancelEventArgs) Handles BillEvent.AfterUnCheck1
        Select Case e.TemplateID
            Case "StockInput"
                Dim FBillID As Integer = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FPayBillID")
                Try
                    Cnn.Execute("Update Bill_StockPay_Base set FCheck1=0 Where FBillID=" & FBillID)
                Catch ex As Exception
                    e.Cancel = True
                    Cnn.RollbackTrans()
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("反审核自动生成的付款单时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation)
                    End If
                End Try
            Case "SaleOutput"
                Dim FBillID As Integer = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FGatherBillID")
                Try
                    Cnn.Execute("Update Bill_SaleGather_Base set FCheck1=0 Where FBillID=" & FBillID)
                Catch ex As Exception
                    e.Cancel = True
                    Cnn.RollbackTrans()
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("反审核自动生成的收款单时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation)
                    End If
                End Try
            Case "CheckBill"
                Dim FBillID As Integer = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FLossBillID")
                Try
                    Cnn.Execute("Update Bill_Loss_Base set FCheck1=0 Where FBillID=" & FBillID)
                Catch ex As Exception
                    e.Cancel = True
                    Cnn.RollbackTrans()
                    If EasyBill.BatchProcessing = False Then
                        MsgBox("反审核自动生成的损溢单时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation)
                    End If
                End Try
        End Select
    End Sub
#End Region

#Region "定义菜单事件"
    ''' <summary>
    ''' Bound to the main menu's shared EventHandler so that MenuEvent_CommandClick receives menu
    ''' commands.
    ''' </summary>
    Private WithEvents MenuEvent As Easy.Win.MainMenu.EventHandler = EasyMenu.EventHandler
#End Region

#Region "菜单点击事件"
    ''' <summary>
    ''' Opens the maintenance dialogs from the main menu behind different permission checks, each
    ''' shown modally and disposed after it closes.
    ''' </summary>
    Private Sub MenuEvent_CommandClick(ByVal sender As Object, ByVal e As Easy.Win.MainMenu.EventHandler.CommandClickEventArgs) Handles MenuEvent.CommandClick
        Select Case e.CommandName
            Case "SysInitialize"
                ' System initialisation and period setup are shown only when CheckIsAdministrator
                ' returns True.
                If EasyUser.CheckIsAdministrator Then
                    Dim dlg As New frmSysInitialize()
                    dlg.ShowDialog()
                    dlg.Dispose()
                    dlg = Nothing
                End If
            Case "MatInitMgr"
                ' Opening-balance management calls CheckIsAdministrator with False as its second
                ' argument and shows its own message when the result is False.
                If EasyUser.CheckIsAdministrator(, False) Then
                    Dim dlg As New frmInitInput()
                    dlg.ShowDialog()
                    dlg.Dispose()
                    dlg = Nothing
                Else
                    MsgBox("请以超级用户登录才能管理期初数！", MsgBoxStyle.Exclamation, "提示")
                End If
            Case "SetPeriod"
                If EasyUser.CheckIsAdministrator Then
                    Dim dlg As New frmSetPara()
                    dlg.ShowDialog()
                    dlg.Dispose()
                    dlg = Nothing
                End If
            Case "MonthEnd"
                ' Month-end closing is gated by CheckEnabledExtend with "01".
                If EasyUser.CheckEnabledExtend("01") Then
                    Dim dlg As New frmSetMonthEnd()
                    dlg.ShowDialog()
                    dlg.Dispose()
                    dlg = Nothing
                End If
            Case "CreateAccountDB"
                ' Account-set creation is handed to EasyUser.CreateAccountDB. That call raises the
                ' Before and After account-set events handled above.
                EasyUser.CreateAccountDB()
            Case "cmdSavePointStock"
                ' Issuing stock data for counting requires the right to create new stock-count
                ' bills, the cmdNew command of the CheckBill template.
                If EasyUser.CheckEnabledBillCommand("CheckBill", "cmdNew") Then
                    Dim dlg As New frmSavePointStock
                    dlg.ShowDialog()
                    dlg.Dispose()
                    dlg = Nothing
                Else
                    MsgBox("对不起，您没有盘点单的录入权限，所以不能下发库存数据！", MsgBoxStyle.Exclamation, "提示")
                End If
        End Select
    End Sub
#End Region
End Module
