' Maps one row of the document status table onto typed SqlTypes fields and moves it to and from
' SQL Server through five stored procedures: insert, update, delete, select one, and select all.
' Each data method builds a new SqlCommand from the fields and opens the inherited connection only
' if this instance created it; otherwise it attaches any pending transaction of the connection
' provider. It then executes the command, reads the @iErrorCode output, and throws if that code is
' not zero. Insert writes the generated key back into m_iDokument_statusnr, and SelectOne copies
' the first returned row into the fields, so the usual order is: set the key, call SelectOne,
' change properties, then call Update. Every failure is rethrown as a new Exception that names the
' class and method, with the original as the inner exception.
Imports System.Data.SqlClient
Namespace edokadb
    Public Class clsDokument_status
        Inherits clsDBInteractionBase

        ''' <summary>
        ''' Every column value is held as a SqlTypes structure rather than a plain .NET type, so a
        ''' database NULL can be represented as SqlBoolean.Null, SqlInt32.Null and so on. These
        ''' values go straight into SqlParameter values and come back from SelectOne in the same
        ''' form.
        ''' </summary>
        Private m_bDokument_bearbeitung_moeglich As SqlTypes.SqlBoolean
        Private m_bFolgestatus_durch_anderen_verantwortlichen As SqlTypes.SqlBoolean
        Private m_bDokument_ausgangsarchivierung As SqlTypes.SqlBoolean
        Private m_bAktiv As SqlTypes.SqlBoolean
        Private m_bDokument_bearbeitung_abgeschlossen As SqlTypes.SqlBoolean
        Private m_daErstellt_am As SqlTypes.SqlDateTime
        ''' <summary>
        ''' Primary key of the row. Insert fills it from an output parameter. Update, Delete and
        ''' SelectOne use it as their only row selector, so it must be set before those three are
        ''' called.
        ''' </summary>
        Private m_iDokument_statusnr As SqlTypes.SqlInt32
        Private m_iMutierer As SqlTypes.SqlInt32
        Private m_iStatus_bezeichnungnr As SqlTypes.SqlInt32
        Private m_iErledigung_ab As SqlTypes.SqlInt32
        ''' <summary>
        ''' Stored and sent as VarChar(50) text, not as a number, even though the name suggests an
        ''' ordering value.
        ''' </summary>
        Private m_sReihenfolge As SqlTypes.SqlString
        Private m_sBezeichnung As SqlTypes.SqlString
        ''' <summary>
        ''' Sent as VarChar(22), the narrowest text parameter here; the other text columns use width
        ''' 50.
        ''' </summary>
        Private m_sDokumenitid As SqlTypes.SqlString
        ''' <summary>
        ''' Inserts a new row from all fields except the key. On success it returns True and leaves
        ''' the generated key in m_iDokument_statusnr. It never returns False: any failure,
        ''' including a non-zero procedure error code, surfaces as an exception.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            ' The name is bracketed and schema-qualified, and CommandType.StoredProcedure makes
            ' SqlClient call the procedure directly; the parameters below are matched to the
            ' procedure by name.
            cmdToExecute.CommandText = "dbo.[pr_dokument_status_Insert]"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = m_scoMainConnection

            Try
                ' The constructor arguments are, in order: name, SQL type, size, direction,
                ' nullable flag, precision, scale, an empty source column, row version, and value.
                ' Only the name, type, size, direction and value matter for a direct command call
                ' like this.
                cmdToExecute.Parameters.Add(New SqlParameter("@sdokumenitid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDokumenitid))
                cmdToExecute.Parameters.Add(New SqlParameter("@istatus_bezeichnungnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iStatus_bezeichnungnr))
                cmdToExecute.Parameters.Add(New SqlParameter("@sbezeichnung", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBezeichnung))
                cmdToExecute.Parameters.Add(New SqlParameter("@sreihenfolge", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sReihenfolge))
                cmdToExecute.Parameters.Add(New SqlParameter("@bfolgestatus_durch_anderen_verantwortlichen", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bFolgestatus_durch_anderen_verantwortlichen))
                cmdToExecute.Parameters.Add(New SqlParameter("@bdokument_bearbeitung_moeglich", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bDokument_bearbeitung_moeglich))
                cmdToExecute.Parameters.Add(New SqlParameter("@ierledigung_ab", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iErledigung_ab))
                cmdToExecute.Parameters.Add(New SqlParameter("@bdokument_ausgangsarchivierung", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bDokument_ausgangsarchivierung))
                cmdToExecute.Parameters.Add(New SqlParameter("@bdokument_bearbeitung_abgeschlossen", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bDokument_bearbeitung_abgeschlossen))
                cmdToExecute.Parameters.Add(New SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAktiv))
                ' Precision 23 and scale 3 describe the SQL Server datetime type, which stores
                ' milliseconds to three digits; size 8 is its storage width in bytes.
                cmdToExecute.Parameters.Add(New SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daErstellt_am))
                cmdToExecute.Parameters.Add(New SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMutierer))
                ' Declared Output, so the key value currently in the field is not sent. The
                ' procedure supplies the new key, which is read back once execution finishes.
                cmdToExecute.Parameters.Add(New SqlParameter("@idokument_statusnr", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iDokument_statusnr))
                ' Every procedure in this class reports its outcome through this output parameter,
                ' and zero is treated as success.
                cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                ' A connection this instance created is opened here and closed in Finally. A
                ' shared connection is never opened in this class, so its provider must already
                ' have opened it before Insert is called.
                If (m_bMainConnectionIsCreatedLocal) Then
                    ' Standard bei jeder Verbindung, ausser bei Transactions.
                    m_scoMainConnection.Open()
                Else
                    ' clsDBConnectionProvider checken, ob eine Sql-Transaction am laufen ist. Wenn ja, dem Command zuweisen.
                    If (m_cpMainConnectionProvider.bIsTransactionPending) Then
                        ' SqlClient refuses to execute a command on a connection with a pending
                        ' local transaction unless the command carries that transaction. This
                        ' assignment also makes the insert commit or roll back together with the
                        ' provider's other work.
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                ' Output parameter values are only available after execution completes, so both
                ' reads below must come after this call.
                cmdToExecute.ExecuteNonQuery()
                ' Example: if the procedure assigns key 17, the field becomes 17, and a following
                ' Update or Delete on this same instance targets that new row without any further
                ' setup.
                m_iDokument_statusnr = cmdToExecute.Parameters("@idokument_statusnr").Value
                m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value
                ' Equals is used instead of = because = on SqlInt32 returns a SqlBoolean rather
                ' than a Boolean. Any code other than zero, for example 5, triggers the exception
                ' below.
                If (Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0)))) Then
                    ' This exception is thrown inside the Try, so the Catch below wraps it again.
                    ' Callers therefore find the error code message in the InnerException, not in
                    ' the outer message.
                    Throw New Exception("Stored Procedure 'pr_dokument_status_Insert' reported the ErrorCode: " & m_iErrorCode.ToString)
                End If
                Return True
            Catch ex As Exception
                ' Wraps every failure, including connection, parameter and procedure errors, so
                ' callers see one message shape per method and must inspect InnerException for the
                ' cause.
                Throw New Exception("clsDokument_status::Insert::Error occured.", ex)
            Finally
                ' A shared connection is deliberately left open, because the provider may still
                ' need it for further commands or for committing its transaction.
                If (m_bMainConnectionIsCreatedLocal) Then
                    ' Connection schliessen - FALLS sie von dieser Instanz selbst geschaffen worden ist. (!!)
                    m_scoMainConnection.Close()
                End If
                ' Disposed in Finally, so the command is released on both the success path and the
                ' exception path.
                cmdToExecute.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Sends the key together with every other field to the update procedure, so the procedure
        ''' receives the current in-memory value of each column. Loading the row with SelectOne
        ''' first keeps unchanged columns at their stored values. Like Insert, it returns True or
        ''' throws.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "dbo.[pr_dokument_status_Update]"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = m_scoMainConnection

            Try

                ' Here the key is an Input parameter marked not nullable. The property setter
                ' already rejects a NULL key, but a field never assigned since construction is not
                ' checked here.
                cmdToExecute.Parameters.Add(New SqlParameter("@idokument_statusnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iDokument_statusnr))
                cmdToExecute.Parameters.Add(New SqlParameter("@sdokumenitid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDokumenitid))
                cmdToExecute.Parameters.Add(New SqlParameter("@istatus_bezeichnungnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iStatus_bezeichnungnr))
                cmdToExecute.Parameters.Add(New SqlParameter("@sbezeichnung", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBezeichnung))
                cmdToExecute.Parameters.Add(New SqlParameter("@sreihenfolge", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sReihenfolge))
                cmdToExecute.Parameters.Add(New SqlParameter("@bfolgestatus_durch_anderen_verantwortlichen", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bFolgestatus_durch_anderen_verantwortlichen))
                cmdToExecute.Parameters.Add(New SqlParameter("@bdokument_bearbeitung_moeglich", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bDokument_bearbeitung_moeglich))
                cmdToExecute.Parameters.Add(New SqlParameter("@ierledigung_ab", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iErledigung_ab))
                cmdToExecute.Parameters.Add(New SqlParameter("@bdokument_ausgangsarchivierung", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bDokument_ausgangsarchivierung))
                cmdToExecute.Parameters.Add(New SqlParameter("@bdokument_bearbeitung_abgeschlossen", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bDokument_bearbeitung_abgeschlossen))
                cmdToExecute.Parameters.Add(New SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAktiv))
                cmdToExecute.Parameters.Add(New SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daErstellt_am))
                cmdToExecute.Parameters.Add(New SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMutierer))
                cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                ' Uses the same connection and transaction handling as Insert, so an update inside
                ' a provider transaction becomes visible only after the provider commits.
                If (m_bMainConnectionIsCreatedLocal) Then
                    ' Standard bei jeder Verbindung, ausser bei Transactions.
                    m_scoMainConnection.Open()
                Else
                    ' clsDBConnectionProvider checken, ob eine Sql-Transaction am laufen ist. Wenn ja, dem Command zuweisen.
                    If (m_cpMainConnectionProvider.bIsTransactionPending) Then
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                cmdToExecute.ExecuteNonQuery()
                ' Only the error code is read back; update has no key output, so the fields stay
                ' exactly as the caller set them.
                m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value
                If (Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0)))) Then
                    Throw New Exception("Stored Procedure 'pr_dokument_status_Update' reported the ErrorCode: " & m_iErrorCode.ToString)
                End If
                Return True
            Catch ex As Exception
                Throw New Exception("clsDokument_status::Update::Error occured.", ex)
            Finally
                If (m_bMainConnectionIsCreatedLocal) Then
                    ' Connection schliessen - FALLS sie von dieser Instanz selbst geschaffen worden ist. (!!)
                    m_scoMainConnection.Close()
                End If
                cmdToExecute.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Removes the row identified by m_iDokument_statusnr. Only the key and the error code are
        ''' passed, and the other fields of this instance keep their values after the delete.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "dbo.[pr_dokument_status_Delete]"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = m_scoMainConnection

            Try

                ' The key is the sole selector, so whichever row key the field currently holds is
                ' the row the procedure receives for deletion.
                cmdToExecute.Parameters.Add(New SqlParameter("@idokument_statusnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iDokument_statusnr))
                cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                If (m_bMainConnectionIsCreatedLocal) Then
                    ' Standard bei jeder Verbindung, ausser bei Transactions.
                    m_scoMainConnection.Open()
                Else
                    ' clsDBConnectionProvider checken, ob eine Sql-Transaction am laufen ist. Wenn ja, dem Command zuweisen.
                    If (m_cpMainConnectionProvider.bIsTransactionPending) Then
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                ' A procedure error code is the only failure signal checked after execution; the
                ' number of affected rows is not inspected.
                cmdToExecute.ExecuteNonQuery()
                m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value
                If (Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0)))) Then
                    Throw New Exception("Stored Procedure 'pr_dokument_status_Delete' reported the ErrorCode: " & m_iErrorCode.ToString)
                End If
                Return True
            Catch ex As Exception
                Throw New Exception("clsDokument_status::Delete::Error occured.", ex)
            Finally
                If (m_bMainConnectionIsCreatedLocal) Then
                    ' Connection schliessen - FALLS sie von dieser Instanz selbst geschaffen worden ist. (!!)
                    m_scoMainConnection.Close()
                End If
                cmdToExecute.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Reads one row by key and copies its columns into the fields. It also returns the filled
        ''' DataTable, so callers can use either the table or the properties afterward.
        ''' </summary>
        Public Overrides Function SelectOne() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "dbo.[pr_dokument_status_SelectOne]"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' The table name only labels the returned DataTable; columns are read below by the
            ' names the procedure returns.
            Dim dtbReturnValue As DataTable = New DataTable("dokument_status")
            ' The adapter holds a reference to this same command object, so the Connection,
            ' parameters and Transaction set later still apply when Fill runs.
            Dim dadExecute As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            cmdToExecute.Connection = m_scoMainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@idokument_statusnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iDokument_statusnr))
                cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                If (m_bMainConnectionIsCreatedLocal) Then
                    ' Standard bei jeder Verbindung, ausser bei Transactions.
                    m_scoMainConnection.Open()
                Else
                    ' clsDBConnectionProvider checken, ob eine Sql-Transaction am laufen ist. Wenn ja, dem Command zuweisen.
                    If (m_cpMainConnectionProvider.bIsTransactionPending) Then
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                ' Fill runs the procedure and loads all returned rows. The output error code can
                ' only be read after Fill has consumed the result set, which is why it is read on
                ' the next line.
                dadExecute.Fill(dtbReturnValue)
                m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value
                If (Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0)))) Then
                    Throw New Exception("Stored Procedure 'pr_dokument_status_SelectOne' reported the ErrorCode: " & m_iErrorCode.ToString)
                End If
                ' If no row matches the key, the table is empty, the fields keep their previous
                ' values, and no exception is raised. Callers must check Rows.Count to tell
                ' whether the row was found.
                If dtbReturnValue.Rows.Count > 0 Then
                    ' The key column is converted without a DBNull check, because it is always
                    ' expected to be filled. Only the first row is copied even if the procedure
                    ' returns more.
                    m_iDokument_statusnr = New SqlTypes.SqlInt32(CInt(dtbReturnValue.Rows(0).Item("dokument_statusnr")))
                    ' Each nullable column follows the same pattern: DBNull becomes the matching
                    ' SqlTypes Null, and any other value is converted with CStr, CInt, CBool or
                    ' CDate and wrapped in a new SqlTypes value.
                    If (dtbReturnValue.Rows(0).Item("dokumenitid") Is System.DBNull.Value) Then
                        m_sDokumenitid = SqlTypes.SqlString.Null
                    Else
                        m_sDokumenitid = New SqlTypes.SqlString(CStr(dtbReturnValue.Rows(0).Item("dokumenitid")))
                    End If
                    If (dtbReturnValue.Rows(0).Item("status_bezeichnungnr") Is System.DBNull.Value) Then
                        m_iStatus_bezeichnungnr = SqlTypes.SqlInt32.Null
                    Else
                        m_iStatus_bezeichnungnr = New SqlTypes.SqlInt32(CInt(dtbReturnValue.Rows(0).Item("status_bezeichnungnr")))
                    End If
                    If (dtbReturnValue.Rows(0).Item("bezeichnung") Is System.DBNull.Value) Then
                        m_sBezeichnung = SqlTypes.SqlString.Null
                    Else
                        m_sBezeichnung = New SqlTypes.SqlString(CStr(dtbReturnValue.Rows(0).Item("bezeichnung")))
                    End If
                    If (dtbReturnValue.Rows(0).Item("reihenfolge") Is System.DBNull.Value) Then
                        m_sReihenfolge = SqlTypes.SqlString.Null
                    Else
                        m_sReihenfolge = New SqlTypes.SqlString(CStr(dtbReturnValue.Rows(0).Item("reihenfolge")))
                    End If
                    If (dtbReturnValue.Rows(0).Item("folgestatus_durch_anderen_verantwortlichen") Is System.DBNull.Value) Then
                        m_bFolgestatus_durch_anderen_verantwortlichen = SqlTypes.SqlBoolean.Null
                    Else
                        ' CBool accepts the Boolean that SqlClient returns for a bit column; a
                        ' NULL bit takes the DBNull branch above instead.
                        m_bFolgestatus_durch_anderen_verantwortlichen = New SqlTypes.SqlBoolean(CBool(dtbReturnValue.Rows(0).Item("folgestatus_durch_anderen_verantwortlichen")))
                    End If
                    If (dtbReturnValue.Rows(0).Item("dokument_bearbeitung_moeglich") Is System.DBNull.Value) Then
                        m_bDokument_bearbeitung_moeglich = SqlTypes.SqlBoolean.Null
                    Else
                        m_bDokument_bearbeitung_moeglich = New SqlTypes.SqlBoolean(CBool(dtbReturnValue.Rows(0).Item("dokument_bearbeitung_moeglich")))
                    End If
                    If (dtbReturnValue.Rows(0).Item("erledigung_ab") Is System.DBNull.Value) Then
                        m_iErledigung_ab = SqlTypes.SqlInt32.Null
                    Else
                        m_iErledigung_ab = New SqlTypes.SqlInt32(CInt(dtbReturnValue.Rows(0).Item("erledigung_ab")))
                    End If
                    If (dtbReturnValue.Rows(0).Item("dokument_ausgangsarchivierung") Is System.DBNull.Value) Then
                        m_bDokument_ausgangsarchivierung = SqlTypes.SqlBoolean.Null
                    Else
                        m_bDokument_ausgangsarchivierung = New SqlTypes.SqlBoolean(CBool(dtbReturnValue.Rows(0).Item("dokument_ausgangsarchivierung")))
                    End If
                    If (dtbReturnValue.Rows(0).Item("dokument_bearbeitung_abgeschlossen") Is System.DBNull.Value) Then
                        m_bDokument_bearbeitung_abgeschlossen = SqlTypes.SqlBoolean.Null
                    Else
                        m_bDokument_bearbeitung_abgeschlossen = New SqlTypes.SqlBoolean(CBool(dtbReturnValue.Rows(0).Item("dokument_bearbeitung_abgeschlossen")))
                    End If
                    If (dtbReturnValue.Rows(0).Item("aktiv") Is System.DBNull.Value) Then
                        m_bAktiv = SqlTypes.SqlBoolean.Null
                    Else
                        m_bAktiv = New SqlTypes.SqlBoolean(CBool(dtbReturnValue.Rows(0).Item("aktiv")))
                    End If
                    If (dtbReturnValue.Rows(0).Item("erstellt_am") Is System.DBNull.Value) Then
                        m_daErstellt_am = SqlTypes.SqlDateTime.Null
                    Else
                        ' CDate converts the boxed DateTime from the reader; a SqlDateTime built
                        ' from it keeps the datetime column's millisecond precision.
                        m_daErstellt_am = New SqlTypes.SqlDateTime(CDate(dtbReturnValue.Rows(0).Item("erstellt_am")))
                    End If
                    If (dtbReturnValue.Rows(0).Item("mutierer") Is System.DBNull.Value) Then
                        m_iMutierer = SqlTypes.SqlInt32.Null
                    Else
                        m_iMutierer = New SqlTypes.SqlInt32(CInt(dtbReturnValue.Rows(0).Item("mutierer")))
                    End If
                End If
                ' The table is returned after the fields are updated, so the properties and the
                ' returned rows agree on the first row.
                Return dtbReturnValue
            Catch ex As Exception
                Throw New Exception("clsDokument_status::SelectOne::Error occured.", ex)
            Finally
                If (m_bMainConnectionIsCreatedLocal) Then
                    ' Connection schliessen - FALLS sie von dieser Instanz selbst geschaffen worden ist. (!!)
                    m_scoMainConnection.Close()
                End If
                cmdToExecute.Dispose()
                ' The adapter is disposed along with the command; the returned DataTable stays
                ' usable because it holds its own copy of the data.
                dadExecute.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Returns every row the procedure yields as a DataTable. No data field of this instance is
        ''' read or changed; only m_iErrorCode is updated.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "dbo.[pr_dokument_status_SelectAll]"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            Dim dtbReturnValue As DataTable = New DataTable("dokument_status")
            Dim dadExecute As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            cmdToExecute.Connection = m_scoMainConnection

            Try

                ' The error code is the only parameter, so the procedure takes no filter from this
                ' instance.
                cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                If (m_bMainConnectionIsCreatedLocal) Then
                    ' Standard bei jeder Verbindung, ausser bei Transactions.
                    m_scoMainConnection.Open()
                Else
                    ' clsDBConnectionProvider checken, ob eine Sql-Transaction am laufen ist. Wenn ja, dem Command zuweisen.
                    If (m_cpMainConnectionProvider.bIsTransactionPending) Then
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                ' As in SelectOne, the adapter runs on the command's connection and transaction,
                ' and the error code is checked only after all rows have been loaded.
                dadExecute.Fill(dtbReturnValue)
                m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value
                If (Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0)))) Then
                    Throw New Exception("Stored Procedure 'pr_dokument_status_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString)
                End If
                Return dtbReturnValue
            Catch ex As Exception
                Throw New Exception("clsDokument_status::SelectAll::Error occured.", ex)
            Finally
                If (m_bMainConnectionIsCreatedLocal) Then
                    ' Connection schliessen - FALLS sie von dieser Instanz selbst geschaffen worden ist. (!!)
                    m_scoMainConnection.Close()
                End If
                cmdToExecute.Dispose()
                dadExecute.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' The only property that validates its input. A SqlInt32.Null key is rejected with
        ''' ArgumentOutOfRangeException, because Update, Delete and SelectOne all send the key as a
        ''' non-nullable parameter.
        ''' </summary>
        Public Property iDokument_statusnr() As SqlTypes.SqlInt32
            Get
                Return m_iDokument_statusnr
            End Get
            Set(ByVal Value As SqlTypes.SqlInt32)
                ' IsNull tests the SqlTypes null state. A value of zero or a negative number
                ' passes this check and is stored as given.
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("iDokument_statusnr", "iDokument_statusnr can't be NULL")
                Else
                    m_iDokument_statusnr = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' This setter and all the remaining ones store the value without checks. Nulls and
        ''' over-long strings reach the stored procedures unchanged and are handled only on the
        ''' database side.
        ''' </summary>
        Public Property sDokumenitid() As SqlTypes.SqlString
            Get
                Return m_sDokumenitid
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                m_sDokumenitid = Value
            End Set
        End Property
        Public Property iStatus_bezeichnungnr() As SqlTypes.SqlInt32
            Get
                Return m_iStatus_bezeichnungnr
            End Get
            Set(ByVal Value As SqlTypes.SqlInt32)
                m_iStatus_bezeichnungnr = Value
            End Set
        End Property
        ''' <summary>
        ''' Sent as VarChar(50) in Insert and Update.
        ''' </summary>
        Public Property sBezeichnung() As SqlTypes.SqlString
            Get
                Return m_sBezeichnung
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                m_sBezeichnung = Value
            End Set
        End Property
        Public Property sReihenfolge() As SqlTypes.SqlString
            Get
                Return m_sReihenfolge
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                m_sReihenfolge = Value
            End Set
        End Property
        Public Property bFolgestatus_durch_anderen_verantwortlichen() As SqlTypes.SqlBoolean
            Get
                Return m_bFolgestatus_durch_anderen_verantwortlichen
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                m_bFolgestatus_durch_anderen_verantwortlichen = Value
            End Set
        End Property
        Public Property bDokument_bearbeitung_moeglich() As SqlTypes.SqlBoolean
            Get
                Return m_bDokument_bearbeitung_moeglich
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                m_bDokument_bearbeitung_moeglich = Value
            End Set
        End Property
        ''' <summary>
        ''' An integer column; SelectOne converts it with CInt and maps NULL to SqlInt32.Null.
        ''' </summary>
        Public Property iErledigung_ab() As SqlTypes.SqlInt32
            Get
                Return m_iErledigung_ab
            End Get
            Set(ByVal Value As SqlTypes.SqlInt32)
                m_iErledigung_ab = Value
            End Set
        End Property
        Public Property bDokument_ausgangsarchivierung() As SqlTypes.SqlBoolean
            Get
                Return m_bDokument_ausgangsarchivierung
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                m_bDokument_ausgangsarchivierung = Value
            End Set
        End Property
        Public Property bDokument_bearbeitung_abgeschlossen() As SqlTypes.SqlBoolean
            Get
                Return m_bDokument_bearbeitung_abgeschlossen
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                m_bDokument_bearbeitung_abgeschlossen = Value
            End Set
        End Property
        ''' <summary>
        ''' Like the other bit flags, it can hold SqlBoolean.Null as a third state besides True and
        ''' False, and that state is sent to the procedures unchanged.
        ''' </summary>
        Public Property bAktiv() As SqlTypes.SqlBoolean
            Get
                Return m_bAktiv
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                m_bAktiv = Value
            End Set
        End Property
        ''' <summary>
        ''' Insert and Update send this with datetime precision 23 and scale 3, and SelectOne fills
        ''' it back from the erstellt_am column.
        ''' </summary>
        Public Property daErstellt_am() As SqlTypes.SqlDateTime
            Get
                Return m_daErstellt_am
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                m_daErstellt_am = Value
            End Set
        End Property
        Public Property iMutierer() As SqlTypes.SqlInt32
            Get
                Return m_iMutierer
            End Get
            Set(ByVal Value As SqlTypes.SqlInt32)
                m_iMutierer = Value
            End Set
        End Property
    End Class
End Namespace
