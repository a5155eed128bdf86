' Stand-in for SQL Server: one client connection; hands its batches, RPCs and transactions to PostgreSQL.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Npgsql

Friend Class Session
    Private ReadOnly mClient As TcpClient
    Private ReadOnly mStream As NetworkStream
    Private mPacketSize As Integer = 4096
    Private mPacketId As Byte
    Private mPg As NpgsqlConnection
    Private mTx As NpgsqlTransaction
    Private mTxId As Long

    Friend Sub New(ByVal client As TcpClient)
        mClient = client
        mStream = client.GetStream()
    End Sub

    Friend Sub Run()
        Try
            Do
                Dim type As Byte, status As Byte
                Dim data = ReadMessage(type, status)
                If data Is Nothing Then Exit Do
                If (status And &H8) <> 0 AndAlso mTx IsNot Nothing Then mTx.Rollback() : mTx = Nothing
                Select Case type
                    Case &H12 : PreLogin()
                    Case &H10 : If Not Login(data) Then Exit Do
                    Case &H1 : Batch(Encoding.Unicode.GetString(data, SkipHeaders(data), data.Length - SkipHeaders(data)))
                    Case &H3 : Rpc(data)
                    Case &HE : TransactionManager(data)
                    Case &H6
                        Dim t As New TokenWriter
                        t.Done(&HFD, &H20, 0, 0)
                        Send(t)
                End Select
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine(ex)
        Finally
            If mPg IsNot Nothing Then mPg.Dispose()
            mClient.Close()
        End Try
    End Sub

    Private Function ReadExact(ByVal count As Integer) As Byte()
        Dim buf(count - 1) As Byte
        Dim got = 0
        While got < count
            Dim n = mStream.Read(buf, got, count - got)
            If n = 0 Then Return Nothing
            got += n
        End While
        Return buf
    End Function

    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim ms As New MemoryStream
        Do
            Dim header = ReadExact(8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            status = status Or header(1)
            Dim body = ReadExact((CInt(header(2)) << 8 Or header(3)) - 8)
            If body Is Nothing Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (header(1) And 1) <> 0 Then Return ms.ToArray()
        Loop
    End Function

    Private Sub Send(ByVal tokens As TokenWriter)
        Dim data = tokens.Buffer.ToArray()
        Dim offset = 0
        Do
            Dim size = Math.Min(mPacketSize - 8, data.Length - offset)
            Dim last = offset + size >= data.Length
            Dim header As Byte() = {4, CByte(If(last, 1, 0)), CByte((size + 8) >> 8), CByte((size + 8) And &HFF), 0, 0, mPacketId, 0}
            mPacketId = CByte((mPacketId + 1) Mod 256)
            mStream.Write(header, 0, 8)
            mStream.Write(data, offset, size)
            offset += size
            If last Then Exit Do
        Loop
    End Sub

    Private Shared Function SkipHeaders(ByVal data As Byte()) As Integer
        Return BitConverter.ToInt32(data, 0)
    End Function

    Private Sub PreLogin()
        ' The reply is fixed and ignores what the client sent in its pre-login packet, unlike SQL
        ' Server, which answers the client's options, such as encryption.
        Dim options As Byte()() = {New Byte() {15, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim t As New TokenWriter
        Dim offset = options.Length * 5 + 1
        For i = 0 To options.Length - 1
            t.W.Write(CByte(i))
            t.W.Write(CByte(offset >> 8)) : t.W.Write(CByte(offset And &HFF))
            t.W.Write(CByte(0)) : t.W.Write(CByte(options(i).Length))
            offset += options(i).Length
        Next
        t.W.Write(CByte(&HFF))
        For Each o In options
            t.W.Write(o)
        Next
        Send(t)
    End Sub

    Friend Shared Function PgDatabase(ByVal name As String) As String
        name = name.Trim("["c, "]"c).ToLowerInvariant()
        Return If(name = "master" OrElse name = "", "postgres", name)
    End Function

    Friend Shared Function Open(ByVal database As String) As NpgsqlConnection
        Dim c As New NpgsqlConnection(Program.PgBase & ";Database=" & database & ";Include Error Detail=true;Pooling=false")
        c.Open()
        Return c
    End Function

    ''' <summary>
    ''' Any login succeeds once the database opens: the user name and password in the login record
    ''' are never checked, unlike SQL Server, which authenticates them.
    ''' </summary>
    Private Function Login(ByVal data As Byte()) As Boolean
        Dim field = Function(pos As Integer) Encoding.Unicode.GetString(data, BitConverter.ToUInt16(data, pos), BitConverter.ToUInt16(data, pos + 2) * 2)
        Dim requested = BitConverter.ToInt32(data, 8)
        Dim database = field(68)
        Dim t As New TokenWriter
        Try
            mPg = Open(PgDatabase(database))
        Catch ex As Exception
            t.Error(4060, "Cannot open database """ & database & """ requested by the login. " & ex.Message, 11)
            t.Done(&HFD, 2, 0, 0)
            Send(t)
            Return False
        End Try
        t.EnvChangeText(1, database, "master")
        t.EnvChange(7, Tokenwriter.Collation, New Byte() {})
        t.EnvChangeText(4, CStr(requested), CStr(mPacketSize))
        t.Sized(&HAD, Sub(a)
                          a.W.Write(CByte(1))
                          a.W.Write(New Byte() {&H74, 0, 0, 4})
                          a.BVarchar("Microsoft SQL Server")
                          a.W.Write(New Byte() {15, 0, 7, &HD0})
                      End Sub)
        t.Done(&HFD, 0, 0, 0)
        Send(t)
        mPacketSize = requested
        Return True
    End Function

    Private Sub TransactionManager(ByVal data As Byte())
        Dim request = BitConverter.ToUInt16(data, SkipHeaders(data))
        Dim t As New TokenWriter
        Try
            Select Case request
                Case 5
                    mTx = mPg.BeginTransaction()
                    mTxId += 1
                    t.EnvChange(8, BitConverter.GetBytes(mTxId), New Byte() {})
                Case 7, 8
                    If mTx IsNot Nothing Then
                        If request = 7 Then mTx.Commit() Else mTx.Rollback()
                        mTx = Nothing
                    End If
                    t.EnvChange(CByte(If(request = 7, 9, 10)), New Byte() {}, BitConverter.GetBytes(mTxId))
            End Select
            t.Done(&HFD, 0, 0, 0)
        Catch ex As Exception
            mTx = Nothing
            t.Error(50000, ex.Message, 16)
            t.Done(&HFD, 2, 0, 0)
        End Try
        Send(t)
    End Sub

    Private Sub Batch(ByVal sql As String)
        Dim t As New TokenWriter
        Try
            If Not Special(sql) Then
                Using cmd As New NpgsqlCommand(sql, mPg)
                    Results(cmd, t, &HFD)
                End Using
            End If
            t.Done(&HFD, 0, 0, 0)
        Catch ex As Exception
            ' Every failure comes back as error 50000, severity 16, carrying the PostgreSQL
            ' message, unlike SQL Server, which reports each error under its own number and
            ' severity.
            t.Error(50000, ex.Message, 16)
            t.Done(&HFD, 2, 0, 0)
        End Try
        Send(t)
    End Sub

    ''' <summary>Writes every result set of the command, each closed by a DONE of the given kind.</summary>
    Private Sub Results(ByVal cmd As NpgsqlCommand, ByVal t As TokenWriter, ByVal doneToken As Byte)
        cmd.CommandTimeout = 0
        Dim affected As Integer
        Using reader = cmd.ExecuteReader()
            Do
                If reader.FieldCount > 0 Then
                    Dim names(reader.FieldCount - 1) As String, types(reader.FieldCount - 1) As Type
                    For i = 0 To reader.FieldCount - 1
                        names(i) = reader.GetName(i)
                        types(i) = reader.GetFieldType(i)
                    Next
                    Dim rows As New List(Of Object())
                    While reader.Read()
                        Dim values(reader.FieldCount - 1) As Object
                        reader.GetValues(values)
                        rows.Add(values)
                    End While
                    t.Result(names, types, rows)
                    t.Done(doneToken, &H11, &HC1, rows.Count)
                End If
            Loop While reader.NextResult()
            affected = reader.RecordsAffected
        End Using
        If affected >= 0 Then t.Done(doneToken, &H11, &HC3, affected)
    End Sub

    ''' <summary>CREATE DATABASE, BACKUP DATABASE ... TO DISK and RESTORE DATABASE ... FROM DISK.</summary>
    Private Function Special(ByVal sql As String) As Boolean
        Dim m = Regex.Match(sql, "^\s*CREATE\s+DATABASE\s+\[?(\w+)\]?\s*;?\s*$", RegexOptions.IgnoreCase)
        If m.Success Then
            Using c = Open("postgres"), cmd As New NpgsqlCommand("CREATE DATABASE " & PgDatabase(m.Groups(1).Value), c)
                cmd.ExecuteNonQuery()
            End Using
            Return True
        End If
        m = Regex.Match(sql, "^\s*BACKUP\s+DATABASE\s+\[?(\w+)\]?\s+TO\s+DISK\s*=\s*'((?:[^']|'')*)'", RegexOptions.IgnoreCase)
        If m.Success Then
            ' The file written is a pg_dump archive rather than a SQL Server backup, so only the
            ' RESTORE branch below can read it back.
            Tool("pg_dump", "-Fc -f """ & m.Groups(2).Value.Replace("''", "'") & """ " & PgDatabase(m.Groups(1).Value))
            Return True
        End If
        m = Regex.Match(sql, "^\s*RESTORE\s+DATABASE\s+\[?(\w+)\]?\s+FROM\s+DISK\s*=\s*'((?:[^']|'')*)'", RegexOptions.IgnoreCase)
        If m.Success Then
            Dim db = PgDatabase(m.Groups(1).Value)
            ' The target is dropped with FORCE even while other sessions use it, whereas SQL
            ' Server's RESTORE fails unless it gets exclusive access to the database.
            Using c = Open("postgres"), cmd As New NpgsqlCommand("DROP DATABASE IF EXISTS " & db & " WITH (FORCE); CREATE DATABASE " & db, c)
                cmd.ExecuteNonQuery()
            End Using
            Tool("pg_restore", "--no-owner -d " & db & " """ & m.Groups(2).Value.Replace("''", "'") & """")
            Return True
        End If
        Return False
    End Function

    Private Shared Sub Tool(ByVal name As String, ByVal arguments As String)
        Dim b As New NpgsqlConnectionStringBuilder(Program.PgBase)
        Dim info As New ProcessStartInfo(name, "-h " & b.Host & " -p " & b.Port & " -U " & b.Username & " " & arguments) With {.RedirectStandardError = True, .UseShellExecute = False}
        If b.Password <> "" Then info.Environment("PGPASSWORD") = b.Password
        Using p = Process.Start(info)
            Dim err = p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New Exception(name & ": " & err)
        End Using
    End Sub

    Private Sub Rpc(ByVal data As Byte())
        Dim r As New TokenReader(data, SkipHeaders(data))
        Dim nameLen = r.UShortValue()
        Dim name As String = If(nameLen = &HFFFF, "#" & r.UShortValue(), r.Chars(nameLen))
        r.UShortValue()
        Dim names As New List(Of String), values As New List(Of Object)
        While Not r.AtEnd
            names.Add(r.Chars(r.ByteValue()))
            ' The parameter status byte is skipped, so output parameters never get a value back,
            ' unlike SQL Server, which returns them after the call.
            r.ByteValue()
            values.Add(r.TypedValue())
        End While
        Dim t As New TokenWriter
        Try
            Dim plain = name.Split("."c).Last().Trim("["c, "]"c)
            If name = "#10" OrElse plain.ToLowerInvariant() = "sp_executesql" Then
                Using cmd As New NpgsqlCommand(CStr(values(0)), mPg)
                    For i = 2 To values.Count - 1
                        cmd.Parameters.AddWithValue(names(i).TrimStart("@"c), values(i))
                    Next
                    Results(cmd, t, &HFF)
                End Using
            ElseIf plain.ToLowerInvariant() = "sp_procedure_params_100_managed" Then
                ProcedureParams(CStr(values(names.FindIndex(Function(n) n.ToLowerInvariant() = "@procedure_name"))), t)
            Else
                CallFunction(plain.ToLowerInvariant(), names, values, t)
            End If
            ' The return status is always 0, whereas SQL Server sends the value the procedure
            ' returned.
            t.W.Write(CByte(&H79)) : t.W.Write(0)
            t.Done(&HFE, 0, &HE0, 0)
        Catch ex As Exception
            t.Error(50000, ex.Message, 16)
            t.Done(&HFE, 2, &HE0, 0)
        End Try
        Send(t)
    End Sub

    ''' <summary>Calls the PostgreSQL function of that name with the parameters in named notation.</summary>
    Private Sub CallFunction(ByVal fn As String, ByVal names As List(Of String), ByVal values As List(Of Object), ByVal t As TokenWriter)
        Dim returnsSet As Boolean
        Using q As New NpgsqlCommand("Select proretset or prorettype<>'void'::regtype from pg_proc Where lower(proname)=@n", mPg)
            q.Parameters.AddWithValue("n", fn)
            returnsSet = CBool(q.ExecuteScalar())
        End Using
        Dim args = String.Join(",", names.Select(Function(n, i) n.TrimStart("@"c).ToLowerInvariant() & " => @a" & i))
        Using cmd As New NpgsqlCommand(If(returnsSet, "Select * from ", "Select ") & fn & "(" & args & ")", mPg)
            For i = 0 To values.Count - 1
                cmd.Parameters.AddWithValue("a" & i, values(i))
            Next
            If returnsSet Then Results(cmd, t, &HFF) Else cmd.ExecuteNonQuery() : t.Done(&HFF, &H10, &HC3, 0)
        End Using
    End Sub

    ''' <summary>DeriveParameters: the parameters of a PostgreSQL function, as SqlClient reads them.</summary>
    Private Sub ProcedureParams(ByVal procedure As String, ByVal t As TokenWriter)
        Dim names = {"PARAMETER_NAME", "PARAMETER_TYPE", "MANAGED_DATA_TYPE", "CHARACTER_MAXIMUM_LENGTH", "NUMERIC_PRECISION", "NUMERIC_SCALE", "TYPE_CATALOG_NAME", "TYPE_SCHEMA_NAME", "TYPE_NAME", "XML_CATALOGNAME", "XML_SCHEMANAME", "XML_SCHEMACOLLECTIONNAME", "SS_DATETIME_PRECISION"}
        Dim types = {GetType(String), GetType(Short), GetType(Short), GetType(Integer), GetType(Short), GetType(Short), GetType(String), GetType(String), GetType(String), GetType(String), GetType(String), GetType(String), GetType(Integer)}
        Dim rows As New List(Of Object())
        Dim sql = "Select a.name, format_type(a.type, null), coalesce(a.mode, 'i') from pg_proc p, unnest(p.proargnames, coalesce(p.proallargtypes, p.proargtypes::oid[]), p.proargmodes::text[]) as a(name, type, mode) Where lower(p.proname)=@n And coalesce(a.mode, 'i') in ('i','b')"
        Using q As New NpgsqlCommand(sql, mPg)
            q.Parameters.AddWithValue("n", procedure.Split("."c).Last().Trim("["c, "]"c).ToLowerInvariant())
            Using reader = q.ExecuteReader()
                While reader.Read()
                    If rows.Count = 0 Then rows.Add({"@RETURN_VALUE", 4S, 8S, Nothing, Nothing, Nothing, Nothing, Nothing, "int", Nothing, Nothing, Nothing, Nothing})
                    Dim pgType = reader.GetString(1)
                    Dim managed As Short = 12, length As Object = 0, precision As Object = Nothing, scale As Object = Nothing
                    Select Case True
                        Case pgType = "integer" : managed = 8 : length = Nothing
                        Case pgType = "smallint" : managed = 16 : length = Nothing
                        Case pgType = "bigint" : managed = 0 : length = Nothing
                        Case pgType.StartsWith("timestamp") OrElse pgType = "date" : managed = 4 : length = Nothing
                        ' Numeric parameters are always reported as precision 18, scale 4,
                        ' whatever the function declares, unlike SQL Server, which reports the
                        ' declared precision and scale.
                        Case pgType.StartsWith("numeric") : managed = 5 : length = Nothing : precision = 18S : scale = 4S
                        Case pgType = "boolean" : managed = 2 : length = Nothing
                        Case pgType = "double precision" : managed = 6 : length = Nothing
                    End Select
                    rows.Add({"@" & reader.GetString(0), CShort(If(reader.GetString(2) = "b", 2, 1)), managed, length, precision, scale, Nothing, Nothing, pgType, Nothing, Nothing, Nothing, Nothing})
                End While
            End Using
        End Using
        t.Result(names, types, rows)
        t.Done(&HFF, &H11, &HC1, rows.Count)
    End Sub
End Class
