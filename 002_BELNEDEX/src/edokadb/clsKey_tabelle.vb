' Maps one record of the key table onto private SqlTypes fields and moves it to and from SQL
' Server through five stored procedures: insert, update, delete, select one and select all. Each
' method follows the same pattern. It builds a stored-procedure SqlCommand, binds fields as input
' parameters plus an @iErrorCode output, runs on a connection it opens itself or inside the
' provider's pending transaction, and turns a non-zero error code into an exception. Callers set
' the fields through the properties before Insert, Update or Delete. SelectOne reads iKeynr and
' writes the fetched row back into the fields.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports EDKB08_GSF.clsGSF_Debug
Imports EDKB08_GSF.clsProjectSpecificCodeFragments

Namespace edokadb
    Public Class clsKey_tabelle
        Inherits clsDBInteractionBase

        ''' <summary>
        ''' Until a setter or SelectOne assigns them, these SqlTypes fields hold their structure
        ''' default, which reports IsNull; a field never set is therefore sent to the procedures as
        ''' a database NULL.
        ''' </summary>
        Private m_bAktiv As System.Data.SqlTypes.SqlBoolean
        Private m_daErstellt_am As System.Data.SqlTypes.SqlDateTime
        Private m_daMutiert_am As System.Data.SqlTypes.SqlDateTime
        Private m_iMutierer As System.Data.SqlTypes.SqlInt32
        ''' <summary>
        ''' The only field used to identify the row, and the sole input that Delete and SelectOne
        ''' send.
        ''' </summary>
        Private m_iKeynr As System.Data.SqlTypes.SqlInt32
        Private m_iKey_wert As System.Data.SqlTypes.SqlInt32
        Private m_iMandantnr As System.Data.SqlTypes.SqlInt32
        Private m_sBeschreibung As System.Data.SqlTypes.SqlString

        ''' <summary>
        ''' Does no work. The fields keep their Null defaults, and any connection setup has to
        ''' happen through other members before a database method runs.
        ''' </summary>
        Public Sub New()
            Return
        End Sub

#Region "General"
#Region "Insert"
        Public Overrides Function Insert() As Boolean

            ' The command is local to this call and disposed in Finally, so each database method
            ' call uses a fresh command.
            Dim scmMainCommand As New SqlCommand
            scmMainCommand.CommandText = "dbo.[pr_key_tabelle_Insert]"
            scmMainCommand.CommandType = CommandType.StoredProcedure
            scmMainCommand.Connection = m_scoMainConnection
            Try
                ' The first three parameters are declared non-nullable, matching the setters of
                ' iKeynr, sBeschreibung and iKey_wert, which reject Null. The remaining inputs are
                ' nullable and carry NULL when their field is Null.
                scmMainCommand.Parameters.Add(New SqlParameter("@ikeynr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iKeynr))
                ' Because Size is 255, a longer description is cut to 255 characters before it is
                ' sent, so nothing here reports an over-long value.
                scmMainCommand.Parameters.Add(New SqlParameter("@sbeschreibung", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sBeschreibung))
                scmMainCommand.Parameters.Add(New SqlParameter("@ikey_wert", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iKey_wert))
                scmMainCommand.Parameters.Add(New SqlParameter("@imandantnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMandantnr))
                scmMainCommand.Parameters.Add(New SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAktiv))
                scmMainCommand.Parameters.Add(New SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daErstellt_am))
                scmMainCommand.Parameters.Add(New SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daMutiert_am))
                scmMainCommand.Parameters.Add(New SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMutierer))
                ' The current m_iErrorCode is only a placeholder for the output parameter; the
                ' procedure's returned value is read back after execution.
                scmMainCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                ' If this object created the connection, it opens and closes it within the call.
                ' Otherwise the connection belongs to the provider: nothing here opens it, so it
                ' must already be open, and the command joins the provider's transaction only if
                ' one is pending.
                If m_bMainConnectionIsCreatedLocal = True Then
                    m_scoMainConnection.Open()
                ElseIf m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    scmMainCommand.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If

                ' The output parameter is readable once ExecuteNonQuery returns, which is why the
                ' error code is fetched right after it.
                scmMainCommand.ExecuteNonQuery()
                m_iErrorCode = scmMainCommand.Parameters("@iErrorCode").Value
                ' Any code other than 0 counts as failure, even if the call itself raised no
                ' exception. For example, a returned 5 throws "...reported the ErrorCode: 5".
                If (m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                    Throw New Exception("Stored Procedure 'pr_key_tabelle_Insert' reported the ErrorCode: " & m_iErrorCode.ToString())
                End If

                Return True
            Catch ex As Exception
                ' Every failure is wrapped here, including the error-code exception above. A
                ' caller sees the outer "Insert::Error occured." message and must read
                ' InnerException for the procedure's code or the SQL error.
                Throw New Exception("clsKey_tabelle::Insert::Error occured.", ex)
            Finally
                ' Closing only a locally created connection leaves a provider-owned connection
                ' open for later commands in the same transaction.
                If (m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Close()
                End If
                scmMainCommand.Dispose()
            End Try
        End Function
#End Region
#Region "Update"
        ''' <summary>
        ''' Sends the same nine parameters as Insert, so every column value comes from the current
        ''' fields. A field left Null, such as daErstellt_am after a fresh construction, is passed
        ''' as NULL rather than omitted.
        ''' </summary>
        Public Overrides Function Update() As Boolean

            Dim scmMainCommand As New SqlCommand
            scmMainCommand.CommandText = "dbo.[pr_key_tabelle_Update]"
            scmMainCommand.CommandType = CommandType.StoredProcedure
            scmMainCommand.Connection = m_scoMainConnection
            Try
                scmMainCommand.Parameters.Add(New SqlParameter("@ikeynr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iKeynr))
                scmMainCommand.Parameters.Add(New SqlParameter("@sbeschreibung", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sBeschreibung))
                scmMainCommand.Parameters.Add(New SqlParameter("@ikey_wert", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iKey_wert))
                scmMainCommand.Parameters.Add(New SqlParameter("@imandantnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMandantnr))
                scmMainCommand.Parameters.Add(New SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAktiv))
                scmMainCommand.Parameters.Add(New SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daErstellt_am))
                scmMainCommand.Parameters.Add(New SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daMutiert_am))
                scmMainCommand.Parameters.Add(New SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMutierer))
                scmMainCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                If m_bMainConnectionIsCreatedLocal = True Then
                    m_scoMainConnection.Open()
                ElseIf m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    scmMainCommand.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If

                scmMainCommand.ExecuteNonQuery()
                m_iErrorCode = scmMainCommand.Parameters("@iErrorCode").Value
                If (m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                    Throw New Exception("Stored Procedure 'pr_key_tabelle_Update' reported the ErrorCode: " & m_iErrorCode.ToString())
                End If

                Return True
            Catch ex As Exception
                Throw New Exception("clsKey_tabelle::Update::Error occured.", ex)
            Finally
                If (m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Close()
                End If
                scmMainCommand.Dispose()
            End Try
        End Function
#End Region
#Region "Delete"
        ''' <summary>
        ''' Needs only m_iKeynr to be set. The other fields are neither sent nor cleared, so after a
        ''' successful delete the object still holds the old values.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim scmMainCommand As New SqlCommand
            scmMainCommand.CommandText = "dbo.[pr_key_tabelle_Delete]"
            scmMainCommand.CommandType = CommandType.StoredProcedure
            scmMainCommand.Connection = m_scoMainConnection

            Try
                scmMainCommand.Parameters.Add(New SqlParameter("@ikeynr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iKeynr))
                scmMainCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                If m_bMainConnectionIsCreatedLocal = True Then
                    m_scoMainConnection.Open()
                ElseIf m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    scmMainCommand.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If

                scmMainCommand.ExecuteNonQuery()
                m_iErrorCode = scmMainCommand.Parameters("@iErrorCode").Value
                If (m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                    Throw New Exception("Stored Procedure 'pr_key_tabelle_Delete' reported the ErrorCode: " & m_iErrorCode.ToString())
                End If

                Return True
            Catch ex As Exception
                Throw New Exception("clsKey_tabelle::Delete::Error occured.", ex)
            Finally
                If (m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Close()
                End If
                scmMainCommand.Dispose()
            End Try
        End Function
#End Region
#Region "SelectOne"
        ''' <summary>
        ''' Fills a DataTable named "key_tabelle" for the record whose number is in m_iKeynr. It
        ''' also copies the first row into the fields, so the object can be edited and passed to
        ''' Update.
        ''' </summary>
        Public Overrides Function SelectOne() As DataTable
            Dim scmMainCommand As New SqlCommand
            scmMainCommand.CommandText = "dbo.[pr_key_tabelle_SelectOne]"
            scmMainCommand.CommandType = CommandType.StoredProcedure
            Dim dtbResult As New DataTable("key_tabelle")
            ' The adapter wraps the same command object, so the parameters and the connection or
            ' transaction set on scmMainCommand afterwards apply to the Fill below.
            Dim sdaMainDataAdapter As New SqlDataAdapter(scmMainCommand)
            scmMainCommand.Connection = m_scoMainConnection

            Try
                scmMainCommand.Parameters.Add(New SqlParameter("@ikeynr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iKeynr))
                scmMainCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                If m_bMainConnectionIsCreatedLocal = True Then
                    m_scoMainConnection.Open()
                ElseIf m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    scmMainCommand.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If

                ' Fill closes its reader before returning. That lets the output @iErrorCode be
                ' read from the parameter immediately afterwards.
                sdaMainDataAdapter.Fill(dtbResult)
                m_iErrorCode = scmMainCommand.Parameters("@iErrorCode").Value
                If (m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                    Throw New Exception("Stored Procedure 'pr_key_tabelle_SelectOne' reported the ErrorCode: " & m_iErrorCode.ToString())
                End If

                ' With zero rows, no field is touched and an empty table is returned. The caller
                ' must check Rows.Count to tell a missing key from a found one.
                If (dtbResult.Rows.Count > 0) Then
                    ' keynr, beschreibung and key_wert are cast without a DBNull check, following
                    ' the same non-null rule as their setters. A NULL in one of these columns
                    ' would make the cast throw, and the error would be wrapped as a SelectOne
                    ' error.
                    m_iKeynr = CType(dtbResult.Rows(0).Item("keynr"), Integer)
                    m_sBeschreibung = CType(dtbResult.Rows(0).Item("beschreibung"), String)
                    m_iKey_wert = CType(dtbResult.Rows(0).Item("key_wert"), Integer)
                    ' Each nullable column is mapped explicitly, DBNull to the SqlTypes Null and
                    ' anything else through CType and the implicit widening to the SqlTypes
                    ' structure. This keeps IsNull meaningful for these fields after a select.
                    If dtbResult.Rows(0).Item("mandantnr") Is DBNull.Value Then
                        m_iMandantnr = System.Data.SqlTypes.SqlInt32.Null
                    Else
                        m_iMandantnr = CType(dtbResult.Rows(0).Item("mandantnr"), Integer)
                    End If
                    If dtbResult.Rows(0).Item("aktiv") Is DBNull.Value Then
                        m_bAktiv = System.Data.SqlTypes.SqlBoolean.Null
                    Else
                        m_bAktiv = CType(dtbResult.Rows(0).Item("aktiv"), Boolean)
                    End If
                    If dtbResult.Rows(0).Item("erstellt_am") Is DBNull.Value Then
                        m_daErstellt_am = System.Data.SqlTypes.SqlDateTime.Null
                    Else
                        m_daErstellt_am = CType(dtbResult.Rows(0).Item("erstellt_am"), DateTime)
                    End If
                    If dtbResult.Rows(0).Item("mutiert_am") Is DBNull.Value Then
                        m_daMutiert_am = System.Data.SqlTypes.SqlDateTime.Null
                    Else
                        m_daMutiert_am = CType(dtbResult.Rows(0).Item("mutiert_am"), DateTime)
                    End If
                    If dtbResult.Rows(0).Item("mutierer") Is DBNull.Value Then
                        m_iMutierer = System.Data.SqlTypes.SqlInt32.Null
                    Else
                        m_iMutierer = CType(dtbResult.Rows(0).Item("mutierer"), Integer)
                    End If
                End If

                ' The returned table can hold more than one row, but only row 0 is copied into the
                ' fields.
                Return dtbResult
            Catch ex As Exception
                Throw New Exception("clsKey_tabelle::SelectOne::Error occured.", ex)
            Finally
                If (m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Close()
                End If
                scmMainCommand.Dispose()
                sdaMainDataAdapter.Dispose()
            End Try
        End Function
#End Region
#Region "SelectAll"
        ''' <summary>
        ''' Returns every row the procedure yields as a new DataTable and leaves all record fields
        ''' unchanged. Only m_iErrorCode is updated.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim scmMainCommand As New SqlCommand
            scmMainCommand.CommandText = "dbo.[pr_key_tabelle_SelectAll]"
            scmMainCommand.CommandType = CommandType.StoredProcedure
            Dim dtbResult As New DataTable("key_tabelle")
            Dim sdaMainDataAdapter As New SqlDataAdapter(scmMainCommand)
            scmMainCommand.Connection = m_scoMainConnection

            Try
                scmMainCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                If m_bMainConnectionIsCreatedLocal = True Then
                    m_scoMainConnection.Open()
                ElseIf m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    scmMainCommand.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If

                ' The same connection and transaction rules as the other methods apply. When the
                ' connection is local, Fill finds it already open and leaves it open, and the
                ' Finally block closes it.
                sdaMainDataAdapter.Fill(dtbResult)
                m_iErrorCode = scmMainCommand.Parameters("@iErrorCode").Value
                If (m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                    Throw New Exception("Stored Procedure 'pr_key_tabelle_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString())
                End If

                Return dtbResult
            Catch ex As Exception
                Throw New Exception("clsKey_tabelle::SelectAll::Error occured.", ex)
            Finally
                If (m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Close()
                End If
                scmMainCommand.Dispose()
                sdaMainDataAdapter.Dispose()
            End Try
        End Function
#End Region
#Region "Properties"
		''' <summary>
		''' Setting Null throws ArgumentOutOfRangeException and leaves the previous key in place.
		''' The key can therefore only be absent if it was never assigned.
		''' </summary>
		Public Property iKeynr() As System.Data.SqlTypes.SqlInt32
			Get
				Return m_iKeynr
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
				If (Value.IsNull) Then
					Throw New ArgumentOutOfRangeException("iKeynr", "iKeynr can't be NULL")
				Else
					m_iKeynr = Value
				End If
			End Set
		End Property
		''' <summary>
		''' Rejects Null like iKeynr; an empty SqlString is not Null and is accepted.
		''' </summary>
		Public Property sBeschreibung() As System.Data.SqlTypes.SqlString
			Get
				Return m_sBeschreibung
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlString)
				If (Value.IsNull) Then
					Throw New ArgumentOutOfRangeException("sBeschreibung", "sBeschreibung can't be NULL")
				Else
					m_sBeschreibung = Value
				End If
			End Set
		End Property
		Public Property iKey_wert() As System.Data.SqlTypes.SqlInt32
			Get
				Return m_iKey_wert
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
				If (Value.IsNull) Then
					Throw New ArgumentOutOfRangeException("iKey_wert", "iKey_wert can't be NULL")
				Else
					m_iKey_wert = Value
				End If
			End Set
		End Property
		''' <summary>
		''' Accepts Null without checks, and the Null is then sent to the procedures as NULL. The
		''' same holds for bAktiv, daErstellt_am, daMutiert_am and iMutierer below.
		''' </summary>
		Public Property iMandantnr() As System.Data.SqlTypes.SqlInt32
			Get
				Return m_iMandantnr
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
				m_iMandantnr = Value
			End Set
		End Property
		Public Property bAktiv() As System.Data.SqlTypes.SqlBoolean
			Get
				Return m_bAktiv
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
				m_bAktiv = Value
			End Set
		End Property
		''' <summary>
		''' Nothing in this class fills in a creation timestamp, so a value is stored only if the
		''' caller sets one or SelectOne loads it.
		''' </summary>
		Public Property daErstellt_am() As System.Data.SqlTypes.SqlDateTime
			Get
				Return m_daErstellt_am
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
				m_daErstellt_am = Value
			End Set
		End Property
		Public Property daMutiert_am() As System.Data.SqlTypes.SqlDateTime
			Get
				Return m_daMutiert_am
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
				m_daMutiert_am = Value
			End Set
		End Property
		''' <summary>
		''' Like the timestamps, this value is passed through unchanged to both Insert and Update;
		''' nothing here sets it automatically on change.
		''' </summary>
		Public Property iMutierer() As System.Data.SqlTypes.SqlInt32
			Get
				Return m_iMutierer
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
				m_iMutierer = Value
			End Set
		End Property
#End Region
#End Region


    End Class
End Namespace
