<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSavePointStock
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
    Friend WithEvents DataComboBox1 As Easy.Win.EasyBase.BasicDataComboBox
    Friend WithEvents EasyGrid1 As Easy.Win.EasyGrid
    Friend WithEvents EasyDatePicker1 As Easy.Win.Input.EasyDatePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnDownAll As System.Windows.Forms.Button
    Friend WithEvents btnDelSel As System.Windows.Forms.Button
    Friend WithEvents btnDelAll As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    'Form 的必需 Windows 窗体设计器
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DataComboBox1 = New Easy.Win.EasyBase.BasicDataComboBox
        Me.EasyGrid1 = New Easy.Win.EasyGrid
        Me.EasyDatePicker1 = New Easy.Win.Input.EasyDatePicker
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnDown = New System.Windows.Forms.Button
        Me.btnDownAll = New System.Windows.Forms.Button
        Me.btnDelSel = New System.Windows.Forms.Button
        Me.btnDelAll = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'DataComboBox1
        '
        Me.DataComboBox1.ColumnInfo = "Name:FID;Alias:;Caption:;Alignment:1;Format:;Visible:False;Query:False;Filter:Fal" & _
            "se" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:FCode;Alias:;Caption:;Alignment:1;Format:;Vi" & _
            "sible:True;Query:False;Filter:False" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:FName;Alias:;Caption:;Alignment:1;Fo" & _
            "rmat:;Visible:True;Query:False;Filter:False"
        Me.DataComboBox1.Connection = Nothing
        Me.DataComboBox1.ContextMenuTextBox = Nothing
        Me.DataComboBox1.DB_AbleUsers = Nothing
        Me.DataComboBox1.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DataComboBox1.DB_AttachFilter = Nothing
        Me.DataComboBox1.DB_DBKey = False
        Me.DataComboBox1.DB_DefaultValue = Nothing
        Me.DataComboBox1.DB_Descript = Nothing
        Me.DataComboBox1.DB_DisplayField = Nothing
        Me.DataComboBox1.DB_Editable = False
        Me.DataComboBox1.DB_EditableExpress = Nothing
        Me.DataComboBox1.DB_Expression = Nothing
        Me.DataComboBox1.DB_FieldName = Nothing
        Me.DataComboBox1.DB_Filter = True
        Me.DataComboBox1.DB_FilterAttachFilter = Nothing
        Me.DataComboBox1.DB_FilterIndex = 0
        Me.DataComboBox1.DB_FilterTempAttachFilter = Nothing
        Me.DataComboBox1.DB_MustInput = False
        Me.DataComboBox1.DB_Print = True
        Me.DataComboBox1.DB_Protect = False
        Me.DataComboBox1.DB_RelationField = Nothing
        Me.DataComboBox1.DB_SelActiveByField = Nothing
        Me.DataComboBox1.DB_SourceString = Nothing
        Me.DataComboBox1.DB_SrcField = Nothing
        Me.DataComboBox1.DB_SrcTable = Nothing
        Me.DataComboBox1.DB_TempAttachFilter = Nothing
        Me.DataComboBox1.DB_Update = False
        Me.DataComboBox1.DB_ValidationString = Nothing
        Me.DataComboBox1.DB_Visible = CType(1, Short)
        Me.DataComboBox1.DB_VisibleExpress = Nothing
        Me.DataComboBox1.FixedAttachFilter = "Base_Storage.FDisabled=0"
        Me.DataComboBox1.Format = "FName"
        Me.DataComboBox1.LabelText = "盘点仓库："
        Me.DataComboBox1.Location = New System.Drawing.Point(18, 6)
        Me.DataComboBox1.ManageEnable = True
        Me.DataComboBox1.Name = "DataComboBox1"
        Me.DataComboBox1.OriginalValue = 0
        Me.DataComboBox1.ShowLabel = True
        Me.DataComboBox1.Size = New System.Drawing.Size(262, 21)
        Me.DataComboBox1.TabIndex = 1
        Me.DataComboBox1.TableName = "Base_Storage "
        Me.DataComboBox1.TempAttachFilter = Nothing
        Me.DataComboBox1.TextField = "FCode"
        Me.DataComboBox1.ValidationString = Nothing
        Me.DataComboBox1.ValueField = "FID"
        '
        'EasyGrid1
        '
        Me.EasyGrid1.ColumnInfo = "Name:FStorageID;FieldName:FStorageID;Caption:仓库内码;FieldType:2;Update:False;DBKey:F" & _
            "alse;Unique:False;MustInput:False;AllowEditing:True;DefaultValue:;Footer1:;Foote" & _
            "r2:;HideZero:False;AllowDragging:True;AllowMerging:False;AllowResizing:True;Allo" & _
            "wSorting:True;HeaderAlign:4;TextAlign:1;Visible:False;Width:75;Format:;EditMask:" & _
            ";ComboList:;Expression:;ValidationExpression:;ValidationMessage:;Font:宋体, 9pt;BackColo" & _
            "r:-1;ForeColor:-16777216;DB_Print:True;DB_SelActiveByField:;DB_SrcTable:;DB_SrcF" & _
            "ield:;DB_RelationField:;DB_AttachFilter:;DB_TempAttachFilter:;DB_Filter:True;DB_" & _
            "FilterIndex:0;DB_FilterAttachFilter:;DB_FilterTempAttachFilter:;DB_Protect:False;" & _
            "DB_Descript:;DB_ColumnInfo:;DB_Visible:1;DB_VisibleExpress:;DB_AbleUsers:;DB_Edi" & _
            "tableExpress:" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:FStorageCode;FieldName:FStorageCode;Caption:仓库代码;FieldT" & _
            "ype:1;Update:False;DBKey:False;Unique:False;MustInput:False;AllowEditing:True;De" & _
            "faultValue:;Footer1:;Footer2:;HideZero:False;AllowDragging:True;AllowMerging:Fal" & _
            "se;AllowResizing:True;AllowSorting:True;HeaderAlign:4;TextAlign:1;Visible:True;W" & _
            "idth:75;Format:;EditMask:;ComboList:;Expression:;ValidationExpression:;Validatio" & _
            "nMessage:;Font:宋体, 9pt;BackColor:-1;ForeColor:-16777216;DB_Print:True;DB_SelActi" & _
            "veByField:;DB_SrcTable:;DB_SrcField:;DB_RelationField:;DB_AttachFilter:;DB_TempA" & _
            "ttachFilter:;DB_Filter:True;DB_FilterIndex:0;DB_FilterAttachFilter:;DB_FilterTemp" & _
            "AttachFilter:;DB_Protect:False;DB_Descript:;DB_ColumnInfo:;DB_Visible:1;DB_Visibl" & _
            "eExpress:;DB_AbleUsers:;DB_EditableExpress:" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:FStorageName;FieldName:FStorageName;" & _
            "Caption:仓库名称;FieldType:1;Update:False;DBKey:False;Unique:False;MustInput:False;AllowEd" & _
            "iting:True;DefaultValue:;Footer1:;Footer2:;HideZero:False;AllowDragging:True;All" & _
            "owMerging:False;AllowResizing:True;AllowSorting:True;HeaderAlign:4;TextAlign:1;Vi" & _
            "sible:True;Width:120;Format:;EditMask:;ComboList:;Expression:;ValidationExpressi" & _
            "on:;ValidationMessage:;Font:宋体, 9pt;BackColor:-1;ForeColor:-16777216;DB_Print:Tru" & _
            "e;DB_SelActiveByField:;DB_SrcTable:;DB_SrcField:;DB_RelationField:;DB_AttachFilte" & _
            "r:;DB_TempAttachFilter:;DB_Filter:True;DB_FilterIndex:0;DB_FilterAttachFilter:;DB" & _
            "_FilterTempAttachFilter:;DB_Protect:False;DB_Descript:;DB_ColumnInfo:;DB_Visible:" & _
            "1;DB_VisibleExpress:;DB_AbleUsers:;DB_EditableExpress:" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:FDate;FieldName:" & _
            "FDate;Caption:盘点日期;FieldType:3;Update:False;DBKey:False;Unique:False;MustInput:False" & _
            ";AllowEditing:True;DefaultValue:;Footer1:;Footer2:;HideZero:False;AllowDragging:" & _
            "True;AllowMerging:False;AllowResizing:True;AllowSorting:True;HeaderAlign:4;TextAl" & _
            "ign:1;Visible:True;Width:100;Format:;EditMask:;ComboList:;Expression:;Validation" & _
            "Expression:;ValidationMessage:;Font:宋体, 9pt;BackColor:-1;ForeColor:-16777216;DB_Pr" & _
            "int:True;DB_SelActiveByField:;DB_SrcTable:;DB_SrcField:;DB_RelationField:;DB_Attac" & _
            "hFilter:;DB_TempAttachFilter:;DB_Filter:True;DB_FilterIndex:0;DB_FilterAttachFilte" & _
            "r:;DB_FilterTempAttachFilter:;DB_Protect:False;DB_Descript:;DB_ColumnInfo:;DB_Vis" & _
            "ible:1;DB_VisibleExpress:;DB_AbleUsers:;DB_EditableExpress:"
        Me.EasyGrid1.Connection = Nothing
        Me.EasyGrid1.DB_AllowEmpty = False
        Me.EasyGrid1.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EasyGrid1.DB_Descript = Nothing
        Me.EasyGrid1.DB_EditableExpress = Nothing
        Me.EasyGrid1.DB_FilterField = Nothing
        Me.EasyGrid1.DB_RelField = Nothing
        Me.EasyGrid1.DB_SelActiveBy = Nothing
        Me.EasyGrid1.DB_SelSourceString = Nothing
        Me.EasyGrid1.DB_SourceFilter = Nothing
        Me.EasyGrid1.DB_SourceString = Nothing
        Me.EasyGrid1.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.EasyGrid1.Location = New System.Drawing.Point(6, 98)
        Me.EasyGrid1.Name = "EasyGrid1"
        Me.EasyGrid1.RowNumberWidth = 75
        Me.EasyGrid1.Size = New System.Drawing.Size(334, 212)
        Me.EasyGrid1.SourceString = "Select a.FStorageID,b.FCode as FStorageCode,b.FName as FStorageName,a.FDate from " & _
            "Materiel_Stock_Check a left outer join Base_Storage b on a.FStorageID=b.FID grou" & _
            "p by a.FStorageID,b.FCode,b.FName,a.FDate"
        Me.EasyGrid1.TabIndex = 2
        '
        'EasyDatePicker1
        '
        Me.EasyDatePicker1.ContextMenuTextBox = Nothing
        Me.EasyDatePicker1.DB_AbleUsers = Nothing
        Me.EasyDatePicker1.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EasyDatePicker1.DB_DBKey = False
        Me.EasyDatePicker1.DB_DefaultValue = Nothing
        Me.EasyDatePicker1.DB_Descript = Nothing
        Me.EasyDatePicker1.DB_Editable = False
        Me.EasyDatePicker1.DB_EditableExpress = Nothing
        Me.EasyDatePicker1.DB_Expression = Nothing
        Me.EasyDatePicker1.DB_FieldName = Nothing
        Me.EasyDatePicker1.DB_Filter = True
        Me.EasyDatePicker1.DB_FilterIndex = 0
        Me.EasyDatePicker1.DB_MustInput = False
        Me.EasyDatePicker1.DB_Print = True
        Me.EasyDatePicker1.DB_Protect = False
        Me.EasyDatePicker1.DB_RelationField = Nothing
        Me.EasyDatePicker1.DB_SelActiveByField = Nothing
        Me.EasyDatePicker1.DB_SrcField = Nothing
        Me.EasyDatePicker1.DB_SrcTable = Nothing
        Me.EasyDatePicker1.DB_Update = False
        Me.EasyDatePicker1.DB_ValidationMessage = Nothing
        Me.EasyDatePicker1.DB_ValidationString = Nothing
        Me.EasyDatePicker1.DB_Visible = CType(1, Short)
        Me.EasyDatePicker1.DB_VisibleExpress = Nothing
        Me.EasyDatePicker1.LabelText = "盘点日期："
        Me.EasyDatePicker1.Location = New System.Drawing.Point(18, 36)
        Me.EasyDatePicker1.Name = "EasyDatePicker1"
        Me.EasyDatePicker1.OriginalValue = Nothing
        Me.EasyDatePicker1.ShowLabel = True
        Me.EasyDatePicker1.Size = New System.Drawing.Size(262, 21)
        Me.EasyDatePicker1.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(20, 72)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(288, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "正在计算并保存指定仓库数据，请稍等..."
        Me.Label1.Visible = False
        '
        'btnDown
        '
        Me.btnDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDown.Location = New System.Drawing.Point(352, 10)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(114, 23)
        Me.btnDown.TabIndex = 5
        Me.btnDown.Text = "下发"
        '
        'btnDownAll
        '
        Me.btnDownAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDownAll.Location = New System.Drawing.Point(352, 44)
        Me.btnDownAll.Name = "btnDownAll"
        Me.btnDownAll.Size = New System.Drawing.Size(114, 23)
        Me.btnDownAll.TabIndex = 5
        Me.btnDownAll.Text = "下发所有仓库数据"
        '
        'btnDelSel
        '
        Me.btnDelSel.Location = New System.Drawing.Point(352, 102)
        Me.btnDelSel.Name = "btnDelSel"
        Me.btnDelSel.Size = New System.Drawing.Size(114, 23)
        Me.btnDelSel.TabIndex = 6
        Me.btnDelSel.Text = "删除选定下发数据"
        '
        'btnDelAll
        '
        Me.btnDelAll.Location = New System.Drawing.Point(352, 134)
        Me.btnDelAll.Name = "btnDelAll"
        Me.btnDelAll.Size = New System.Drawing.Size(114, 23)
        Me.btnDelAll.TabIndex = 6
        Me.btnDelAll.Text = "删除所有下发数据"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(352, 278)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(114, 23)
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "关闭"
        '
        'frmSavePointStock
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(480, 315)
        Me.Controls.Add(Me.btnDelSel)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.EasyDatePicker1)
        Me.Controls.Add(Me.EasyGrid1)
        Me.Controls.Add(Me.DataComboBox1)
        Me.Controls.Add(Me.btnDownAll)
        Me.Controls.Add(Me.btnDelAll)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSavePointStock"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "盘点下发（保存时间点结存）"
        Me.ResumeLayout(False)

    End Sub

End Class
