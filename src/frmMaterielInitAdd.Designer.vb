<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMaterielInitAdd
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cmbMateriel As Easy.Win.EasyBase.BasicDataComboBox
    Friend WithEvents cmbStorage As Easy.Win.EasyBase.BasicDataComboBox
    Friend WithEvents txtInitNumber As Easy.Win.Input.EasyTextBox
    Friend WithEvents txtInitMoney As Easy.Win.Input.EasyTextBox
    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改此过程。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMaterielInitAdd))
        Me.txtInitNumber = New Easy.Win.Input.EasyTextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.cmbMateriel = New Easy.Win.EasyBase.BasicDataComboBox
        Me.cmbStorage = New Easy.Win.EasyBase.BasicDataComboBox
        Me.txtInitMoney = New Easy.Win.Input.EasyTextBox
        Me.SuspendLayout()
        '
        'txtInitNumber
        '
        Me.txtInitNumber.ContextMenuTextBox = Nothing
        Me.txtInitNumber.DataType = Easy.Win.Input.EasyTextBox.FieldTypeEnum.NumberField
        Me.txtInitNumber.DB_AbleUsers = Nothing
        Me.txtInitNumber.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtInitNumber.DB_DBKey = False
        Me.txtInitNumber.DB_DefaultValue = Nothing
        Me.txtInitNumber.DB_Descript = Nothing
        Me.txtInitNumber.DB_Editable = False
        Me.txtInitNumber.DB_EditableExpress = Nothing
        Me.txtInitNumber.DB_Expression = Nothing
        Me.txtInitNumber.DB_FieldName = Nothing
        Me.txtInitNumber.DB_Filter = True
        Me.txtInitNumber.DB_FilterIndex = 0
        Me.txtInitNumber.DB_MustInput = False
        Me.txtInitNumber.DB_Print = True
        Me.txtInitNumber.DB_Protect = False
        Me.txtInitNumber.DB_RelationField = Nothing
        Me.txtInitNumber.DB_SelActiveByField = Nothing
        Me.txtInitNumber.DB_SourceString = Nothing
        Me.txtInitNumber.DB_SrcField = Nothing
        Me.txtInitNumber.DB_SrcTable = Nothing
        Me.txtInitNumber.DB_Update = False
        Me.txtInitNumber.DB_ValidationMessage = Nothing
        Me.txtInitNumber.DB_ValidationString = Nothing
        Me.txtInitNumber.DB_Visible = CType(1, Short)
        Me.txtInitNumber.DB_VisibleExpress = Nothing
        Me.txtInitNumber.EditMask = Nothing
        Me.txtInitNumber.Format = Nothing
        Me.txtInitNumber.LabelText = "期初数量："
        Me.txtInitNumber.Location = New System.Drawing.Point(15, 66)
        Me.txtInitNumber.Name = "txtInitNumber"
        Me.txtInitNumber.OriginalValue = 0
        Me.txtInitNumber.PromptChar = "_"
        Me.txtInitNumber.ShowLabel = True
        Me.txtInitNumber.Size = New System.Drawing.Size(253, 21)
        Me.txtInitNumber.TabIndex = 2
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(196, 144)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(294, 144)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "放弃(&C)"
        '
        'cmbMateriel
        '
        Me.cmbMateriel.ColumnInfo = resources.GetString("cmbMateriel.ColumnInfo")
        Me.cmbMateriel.Connection = Nothing
        Me.cmbMateriel.ContextMenuTextBox = Nothing
        Me.cmbMateriel.DB_AbleUsers = Nothing
        Me.cmbMateriel.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbMateriel.DB_AttachFilter = Nothing
        Me.cmbMateriel.DB_DBKey = False
        Me.cmbMateriel.DB_DefaultValue = Nothing
        Me.cmbMateriel.DB_Descript = Nothing
        Me.cmbMateriel.DB_DisplayField = Nothing
        Me.cmbMateriel.DB_DynFixedAttachFilter = Nothing
        Me.cmbMateriel.DB_DynTempAttachFilter = Nothing
        Me.cmbMateriel.DB_Editable = False
        Me.cmbMateriel.DB_EditableExpress = Nothing
        Me.cmbMateriel.DB_Expression = Nothing
        Me.cmbMateriel.DB_FieldName = Nothing
        Me.cmbMateriel.DB_Filter = True
        Me.cmbMateriel.DB_FilterAttachFilter = Nothing
        Me.cmbMateriel.DB_FilterIndex = 0
        Me.cmbMateriel.DB_FilterTempAttachFilter = Nothing
        Me.cmbMateriel.DB_MustInput = False
        Me.cmbMateriel.DB_Print = True
        Me.cmbMateriel.DB_Protect = False
        Me.cmbMateriel.DB_RelationField = Nothing
        Me.cmbMateriel.DB_SelActiveByField = Nothing
        Me.cmbMateriel.DB_SourceString = Nothing
        Me.cmbMateriel.DB_SrcField = Nothing
        Me.cmbMateriel.DB_SrcTable = Nothing
        Me.cmbMateriel.DB_TempAttachFilter = Nothing
        Me.cmbMateriel.DB_Update = False
        Me.cmbMateriel.DB_ValidationString = Nothing
        Me.cmbMateriel.DB_Visible = CType(1, Short)
        Me.cmbMateriel.DB_VisibleExpress = Nothing
        Me.cmbMateriel.FixedAttachFilter = "Base_Materiel.FDisabled=0"
        Me.cmbMateriel.Format = "FName"
        Me.cmbMateriel.LabelText = "货    物："
        Me.cmbMateriel.Location = New System.Drawing.Point(15, 10)
        Me.cmbMateriel.ManageEnable = True
        Me.cmbMateriel.Name = "cmbMateriel"
        Me.cmbMateriel.OriginalValue = 0
        Me.cmbMateriel.ShowLabel = True
        Me.cmbMateriel.Size = New System.Drawing.Size(373, 21)
        Me.cmbMateriel.SourceString = Nothing
        Me.cmbMateriel.TabIndex = 0
        Me.cmbMateriel.TableName = "Base_Materiel"
        Me.cmbMateriel.TempAttachFilter = ""
        Me.cmbMateriel.TextField = "FCode"
        Me.cmbMateriel.ValidationString = Nothing
        Me.cmbMateriel.ValueField = "FID"
        '
        'cmbStorage
        '
        Me.cmbStorage.ColumnInfo = resources.GetString("cmbStorage.ColumnInfo")
        Me.cmbStorage.Connection = Nothing
        Me.cmbStorage.ContextMenuTextBox = Nothing
        Me.cmbStorage.DB_AbleUsers = Nothing
        Me.cmbStorage.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbStorage.DB_AttachFilter = Nothing
        Me.cmbStorage.DB_DBKey = False
        Me.cmbStorage.DB_DefaultValue = Nothing
        Me.cmbStorage.DB_Descript = Nothing
        Me.cmbStorage.DB_DisplayField = Nothing
        Me.cmbStorage.DB_DynFixedAttachFilter = Nothing
        Me.cmbStorage.DB_DynTempAttachFilter = Nothing
        Me.cmbStorage.DB_Editable = False
        Me.cmbStorage.DB_EditableExpress = Nothing
        Me.cmbStorage.DB_Expression = Nothing
        Me.cmbStorage.DB_FieldName = Nothing
        Me.cmbStorage.DB_Filter = True
        Me.cmbStorage.DB_FilterAttachFilter = Nothing
        Me.cmbStorage.DB_FilterIndex = 0
        Me.cmbStorage.DB_FilterTempAttachFilter = Nothing
        Me.cmbStorage.DB_MustInput = False
        Me.cmbStorage.DB_Print = True
        Me.cmbStorage.DB_Protect = False
        Me.cmbStorage.DB_RelationField = Nothing
        Me.cmbStorage.DB_SelActiveByField = Nothing
        Me.cmbStorage.DB_SourceString = Nothing
        Me.cmbStorage.DB_SrcField = Nothing
        Me.cmbStorage.DB_SrcTable = Nothing
        Me.cmbStorage.DB_TempAttachFilter = Nothing
        Me.cmbStorage.DB_Update = False
        Me.cmbStorage.DB_ValidationString = Nothing
        Me.cmbStorage.DB_Visible = CType(1, Short)
        Me.cmbStorage.DB_VisibleExpress = Nothing
        Me.cmbStorage.FixedAttachFilter = ""
        Me.cmbStorage.Format = "FName"
        Me.cmbStorage.LabelText = "仓    库："
        Me.cmbStorage.Location = New System.Drawing.Point(15, 38)
        Me.cmbStorage.ManageEnable = True
        Me.cmbStorage.Name = "cmbStorage"
        Me.cmbStorage.OriginalValue = 0
        Me.cmbStorage.ShowLabel = True
        Me.cmbStorage.Size = New System.Drawing.Size(373, 21)
        Me.cmbStorage.SourceString = Nothing
        Me.cmbStorage.TabIndex = 1
        Me.cmbStorage.TableName = "Base_Storage"
        Me.cmbStorage.TempAttachFilter = ""
        Me.cmbStorage.TextField = "FCode"
        Me.cmbStorage.ValidationString = Nothing
        Me.cmbStorage.ValueField = "FID"
        '
        'txtInitMoney
        '
        Me.txtInitMoney.ContextMenuTextBox = Nothing
        Me.txtInitMoney.DataType = Easy.Win.Input.EasyTextBox.FieldTypeEnum.NumberField
        Me.txtInitMoney.DB_AbleUsers = Nothing
        Me.txtInitMoney.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtInitMoney.DB_DBKey = False
        Me.txtInitMoney.DB_DefaultValue = Nothing
        Me.txtInitMoney.DB_Descript = Nothing
        Me.txtInitMoney.DB_Editable = False
        Me.txtInitMoney.DB_EditableExpress = Nothing
        Me.txtInitMoney.DB_Expression = Nothing
        Me.txtInitMoney.DB_FieldName = Nothing
        Me.txtInitMoney.DB_Filter = True
        Me.txtInitMoney.DB_FilterIndex = 0
        Me.txtInitMoney.DB_MustInput = False
        Me.txtInitMoney.DB_Print = True
        Me.txtInitMoney.DB_Protect = False
        Me.txtInitMoney.DB_RelationField = Nothing
        Me.txtInitMoney.DB_SelActiveByField = Nothing
        Me.txtInitMoney.DB_SourceString = Nothing
        Me.txtInitMoney.DB_SrcField = Nothing
        Me.txtInitMoney.DB_SrcTable = Nothing
        Me.txtInitMoney.DB_Update = False
        Me.txtInitMoney.DB_ValidationMessage = Nothing
        Me.txtInitMoney.DB_ValidationString = Nothing
        Me.txtInitMoney.DB_Visible = CType(1, Short)
        Me.txtInitMoney.DB_VisibleExpress = Nothing
        Me.txtInitMoney.EditMask = Nothing
        Me.txtInitMoney.Format = Nothing
        Me.txtInitMoney.LabelText = "期初金额："
        Me.txtInitMoney.Location = New System.Drawing.Point(15, 94)
        Me.txtInitMoney.Name = "txtInitMoney"
        Me.txtInitMoney.OriginalValue = 0
        Me.txtInitMoney.PromptChar = "_"
        Me.txtInitMoney.ShowLabel = True
        Me.txtInitMoney.Size = New System.Drawing.Size(253, 21)
        Me.txtInitMoney.TabIndex = 2
        '
        'frmMaterielInitAdd
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(400, 181)
        Me.Controls.Add(Me.cmbStorage)
        Me.Controls.Add(Me.cmbMateriel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtInitNumber)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.txtInitMoney)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMaterielInitAdd"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "添加货物期初数"
        Me.ResumeLayout(False)

    End Sub

End Class
