' Stand-in for Easy.Win: the database connection, SQL text helpers and the pinyin helper.
Imports System.Data.SqlClient

Namespace Easy.Win

    Public Class EasyDBConnection
        Private mConnection As SqlConnection
        Private mTransaction As SqlTransaction
        Private mCommandTimeout As Integer = 30

        Public Sub New(ByVal connectionString As String)
            mConnection = New SqlConnection(connectionString)
            mConnection.Open()
        End Sub

        Public ReadOnly Property Connection As SqlConnection
            Get
                Return mConnection
            End Get
        End Property

        Public ReadOnly Property Transaction As SqlTransaction
            Get
                Return mTransaction
            End Get
        End Property

        Public Property CommandTimeout As Integer
            Get
                Return mCommandTimeout
            End Get
            Set(ByVal value As Integer)
                mCommandTimeout = value
            End Set
        End Property

        Friend Function NewCommand(ByVal sql As String) As SqlCommand
            Dim cmd As New SqlCommand(sql, mConnection, mTransaction)
            cmd.CommandTimeout = mCommandTimeout
            Return cmd
        End Function

        ''' <summary>First column of the first row; Nothing when there is no row or it is NULL.</summary>
        Public Function GetSingleValue(ByVal sql As String) As Object
            Using cmd = NewCommand(sql)
                Dim v = cmd.ExecuteScalar()
                If v Is Nothing OrElse IsDBNull(v) Then Return Nothing
                Return v
            End Using
        End Function

        Public Function GetDataTable(ByVal sql As String) As DataTable
            Return Query(sql)
        End Function

        Public Function GetSingleRow(ByVal sql As String) As DataRow
            Dim dt = GetDataTable(sql)
            If dt.Rows.Count = 0 Then Return Nothing
            Return dt.Rows(0)
        End Function

        Public Function Execute(ByVal sql As String) As Integer
            Return Exec(sql)
        End Function

        ''' <summary>A command whose values are the parameters @p0, @p1, ...</summary>
        Friend Function NewCommand(ByVal sql As String, ByVal values As Object()) As SqlCommand
            Dim cmd = NewCommand(sql)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            Return cmd
        End Function

        Friend Function Query(ByVal sql As String, ByVal ParamArray values As Object()) As DataTable
            Dim dt As New DataTable
            Using cmd = NewCommand(sql, values), da As New SqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
            Return dt
        End Function

        Friend Function Exec(ByVal sql As String, ByVal ParamArray values As Object()) As Integer
            Using cmd = NewCommand(sql, values)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Friend Sub Close()
            mConnection.Close()
        End Sub

        Public Sub BeginTrans()
            mTransaction = mConnection.BeginTransaction()
        End Sub

        Public Sub CommitTrans()
            If mTransaction Is Nothing Then Exit Sub
            mTransaction.Commit()
            mTransaction = Nothing
        End Sub

        Public Sub RollbackTrans()
            If mTransaction Is Nothing Then Exit Sub
            mTransaction.Rollback()
            mTransaction = Nothing
        End Sub
    End Class

    Public Class DB
        Public Shared Function SQLEncode(ByVal text As Object) As String
            Return Replace(CStr(text) & "", "'", "''")
        End Function
    End Class

    Public Class EasyFC
        ' First GB2312 code of each pinyin initial among the level-one characters, which GB2312
        ' orders by pronunciation.
        Private Shared ReadOnly Bounds As Integer() = {45217, 45253, 45761, 46318, 46826, 47010, 47297, 47614, 48119, 49062, 49324, 49896, 50371, 50614, 50622, 50906, 51387, 51446, 52218, 52698, 52980, 53689, 54481, 55290}
        Private Shared ReadOnly Letters As String = "ABCDEFGHJKLMNOPQRSTWXYZ"

        ''' <summary>The pinyin initials of the Chinese characters, upper case; other characters kept.</summary>
        Public Shared Function GetChineseSpell(ByVal text As Object) As String
            Dim gb = System.Text.Encoding.GetEncoding(936)
            Dim sb As New System.Text.StringBuilder
            For Each ch As Char In CStr(text) & ""
                Dim bytes = gb.GetBytes(ch.ToString())
                If bytes.Length = 2 Then
                    Dim code As Integer = bytes(0) * 256 + bytes(1)
                    Dim letter As Char = ch
                    For i = 0 To Letters.Length - 1
                        If code >= Bounds(i) AndAlso code < Bounds(i + 1) Then letter = Letters(i) : Exit For
                    Next
                    sb.Append(letter)
                Else
                    sb.Append(ch)
                End If
            Next
            Return sb.ToString()
        End Function
    End Class

End Namespace
