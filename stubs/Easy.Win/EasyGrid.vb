' Stand-in for Easy.Win: the data grid, a DataGridView over a DataTable.
Namespace Easy.Win

    ' Item is the default member with every parameter optional (Grid(, "FKey")), which a Default
    ' declaration in VB does not allow; the attribute declares it for the callers instead.
    <Reflection.DefaultMember("Item")>
    Public Class EasyGrid
        Inherits UserControl

        Private ReadOnly mView As New DataGridView
        Private mTable As New DataTable
        Private mColumnInfo As String
        Private mRow As Integer = -1
        Private ReadOnly mRows As RowCollection
        Private ReadOnly mCols As ColCollection

        Public Sub New()
            mRows = New RowCollection(Me)
            mCols = New ColCollection(Me)
            mView.Dock = DockStyle.Fill
            mView.AllowUserToAddRows = False
            mView.DataSource = mTable
            AddHandler mView.CurrentCellChanged, Sub() If mView.CurrentCell IsNot Nothing Then mRow = mView.CurrentCell.RowIndex
            Controls.Add(mView)
        End Sub

        Public Property Connection As EasyDBConnection
        Public Property SourceString As String
        Public Property DB_AllowEmpty As Boolean
        Public Property DB_Anchor As AnchorStyles
        Public Property DB_Descript As String
        Public Property DB_EditableExpress As String
        Public Property DB_FilterField As String
        Public Property DB_RelField As String
        Public Property DB_SelActiveBy As String
        Public Property DB_SelSourceString As String
        Public Property DB_SourceFilter As String
        Public Property DB_SourceString As String
        Public Property FooterFont As Font
        Public Property FootStyleInfo As String
        Public Property StyleInfo As String
        Public Property RowNumberWidth As Integer
        Public Property ShowRowNumber As Boolean

        ''' <summary>Tab-separated column definitions "Name:..;FieldName:..;Caption:..;Visible:..;Width:..;Format:..".</summary>
        Public Property ColumnInfo As String
            Get
                Return mColumnInfo
            End Get
            Set(ByVal value As String)
                mColumnInfo = value
                Dim table As New DataTable
                For Each def In ParseColumnInfo(value)
                    Dim col = table.Columns.Add(def("Name"), GetType(Object))
                    col.Caption = If(def.ContainsKey("Caption") AndAlso def("Caption") <> "", def("Caption"), def("Name"))
                    col.ExtendedProperties("FieldName") = If(def.ContainsKey("FieldName") AndAlso def("FieldName") <> "", def("FieldName"), def("Name"))
                    col.ExtendedProperties("Visible") = Not def.ContainsKey("Visible") OrElse def("Visible") <> "False"
                    col.ExtendedProperties("Width") = If(def.ContainsKey("Width"), Val(def("Width")), 75)
                    col.ExtendedProperties("Format") = If(def.ContainsKey("Format"), def("Format"), "")
                Next
                SetTable(table)
            End Set
        End Property

        Friend Shared Function ParseColumnInfo(ByVal info As String) As List(Of Dictionary(Of String, String))
            Dim list As New List(Of Dictionary(Of String, String))
            For Each entry In (info & "").Split(ChrW(9))
                If entry.Trim() = "" Then Continue For
                Dim def As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                For Each pair In entry.Split(";"c)
                    Dim p = pair.IndexOf(":"c)
                    If p > 0 Then def(pair.Substring(0, p)) = pair.Substring(p + 1)
                Next
                If def.ContainsKey("Name") Then list.Add(def)
            Next
            Return list
        End Function

        Private Sub SetTable(ByVal table As DataTable)
            mTable = table
            mView.DataSource = mTable
            For Each col As DataColumn In mTable.Columns
                Dim vc = mView.Columns(col.ColumnName)
                If vc Is Nothing Then Continue For
                vc.HeaderText = col.Caption
                If col.ExtendedProperties.ContainsKey("Visible") Then vc.Visible = CBool(col.ExtendedProperties("Visible"))
                If col.ExtendedProperties.ContainsKey("Width") Then vc.Width = CInt(col.ExtendedProperties("Width"))
                If col.ExtendedProperties.ContainsKey("Format") Then vc.DefaultCellStyle.Format = CStr(col.ExtendedProperties("Format"))
            Next
        End Sub

        ''' <summary>Fills the grid from SourceString on Connection.</summary>
        Public Sub Retrieve()
            Dim result = Connection.GetDataTable(SourceString)
            Dim table = mTable.Clone()
            For Each col As DataColumn In result.Columns
                If table.Columns(col.ColumnName) Is Nothing Then
                    Dim added = table.Columns.Add(col.ColumnName, GetType(Object))
                    added.ExtendedProperties("Visible") = mColumnInfo = ""
                End If
            Next
            For Each src As DataRow In result.Rows
                Dim dest = table.NewRow()
                For Each col As DataColumn In table.Columns
                    Dim field = If(col.ExtendedProperties("FieldName"), col.ColumnName)
                    Dim i = result.Columns.IndexOf(CStr(field))
                    If i >= 0 Then dest(col) = src(i)
                Next
                table.Rows.Add(dest)
            Next
            SetTable(table)
            mRow = If(table.Rows.Count > 0, 0, -1)
        End Sub

        Public Sub RefreshData()
            Retrieve()
        End Sub

        ''' <summary>Appends the rows of a table, matching columns by name.</summary>
        Friend Sub AppendTable(ByVal dt As DataTable)
            For Each src As DataRow In dt.Rows
                Dim r = Rows.Add()
                For Each col As DataColumn In dt.Columns
                    r.Item(col.ColumnName) = src(col)
                Next
            Next
        End Sub

        Friend Function GetColumn(ByVal name As String) As DataColumn
            Dim col = mTable.Columns(name)
            If col Is Nothing Then col = mTable.Columns.Add(name, GetType(Object))
            Return col
        End Function

        Public ReadOnly Property Rows As RowCollection
            Get
                Return mRows
            End Get
        End Property

        Public ReadOnly Property Cols As ColCollection
            Get
                Return mCols
            End Get
        End Property

        ''' <summary>The current row; -1 when the grid has none.</summary>
        Public Property Row As Integer
            Get
                Return If(mRow < mTable.Rows.Count, mRow, -1)
            End Get
            Set(ByVal value As Integer)
                mRow = value
            End Set
        End Property

        ''' <summary>A cell by row and column name; the row omitted is the current row.</summary>
        Public Property Item(Optional ByVal row As Integer = -1, Optional ByVal col As String = Nothing, Optional ByVal unused As Object = Nothing, Optional ByVal byFieldName As Boolean = False) As Object
            Get
                If row = -1 Then row = Me.Row
                Dim c = mTable.Columns(col)
                If c Is Nothing OrElse row < 0 Then Return Nothing
                Dim v = mTable.Rows(row)(c)
                Return If(IsDBNull(v), Nothing, v)
            End Get
            Set(ByVal value As Object)
                If row = -1 Then row = Me.Row
                mTable.Rows(row)(GetColumn(col)) = If(value, DBNull.Value)
            End Set
        End Property

        Public Property Redraw As Boolean
            Get
                Return mView.Visible
            End Get
            Set(ByVal value As Boolean)
                mView.Visible = value
            End Set
        End Property

        Public Property AllowEditing As Boolean
            Get
                Return Not mView.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                mView.ReadOnly = Not value
            End Set
        End Property

        Public Function FindRow(ByVal value As Object, ByVal startRow As Integer, ByVal col As String, ByVal caseSensitive As Boolean, ByVal fullMatch As Boolean, ByVal wrap As Boolean) As Integer
            Dim count = mTable.Rows.Count
            Dim last = If(wrap, startRow + count - 1, count - 1)
            Dim cmp = If(caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            For i = startRow To last
                Dim r = i Mod Math.Max(count, 1)
                Dim cell = CStr(Item(r, col) & "")
                Dim wanted = CStr(value & "")
                If If(fullMatch, String.Equals(cell, wanted, cmp), cell.IndexOf(wanted, cmp) >= 0) Then Return r
            Next
            Return -1
        End Function

        Public Sub ScrollToRow(ByVal row As Integer)
            If row >= 0 AndAlso row < mView.Rows.Count AndAlso mView.IsHandleCreated Then mView.FirstDisplayedScrollingRowIndex = row
        End Sub

        Public Class RowCollection
            Private ReadOnly mGrid As EasyGrid

            Friend Sub New(ByVal grid As EasyGrid)
                mGrid = grid
            End Sub

            Public ReadOnly Property Count As Integer
                Get
                    Return mGrid.mTable.Rows.Count
                End Get
            End Property

            Public Function Add() As Row
                Dim r = mGrid.mTable.NewRow()
                mGrid.mTable.Rows.Add(r)
                Return New Row(mGrid, r)
            End Function

            Public Sub Delete(ByVal index As Integer)
                mGrid.mTable.Rows.RemoveAt(index)
            End Sub

            Public Sub DeleteAll()
                mGrid.mTable.Rows.Clear()
            End Sub

            Public Class Row
                Private ReadOnly mGrid As EasyGrid
                Private ReadOnly mRow As DataRow

                Friend Sub New(ByVal grid As EasyGrid, ByVal r As DataRow)
                    mGrid = grid
                    mRow = r
                End Sub

                Default Public Property Item(ByVal col As String) As Object
                    Get
                        Dim v = mRow(mGrid.GetColumn(col))
                        Return If(IsDBNull(v), Nothing, v)
                    End Get
                    Set(ByVal value As Object)
                        mRow(mGrid.GetColumn(col)) = If(value, DBNull.Value)
                    End Set
                End Property
            End Class
        End Class

        Public Class ColCollection
            Private ReadOnly mGrid As EasyGrid

            Friend Sub New(ByVal grid As EasyGrid)
                mGrid = grid
            End Sub

            Public Function IndexOf(ByVal name As String, ByVal byFieldName As Boolean) As Integer
                Dim c = mGrid.mTable.Columns(name)
                Return If(c Is Nothing, -1, c.Ordinal)
            End Function

            Default Public ReadOnly Property Item(ByVal name As String) As Col
                Get
                    Return New Col(mGrid, name)
                End Get
            End Property
        End Class

        Public Class Col
            Private ReadOnly mGrid As EasyGrid
            Private ReadOnly mName As String

            Friend Sub New(ByVal grid As EasyGrid, ByVal name As String)
                mGrid = grid
                mName = name
            End Sub

            ''' <summary>The sum of the column, shown in its footer.</summary>
            Public ReadOnly Property Footer1Value As Double
                Get
                    Dim sum As Double = 0
                    For i = 0 To mGrid.Rows.Count - 1
                        Dim v = mGrid.Item(i, mName)
                        If v IsNot Nothing Then sum += CDbl(v)
                    Next
                    Return sum
                End Get
            End Property
        End Class
    End Class

End Namespace
