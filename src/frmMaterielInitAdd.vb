''' <summary>
''' Dialog that adds opening stock for one item in one warehouse: it preloads both from the parent
''' form, and on OK inserts a Materiel_Stock row only if that pair has none, then refreshes the
''' parent grid.
''' </summary>
Public Class frmMaterielInitAdd
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The caller must set this before the form loads, because both Load and OK read it.
    ''' </summary>
    Friend pForm As frmInitInput


#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub


#End Region
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If cmbMateriel.Value = 0 Then
            MsgBox("请指定货物！", MsgBoxStyle.Exclamation)
            cmbMateriel.Focus()
            Exit Sub
        End If
        If cmbStorage.Value = 0 Then
            MsgBox("请指定仓库！", MsgBoxStyle.Exclamation)
            cmbStorage.Focus()
            Exit Sub
        End If

        ' A count of zero is the only path to an insert, so each item/warehouse pair gets at most
        ' one row; Val turns non-numeric text into 0.
        If Cnn.GetSingleValue("Select count(*) from Materiel_Stock Where FMaterielID=" & CLng(cmbMateriel.Value) & " And FStorageID=" & CLng(cmbStorage.Value)) = 0 Then
            Cnn.Execute("Insert Into Materiel_Stock(FMaterielID,FStorageID,FInitNumber,FInitMoney)Values(" & CLng(cmbMateriel.Value) & "," & CLng(cmbStorage.Value) & "," & Val(txtInitNumber.Value) & "," & Val(txtInitMoney.Value) & ")")
        Else
            MsgBox("该货物的该仓库的期初信息已经存在！", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        pForm.EasyGrid1.RefreshData()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub frmMaterielInitAdd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        ' Uses the tree's item only when a node is selected and its ID is positive, then moves
        ' focus on to the warehouse box.
        If Not (pForm.BasicTreeView1.SelectedNode Is Nothing) AndAlso pForm.BasicTreeView1.SelectedItemID > 0 Then
            cmbMateriel.Value = pForm.BasicTreeView1.SelectedItemID
            cmbStorage.Focus()
        Else
            cmbMateriel.Focus()
        End If
        If pForm.cmbStorage.SelectedValue > 0 Then
            cmbStorage.Value = pForm.cmbStorage.SelectedValue
        End If
    End Sub

End Class
