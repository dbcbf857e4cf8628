Imports System.Data.SqlTypes


Namespace edokadb
    ''' <summary>
    ''' Adds a helper that asks the database for the next key of a named table through sp_get_dbkey.
    ''' </summary>
    Public Class clsMyKey_Tabelle
        Inherits clsKey_tabelle

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Returns the next key for the given tablename, as delivered by the stored procedure sp_get_dbkey.
        ''' </summary>
        Public Function get_dbkey(ByVal Tablename As String) As Long

            Dim OutPutKey As Long

            ' Create a SqlCommand object and set its properties.
            ' utfÃ¼hren der Stored Procedure ''[sp_get_dbkey]
            Dim cm As New SqlClient.SqlCommand
            cm.CommandText = "dbo.[sp_get_dbkey]"
            cm.CommandType = CommandType.StoredProcedure
            cm.Connection = m_scoMainConnection

            Try
                'Stored Procedure Parameter festlegen
                cm.Parameters.Add(New SqlClient.SqlParameter("@Tablename", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Tablename))
                cm.Parameters.Add(New SqlClient.SqlParameter("@dbkey", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, OutPutKey))
                cm.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                If m_bMainConnectionIsCreatedLocal Then
                    'Verbindung zu Datenbank Ã¶ffnen
                    m_scoMainConnection.Open()
                Else
                    ' A command on a connection with an open transaction must be enlisted in that
                    ' transaction, or SqlClient refuses to run it.
                    If m_cpMainConnectionProvider.bIsTransactionPending Then
                        cm.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                'Stored procedure ausfÃ¼hren
                Dim geoeffnet As Boolean = False
                Try
                    ' A locally created connection is already open here, so this Open throws and
                    ' the error is ignored. Any other Open failure is also swallowed and shows up
                    ' from ExecuteNonQuery instead. Only a connection opened here is closed below.
                    cm.Connection.Open()
                    geoeffnet = True
                Catch ex As Exception
                    'very likely opened transaction. just ignore
                End Try

                cm.ExecuteNonQuery()

                ' If the procedure returns NULL for @dbkey, this cast throws and the error is
                ' wrapped below.
                OutPutKey = CType(cm.Parameters("@dbkey").Value, Long)
                m_iErrorCode = CType(cm.Parameters("@iErrorCode").Value, SqlInt32)

                If geoeffnet Then cm.Connection.Close()
                ' This runs after the Close above, so the exception is raised with a connection
                ' opened here already closed.
                If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
                    Throw New Exception("Stored Procedure 'sp_get_dbkey' reported the ErrorCode: " & m_iErrorCode.ToString)
                End If

                get_dbkey = OutPutKey

            Catch ex As Exception
                ' Every failure, including a nonzero error code, reaches the caller with this
                ' prefix and keeps the original as InnerException.
                Throw New Exception("clsKey_tabelle::get_dbkey::Error occured." & ex.Message, ex)
            Finally
                ' Only a locally owned connection is closed here. A provider's connection stays
                ' open for its transaction.
                If m_bMainConnectionIsCreatedLocal Then
                    m_scoMainConnection.Close()
                End If
                cm.Dispose()
            End Try

        End Function

    End Class

End Namespace
