' Stand-in for SQL Server: the TDS packets and tokens that Mono's SqlClient reads and writes.
Imports System.IO
Imports System.Text

''' <summary>Builds a reply: the tokens of one response message.</summary>
Friend Class TokenWriter
    Friend ReadOnly Buffer As New MemoryStream
    Friend ReadOnly W As New BinaryWriter(Buffer)

    Friend Sub BVarchar(ByVal s As String)
        W.Write(CByte(s.Length))
        W.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Friend Sub UsVarchar(ByVal s As String)
        W.Write(CUShort(s.Length))
        W.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>A token whose USHORT length follows its type byte.</summary>
    Friend Sub Sized(ByVal token As Byte, ByVal body As Action(Of TokenWriter))
        Dim inner As New TokenWriter
        body(inner)
        W.Write(token)
        W.Write(CUShort(inner.Buffer.Length))
        W.Write(inner.Buffer.ToArray())
    End Sub

    Friend Sub EnvChange(ByVal type As Byte, ByVal newValue As Byte(), ByVal oldValue As Byte())
        Sized(&HE3, Sub(t)
                        t.W.Write(type)
                        t.W.Write(CByte(newValue.Length)) : t.W.Write(newValue)
                        t.W.Write(CByte(oldValue.Length)) : t.W.Write(oldValue)
                    End Sub)
    End Sub

    Friend Sub EnvChangeText(ByVal type As Byte, ByVal newValue As String, ByVal oldValue As String)
        Sized(&HE3, Sub(t)
                        t.W.Write(type)
                        t.BVarchar(newValue)
                        t.BVarchar(oldValue)
                    End Sub)
    End Sub

    Friend Sub Done(ByVal token As Byte, ByVal status As UShort, ByVal curCmd As UShort, ByVal count As Long)
        W.Write(token)
        W.Write(status)
        W.Write(curCmd)
        W.Write(count)
    End Sub

    Friend Sub [Error](ByVal number As Integer, ByVal message As String, ByVal [class] As Byte)
        Sized(&HAA, Sub(t)
                        t.W.Write(number)
                        t.W.Write(CByte(1))
                        t.W.Write([class])
                        t.UsVarchar(message)
                        t.BVarchar("TdsServer")
                        t.BVarchar("")
                        t.W.Write(0)
                    End Sub)
    End Sub

    ''' <summary>One result set: COLMETADATA and ROW tokens; the column types are chosen from the values.</summary>
    Friend Sub Result(ByVal names As String(), ByVal types As Type(), ByVal rows As List(Of Object()))
        Dim scales(names.Length - 1) As Integer
        For c = 0 To names.Length - 1
            If types(c) Is GetType(Decimal) Then
                For Each r In rows
                    If r(c) IsNot Nothing AndAlso Not IsDBNull(r(c)) Then scales(c) = Math.Min(Math.Max(scales(c), CDec(r(c)).Scale), 10)
                Next
            End If
        Next
        W.Write(CByte(&H81))
        W.Write(CUShort(names.Length))
        For c = 0 To names.Length - 1
            W.Write(0)
            W.Write(CUShort(1))
            Select Case KindOf(types(c))
                Case "int" : W.Write(CByte(&H26)) : W.Write(CByte(IntSize(types(c))))
                Case "float" : W.Write(CByte(&H6D)) : W.Write(CByte(8))
                Case "decimal" : W.Write(CByte(&H6C)) : W.Write(CByte(17)) : W.Write(CByte(38)) : W.Write(CByte(scales(c)))
                Case "bit" : W.Write(CByte(&H68)) : W.Write(CByte(1))
                ' Date and DateOnly values both go out as 8-byte datetime, whereas SQL Server
                ' sends a date column with its own date type.
                Case "date" : W.Write(CByte(&H6F)) : W.Write(CByte(8))
                ' Every column whose value type is not numeric, boolean or a date is described as
                ' nvarchar(max) and its values are sent in chunked form; SQL Server describes a
                ' column by its declared type, so a client of this server never sees a plain
                ' varchar or a fixed-length nvarchar column.
                Case Else : W.Write(CByte(&HE7)) : W.Write(CUShort(&HFFFF)) : W.Write(Collation)
            End Select
            BVarchar(names(c))
        Next
        For Each r In rows
            W.Write(CByte(&HD1))
            For c = 0 To names.Length - 1
                Value(KindOf(types(c)), types(c), r(c), scales(c))
            Next
        Next
    End Sub

    Friend Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Private Shared Function KindOf(ByVal t As Type) As String
        If t Is GetType(Short) OrElse t Is GetType(Integer) OrElse t Is GetType(Long) Then Return "int"
        If t Is GetType(Single) OrElse t Is GetType(Double) Then Return "float"
        If t Is GetType(Decimal) Then Return "decimal"
        If t Is GetType(Boolean) Then Return "bit"
        If t Is GetType(Date) OrElse t Is GetType(DateOnly) Then Return "date"
        Return "text"
    End Function

    Private Shared Function IntSize(ByVal t As Type) As Integer
        If t Is GetType(Short) Then Return 2
        If t Is GetType(Integer) Then Return 4
        Return 8
    End Function

    Private Sub Value(ByVal kind As String, ByVal t As Type, ByVal v As Object, ByVal scale As Integer)
        Dim isNull = v Is Nothing OrElse IsDBNull(v)
        Select Case kind
            Case "int"
                If isNull Then W.Write(CByte(0)) : Exit Sub
                W.Write(CByte(IntSize(t)))
                Select Case IntSize(t)
                    Case 2 : W.Write(CShort(v))
                    Case 4 : W.Write(CInt(v))
                    Case Else : W.Write(CLng(v))
                End Select
            Case "float"
                If isNull Then W.Write(CByte(0)) : Exit Sub
                W.Write(CByte(8)) : W.Write(CDbl(v))
            Case "decimal"
                If isNull Then W.Write(CByte(0)) : Exit Sub
                Dim d = CDec(v)
                Dim whole = Decimal.Round(Math.Abs(d) * CDec(Math.Pow(10, scale)), 0)
                Dim bits = Decimal.GetBits(whole)
                W.Write(CByte(17))
                W.Write(CByte(If(d < 0, 0, 1)))
                W.Write(bits(0)) : W.Write(bits(1)) : W.Write(bits(2)) : W.Write(0)
            Case "bit"
                If isNull Then W.Write(CByte(0)) : Exit Sub
                W.Write(CByte(1)) : W.Write(CByte(If(CBool(v), 1, 0)))
            Case "date"
                If isNull Then W.Write(CByte(0)) : Exit Sub
                Dim d As Date = If(TypeOf v Is DateOnly, CType(v, DateOnly).ToDateTime(TimeOnly.MinValue), CDate(v))
                W.Write(CByte(8))
                W.Write(CInt((d.Date - New Date(1900, 1, 1)).TotalDays))
                W.Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
            Case Else
                If isNull Then W.Write(ULong.MaxValue) : Exit Sub
                ' Byte arrays are sent as the hyphen-separated hex text of BitConverter.ToString
                ' inside a text column, where SQL Server would send binary data.
                Dim bytes = Encoding.Unicode.GetBytes(If(TypeOf v Is Byte(), BitConverter.ToString(CType(v, Byte())), Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))
                W.Write(CULng(bytes.Length))
                If bytes.Length > 0 Then W.Write(bytes.Length) : W.Write(bytes)
                W.Write(0)
        End Select
    End Sub
