' Stand-in for Microsoft SQL Server: reads the bytes of a TDS request and builds the TDS tokens of the answer.

''' <summary>Reads little-endian values from a request message.</summary>
Public Class TdsReader
    Private ReadOnly buf As Byte()
    Public Pos As Integer

    Public Sub New(ByVal b As Byte(), ByVal start As Integer)
        buf = b
        Pos = start
    End Sub

    Public ReadOnly Property Eof() As Boolean
        Get
            Return Pos >= buf.Length
        End Get
    End Property

    Public Function Peek() As Byte
        Return buf(Pos)
    End Function

    Public Function U8() As Byte
        Pos += 1
        Return buf(Pos - 1)
    End Function

    Public Function U16() As Integer
        Pos += 2
        Return BitConverter.ToUInt16(buf, Pos - 2)
    End Function

    Public Function I32() As Integer
        Pos += 4
        Return BitConverter.ToInt32(buf, Pos - 4)
    End Function

    Public Function I64() As Long
        Pos += 8
        Return BitConverter.ToInt64(buf, Pos - 8)
    End Function

    Public Function Bytes(ByVal n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(buf, Pos, b, 0, n)
        Pos += n
        Return b
    End Function

    ''' <summary>UCS-2 text of n characters.</summary>
    Public Function UStr(ByVal n As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(n * 2))
    End Function
End Class

''' <summary>Collects the tokens of one answer and sends them as TDS packets.</summary>
Public Class TdsWriter
    Private ReadOnly ms As New MemoryStream

    Public Sub U8(ByVal v As Integer)
        ms.WriteByte(CByte(v And &HFF))
    End Sub

    Public Sub U16(ByVal v As Integer)
        U8(v) : U8(v >> 8)
    End Sub

    Public Sub I32(ByVal v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub I64(ByVal v As Long)
        Bytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub Bytes(ByVal b As Byte())
        ms.Write(b, 0, b.Length)
    End Sub

    ''' <summary>B_VARCHAR: length in characters as one byte, then UCS-2.</summary>
    Public Sub BStr(ByVal s As String)
        If s Is Nothing Then s = ""
        U8(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>US_VARCHAR: length in characters as two bytes, then UCS-2.</summary>
    Public Sub UsStr(ByVal s As String)
        If s Is Nothing Then s = ""
        U16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Function ToArray() As Byte()
        Return ms.ToArray()
    End Function

    ''' <summary>A token with a two-byte length in front of its body.</summary>
    Public Sub Token(ByVal id As Integer, ByVal body As TdsWriter)
        Dim b As Byte() = body.ToArray()
        U8(id) : U16(b.Length) : Bytes(b)
    End Sub

    Public Sub Done(ByVal token As Integer, ByVal status As Integer, ByVal curCmd As Integer, ByVal count As Long)
        U8(token) : U16(status) : U16(curCmd) : I64(count)
    End Sub

    Public Sub EnvChange(ByVal type As Integer, ByVal newValue As String, ByVal oldValue As String)
        Dim b As New TdsWriter
        b.U8(type) : b.BStr(newValue) : b.BStr(oldValue)
        Token(&HE3, b)
    End Sub

    Public Sub EnvCollation()
        Dim b As New TdsWriter
        b.U8(7) : b.U8(5) : b.Bytes(TdsType.DefaultCollation) : b.U8(0)
        Token(&HE3, b)
    End Sub

    Public Sub LoginAck()
        Dim b As New TdsWriter
        b.U8(1) : b.Bytes(New Byte() {&H74, 0, 0, 4}) : b.BStr("Microsoft SQL Server") : b.Bytes(New Byte() {11, 0, 0, 0})
        Token(&HAD, b)
    End Sub

    Public Sub ErrorToken(ByVal number As Integer, ByVal severity As Integer, ByVal message As String, ByVal proc As String)
        Dim b As New TdsWriter
        b.I32(number) : b.U8(1) : b.U8(severity) : b.UsStr(message) : b.BStr("EDKB-SQL-Standin") : b.BStr(proc) : b.I32(1)
        Token(&HAA, b)
    End Sub

    ''' <summary>A MariaDB or stand-in error as ERROR token with class 16, so that the client raises a SqlException.</summary>
    Public Sub ErrorFrom(ByVal ex As Exception, ByVal proc As String)
        Dim number As Integer = 50000
        If TypeOf ex Is MySqlException Then number = CType(ex, MySqlException).Number
        If TypeOf ex Is TdsException Then number = CType(ex, TdsException).Number
        Console.WriteLine("Fehler " & number & If(proc <> "", " in " & proc, "") & ": " & ex.Message)
        ErrorToken(number, 16, ex.Message, proc)
    End Sub

    Public Sub ReturnStatus(ByVal v As Integer)
        U8(&H79) : I32(v)
    End Sub

    ''' <summary>Output parameter value, in the type the client declared for it.</summary>
    Public Sub ReturnValue(ByVal ordinal As Integer, ByVal p As RpcParam, ByVal v As Object)
        U8(&HAC) : U16(ordinal) : BStr(p.Name) : U8(1) : I32(0) : U16(0)
        p.Type.WriteInfo(Me)
        p.Type.WriteValue(Me, v)
    End Sub

    ''' <summary>Sends everything collected as packets of type 4 (tabular result), the last one marked end of message.</summary>
    Public Sub Send(ByVal s As Stream, ByVal packetSize As Integer)
        Dim data As Byte() = ms.ToArray()
        Dim off As Integer = 0, id As Integer = 1
        Do
            Dim n As Integer = Math.Min(packetSize - 8, data.Length - off)
            Dim last As Boolean = off + n >= data.Length
            Dim p(n + 7) As Byte
            p(0) = 4 : p(1) = If(last, CByte(1), CByte(0))
            p(2) = CByte((n + 8) >> 8) : p(3) = CByte((n + 8) And &HFF)
            p(6) = CByte(id And &HFF)
            Array.Copy(data, off, p, 8, n)
            s.Write(p, 0, p.Length)
            off += n : id += 1
            If last Then Exit Do
        Loop
        s.Flush()
    End Sub
End Class

''' <summary>An error the stand-in raises itself, with the SQL Server error number.</summary>
Public Class TdsException
    Inherits Exception
    Public ReadOnly Number As Integer

    Public Sub New(ByVal number As Integer, ByVal message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class

''' <summary>One parameter of an RPC request.</summary>
Public Class RpcParam
    Public Name As String
    Public Status As Byte
    Public Type As TdsType
    Public Value As Object

    ''' <summary>Name without the leading @, as MariaDB procedures name their parameters.</summary>
    Public ReadOnly Property BareName() As String
        Get
            Return Name.TrimStart("@"c)
        End Get
    End Property
End Class
