' Imports opening stock figures (initial quantity and money per material and storage) from the
' first sheet of an Excel .xls workbook into the Materiel_Stock table. The user picks a file, and
' the import button then reads the header row to locate columns. For each data row it resolves a
' material ID and a storage ID and inserts or updates the matching stock row, as the append and
' overwrite checkboxes allow. It reports how many rows were written and closes with an OK result.
Imports Easy.Win.DB
Imports Easy.Win.EasyFC
Imports C1.C1Excel


Public Class frmMaterielInitImport
    Private Sub btnGetExcelFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetExcelFile.Click
        ' Only .xls files are offered; the chosen path is stored in txtImportFile, which the
        ' import reads back later.
        Dim o As New OpenFileDialog()
        o.Filter = "Excel文档(*.xls)|*.xls"
        If o.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtImportFile.Text = o.FileName
        End If
        o.Dispose()
        o = Nothing
    End Sub

    Private Sub frmMaterielInitImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
    End Sub
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim i As Integer, j As Integer, iCount As Integer
        Dim ProductID As Integer, StorageID As Integer, iMaterielCodeCol As Integer, iMaterielNameCol As Integer
        Dim iStorageCodeCol As Integer, iStorageNameCol As Integer, iNumberCol As Integer, iMoneyCol As Integer
        If txtImportFile.Text = "" Then
            MsgBox("请先指定导入文件！", MsgBoxStyle.Exclamation, "提示")
            Return
        End If
        If MsgBox("确定导入？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "提示") = MsgBoxResult.No Then Exit Sub

        ' The workbook is loaded straight from the typed or picked path; only the first sheet is
        ' read.
        Dim book As New C1XLBook()
        book.Load(txtImportFile.Text)
        Dim sheet As XLSheet = book.Sheets(0)
        iMaterielCodeCol = -1
        iMaterielNameCol = -1
        iStorageCodeCol = -1
        iStorageNameCol = -1
        iNumberCol = -1
        iMoneyCol = -1
        ' Row 0 is treated as the header, and a column is matched only when its trimmed text
        ' equals a heading exactly. If a heading repeats, the last matching column wins.
        For i = 0 To sheet.Columns.Count - 1
            Select Case Trim(sheet.Item(0, i).Value)
                Case "商品代码"
                    iMaterielCodeCol = i
                Case "商品名称及规格"
                    iMaterielNameCol = i
                Case "仓库代码"
                    iStorageCodeCol = i
                Case "仓库名称"
                    iStorageNameCol = i
                Case "期初数量"
                    iNumberCol = i
                Case "期初金额"
                    iMoneyCol = i
            End Select
        Next
        ' Either the code or the name column is enough to identify materials and storages, but
        ' both the quantity and money columns are required.
        If (iMaterielCodeCol = -1 And iMaterielNameCol = -1) Then
            MsgBox("缺少[商品代码]或者[商品名称及规格]列！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        If (iStorageCodeCol = -1 And iStorageNameCol = -1) Then
            MsgBox("缺少[仓库代码]或者[仓库名称]列！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        If iNumberCol = -1 Then
            MsgBox("缺少[期初数量]列！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        If iMoneyCol = -1 Then
            MsgBox("缺少[期初金额]列！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        iCount = 0 '记录更新记录数
        ' A sheet with only a header row skips the loop, so the message reports 0 records.
        If sheet.Rows.Count > 1 Then
            ' Data rows run from 1 to Rows.Count - 1. For example, 5 rows give a maximum of 4 and
            ' progress values 1 through 4.
            ProgressBar1.Maximum = sheet.Rows.Count - 1
            For i = 1 To sheet.Rows.Count - 1
                '开始查找货物
                If iMaterielCodeCol >= 0 Then
                    ProductID = Cnn.GetSingleValue("Select FID from Base_Materiel Where FCode='" & SQLEncode(sheet.Item(i, iMaterielCodeCol).Value) & "'")
                Else
                    ProductID = Cnn.GetSingleValue("Select FID from Base_Materiel Where FName='" & SQLEncode(sheet.Item(i, iMaterielNameCol).Value) & "'")
                End If
                ' Rows whose lookup gives 0 are skipped silently and do not advance the progress
                ' bar.
                If ProductID = 0 Then
                    Continue For
                End If
                '开始查找仓库
                If iStorageCodeCol >= 0 Then
                    StorageID = Cnn.GetSingleValue("Select FID from Base_Storage Where FCode='" & SQLEncode(sheet.Item(i, iStorageCodeCol).Value) & "'")
                Else
                    StorageID = Cnn.GetSingleValue("Select FID from Base_Storage Where FName='" & SQLEncode(sheet.Item(i, iStorageNameCol).Value) & "'")
                End If
                If StorageID = 0 Then
                    Continue For
                End If
                ' Whether the material and storage pair already has a stock row decides between
                ' insert and update.
                If Cnn.GetSingleValue("Select count(*) from Materiel_Stock Where FMaterielID=" & ProductID & " And FStorageID=" & StorageID) = 0 Then
                    If chkAppend.Checked = True Then
                        ' Val reads the leading number of the cell text, so "12.5kg" becomes 12.5
                        ' and an empty cell becomes 0.
                        Cnn.Execute("Insert Into Materiel_Stock(FMaterielID,FStorageID,FInitNumber,FInitMoney)" & _
                                    "Values(" & ProductID & "," & StorageID & "," & Val(sheet.Item(i, iNumberCol).Value) & "," & Val(sheet.Item(i, iMoneyCol).Value) & ")")
                        iCount = iCount + 1
                    End If
                Else
                    ' With overwrite unchecked, existing rows are left alone and not counted.
                    If chkOverWrite.Checked = True Then
                        Cnn.Execute("Update Materiel_Stock set FInitNumber=" & Val(sheet.Item(i, iNumberCol).Value) & "," & _
                                    "FInitMoney=" & Val(sheet.Item(i, iMoneyCol).Value) & " Where FMaterielID=" & ProductID & " And FStorageID=" & StorageID)
                        iCount = iCount + 1
                    End If
                End If
                ProgressBar1.Value = i
                ProgressBar1.Refresh()
            Next
        End If
        book.Dispose()
        book = Nothing
        MsgBox("成功导入或更新" & iCount & "条期初数据！", MsgBoxStyle.Information, "提示")
        ' OK is returned even when no rows were written.
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
