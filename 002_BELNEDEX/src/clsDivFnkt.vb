' Produces document keys that end in a check digit, and stores files as binary columns in SQL
' Server rows. Generate_Key takes a number from the key table, adds the current year and calls
' Pruefziffer for the last character. The Save_ functions share one pattern: read the whole file
' into a byte array, fill a DataSet through a SqlDataAdapter, set the binary column on the matched
' or new row, and write it back with commands that SqlCommandBuilder derives from the SELECT.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.IO
Public Class clsDivFnkt

    ''' <summary>
    ''' The key is "OFFEDK", "000", the four-digit year, the number zero-padded to eight digits and
    ''' one check digit, 22 characters in all. For number 42 the number part is "00000042".
    ''' </summary>
    Public Function Generate_Key() As String
        Dim mk As New edokadb.clsMyKey_Tabelle
        Dim sResult As String
        Dim ikey As Long
        Dim sTemp As String

        ' The provider must be set and the connection opened before get_dbkey is called, and the
        ' connection is closed again straight after.
        mk.cpMainConnectionProvider = conn_edoka
        conn_edoka.OpenConnection()
        ikey = mk.get_dbkey("dokument")
        conn_edoka.CloseConnection(False)
        sResult = "OFFEDK" & "000"
        ' Str puts a leading space before non-negative numbers, so each of these loops strips it
        ' before the text is appended.
        sTemp = Str(Year(Now))
        While Left(sTemp, 1) = " "
            sTemp = Right(sTemp, Len(sTemp) - 1)
        End While
        sResult = sResult & sTemp
        sTemp = Str(ikey)
        While Left(sTemp, 1) = " "
            sTemp = Right(sTemp, Len(sTemp) - 1)
        End While
        ' Padding only lengthens the text. A number with more than eight digits is appended in
        ' full, which makes the key longer and shifts the 15-character window used for the check
        ' digit.
        Do While Len(sTemp) < 8
            sTemp = "0" & sTemp
        Loop
        sResult = sResult & sTemp
        ' The last 15 characters are "000", the year and the eight digits, so the letters of the
        ' prefix never enter the check digit.
        sTemp = Pruefziffer(Right(sResult, 15))
        While Left(sTemp, 1) = " "
            sTemp = Right(sTemp, Len(sTemp) - 1)
        End While
        sResult = sResult & sTemp
        Generate_Key = sResult
    End Function

    ''' <summary>
    ''' Computes one check digit from a string of digits through a carry: each digit picks the next
    ''' carry from TMat, and tAltern maps the final carry. The result comes from Str, so it carries
    ''' a leading space.
    ''' </summary>
    Public Function Pruefziffer(ByVal Zahl As String) As String
        Dim TMat(9, 9), tAltern(9), i, j, k, n As Integer
        Dim tZeile As String
        Dim nZahl As String

        tZeile = "0,9,4,6,8,2,7,1,3,5"
        ' erst die Tabelle:
        nZahl = tZeile
        ' Row j is the base row rotated left by j places, because the first digit is cut off with
        ' its comma and appended at the end. As a result, TMat(j, i) equals the base digit at
        ' position (i + j) mod 10.
        For j = 0 To 9
            For i = 0 To 9
                TMat(j, i) = Mid(nZahl, i * 2 + 1, 1)
            Next i
            tZeile = Left(nZahl, 1)
            nZahl = Right(nZahl, Len(nZahl) - 2)
            nZahl = nZahl + "," + tZeile
        Next j

        ' Jetzt die alternierenden Abstände der Algorithmus
        tAltern(0) = 0
        ' Together with tAltern(0) = 0, this gives tAltern(k) = (10 - k) mod 10, so k plus the
        ' check digit is always 0 or 10.
        tAltern(1) = 9
        tAltern(2) = 8
        tAltern(3) = 7
        tAltern(4) = 6
        tAltern(5) = 5
        tAltern(6) = 4
        tAltern(7) = 3
        tAltern(8) = 2
        tAltern(9) = 1

        k = 0
        ' Val turns a non-digit character into 0. Example for "12": k starts at 0, digit 1 gives
        ' TMat(1, 0) = 9, digit 2 gives TMat(2, 9) = 9, and tAltern(9) yields " 1".
        For j = 1 To Len(Zahl)
            n = Val(Mid(Zahl, j, 1))
            k = TMat(n, k)
        Next

        Pruefziffer = Str(tAltern(k))

    End Function
    ''' <summary>
    ''' Stores a file's bytes in the doks row for the id and inserts the row when none matches. When
    ''' barcodekleberdokument is set, the lookup key has OFFEDK replaced with ImportPraefix. The
    ''' digit after the method name in the log shows which step failed: 0 for reading or storing, 1
    ''' for setup or opening the file, 2 for deleting it.
    ''' </summary>
    Public Function Save_To_DB(ByVal sDokumentID As String, ByVal sDokumentName As String, ByVal barcodekleberdokument As Boolean) As Boolean

        Dim vSelectStatement As String = "Select * from doks where dokumentid=@dokumentid"
        Dim sKey As String = sDokumentID
        If (barcodekleberdokument) Then
            sKey = sDokumentID.Replace("OFFEDK", ImportPraefix)
        End If
        Try

            Dim sqlConnection As New SqlConnection()
            Dim sqlDataAdapter As New SqlDataAdapter(vSelectStatement, sqlConnection)
            sqlDataAdapter.SelectCommand.Parameters.AddWithValue("@dokumentid", sKey)
            Dim sqlCommandBuilder As New SqlCommandBuilder(sqlDataAdapter)
            Dim sqlDataSet As New DataSet()

            'Open the image to be stored in the database
            Dim fs As New FileStream(sDokumentName, FileMode.Open, FileAccess.Read)
            ' The upper bound is Length - 1, so an empty file gives a zero-length array.
            Dim imgByteArr(fs.Length - 1) As Byte
            Try
                fs.Read(imgByteArr, 0, fs.Length)
                fs.Close()

                sqlConnection.ConnectionString = sConnectionString_edoka
                sqlConnection.Open()
                sqlDataAdapter.Fill(sqlDataSet, "docs")

                Dim r As DataRow

                ' Positions follow the SELECT *: column 0 holds the id and column 1 holds the
                ' bytes.
                If sqlDataSet.Tables(0).Rows.Count = 0 Then
                    r = sqlDataSet.Tables(0).NewRow
                    r(0) = sDokumentID
                    r(1) = imgByteArr
                    sqlDataSet.Tables(0).Rows.Add(r)
                    sqlDataAdapter.Update(sqlDataSet, "docs")
                Else
                    r = sqlDataSet.Tables(0).Rows(0)
                    r(1) = imgByteArr
                    sqlDataAdapter.Update(sqlDataSet, "docs")

                End If
                ' The file is deleted only after Update succeeded. Clearing its attributes first
                ' allows read-only files to be deleted. A failed delete is logged, but the method
                ' still returns True.
                If Params.DeleteOriginalfiles = 1 Then
                    Try
                        File.SetAttributes(sDokumentName, FileAttributes.Normal)
                    Catch
                    End Try
                    Try
                        File.Delete(sDokumentName)
                    Catch ex2 As Exception
                        PrintOut("clsDivFnkt.Save_To_DB()." & "2" & ex2.Message, EventLogEntryType.Error)
                    End Try
                End If
            Catch ex1 As Exception

                PrintOut("clsDivFnkt.Save_To_DB()." & "0" & ex1.Message, EventLogEntryType.Error)
                fs.Close()
                sqlConnection.Close()
                Return (False)
            End Try
            fs = Nothing
            sqlDataSet = Nothing
            sqlDataAdapter = Nothing
            sqlConnection.Close()
            sqlConnection = Nothing
            Return (True)

        Catch ex As Exception
            PrintOut("clsDivFnkt.Save_To_DB()." & "1" & ex.Message, EventLogEntryType.Error)
            Return (False)
        End Try

    End Function
    ''' <summary>
    ''' Same pattern as Save_To_DB, applied to the bl_scan row with the given nreintrag, with the
    ''' bytes going to column index 22.
    ''' </summary>
    Public Function Save_blscan_To_DB(ByVal nreintrag As Integer, ByVal sdokumentname As String) As Boolean

        Dim vSelectStatement As String = "Select * from bl_scan where nreintrag=" + nreintrag.ToString
        Try

            Dim sqlConnection As New SqlConnection()
            Dim sqlDataAdapter As New SqlDataAdapter(vSelectStatement, sqlConnection)
            Dim sqlCommandBuilder As New SqlCommandBuilder(sqlDataAdapter)
            Dim sqlDataSet As New DataSet()

            'Open the image to be stored in the database
            Dim fs As New FileStream(sdokumentname, FileMode.Open, FileAccess.Read)
            Dim imgByteArr(fs.Length - 1) As Byte
            Try
                fs.Read(imgByteArr, 0, fs.Length)
                fs.Close()

                sqlConnection.ConnectionString = sConnectionString_edoka
                sqlConnection.Open()
                sqlDataAdapter.Fill(sqlDataSet, "docs")

                Dim r As DataRow
                If sqlDataSet.Tables(0).Rows.Count = 0 Then
                    r = sqlDataSet.Tables(0).NewRow
                    r(0) = DokumentID
                    r(22) = imgByteArr
                    sqlDataSet.Tables(0).Rows.Add(r)
                    sqlDataAdapter.Update(sqlDataSet, "docs")
                Else
                    ' Aktualisierung in PDF
                    r = sqlDataSet.Tables(0).Rows(0)
                    r(22) = imgByteArr
                    sqlDataAdapter.Update(sqlDataSet, "docs")

                End If
                If Params.DeleteOriginalfiles = 1 Then
                    Try
                        File.SetAttributes(sdokumentname, FileAttributes.Normal)
                    Catch : End Try
                    Try
                        File.Delete(sdokumentname)
                    Catch ex2 As Exception
                        PrintOut("clsDivFnkt.Save_blscan_To_DB()." & "2" & ex2.Message, EventLogEntryType.Error)
                    End Try
                End If
            Catch ex As Exception

                PrintOut("clsDivFnkt.Save_blscan_To_DB()." & "0" & ex.Message, EventLogEntryType.Error)
                fs.Close()
                sqlConnection.Close()
                Return (False)
            End Try
            fs = Nothing
            sqlDataSet = Nothing
            sqlDataAdapter = Nothing
            sqlConnection.Close()
            sqlConnection = Nothing
            Return (True)

        Catch ex As Exception
            PrintOut("clsDivFnkt.Save_blscan_To_DB()." & "1" & ex.Message, EventLogEntryType.Error)
            Return (False)
        End Try
    End Function
    ''' <summary>
    ''' Writes the file's bytes to column 7 of the import_job row numbered jobid. The row must
    ''' already exist: Rows(0) throws when none matches, and the method then returns False. The
    ''' stream is opened before the Try, so an error while opening the file reaches the caller
    ''' instead of producing False.
    ''' </summary>
    Public Function Save_Indexdata(ByVal jobid As Integer, ByVal datei As String) As Boolean

        Dim vSelectStatement As String = "Select * from import_job where import_jobnr = " & LTrim(Str(jobid))
        Dim sqlConnection As New SqlConnection()
        Dim sqlDataAdapter As New SqlDataAdapter("Select * from import_job where import_jobnr = " & LTrim(Str(jobid)), sqlConnection)
        Dim sqlCommandBuilder As New SqlCommandBuilder(sqlDataAdapter)
        Dim sqlDataSet As New DataSet()

        'Open the image to be stored in the database
        Dim fs As New FileStream(datei, FileMode.Open, FileAccess.Read)
        Dim imgByteArr(fs.Length - 1) As Byte
        Try
            fs.Read(imgByteArr, 0, fs.Length)
            fs.Close()

            sqlConnection.ConnectionString = sConnectionString_journale
            sqlConnection.Open()
            sqlDataAdapter.Fill(sqlDataSet, "docs")

            Dim r As DataRow
            r = sqlDataSet.Tables(0).Rows(0)
            r(7) = imgByteArr
            sqlDataAdapter.Update(sqlDataSet, "docs")
            Return (True)

        Catch ex As Exception

            PrintOut("clsDivFnkt.Save_Indexdata()" & ex.Message, EventLogEntryType.Error)
            Return (False)
        Finally
            fs = Nothing
            sqlDataSet = Nothing
            sqlDataAdapter = Nothing
            sqlConnection.Close()
            sqlConnection = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the folder of the started executable with a trailing backslash, ready for a file
    ''' name to be appended.
    ''' </summary>
    Public Function ApplicationPath() As String

        Return System.IO.Path.GetDirectoryName( _
           System.Reflection.Assembly.GetEntryAssembly.Location) & _
           "\"

    End Function

End Class
