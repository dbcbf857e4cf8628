' Stand-in for Microsoft SQL Server: TDS data types (TYPE_INFO and values) of parameters, columns and output values.
Imports System.Data
Imports System.Globalization

''' <summary>
''' Describes one TDS data type by its type byte, length, precision, scale and collation, and
''' converts values between TDS bytes and .NET objects. ReadInfo and ReadValue parse RPC parameters,
''' and ForColumn picks a type for each MariaDB result column. WriteInfo followed by WriteValue
''' emits TYPE_INFO and values for columns and output parameters. The length prefix of each value,
''' whether one, two or four bytes or PLP chunks, follows from the type byte and Len.
''' </summary>
Public Class TdsType
    ''' <summary>SQL_Latin1_General_CP1_CI_AS (LCID 0x409, sort id 52, code page 1252).</summary>
    Public Shared ReadOnly DefaultCollation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly Ansi As Encoding = Encoding.GetEncoding(1252)
    Private Shared ReadOnly Epoch As New DateTime(1900, 1, 1)

    Public Id As Byte
    Public Len As Integer
    Public Prec As Byte
    Public Scale As Byte
    Public Collation As Byte()

    Public Sub New(ByVal id As Byte, ByVal len As Integer)
        Me.Id = id
        Me.Len = len
    End Sub

    ''' <summary>varchar, nvarchar, varbinary, char, nchar, binary: two-byte lengths (or PLP when declared max).</summary>
    Private ReadOnly Property IsUShortLen() As Boolean
        Get
            Return Id = &HA5 OrElse Id = &HA7 OrElse Id = &HAD OrElse Id = &HAF OrElse Id = &HE7 OrElse Id = &HEF
        End Get
    End Property

    Private ReadOnly Property IsPlp() As Boolean
        Get
            Return IsUShortLen AndAlso Len = &HFFFF
        End Get
    End Property

    ''' <summary>image, text, ntext: four-byte lengths.</summary>
    Private ReadOnly Property IsLongLen() As Boolean
        Get
            Return Id = &H22 OrElse Id = &H23 OrElse Id = &H63
        End Get
    End Property

    Private ReadOnly Property HasCollation() As Boolean
        Get
            Return Id = &HA7 OrElse Id = &HAF OrElse Id = &HE7 OrElse Id = &HEF OrElse Id = &H23 OrElse Id = &H63
        End Get
    End Property

    Public Shared Function ReadInfo(ByVal r As TdsReader) As TdsType
        Dim t As New TdsType(r.U8(), 0)
        Select Case t.Id
            Case &H26, &H68, &H6D, &H6F, &H24, &H6E ' intn, bitn, floatn, datetimen, guid, moneyn
                t.Len = r.U8()
            Case &H6A, &H6C ' decimal, numeric
                t.Len = r.U8() : t.Prec = r.U8() : t.Scale = r.U8()
            Case &H2A ' datetime2
                t.Scale = r.U8()
            Case &H28 ' date
            Case &HA5, &HA7, &HAD, &HAF, &HE7, &HEF
                t.Len = r.U16()
            Case &H22, &H23, &H63
                t.Len = r.I32()
            Case Else
                ' Types not listed, such as time (0x29), datetimeoffset (0x2B), xml and
                ' sql_variant, fail with error 8016, while SQL Server accepts them as parameters.
                Throw New TdsException(8016, "TDS-Datentyp 0x" & t.Id.ToString("X2") & " wird vom Stand-in nicht unterstuetzt.")
        End Select
        If t.HasCollation Then t.Collation = r.Bytes(5)
        Return t
    End Function

    Public Sub WriteInfo(ByVal w As TdsWriter)
        w.U8(Id)
        Select Case Id
            Case &H6A, &H6C
                w.U8(Len) : w.U8(Prec) : w.U8(Scale)
            Case &H2A
                w.U8(Scale)
            Case &H28
            Case &HA5, &HA7, &HAD, &HAF, &HE7, &HEF
                w.U16(Len)
            Case &H22, &H23, &H63
                w.I32(Len)
            Case Else
                w.U8(Len)
        End Select
        If HasCollation Then w.Bytes(If(Collation, DefaultCollation))
    End Sub

    ''' <summary>Reads one value; NULL gives DBNull.</summary>
    Public Function ReadValue(ByVal r As TdsReader) As Object
        Dim data As Byte()
        If IsPlp Then
            If r.I64() = -1 Then Return DBNull.Value
            Dim ms As New MemoryStream
            Do
                Dim n As Integer = r.I32()
                If n = 0 Then Exit Do
                ms.Write(r.Bytes(n), 0, n)
            Loop
            data = ms.ToArray()
        ElseIf IsUShortLen Then
            Dim n As Integer = r.U16()
            If n = &HFFFF Then Return DBNull.Value
            data = r.Bytes(n)
        ElseIf IsLongLen Then
            Dim n As Integer = r.I32()
            If n = -1 Then Return DBNull.Value
            data = r.Bytes(n)
        Else
            Dim n As Integer = r.U8()
            If n = 0 Then Return DBNull.Value
            data = r.Bytes(n)
        End If
        Return Decode(data)
    End Function

    Private Function Decode(ByVal d As Byte()) As Object
        Select Case Id
            Case &H26
                Select Case d.Length
                    Case 1 : Return d(0)
                    Case 2 : Return BitConverter.ToInt16(d, 0)
                    Case 4 : Return BitConverter.ToInt32(d, 0)
                    Case Else : Return BitConverter.ToInt64(d, 0)
                End Select
            Case &H68
                Return d(0) <> 0
            Case &H6D
                If d.Length = 4 Then Return CDbl(BitConverter.ToSingle(d, 0))
                Return BitConverter.ToDouble(d, 0)
            Case &H6F
                If d.Length = 4 Then Return Epoch.AddDays(BitConverter.ToUInt16(d, 0)).AddMinutes(BitConverter.ToUInt16(d, 2))
                Return Epoch.AddDays(BitConverter.ToInt32(d, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, 4) * 10 / 3.0))
            Case &H2A, &H28
                Dim ticks As Long = 0, days As Integer = d(d.Length - 3) Or (CInt(d(d.Length - 2)) << 8) Or (CInt(d(d.Length - 1)) << 16)
                For i As Integer = d.Length - 4 To 0 Step -1 : ticks = (ticks << 8) Or d(i) : Next
                For i As Integer = Scale To 6 : ticks *= 10 : Next
                Return DateTime.MinValue.AddDays(days).AddTicks(If(Id = &H28, 0, ticks))
            Case &H6A, &H6C
                Dim m(11) As Byte
                Array.Copy(d, 1, m, 0, Math.Min(12, d.Length - 1))
                Return New Decimal(BitConverter.ToInt32(m, 0), BitConverter.ToInt32(m, 4), BitConverter.ToInt32(m, 8), d(0) = 0, Scale)
            Case &H6E
                If d.Length = 4 Then Return BitConverter.ToInt32(d, 0) / 10000D
                Return ((CLng(BitConverter.ToInt32(d, 0)) << 32) Or BitConverter.ToUInt32(d, 4)) / 10000D
            Case &H24
                Return New Guid(d)
            Case &HA7, &HAF, &H23
                Return Ansi.GetString(d)
            Case &HE7, &HEF, &H63
                Return Encoding.Unicode.GetString(d)
            Case Else
                Return d
        End Select
    End Function

    ''' <summary>Writes one value in this type; Nothing or DBNull gives NULL.</summary>
    Public Sub WriteValue(ByVal w As TdsWriter, ByVal v As Object)
        Dim isNull As Boolean = v Is Nothing OrElse IsDBNull(v)
        Dim d As Byte() = If(isNull, Nothing, Encode(v))
        If IsPlp Then
            If isNull Then w.I64(-1) : Return
            w.I64(d.Length)
            If d.Length > 0 Then w.I32(d.Length) : w.Bytes(d)
            w.I32(0)
        ElseIf IsUShortLen Then
            If isNull Then w.U16(&HFFFF) : Return
            w.U16(d.Length) : w.Bytes(d)
        ElseIf IsLongLen Then
            If isNull Then w.I32(-1) : Return
            w.I32(d.Length) : w.Bytes(d)
        Else
            If isNull Then w.U8(0) : Return
            w.U8(d.Length) : w.Bytes(d)
        End If
    End Sub

    Private Function Encode(ByVal v As Object) As Byte()
        Select Case Id
            Case &H26
                Select Case Len
                    Case 1 : Return New Byte() {CByte(v)}
                    Case 2 : Return BitConverter.GetBytes(CShort(v))
                    Case 4 : Return BitConverter.GetBytes(CInt(v))
                    Case Else : Return BitConverter.GetBytes(CLng(v))
                End Select
            Case &H68
                Return New Byte() {If(CBool(v), CByte(1), CByte(0))}
            Case &H6D
                If Len = 4 Then Return BitConverter.GetBytes(CSng(v))
                Return BitConverter.GetBytes(CDbl(v))
            Case &H6F
                Dim t As DateTime = CDate(v)
                Dim days As Integer = (t.Date - Epoch).Days
                Dim ticks As Long = CLng(Math.Round(t.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond))
                If ticks >= 25920000 Then days += 1 : ticks = 0
                Dim b(7) As Byte
                BitConverter.GetBytes(days).CopyTo(b, 0)
                BitConverter.GetBytes(CInt(ticks)).CopyTo(b, 4)
                Return b
            Case &H2A ' datetime2(7): 5 bytes of 100 ns since midnight, 3 bytes of days since 0001-01-01
                Dim t As DateTime = CDate(v)
                Dim b(7) As Byte
                Array.Copy(BitConverter.GetBytes(t.TimeOfDay.Ticks), 0, b, 0, 5)
                Array.Copy(BitConverter.GetBytes((t.Date - DateTime.MinValue).Days), 0, b, 5, 3)
                Return b
            Case &H6A, &H6C
                Dim m As Decimal = CDec(v)
                For i As Integer = 1 To Scale : m *= 10D : Next
                Dim bits() As Integer = Decimal.GetBits(Decimal.Truncate(m))
                Dim b(Len - 1) As Byte
                b(0) = If(m < 0, CByte(0), CByte(1))
                For i As Integer = 0 To 2
                    Dim part As Byte() = BitConverter.GetBytes(bits(i))
                    Array.Copy(part, 0, b, 1 + 4 * i, Math.Max(0, Math.Min(4, Len - 1 - 4 * i)))
                Next
                Return b
            Case &H6E
                Dim m As Long = CLng(Decimal.Truncate(CDec(v) * 10000D))
                If Len = 4 Then Return BitConverter.GetBytes(CInt(m))
                Dim b(7) As Byte
                BitConverter.GetBytes(CInt(m >> 32)).CopyTo(b, 0)
                BitConverter.GetBytes(CUInt(m And &HFFFFFFFFL)).CopyTo(b, 4)
                Return b
            Case &H24
                Return If(TypeOf v Is Guid, CType(v, Guid), New Guid(CStr(v))).ToByteArray()
            Case &HA7, &HAF, &H23
                Return Ansi.GetBytes(AsText(v))
            Case &HE7, &HEF, &H63
                Return Encoding.Unicode.GetBytes(AsText(v))
            Case Else
                If TypeOf v Is Byte() Then Return CType(v, Byte())
                Return Encoding.UTF8.GetBytes(AsText(v))
        End Select
    End Function

    Private Shared Function AsText(ByVal v As Object) As String
        If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
        If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff")
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The TDS type for a MariaDB result column (one row of MySqlDataReader.GetSchemaTable).</summary>
    Public Shared Function ForColumn(ByVal c As DataRow) As TdsType
        Dim t As Type = CType(c("DataType"), Type)
        Dim size As Integer = If(IsDBNull(c("ColumnSize")), 0, CInt(c("ColumnSize")))
        If t Is GetType(Boolean) OrElse (t Is GetType(ULong) AndAlso size = 1) Then Return New TdsType(&H68, 1)
        If t Is GetType(Byte) Then Return New TdsType(&H26, 1)
        If t Is GetType(SByte) OrElse t Is GetType(Short) Then Return New TdsType(&H26, 2)
        If t Is GetType(UShort) OrElse t Is GetType(Integer) Then Return New TdsType(&H26, 4)
        If t Is GetType(UInteger) OrElse t Is GetType(Long) OrElse t Is GetType(ULong) Then Return New TdsType(&H26, 8)
        If t Is GetType(Single) OrElse t Is GetType(Double) Then Return New TdsType(&H6D, 8)
        ' datetime2(7) keeps MariaDB's fractions exactly (datetime would round them to 1/300 s and then fail the
        ' optimistic-concurrency comparisons of SqlCommandBuilder)
        If t Is GetType(DateTime) Then Return New TdsType(&H2A, 8) With {.Scale = 7}
        If t Is GetType(Decimal) Then
            Dim p As Integer = If(IsDBNull(c("NumericPrecision")), 18, CInt(c("NumericPrecision")))
            Dim s As Integer = If(IsDBNull(c("NumericScale")), 0, CInt(c("NumericScale")))
            p = Math.Max(1, Math.Min(38, p))
            ' Always a 17-byte decimal, where SQL Server uses 5, 9, 13 or 17 bytes according to
            ' the precision.
            Return New TdsType(&H6A, 17) With {.Prec = CByte(p), .Scale = CByte(Math.Min(p, s))}
        End If
        If t Is GetType(Byte()) Then Return New TdsType(&HA5, If(size > 0 AndAlso size <= 8000, size, &HFFFF))
        ' Any other column, MariaDB char and varchar included, becomes nvarchar, or nvarchar(max)
        ' beyond 4000 characters or with no size, while SQL Server describes a varchar column as
        ' varchar.
        Return New TdsType(&HE7, If(size > 0 AndAlso size <= 4000, size * 2, &HFFFF))
    End Function
End Class
