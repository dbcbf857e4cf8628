' Loads employee rows from the stored procedure sp_mitarbeiter_SelectWithTGNummer into a DataTable
' named mitarbeiter, filtered by the value set through xtgnummer, so that property must be
' assigned before SelectWithTGNummer runs. A locally created connection is opened and closed
' around the call, while a provider connection is reused and joins its pending transaction. A
' nonzero output error code is turned into an exception.
Imports System.Data.SqlTypes

Namespace edokadb
    Public Class clsMyMitarbeiter
        Inherits BELNEDEX.edokadb.clsMitarbeiter

        Private m_xtgnummer As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' sp_mitarbeiter_SelectWithTGNummer
        ''' </summary>
        Public Function SelectWithTGNummer() As DataTable
            'ausfÃ¼hren der Stored Procedure ''[sp_mitarbeiter_SelectWithTGNummer]
            Dim cm As New SqlClient.SqlCommand
            cm.CommandText = "dbo.[sp_mitarbeiter_SelectWithTGNummer]"
            cm.CommandType = CommandType.StoredProcedure
            Dim tbl_mitarbeiter As New DataTable("mitarbeiter")
            Dim da_mitarbeiter As New SqlClient.SqlDataAdapter(cm)
            cm.Connection = m_scoMainConnection

            Try
                'Stored Procedure Parameter festlegen

                cm.Parameters.Add(New SqlClient.SqlParameter("@stgnummer", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_xtgnummer))
                ' Its value is read only after Fill returns, because output parameters are
                ' populated once the command has completed.
                cm.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))
                If m_bMainConnectionIsCreatedLocal Then
                    'Verbindung zu Datenbank Ã¶ffnen
                    m_scoMainConnection.Open()
                Else
                    ' SqlClient rejects a command on a connection with an open transaction unless
                    ' that transaction is attached here.
                    If m_cpMainConnectionProvider.bIsTransactionPending Then
                        cm.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                'Stored procedure ausfÃ¼hren
                da_mitarbeiter.Fill(tbl_mitarbeiter)
                m_iErrorCode = CType(cm.Parameters("@iErrorCode").Value, SqlInt32)

                If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
                    Throw New Exception("Stored Procedure 'pr_mitarbeiter_SelectAllWithTGNummer' reported the ErrorCode: " & m_iErrorCode.ToString)
                End If


                SelectWithTGNummer = tbl_mitarbeiter

            Catch ex As Exception
                ' The message is shown before the error is wrapped and rethrown, so callers still
                ' get the exception.
                MsgBox(ex.Message)
                Throw New Exception("clsMitarbeiter::SelectWithTGNummer::Error occured." & ex.Message, ex)

            Finally
                ' A provider connection is left open for its owner.
                If m_bMainConnectionIsCreatedLocal Then
                    m_scoMainConnection.Close()
                End If
                cm.Dispose()
                da_mitarbeiter.Dispose()
            End Try
        End Function


        Public Property xtgnummer() As String
            Get
                Return m_xtgnummer
            End Get
            Set(ByVal Value As String)
                m_xtgnummer = Value
            End Set
        End Property

    End Class
End Namespace
