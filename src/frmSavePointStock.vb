''' <summary>
''' Saves per-warehouse stock balance snapshots for one chosen date into Materiel_Stock_Check, and
''' deletes them again. Loading the form binds EasyGrid1 to Cnn and fills it. Both save buttons
''' check their inputs, ask for confirmation, show Label1 while they work, run SaveLess for each
''' warehouse involved and then refresh the grid. SaveLess reads the balances from the
''' GET_Materiel_InOut procedure and replaces that warehouse's rows inside one transaction. The
''' delete buttons remove rows by the FStorageID values held in the grid.
''' </summary>
Public Class frmSavePointStock

    Private Sub frmSavePointStock_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)

        EasyGrid1.Connection = Cnn
        EasyGrid1.Retrieve()
    End Sub

    Private Sub SaveLess(ByVal StorageID As Int32)
        Dim Cmd As New SqlClient.SqlCommand("GET_Materiel_InOut")
        Dim Da As SqlClient.SqlDataAdapter
        Dim dt As New DataTable
        Dim Row As DataRow

        Cmd.Connection = Cnn.Connection
        Cmd.CommandType = CommandType.StoredProcedure
        ' DeriveParameters asks the server for the procedure's parameter list, so it needs an open
        ' connection. Each name used below must exist in that list, or the lookup fails.
        SqlClient.SqlCommandBuilder.DeriveParameters(Cmd)

        Cmd.Parameters("@ID").Value = 0
        Cmd.Parameters("@NodeKey").Value = ""
        Cmd.Parameters("@StockID").Value = StorageID
        ' The start and end bounds both get the picked date.
        Cmd.Parameters("@startDate").Value = EasyDatePicker1.Value
        Cmd.Parameters("@endDate").Value = EasyDatePicker1.Value

        Da = New SqlClient.SqlDataAdapter(Cmd)
        ' The loop below reads the FMaterielID, Less_Number and Less_Money columns from each
        ' result row. If the procedure returns no rows, the delete still runs and leaves the
        ' warehouse with no snapshot.
        Da.Fill(dt)

        ' Deletes by warehouse only, so a warehouse keeps at most one snapshot date. The delete and
        ' the inserts share one transaction, so a failed insert keeps the old baseline.
        Cnn.BeginTrans()
        Try
            Cnn.Execute("Delete from Materiel_Stock_Check Where FStorageID=" & StorageID)
            For Each Row In dt.Rows
                ' The date is written as yyyy-MM-dd text, so any time of day is dropped.
                Cnn.Execute("Insert into Materiel_Stock_Check(FMaterielID,FStorageID,FDate,FStockNumber,FStockMoney)values(" & Row("FMaterielID") & "," & StorageID & ",'" & Format(EasyDatePicker1.Value, "yyyy-MM-dd") & "'," & Row("Less_Number") & "," & Row("Less_Money") & ")")
            Next
            Cnn.CommitTrans()
        Catch ex As Exception
            Cnn.RollbackTrans()
            ' The rethrow reaches the click handler, which then skips its grid refresh and
            ' completion message.
            Throw
        End Try
        Da = Nothing
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        If DataComboBox1.Value = 0 Then
            MsgBox("请指定盘点仓库！", MsgBoxStyle.Exclamation)
            DataComboBox1.Focus()
            Exit Sub
        End If

        If EasyDatePicker1.Value = Nothing Then
            MsgBox("请指定盘点日期！", MsgBoxStyle.Exclamation)
            EasyDatePicker1.Focus()
            Exit Sub
        End If

        If MsgBox("确定计算并保存指定仓库指定日期的结存数据？", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        Label1.Visible = True
        ' This forces a repaint so Label1 appears before the long-running work blocks the UI
        ' thread.
        Me.Refresh()

        SaveLess(DataComboBox1.Value)

        EasyGrid1.RefreshData()
        Label1.Visible = False
        MsgBox("下发完毕！", MsgBoxStyle.Information)
    End Sub

    Private Sub btnDownAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownAll.Click
        Dim Row As DataRow
        Dim dt As DataTable

        If EasyDatePicker1.Value = Nothing Then
            MsgBox("请指定盘点日期！", MsgBoxStyle.Exclamation)
            EasyDatePicker1.Focus()
            Exit Sub
        End If

        If MsgBox("确定计算并保存所有仓库指定日期的结存数据？", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        Label1.Visible = True
        Me.Refresh()

        ' Only warehouses with FDisabled=0 are processed. Each runs its own transaction, so a
        ' failure partway through leaves the earlier warehouses saved.
        dt = Cnn.GetDataTable("Select FID from Base_Storage Where FDisabled=0")

        For Each Row In dt.Rows
            SaveLess(Row("FID"))
        Next

        EasyGrid1.RefreshData()
        Label1.Visible = False
        MsgBox("下发完毕！", MsgBoxStyle.Information)
    End Sub

    Private Sub btnDelSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelSel.Click
        If EasyGrid1.Rows.Count > 0 AndAlso MsgBox("确定删除选定仓库的结存数据？", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' Unlike the delete-all loop, no row index is passed to the grid indexer here.
            Cnn.Execute("Delete from Materiel_Stock_Check Where FStorageID=" & EasyGrid1(, "FStorageID", , True))

            EasyGrid1.RefreshData()
        End If
    End Sub

    Private Sub btnDelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelAll.Click
        Dim i As Int32

        If EasyGrid1.Rows.Count > 0 AndAlso MsgBox("确定删除所有仓库的结存数据？", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            For i = 0 To EasyGrid1.Rows.Count - 1
                ' Each grid row triggers its own delete, outside any transaction. Rows that share
                ' a warehouse just repeat a delete that finds nothing.
                Cnn.Execute("Delete from Materiel_Stock_Check Where FStorageID=" & EasyGrid1(i, "FStorageID", , True))
            Next

            EasyGrid1.Retrieve()
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