End Class

''' <summary>Reads the values of an RPC request.</summary>
Friend Class TokenReader
    Private ReadOnly R As BinaryReader

    Friend Sub New(ByVal data As Byte(), ByVal offset As Integer)
        R = New BinaryReader(New MemoryStream(data, offset, data.Length - offset))
    End Sub

    Friend ReadOnly Property AtEnd As Boolean
        Get
            Return R.BaseStream.Position >= R.BaseStream.Length
        End Get
    End Property

    Friend Function UShortValue() As UShort
        Return R.ReadUInt16()
    End Function

    Friend Function ByteValue() As Byte
        Return R.ReadByte()
    End Function

    Friend Function Chars(ByVal count As Integer) As String
        Return Encoding.Unicode.GetString(R.ReadBytes(count * 2))
    End Function

    ''' <summary>TYPE_INFO and the value of one parameter.</summary>
    Friend Function TypedValue() As Object
        Dim type = R.ReadByte()
        Select Case type
            Case &H26, &H68, &H6D, &H6F, &H6E, &H24
                R.ReadByte()
                Dim len = R.ReadByte()
                If len = 0 Then Return DBNull.Value
                Dim b = R.ReadBytes(len)
                Select Case type
                    Case &H26 : Return If(len = 1, CInt(b(0)), If(len = 2, CInt(BitConverter.ToInt16(b, 0)), If(len = 4, BitConverter.ToInt32(b, 0), CObj(BitConverter.ToInt64(b, 0)))))
                    Case &H68 : Return b(0) <> 0
                    Case &H6D : Return If(len = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                    Case &H6E : Return CDec((CLng(BitConverter.ToInt32(b, 0)) << 32 Or BitConverter.ToUInt32(b, 4))) / 10000D
                    Case &H24 : Return New Guid(b)
                    Case Else
                        If len = 4 Then Return New Date(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                        Return New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) / 0.3))
                End Select
            Case &H6A, &H6C
                R.ReadByte() : R.ReadByte()
                Dim scale = R.ReadByte()
                Dim len = R.ReadByte()
                If len = 0 Then Return DBNull.Value
                Dim sign = R.ReadByte()
                Dim b = R.ReadBytes(len - 1)
                Dim whole As New Numerics.BigInteger(b.Concat({CByte(0)}).ToArray())
                Dim d = CDec(whole) / CDec(Math.Pow(10, scale))
                Return If(sign = 0, -d, d)
            Case &HE7, &HA7, &HA5, &HAD, &HEF, &HAF
                Dim max = R.ReadUInt16()
                If type <> &HA5 AndAlso type <> &HAD Then R.ReadBytes(5)
                Dim bytes As Byte()
                If max = &HFFFF Then
                    Dim total = R.ReadUInt64()
                    If total = ULong.MaxValue Then Return DBNull.Value
                    Dim ms As New MemoryStream
                    Do
                        Dim chunk = R.ReadInt32()
                        If chunk = 0 Then Exit Do
                        ms.Write(R.ReadBytes(chunk), 0, chunk)
                    Loop
                    bytes = ms.ToArray()
                Else
                    Dim len = R.ReadUInt16()
                    If len = &HFFFF Then Return DBNull.Value
                    bytes = R.ReadBytes(len)
                End If
                If type = &HA5 OrElse type = &HAD Then Return bytes
                If type = &HA7 OrElse type = &HAF Then Return Encoding.Latin1.GetString(bytes)
                Return Encoding.Unicode.GetString(bytes)
            Case &H28
                Dim len = R.ReadByte()
                If len = 0 Then Return DBNull.Value
                Dim b = R.ReadBytes(3)
                Return New Date(1, 1, 1).AddDays(b(0) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16))
            Case &H2A
                Dim scale = R.ReadByte()
                Dim len = R.ReadByte()
                If len = 0 Then Return DBNull.Value
                Dim b = R.ReadBytes(len)
                Dim t As Long = 0
                For i = len - 4 To 0 Step -1
                    t = (t << 8) Or b(i)
                Next
                Dim days = b(len - 3) Or (CInt(b(len - 2)) << 8) Or (CInt(b(len - 1)) << 16)
                Return New Date(1, 1, 1).AddDays(days).AddTicks(t * CLng(Math.Pow(10, 7 - scale)))
            Case Else
                ' Any parameter type not listed above is rejected here, where SQL Server would
                ' accept it.
                Throw New NotSupportedException("TDS type 0x" & Hex(type) & " is not supported by the stand-in")
        End Select
    End Function
End Class
