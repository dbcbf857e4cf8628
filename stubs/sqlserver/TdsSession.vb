' Stand-in for Microsoft SQL Server: one client connection. Reads TDS 7.4 requests (prelogin, login, SQL batch, RPC)
' as Mono's System.Data.SqlClient sends them, runs each on the MariaDB database named in the login and answers in TDS.
Imports System.Data
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

''' <summary>
''' Serves one TCP client: Run reads each TDS message with ReadMessage and dispatches on its packet
''' type, and every handler collects its tokens in a TdsWriter and sends them before the next
''' message is read. Login opens the MariaDB connection db that later requests run on, and may
''' change packetSize. Batch text and sp_executesql go through ExecuteText, and other procedures go
''' through CallProcedure. Both stream their results with WriteResults, shaped by the session flags
''' fmtOnly and browse.
''' </summary>
Public Class TdsSession
    Private Const DONE As Integer = &HFD, DONEPROC As Integer = &HFE, DONEINPROC As Integer = &HFF
    Private Const DONE_MORE As Integer = 1, DONE_ERROR As Integer = 2, DONE_COUNT As Integer = &H10
    Private Const CMD_SELECT As Integer = &HC1

    ' SET FMTONLY / SET NO_BROWSETABLE, which SqlClient puts around a command run for key information
    Private Shared ReadOnly OptionRx As New Regex("SET\s+(FMTONLY|NO_BROWSETABLE)\s+(ON|OFF)\s*;?", RegexOptions.IgnoreCase)
    Private Shared ReadOnly LeadRx As New Regex("^(\s*SET\s+(FMTONLY|NO_BROWSETABLE)\s+(ON|OFF)\s*;?)+", RegexOptions.IgnoreCase)
    Private Shared ReadOnly TailRx As New Regex("(\s*SET\s+(FMTONLY|NO_BROWSETABLE)\s+(ON|OFF)\s*;?)+\s*$", RegexOptions.IgnoreCase)

    Private ReadOnly client As TcpClient
    Private ReadOnly net As NetworkStream
    Private packetSize As Integer = 4096
    Private db As MySqlConnection
    Private fmtOnly As Boolean      ' metadata only, no rows
    Private browse As Boolean       ' send base table, base column and key columns (TABNAME, COLINFO)

    Public Sub New(ByVal c As TcpClient)
        client = c
        net = c.GetStream()
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte, status As Byte
                Dim msg As Byte() = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                ' RESETCONNECTION (pooled connection taken again): back to the state after login
                If (status And &H18) <> 0 Then fmtOnly = False : browse = False
                Select Case type
                    Case &H12 : PreLogin()
                    Case &H10 : Login(msg)
                    Case 1 : Batch(msg)
                    Case 3 : Rpc(msg)
                    Case 6 ' attention: acknowledge
                        Dim w As New TdsWriter
                        w.Done(DONE, &H20, 0, 0)
                        w.Send(net, packetSize)
                    Case Else
                        ' Other types, such as the transaction manager request that SqlClient
                        ' sends for BeginTransaction, get this error, whereas SQL Server handles
                        ' them.
                        Dim w As New TdsWriter
                        w.ErrorToken(50000, 16, "TDS-Pakettyp " & type & " wird vom Stand-in nicht unterstuetzt.", "")
                        w.Done(DONE, DONE_ERROR, 0, 0)
                        w.Send(net, packetSize)
                End Select
            Loop
        Catch ex As Exception
            Console.WriteLine("Verbindung beendet: " & ex.Message)
        Finally
            If db IsNot Nothing Then db.Dispose()
            client.Close()
        End Try
    End Sub

    ''' <summary>One message (all its packets); Nothing when the client has closed the connection.</summary>
    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim ms As New MemoryStream
        Dim first As Boolean = True
        Do
            Dim h As Byte() = ReadExact(8)
            If h Is Nothing Then Return Nothing
            If first Then type = h(0) : status = h(1) : first = False
            Dim body As Byte() = ReadExact(h(2) * 256 + h(3) - 8)
            If body Is Nothing Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) <> 0 Then Return ms.ToArray()
        Loop
    End Function

    Private Function ReadExact(ByVal n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim got As Integer = 0
        While got < n
            Dim k As Integer = net.Read(b, got, n - got)
            If k <= 0 Then Return Nothing
            got += k
        End While
        Return b
    End Function

    ''' <summary>PRELOGIN answer: version 11.0, encryption not supported, no instance, no MARS.</summary>
    Private Sub PreLogin()
        Dim w As New TdsWriter
        Dim opts(,) As Integer = {{0, 6}, {1, 1}, {2, 1}, {4, 1}}
        Dim offset As Integer = 4 * 5 + 1
        For i As Integer = 0 To 3
            w.U8(opts(i, 0)) : w.U8(offset >> 8) : w.U8(offset) : w.U8(0) : w.U8(opts(i, 1))
            offset += opts(i, 1)
        Next
        w.U8(&HFF)
        w.Bytes(New Byte() {11, 0, 0, 0, 0, 0, 2, 0, 0})
        w.Send(net, packetSize)
    End Sub

    ''' <summary>LOGIN7: opens the MariaDB database named in the login (lower case) and acknowledges.</summary>
    Private Sub Login(ByVal m As Byte())
        ' Only the database name and the requested packet size are read, and user name and
        ' password are ignored, so every login connects with the same MariaDB settings, unlike SQL
        ' Server, which rejects bad credentials with error 18456.
        Dim database As String = Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, 68), BitConverter.ToUInt16(m, 70) * 2)
        Dim wanted As Integer = BitConverter.ToInt32(m, 8)
        Dim w As New TdsWriter
        Try
            Dim csb As New MySqlConnectionStringBuilder(MariaDbBasis)
            csb.AllowUserVariables = True
            csb.ConvertZeroDateTime = True
            If database <> "" Then csb.Database = database.ToLowerInvariant()
            db = New MySqlConnection(csb.ConnectionString)
            db.Open()
        Catch ex As Exception
            w.ErrorToken(4060, 14, "Cannot open database """ & database & """ requested by the login (MariaDB: " & ex.Message & ")", "")
            w.Done(DONE, DONE_ERROR, 0, 0)
            w.Send(net, packetSize)
            Return
        End Try
        w.EnvChange(1, database, "master")
        w.EnvCollation()
        w.EnvChange(2, "us_english", "")
        w.LoginAck()
        If wanted >= 512 AndAlso wanted <= 32767 Then
            w.EnvChange(4, wanted.ToString(), packetSize.ToString())
            packetSize = wanted
        End If
        w.Done(DONE, 0, 0, 0)
        w.Send(net, packetSize)
    End Sub

    Private Sub ApplyOptions(ByVal text As String)
        For Each o As Match In OptionRx.Matches(text)
            Dim isOn As Boolean = o.Groups(2).Value.ToUpperInvariant() = "ON"
            If o.Groups(1).Value.ToUpperInvariant() = "FMTONLY" Then fmtOnly = isOn Else browse = isOn
        Next
    End Sub

    ''' <summary>SQL batch: ALL_HEADERS, then the text in UCS-2.</summary>
    Private Sub Batch(ByVal m As Byte())
        Dim hdr As Integer = BitConverter.ToInt32(m, 0)
        Dim w As New TdsWriter
        ExecuteText(w, Encoding.Unicode.GetString(m, hdr, m.Length - hdr), Nothing, False)
        w.Send(net, packetSize)
    End Sub

    ''' <summary>RPC: sp_executesql (ProcID 10 or by name) or a named procedure with its parameters.</summary>
    Private Sub Rpc(ByVal m As Byte())
        Dim r As New TdsReader(m, BitConverter.ToInt32(m, 0))
        Dim nameLen As Integer = r.U16()
        Dim name As String
        If nameLen = &HFFFF Then
            Dim procId As Integer = r.U16()
            name = If(procId = 10, "sp_executesql", "ProcID " & procId)
        Else
            name = r.UStr(nameLen)
        End If
        r.U16() ' option flags
        Dim w As New TdsWriter
        Dim pars As New List(Of RpcParam)
        Dim proc As String = SqlText.ProcedureName(name)
        Try
            ' Reading stops at the first 0xFE or 0xFF byte, so of several RPCs in one request only
            ' the first runs, while SQL Server runs each of them.
            While Not r.Eof AndAlso r.Peek() < &HFE ' &HFF/&HFE: a further RPC in the same batch (not sent here)
                Dim p As New RpcParam
                p.Name = r.UStr(r.U8())
                p.Status = r.U8()
                p.Type = TdsType.ReadInfo(r)
                p.Value = p.Type.ReadValue(r)
                pars.Add(p)
            End While
        Catch ex As Exception
            w.ErrorFrom(ex, proc)
            w.Done(DONEPROC, DONE_ERROR, 0, 0)
            w.Send(net, packetSize)
            Return
        End Try
        If proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            ExecuteText(w, CStr(pars(0).Value), pars.Skip(2).ToList(), True)
        Else
            CallProcedure(w, proc, pars)
        End If
        w.Send(net, packetSize)
    End Sub

    ''' <summary>Runs T-SQL text (a batch, or sp_executesql with its @-parameters) on MariaDB.</summary>
    Private Sub ExecuteText(ByVal w As TdsWriter, ByVal text As String, ByVal pars As List(Of RpcParam), ByVal rpc As Boolean)
        Dim endToken As Integer = If(rpc, DONEPROC, DONE)
        ' SET FMTONLY / NO_BROWSETABLE before the statement hold for it, those after it for the next batches;
        ' inside sp_executesql they end with the call, as on SQL Server
        Dim oldFmtOnly As Boolean = fmtOnly, oldBrowse As Boolean = browse
        Dim lead As Match = LeadRx.Match(text)
        ApplyOptions(lead.Value)
        text = text.Substring(lead.Length)
        Dim tail As Match = TailRx.Match(text)
        If tail.Success Then text = text.Substring(0, tail.Index)
        Try
            Dim affected As Integer = -1
            ' with FMTONLY on, SQL Server only describes the result of a SELECT and changes nothing
            If text.Trim() <> "" AndAlso (Not fmtOnly OrElse text.TrimStart().StartsWith("select", StringComparison.OrdinalIgnoreCase)) Then
                ' The SELECT still runs on MariaDB and WriteResults only drops its rows, whereas
                ' SQL Server under FMTONLY executes nothing.
                Using cmd As New MySqlCommand(SqlText.Translate(text), db)
                    If pars IsNot Nothing Then
                        For Each p As RpcParam In pars
                            cmd.Parameters.AddWithValue(p.Name, p.Value)
                        Next
                    End If
                    Using rd As MySqlDataReader = cmd.ExecuteReader()
                        WriteResults(w, rd, If(rpc, DONEINPROC, DONE))
                        rd.Close()
                        affected = rd.RecordsAffected
                    End Using
                End Using
            End If
            If rpc Then
                If affected >= 0 Then w.Done(DONEINPROC, DONE_MORE Or DONE_COUNT, 0, affected)
                w.ReturnStatus(0)
                w.Done(DONEPROC, 0, 0, 0)
            Else
                w.Done(DONE, If(affected >= 0, DONE_COUNT, 0), 0, Math.Max(0, affected))
            End If
        Catch ex As Exception
            w.ErrorFrom(ex, If(rpc, "sp_executesql", ""))
            w.Done(endToken, DONE_ERROR, 0, 0)
        End Try
        If tail.Success Then ApplyOptions(tail.Value)
        If rpc Then fmtOnly = oldFmtOnly : browse = oldBrowse
    End Sub

    ''' <summary>
    ''' Calls the MariaDB procedure of that name. Its parameters (information_schema, in declared order) are
    ''' filled by name from the client's @-parameters; missing ones get NULL. OUT/INOUT parameters go through user
    ''' variables and come back as RETURNVALUE tokens for the client's output parameters, after RETURNSTATUS 0.
    ''' </summary>
    Private Sub CallProcedure(ByVal w As TdsWriter, ByVal proc As String, ByVal pars As List(Of RpcParam))
        Try
            Dim names As New List(Of String), modes As New List(Of String)
            Using c As New MySqlCommand("SELECT PARAMETER_NAME, PARAMETER_MODE FROM information_schema.PARAMETERS " &
                    "WHERE SPECIFIC_SCHEMA = DATABASE() AND SPECIFIC_NAME = @n AND ROUTINE_TYPE = 'PROCEDURE' " &
                    "AND ORDINAL_POSITION > 0 ORDER BY ORDINAL_POSITION", db)
                c.Parameters.AddWithValue("@n", proc)
                Using rd As MySqlDataReader = c.ExecuteReader()
                    While rd.Read()
                        names.Add(rd.GetString(0)) : modes.Add(rd.GetString(1))
                    End While
                End Using
            End Using
            For Each p As RpcParam In pars
                If Not names.Contains(p.BareName, StringComparer.OrdinalIgnoreCase) Then
                    Throw New TdsException(8145, p.Name & " is not a parameter for procedure " & proc & ".")
                End If
            Next

            Dim outVals As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            Dim affected As Integer = -1
            Using cmd As New MySqlCommand("", db)
                Dim args As New List(Of String), outs As New List(Of Integer), sets As New StringBuilder
                For i As Integer = 0 To names.Count - 1
                    Dim n As String = names(i)
                    Dim p As RpcParam = pars.FirstOrDefault(Function(x) x.BareName.Equals(n, StringComparison.OrdinalIgnoreCase))
                    ' A parameter the client leaves out is passed as NULL, where SQL Server raises
                    ' error 201 for a missing parameter that has no default.
                    cmd.Parameters.AddWithValue("@a" & i, If(p Is Nothing, DBNull.Value, p.Value))
                    If modes(i) = "IN" Then
                        args.Add("@a" & i)
                    Else
                        sets.Append("SET @_o" & i & " = @a" & i & ";")
                        args.Add("@_o" & i)
                        outs.Add(i)
                    End If
                Next
                If sets.Length > 0 Then
                    cmd.CommandText = sets.ToString()
                    cmd.ExecuteNonQuery()
                End If
                cmd.CommandText = "CALL `" & proc.Replace("`", "``") & "`(" & String.Join(", ", args) & ")"
                Using rd As MySqlDataReader = cmd.ExecuteReader()
                    WriteResults(w, rd, DONEINPROC)
                    rd.Close()
                    affected = rd.RecordsAffected
                End Using
                If outs.Count > 0 Then
                    cmd.CommandText = "SELECT " & String.Join(", ", outs.Select(Function(i) "@_o" & i))
                    Using rd As MySqlDataReader = cmd.ExecuteReader()
                        rd.Read()
                        For k As Integer = 0 To outs.Count - 1
                            outVals(names(outs(k))) = rd.GetValue(k)
                        Next
                    End Using
                End If
            End Using

            If affected > 0 Then w.Done(DONEINPROC, DONE_MORE Or DONE_COUNT, 0, affected)
            ' Always 0, while SQL Server returns the procedure's RETURN value.
            w.ReturnStatus(0)
            For i As Integer = 0 To pars.Count - 1
                Dim p As RpcParam = pars(i)
                If (p.Status And 1) <> 0 Then
                    Dim v As Object = p.Value ' a parameter the procedure only reads comes back unchanged
                    If outVals.ContainsKey(p.BareName) Then v = outVals(p.BareName)
                    w.ReturnValue(i, p, v)
                End If
            Next
            w.Done(DONEPROC, 0, 0, 0)
        Catch ex As Exception
            w.ErrorFrom(ex, proc)
            w.Done(DONEPROC, DONE_ERROR, 0, 0)
        End Try
    End Sub

    ''' <summary>Every result set of the reader: COLMETADATA, in browse mode TABNAME and COLINFO, the rows, a DONE.</summary>
    Private Sub WriteResults(ByVal w As TdsWriter, ByVal rd As MySqlDataReader, ByVal doneToken As Integer)
        Do
            If rd.FieldCount > 0 Then
                Dim cols As DataRowCollection = rd.GetSchemaTable().Rows
                Dim types(cols.Count - 1) As TdsType
                w.U8(&H81) : w.U16(cols.Count)
                For i As Integer = 0 To cols.Count - 1
                    types(i) = TdsType.ForColumn(cols(i))
                    ' nullable (always: the types here are the nullable ones, INTN etc., which carry a length) and updatable
                    Dim flags As Integer = &H1 Or &H8
                    ' Every column is reported nullable and updatable, while SQL Server reports
                    ' each column's real nullability.
                    If Equals(cols(i)("IsAutoIncrement"), True) Then flags = flags Or &H10
                    w.I32(0) : w.U16(flags)
                    types(i).WriteInfo(w)
                    w.BStr(CStr(cols(i)("ColumnName")))
                Next
                If browse Then WriteBrowseInfo(w, cols)
                Dim n As Long = 0
                If Not fmtOnly Then
                    While rd.Read()
                        w.U8(&HD1)
                        For i As Integer = 0 To types.Length - 1
                            types(i).WriteValue(w, rd.GetValue(i))
                        Next
                        n += 1
                    End While
                End If
                w.Done(doneToken, DONE_MORE Or DONE_COUNT, CMD_SELECT, n)
            End If
        Loop While rd.NextResult()
    End Sub

    ''' <summary>TABNAME (the base tables) and COLINFO (table, key flag and base name of each column).</summary>
    Private Sub WriteBrowseInfo(ByVal w As TdsWriter, ByVal cols As DataRowCollection)
        Dim tables As New List(Of String)
        Dim tab As New TdsWriter, info As New TdsWriter
        For i As Integer = 0 To cols.Count - 1
            Dim table As String = Convert.ToString(cols(i)("BaseTableName"))
            Dim baseName As String = Convert.ToString(cols(i)("BaseColumnName"))
            Dim name As String = CStr(cols(i)("ColumnName"))
            If table <> "" AndAlso Not tables.Contains(table) Then
                tables.Add(table)
                tab.U8(1) : tab.UsStr(table)
            End If
            Dim status As Integer = 0
            If table = "" Then status = status Or 4
            If Equals(cols(i)("IsKey"), True) Then status = status Or 8
            If baseName <> "" AndAlso baseName <> name Then status = status Or &H20
            info.U8(i + 1) : info.U8(If(table = "", 0, tables.IndexOf(table) + 1)) : info.U8(status)
            If (status And &H20) <> 0 Then info.BStr(baseName)
        Next
        w.Token(&HA4, tab)
        w.Token(&HA5, info)
    End Sub
End Class
