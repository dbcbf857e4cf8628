' Stand-in for Microsoft SQL Server: translates the T-SQL text the programs send as far as MariaDB needs it
' ([names] to `names`, dbo. prefixes dropped, GETDATE/ISNULL renamed). String literals stay as they are.

Public Module SqlText
    Private ReadOnly Renamed As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"GETDATE", "NOW"}, {"ISNULL", "IFNULL"}}

    Public Function Translate(ByVal sql As String) As String
        Dim sb As New StringBuilder
        Dim i As Integer = 0
        While i < sql.Length
            Dim ch As Char = sql(i)
            If ch = "'"c Then
                Dim j As Integer = i + 1
                While j < sql.Length
                    If sql(j) = "'"c Then
                        If j + 1 < sql.Length AndAlso sql(j + 1) = "'"c Then j += 1 Else Exit While
                    End If
                    j += 1
                End While
                j = Math.Min(j + 1, sql.Length)
                sb.Append(sql, i, j - i)
                i = j
            ElseIf ch = "["c Then
                Dim j As Integer = sql.IndexOf("]"c, i)
                If j < 0 Then j = sql.Length
                Dim name As String = sql.Substring(i + 1, j - i - 1)
                i = j + 1
                If Not SkipDbo(name, sql, i) Then sb.Append("`").Append(name.Replace("`", "``")).Append("`")
            ElseIf Char.IsLetter(ch) OrElse ch = "_"c OrElse ch = "@"c Then
                Dim j As Integer = i
                While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse "_@#$".IndexOf(sql(j)) >= 0)
                    j += 1
                End While
                Dim word As String = sql.Substring(i, j - i)
                i = j
                If Not SkipDbo(word, sql, i) Then sb.Append(If(Renamed.ContainsKey(word), Renamed(word), word))
            Else
                sb.Append(ch)
                i += 1
            End If
        End While
        Return sb.ToString()
    End Function

    ''' <summary>True (and i moved past the dot) when the name is the schema prefix dbo.</summary>
    Private Function SkipDbo(ByVal name As String, ByVal sql As String, ByRef i As Integer) As Boolean
        If Not name.Equals("dbo", StringComparison.OrdinalIgnoreCase) OrElse i >= sql.Length OrElse sql(i) <> "."c Then Return False
        i += 1
        Return True
    End Function

    ''' <summary>Procedure name as MariaDB knows it: "dbo.[pr_x]" gives "pr_x".</summary>
    Public Function ProcedureName(ByVal name As String) As String
        Dim parts() As String = name.Replace("[", "").Replace("]", "").Split("."c)
        Return parts(parts.Length - 1).Trim()
    End Function
End Module
