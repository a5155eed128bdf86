' Stand-in for Easy.Win: base data (its events, the data combo box and the material tree).
Namespace Easy.Win.EasyBase

    Public Class EasyBase
        ''' <summary>The main connection, also for the controls and windows of this part.</summary>
        Friend Shared Main As EasyDBConnection
        Private ReadOnly mEvents As New EventHandler

        Public Property ConnectionMain As EasyDBConnection
            Get
                Return Main
            End Get
            Set(ByVal value As EasyDBConnection)
                Main = value
            End Set
        End Property

        Public Property ConnectionAccount As EasyDBConnection
        Public Property UserID As Integer

        Public ReadOnly Property EventHandler As EventHandler
            Get
                Return mEvents
            End Get
        End Property
    End Class

    ''' <summary>The field values of the base-data item being edited.</summary>
    Public Class DataEditor
        Private ReadOnly mValues As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Property ItemValue(ByVal name As String) As Object
            Get
                Dim v As Object = Nothing
                mValues.TryGetValue(name, v)
                Return v
            End Get
            Set(ByVal value As Object)
                mValues(name) = value
            End Set
        End Property
    End Class

    Public Class EventHandler
        Public Event BasicBeforeDelete(ByVal sender As Object, ByVal e As BasicDeleteEventArgs)
        Public Event BasicItemPropChanged(ByVal sender As Object, ByVal e As BasicItemPropChangedEventArgs)
        Public Event OnImportBasicDataItemComplete(ByVal sender As Object, ByVal e As OnImportBasicDataItemCompleteEventArgs)
        Public Event OnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event OnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)

        Public Sub RaiseBasicBeforeDelete(ByVal sender As Object, ByVal e As BasicDeleteEventArgs)
            RaiseEvent BasicBeforeDelete(sender, e)
        End Sub

        Public Sub RaiseBasicItemPropChanged(ByVal sender As Object, ByVal e As BasicItemPropChangedEventArgs)
            RaiseEvent BasicItemPropChanged(sender, e)
        End Sub

        Public Sub RaiseOnImportBasicDataItemComplete(ByVal sender As Object, ByVal e As OnImportBasicDataItemCompleteEventArgs)
            RaiseEvent OnImportBasicDataItemComplete(sender, e)
        End Sub

        Public Sub RaiseOnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent OnHelpClick(sender, e)
        End Sub

        Public Sub RaiseOnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent OnAboutClick(sender, e)
        End Sub

        Public Class BasicDeleteEventArgs
            Inherits System.EventArgs
            Public Property ItemClassID As String
            Public Property ItemID As Integer
            Public Property Cancel As Boolean
        End Class

        Public Class BasicItemPropChangedEventArgs
            Inherits System.EventArgs
            Public Property ItemClassID As String
            Public Property FieldName As String
            Public Property NewValue As Object
            Public Property DataEditor As New DataEditor
        End Class

        Public Class OnImportBasicDataItemCompleteEventArgs
            Inherits System.EventArgs
            Public Property ItemClassID As String
            Public Property ItemID As Integer
        End Class

        Public Class CommandClickEventArgs
            Inherits System.EventArgs
            Public Property CommandName As String
            Public Property UnDoDefault As Boolean
        End Class
    End Class

    ''' <summary>A label and a drop-down of TableName's rows: ValueField is the value, Format the shown text.</summary>
    Public Class BasicDataComboBox
        Inherits Input.EasyInputBase

        Private ReadOnly mCombo As New ComboBox
        Private mLoaded As Boolean

        Public Sub New()
            mCombo.DropDownStyle = ComboBoxStyle.DropDownList
            SetEditor(mCombo)
        End Sub

        Public Property Connection As EasyDBConnection
        Public Property ColumnInfo As String
        Public Property DB_AttachFilter As String
        Public Property DB_DisplayField As String
        Public Property DB_DynFixedAttachFilter As String
        Public Property DB_DynTempAttachFilter As String
        Public Property DB_FilterAttachFilter As String
        Public Property DB_FilterTempAttachFilter As String
        Public Property DB_TempAttachFilter As String
        Public Property FixedAttachFilter As String
        Public Property TempAttachFilter As String
        Public Property Format As String
        Public Property ManageEnable As Boolean
        Public Property SourceString As String
        Public Property TableName As String
        Public Property TextField As String
        Public Property ValidationString As String
        Public Property ValueField As String

        Private Sub LoadRows()
            If mLoaded Then Exit Sub
            mLoaded = True
            Dim cnn = If(Connection, EasyBase.Main)
            Dim sql = "Select * from " & TableName.Trim()
            Dim filters = {FixedAttachFilter, TempAttachFilter}.Where(Function(f) f <> "").ToArray()
            If filters.Length > 0 Then sql &= " Where " & String.Join(" And ", filters)
            Dim dt = cnn.GetDataTable(sql & " Order by " & TextField)
            mCombo.DisplayMember = dt.Columns(Format).ColumnName
            mCombo.ValueMember = dt.Columns(ValueField).ColumnName
            mCombo.DataSource = dt
            mCombo.SelectedIndex = -1
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As System.EventArgs)
            MyBase.OnHandleCreated(e)
            Dim v = Value
            LoadRows()
            Value = v
        End Sub

        ''' <summary>The chosen row's ValueField; 0 when nothing is chosen.</summary>
        Public Property Value As Object
            Get
                If Not mLoaded OrElse mCombo.SelectedIndex < 0 Then Return If(mLoaded, 0, mPending)
                Return CInt(mCombo.SelectedValue)
            End Get
            Set(ByVal v As Object)
                If Not mLoaded Then mPending = v : Exit Property
                If v Is Nothing OrElse CInt(v) = 0 Then mCombo.SelectedIndex = -1 Else mCombo.SelectedValue = CInt(v)
            End Set
        End Property
        Private mPending As Object = 0
    End Class

    ''' <summary>The materials (Base_Materiel) as nodes; a node's Tag is its FID.</summary>
    Public Class BasicTreeView
        Inherits TreeView

        Protected Overrides Sub OnHandleCreated(ByVal e As System.EventArgs)
            MyBase.OnHandleCreated(e)
            Nodes.Clear()
            For Each r As DataRow In EasyBase.Main.GetDataTable("Select FID,FCode,FName from Base_Materiel Order by FCode").Rows
                Nodes.Add(New TreeNode(r("FCode") & " " & r("FName")) With {.Tag = r("FID")})
            Next
        End Sub

        Public ReadOnly Property SelectedItemID As Integer
            Get
                If SelectedNode Is Nothing Then Return 0
                Return CInt(SelectedNode.Tag)
            End Get
        End Property
    End Class

End Namespace
