''' <summary>
''' Sets up a window with a storage picker, which lists a blank entry before each storage whose
''' FDisabled is 0, and a grid retrieved over the shared Cnn connection. Add opens
''' frmMaterielInitAdd with this form as its pForm; Import refreshes the grid only when its dialog
''' returns OK.
''' </summary>
Public Class frmInitInput

    Private Sub frmInitInput_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        ' The first entry stands for no storage, with FID 0.
        Dim dt As DataTable = Cnn.GetDataTable("Select 0 as FID,'' as FName Union All Select FID,FName from Base_Storage Where FDisabled=0")
        ' Columns are picked by position, so FName is shown and FID is the value.
        cmbStorage.DisplayMember = dt.Columns(1).ColumnName
        cmbStorage.ValueMember = dt.Columns(0).ColumnName
        cmbStorage.DataSource = dt
        EasyGrid1.Connection = Cnn
        EasyGrid1.Retrieve()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim dlg As New frmMaterielInitAdd()
        dlg.pForm = Me
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim dlg As New frmMaterielInitImport()
        If dlg.ShowDialog() = DialogResult.OK Then
            EasyGrid1.RefreshData()
        End If
        dlg.Dispose()
    End Sub
End Class
