' Stand-in for ComponentOne C1Excel: reads an Excel 97-2003 workbook through ExcelDataReader.
Namespace C1.C1Excel

    Public Class C1XLBook
        Implements IDisposable
        Private ReadOnly mSheets As New List(Of XLSheet)

        Public Sub Load(ByVal fileName As String)
            mSheets.Clear()
            Using stream = IO.File.Open(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                Using reader = ExcelDataReader.ExcelReaderFactory.CreateReader(stream)
                    Do
                        Dim table As New DataTable
                        For c = 0 To reader.FieldCount - 1
                            table.Columns.Add("C" & c, GetType(Object))
                        Next
                        While reader.Read()
                            Dim values(reader.FieldCount - 1) As Object
                            For c = 0 To reader.FieldCount - 1
                                values(c) = If(reader.IsDBNull(c), DBNull.Value, reader.GetValue(c))
                            Next
                            table.Rows.Add(values)
                        End While
                        mSheets.Add(New XLSheet(table))
                    Loop While reader.NextResult()
                End Using
            End Using
        End Sub

        Public ReadOnly Property Sheets(ByVal index As Integer) As XLSheet
            Get
                Return mSheets(index)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            mSheets.Clear()
        End Sub
    End Class

    Public Class XLSheet
        Private ReadOnly mTable As DataTable

        Friend Sub New(ByVal table As DataTable)
            mTable = table
        End Sub

        Public ReadOnly Property Columns As DataColumnCollection
            Get
                Return mTable.Columns
            End Get
        End Property

        Public ReadOnly Property Rows As DataRowCollection
            Get
                Return mTable.Rows
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal col As Integer) As XLCell
            Get
                Dim v As Object = Nothing
                If row < mTable.Rows.Count AndAlso col < mTable.Columns.Count AndAlso Not IsDBNull(mTable.Rows(row)(col)) Then v = mTable.Rows(row)(col)
                ' Each read builds a new, detached cell, so setting its Value is lost here, and an
                ' index past the data gives Nothing; C1Excel returns the sheet's own cell,
                ' creating it if needed, so writes are kept.
                Return New XLCell(v)
            End Get
        End Property
    End Class

    Public Class XLCell
        Public Property Value As Object

        Friend Sub New(ByVal v As Object)
            Value = v
        End Sub
    End Class

End Namespace
