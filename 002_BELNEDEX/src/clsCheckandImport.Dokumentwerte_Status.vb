' Writes the index values of one imported row into the archive database and builds the document's
' initial status chain. Insert_Dokumentwerte reads the row at a given index of the shared
' IndexData table. It combines it with the origin application name in Herkunftsapplikation row 0,
' column 1. Each value goes either to Dokumentwert_Sichern as a "label;value" string with a
' negative field number, or to Update_DokumentColdIndexwert as a cold index value.
' Dokumentstatus_erstellen_und_Status_Setzen creates statuses, reads them back, writes history
' rows through insert_history_status and returns the status number for the intake archive. Every
' database helper works against the shared conn_edoka connection and the class field Dokumentid,
' so Dokumentid must be set before any of them runs.
Partial Public Class clsCheckandImport

    ''' <summary>
    ''' Update des Coldindexwertes eines Dokumentes
    ''' </summary>
    Public Function Update_DokumentColdIndexwert(ByVal dokumentid As String, ByVal Indextyp As Integer, ByVal indexfeld As Integer, ByVal wert As String) As DataTable
        Dim sqlcmd As New SqlClient.SqlCommand
        Dim dtAccess As New DataTable
        Dim sdaAccess As SqlClient.SqlDataAdapter

        ' Runs the stored procedure through a data adapter so that whatever rows it returns come
        ' back as a DataTable. Any failure is rethrown with the procedure name, and the connection
        ' is closed in every case.
        sqlcmd.CommandText = "dbo.SP_Archiv_Update_DokumentColdIndexwert"
        sqlcmd.CommandType = CommandType.StoredProcedure
        conn_edoka.OpenConnection()
        sdaAccess = New SqlClient.SqlDataAdapter(sqlcmd)

        sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", _
        DataRowVersion.Proposed, dokumentid))
        sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@indextyp", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", _
        DataRowVersion.Proposed, Indextyp))
        sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@indexfeld", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", _
        DataRowVersion.Proposed, indexfeld))
        sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@wert", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", _
DataRowVersion.Proposed, wert))

        sqlcmd.Connection = conn_edoka.scoDBConnection
        Try
            sdaAccess.Fill(dtAccess)
            Return dtAccess
        Catch ex As Exception
            Throw New Exception("Dokumenterstellung::Generic_Select::" & sqlcmd.CommandText & "::Error occured." & ex.Message, ex)
        Finally
            sqlcmd.Dispose()
            sdaAccess.Dispose()
            Call conn_edoka.CloseConnection(True)
        End Try
    End Function

    ''' <summary>
    ''' Sichern der Dokumentenwerte im dazugehörigen Dokument
    ''' </summary>
    ''' <param name="datarow">Zeilennummer mit dem Dokument im DataTable</param>
    ''' <returns>
    ''' True bei Erfolg
    ''' </returns>
    Private Function Insert_Dokumentwerte(ByVal datarow As Integer) As Boolean
        ' This is the first column handled by the generic loop below. It drops to 25 only for the
        ' INTRANET, IRIS_FORMS_LSV and DIMENSIONS origins when column 25 is filled.
        Dim coldindexfeld As Integer = 26
        ' This comparison is case-sensitive, unlike the UCase checks further down. UVM rows have a
        ' different column layout and are handled entirely by Insert_Dokumentwerte_UVM.
        If Herkunftsapplikation.Rows(0)(1) = "UVM" Then
            Call Insert_Dokumentwerte_UVM(datarow)
            Exit Function
        End If
        ' Column 17 overrides the origin application name as the "Applikation" value. Otherwise
        ' the name from Herkunftsapplikation is stored under the same field number.
        If Not IndexData.Rows(datarow)(17) = "" Then
            Call Dokumentwert_Sichern("Applikation;" & IndexData.Rows(datarow)(17), -90000)
        Else
            Call Dokumentwert_Sichern("Applikation;" & Herkunftsapplikation.Rows(0)(1), -90000)
        End If
        ' A non-numeric column 21 is stored as an "Archivref." document value. A numeric one goes
        ' to cold index type 1, field 11 instead.
        If Not IndexData.Rows(datarow)(21) = "" Then
            If Not IsNumeric(IndexData.Rows(datarow)(21)) Then
                Call Dokumentwert_Sichern("Archivref.;" & IndexData.Rows(datarow)(21), -90001)
            Else
                Call Update_DokumentColdIndexwert(Dokumentid, 1, 11, IndexData.Rows(datarow)(21))
            End If
        End If

        If Not IndexData.Rows(datarow)(23) = "" Then
            Call Dokumentwert_Sichern("Empfänger MA;" & IndexData.Rows(datarow)(23), -90002)
        End If
        If Not IndexData.Rows(datarow)(24) = "" Then
            Call Dokumentwert_Sichern("Empfänger KST;" & IndexData.Rows(datarow)(24), -90003)
        End If
        ' For FINFOX, column 25 becomes the document's form number. For the three origins checked
        ' next, column 25 is left to the generic loop. Any other origin stores it as "Empfänger
        ' NL".
        If UCase(Herkunftsapplikation.Rows(0)(1)) = "FINFOX" And IndexData.Rows(datarow)(25) <> "" Then
            'AVQ_Auth_Extl_Ref (Formularnummer)
            Call update_dokument_formularnr(Dokumentid, IndexData.Rows(datarow)(25))
        ElseIf Not IndexData.Rows(datarow)(25) = "" Then
            If UCase(Herkunftsapplikation.Rows(0)(1)) = "INTRANET" Or UCase(Herkunftsapplikation.Rows(0)(1)) = "IRIS_FORMS_LSV" Or UCase(Herkunftsapplikation.Rows(0)(1)) = "DIMENSIONS" Then
                coldindexfeld = 25
            Else
                Call Dokumentwert_Sichern("Empfänger NL;" & IndexData.Rows(datarow)(25), -90004)
            End If
        End If

        ' For origins that Canon_Herkunft accepts, the "Stapelkennung" column goes to cold index
        ' type 2, field 11. The "ersteller" column goes to both fields 13 and 14.
        If Canon_Herkunft(Herkunftsapplikation.Rows(0)(1)) Then
            Call Update_DokumentColdIndexwert(Dokumentid, 2, 11, IndexData.Rows(datarow)("Stapelkennung"))
            Call Update_DokumentColdIndexwert(Dokumentid, 2, 13, IndexData.Rows(datarow)("ersteller"))
            Call Update_DokumentColdIndexwert(Dokumentid, 2, 14, IndexData.Rows(datarow)("ersteller"))
        End If
        Dim i As Integer
        ' Field numbers count down from -90005 as the column index grows. Column 25 gives -90005 -
        ' 0 = -90005, column 26 gives -90006, and column 30 gives -90010. An exception for a
        ' single column, such as a DBNull that cannot be compared with "", is swallowed and the
        ' loop continues with the next column.
        For i = coldindexfeld To IndexData.Columns.Count - 1
            Try
                If Not IndexData.Rows(datarow)(i) = "" Then
                    Dim pattern As String = IndexData.Rows(datarow)(i)
                    ' A value with no ";" or with ";" at position 0 gets the column name, with "_"
                    ' as " ", as its label. A value that already reads "label;value" is stored
                    ' unchanged.
                    If pattern.IndexOf(";") < 1 Then
                        pattern = IndexData.Columns(i).ColumnName.Replace("_", " ")
                        pattern = pattern & ";" & IndexData.Rows(datarow)(i)
                        Call Dokumentwert_Sichern(pattern, -90005 - (i - 25))
                    Else
                        Call Dokumentwert_Sichern(IndexData.Rows(datarow)(i), -90005 - (i - 25))
                    End If
                End If
            Catch
            End Try
        Next
    End Function

    ''' <summary>
    ''' Reads the UVM column layout. In it, the archive reference is in column 24, the three
    ''' recipients are in columns 26 to 28, and columns 21 to 23 carry fixed labels under fields
    ''' -90005 to -90007.
    ''' </summary>
    Private Function Insert_Dokumentwerte_UVM(ByVal datarow As Integer) As Boolean
        Call Dokumentwert_Sichern("Applikation;" & Herkunftsapplikation.Rows(0)(1), -90000)
        ' Same rule as the general case: non-numeric values become an "Archivref." document value,
        ' and numeric ones go to cold index type 1, field 11.
        If Not IndexData.Rows(datarow)(24) = "" Then
            If Not IsNumeric(IndexData.Rows(datarow)(24)) Then
                Call Dokumentwert_Sichern("Archivref.;" & IndexData.Rows(datarow)(24), -90001)
            Else
                Call Update_DokumentColdIndexwert(Dokumentid, 1, 11, IndexData.Rows(datarow)(24))
            End If
        End If
        If Not IndexData.Rows(datarow)(21) = "" Then
            Call Dokumentwert_Sichern("Person_Nr_Kunde;" & IndexData.Rows(datarow)(21), -90005)
        End If
        If Not IndexData.Rows(datarow)(22) = "" Then
            Call Dokumentwert_Sichern("Person_Name_Kunde;" & IndexData.Rows(datarow)(22), -90006)
        End If
        If Not IndexData.Rows(datarow)(23) = "" Then
            Call Dokumentwert_Sichern("AVQ_AUTH_EXTL_REF;" & IndexData.Rows(datarow)(23), -90007)
        End If
        If Not IndexData.Rows(datarow)(26) = "" Then
            Call Dokumentwert_Sichern("Empfänger MA;" & IndexData.Rows(datarow)(26), -90002)
        End If
        If Not IndexData.Rows(datarow)(27) = "" Then
            Call Dokumentwert_Sichern("Empfänger KST;" & IndexData.Rows(datarow)(27), -90003)
        End If
        If Not IndexData.Rows(datarow)(28) = "" Then
            Call Dokumentwert_Sichern("Empfänger NL;" & IndexData.Rows(datarow)(28), -90004)
        End If
        Dim i As Integer
        ' The generic loop starts after the fixed UVM columns. Column 29 maps to -90007 - (29 -
        ' 28) = -90008 and column 31 to -90010, so these field numbers continue below the -90007
        ' used for column 23.
        For i = 29 To IndexData.Columns.Count - 1
            Try
                If Not IndexData.Rows(datarow)(i) = "" Then
                    Dim pattern As String = IndexData.Rows(datarow)(i)
                    ' As in the general case, a value with no ";" or a leading ";" is given the
                    ' column name as its label, with underscores turned into spaces.
                    If pattern.IndexOf(";") < 1 Then
                        pattern = IndexData.Columns(i).ColumnName.Replace("_", " ")
                        pattern = pattern & ";" & IndexData.Rows(datarow)(i)
                        Call Dokumentwert_Sichern(pattern, -90007 - (i - 28))
                    Else
                        Call Dokumentwert_Sichern(IndexData.Rows(datarow)(i), -90007 - (i - 28))
                    End If
                End If
            Catch
            End Try
        Next
    End Function

    ''' <summary>
    ''' Stores one "label;value" string under a field number for the current Dokumentid. It opens
    ''' and closes the shared connection object directly, so it relies on that connection being
    ''' closed when called. Errors are rethrown with the procedure name.
    ''' </summary>
    Public Sub Dokumentwert_Sichern(ByVal wert As String, ByVal feldnr As Integer)
        Dim sqlcmd As New SqlClient.SqlCommand

        sqlcmd.CommandText = "dbo.SP_Dokument_Information_Wert"
        sqlcmd.CommandType = CommandType.StoredProcedure

        sqlcmd.Connection = conn_edoka.scoDBConnection
        sqlcmd.Connection.Open()

        Try
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", _
            DataRowVersion.Proposed, Dokumentid))
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@vorlagenfeldnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", _
            DataRowVersion.Proposed, feldnr))
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@value", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", _
            DataRowVersion.Proposed, wert))
            sqlcmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw New Exception("Dokument_Information_Wert::" & sqlcmd.CommandText & "::Error occured." & ex.Message, ex)
        Finally
            sqlcmd.Connection.Close()
            sqlcmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Erstellen der Dokumentstatus für das Dokument
    ''' </summary>
    ''' <param name="datarow">Zeile mit dem Dokument im DataTable</param>
    ''' <returns>
    ''' Statusnummer für das Eingangsarchiv
    ''' </returns>
    Private Function Dokumentstatus_erstellen_und_Status_Setzen(ByVal datarow As Integer, ByVal erstellen As Boolean, Optional ByVal BLKunde As Integer = 0) As Integer
        Dim eingangsarchiv_statusnr As Integer
        Dim dt_Status As DataTable
        Dim z As Integer
        ' The history timestamps start five seconds in the past and advance one second per status
        ' row. This gives each history entry a distinct, ascending time.
        Dim datumzeit As DateTime = DateAdd(DateInterval.Second, -5, Now)
        Dim eingangsarchiv_setzen As Boolean = False
        ' When erstellen is False, no statuses are created and only the existing ones are read and
        ' recorded.
        If erstellen Then
            Call Create_Dokumentstatus(datarow, BLKunde)
            Dim isQRCode As Boolean = False
            Try
                ' A missing "qrcode" column, or a value that cannot be compared with "", throws
                ' here. Both cases are treated as "no QR code".
                isQRCode = Not (IndexData.Rows(datarow)("qrcode") = "")
            Catch ex As Exception
                isQRCode = False
            End Try
            ' The extra status is created for the "SP" origin, or for a Canon origin whose row
            ' carries a QR code.
            If herkunftsapplikation.Rows(0)(1) = "SP" Or (Canon_Herkunft(herkunftsapplikation.Rows(0)(1)) And isQRCode) Then
                Create_Dokumentstatus_Uebersteuerung(datarow, BLKunde)
            End If
        End If

        dt_Status = Get_Dokumentstatus(datarow)

        ' Column 2 of each status row holds its type. Type 3 or type 11 enables writing the
        ' history. Type 11 also sets the class flag Status_Bereit_Zur_Eingangsarchivierung, which
        ' stays True once set.
        For z = 0 To dt_Status.Rows.Count - 1
            Select Case Int32.Parse(dt_Status.Rows(z)(2).ToString)
                Case 3
                    eingangsarchiv_setzen = True
                Case 11
                    eingangsarchiv_setzen = True
                    Status_Bereit_Zur_Eingangsarchivierung = True
            End Select
        Next

        If eingangsarchiv_setzen Then
            ' History rows are written in the order returned, up to and including the first row of
            ' type 3 or 11. Example: for types 1, 3, 5, history is written for the first two rows,
            ' at now-5s and now-4s. The number in column 0 of the second row is returned.
            For z = 0 To dt_Status.Rows.Count - 1
                Call insert_history_status(dt_Status.Rows(z)(0), Dokumentid, Mitarbeiternr, datumzeit)
                datumzeit = DateAdd(DateInterval.Second, 1, datumzeit)
                If dt_Status.Rows(z)(2) = 3 Or dt_Status.Rows(z)(2) = 11 Then
                    eingangsarchiv_statusnr = dt_Status.Rows(z)(0)
                    Exit For
                End If
            Next
        End If

        ' If no row has type 3 or 11, nothing is written and the Integer default 0 is returned.
        Return eingangsarchiv_statusnr
    End Function

    Private Function Create_Dokumentstatus(ByVal datarow As Integer, Optional ByVal blkunde As Integer = 0) As DataTable
        Dim sqlcmd As New SqlClient.SqlCommand
        Dim dtAccess As New DataTable
        Dim sdaAccess As SqlClient.SqlDataAdapter

        sqlcmd.CommandText = "dbo.sp_dokumentberabeigung_status_erstellen"
        sqlcmd.CommandType = CommandType.StoredProcedure
        sdaAccess = New SqlClient.SqlDataAdapter(sqlcmd)

        sqlcmd.Connection = conn_edoka.scoDBConnection
        Try
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", _
            DataRowVersion.Proposed, Dokumentid))
            ' The flags passed to the procedure are 0 or 1. @bck follows the class field
            ' bckstatussequenz, and @blsequenz is 1 for any non-zero blkunde.
            If Not bckstatussequenz Then
                sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@bck", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", _
            DataRowVersion.Proposed, 0))
            Else
                sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@bck", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", _
    DataRowVersion.Proposed, 1))
            End If
            If blkunde = 0 Then
                sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@blsequenz", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", _
                DataRowVersion.Proposed, 0))
            Else
                sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@blsequenz", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", _
                DataRowVersion.Proposed, 1))
            End If
            sdaAccess.Fill(dtAccess)
            Return dtAccess
        Catch ex As Exception
            Throw New Exception("Dokument_Information_Wert::" & sqlcmd.CommandText & "::Error occured." & ex.Message, ex)
        Finally
            Call conn_edoka.CloseConnection(True)
            sqlcmd.Dispose()
            sdaAccess.Dispose()
        End Try
    End Function

    Private Function Create_Dokumentstatus_Uebersteuerung(ByVal datarow As Integer, Optional ByVal blkunde As Integer = 0) As DataTable
        Dim sqlcmd As New SqlClient.SqlCommand
        Dim dtAccess As New DataTable
        Dim sdaAccess As SqlClient.SqlDataAdapter

        sqlcmd.CommandText = "dbo.sp_dokument_status_import_erstellen"
        sqlcmd.CommandType = CommandType.StoredProcedure
        sdaAccess = New SqlClient.SqlDataAdapter(sqlcmd)

        sqlcmd.Connection = conn_edoka.scoDBConnection
        Try
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", _
            DataRowVersion.Proposed, Dokumentid))
            ' Adds a status of type 11 under the fixed employee number 9998. If Get_Dokumentstatus
            ' returns this status, the caller treats the document as ready for the intake archive.
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@statustyp", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", _
DataRowVersion.Proposed, 11))
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@mitarbeiternr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", _
DataRowVersion.Proposed, 9998))

            sdaAccess.Fill(dtAccess)
            Return dtAccess
        Catch ex As Exception
            Throw New Exception("sp_dokument_status_import_erstellen::" & sqlcmd.CommandText & "::Error occured." & ex.Message, ex)
        Finally
            Call conn_edoka.CloseConnection(True)
            sqlcmd.Dispose()
            sdaAccess.Dispose()
        End Try
    End Function

    Private Function Get_Dokumentstatus(ByVal datarow As Integer) As DataTable
        Dim sqlcmd As New SqlClient.SqlCommand
        Dim dtAccess As New DataTable
        Dim sdaAccess As SqlClient.SqlDataAdapter

        sqlcmd.CommandText = "dbo.sp_edoka_import_get_dokumentstatus"
        sqlcmd.CommandType = CommandType.StoredProcedure
        sdaAccess = New SqlClient.SqlDataAdapter(sqlcmd)

        sqlcmd.Connection = conn_edoka.scoDBConnection
        Try
            ' The procedure is filtered only by Dokumentid. The rows it returns are what the
            ' status loops in Dokumentstatus_erstellen_und_Status_Setzen work through.
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Dokumentid))
            sdaAccess.Fill(dtAccess)
            Return dtAccess
        Catch ex As Exception
            Throw New Exception("Dokument_Information_Wert::" & sqlcmd.CommandText & "::Error occured." & ex.Message, ex)
        Finally
            Call conn_edoka.CloseConnection(True)
            sqlcmd.Dispose()
            sdaAccess.Dispose()
        End Try
    End Function

    Private Function Get_EDOKA_Mitarbeiter(ByVal datarow As Integer) As Integer
        ' An empty column 14 falls back to the employee number in Herkunftsapplikation row 0,
        ' column 2. The same fallback applies when the lookup finds no employee.
        If IndexData.Rows(datarow)(14) = "" Then
            Return Herkunftsapplikation.Rows(0)(2)
        End If
        Dim oTGNummer As New edokadb.clsMyMitarbeiter
        oTGNummer.cpMainConnectionProvider = conn_edoka
        ' Column 14 is the lookup key for the employee query. On a match, the first column of the
        ' first result row is returned.
        oTGNummer.xtgnummer = IndexData.Rows(datarow)(14)
        Dim dt As DataTable = oTGNummer.SelectWithTGNummer()
        If dt.Rows.Count = 0 Then
            Return Herkunftsapplikation.Rows(0)(2)
        Else
            Return dt.Rows(0)(0)
        End If
    End Function

    Public Sub insert_history_status(ByVal statusnr As Integer, ByVal dokumentid As String, ByVal Verantwortlicher As Integer, ByVal datumzeit As Date)
        Try
            Dim oStatushistory As New edokadb.clsStatushistory
            Dim oKey_Tabelle As New edokadb.clsMyKey_Tabelle
            oKey_Tabelle.cpMainConnectionProvider = conn_edoka
            ' The next primary key comes from the key table entry "statushistory". It is narrowed
            ' to Integer with CInt, which throws inside this Try on overflow, so the insert is
            ' skipped and the error is logged.
            Dim iNextKey As Long = oKey_Tabelle.get_dbkey("statushistory")
            oStatushistory.cpMainConnectionProvider = conn_edoka
            oStatushistory.iStatushistorynr = CInt(iNextKey)
            oStatushistory.iStatus = statusnr
            oStatushistory.iMandantnr = 1
            ' The mutator is the class field Mitarbeiternr. The Verantwortlicher parameter is used
            ' only as the responsible person.
            oStatushistory.iMutierer = Mitarbeiternr
            oStatushistory.bAktiv = True
            oStatushistory.daErstellt_am = datumzeit
            oStatushistory.daMutiert_am = datumzeit
            oStatushistory.sDokumentid = dokumentid
            oStatushistory.iVerantwortlich = Verantwortlicher

            ' An error while opening or closing the connection is ignored so that the insert is
            ' still attempted. Failures of the insert itself are logged through PrintOut and not
            ' rethrown, so callers never see them.
            Try
                conn_edoka.OpenConnection()
            Catch
            End Try

            Call oStatushistory.Insert()
            Try
                conn_edoka.CloseConnection(True)
            Catch
            End Try
            oKey_Tabelle.Dispose()
            oStatushistory.Dispose()
        Catch ex As Exception
            Call PrintOut("clsCheckandImport.insert_history_status()" & ex.Message, EventLogEntryType.Error)
        End Try
    End Sub

    Private Function Delete_Dokument(ByVal datarow As Integer) As Boolean
        ' Returns exactly the result of Dokument_Loeschen for the current Dokumentid and row.
        If Dokument_Loeschen(Dokumentid, datarow) Then 'Damit die fehlerhaften Dokument, die nicht existierende Werte haben nicht immer wieder gecheckt werden. Warum sie als fehlerhaft missinterpretiert werden, ist nicht erfasst worden.
            Return True
        Else
            Return False
        End If
    End Function

End Class
