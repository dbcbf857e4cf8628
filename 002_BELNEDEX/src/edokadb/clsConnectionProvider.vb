Imports System.Data.SqlClient

Namespace edokadb
    ''' <summary>
    ''' Eine Verbindung, die sich mehrere Tabellenklassen teilen (conn_edoka, conn_journale,
    ''' conn_journale_Mail). Der Aufrufer öffnet und schliesst sie um die Aufrufe herum.
    ''' </summary>
    Public Class clsConnectionProvider

        Private m_scoDBConnection As New SqlConnection
        Private m_stCurrentTransaction As SqlTransaction

        Public WriteOnly Property sConnectionString() As String
            Set(ByVal Value As String)
                m_scoDBConnection.ConnectionString = Value
            End Set
        End Property

        Public ReadOnly Property scoDBConnection() As SqlConnection
            Get
                Return m_scoDBConnection
            End Get
        End Property

        Public ReadOnly Property bIsTransactionPending() As Boolean
            Get
                Return Not m_stCurrentTransaction Is Nothing
            End Get
        End Property

        Public ReadOnly Property stCurrentTransaction() As SqlTransaction
            Get
                Return m_stCurrentTransaction
            End Get
        End Property

        ''' <summary>
        ''' Öffnet die Verbindung, wenn sie geschlossen ist; eine offene bleibt, wie sie ist.
        ''' </summary>
        Public Sub OpenConnection()
            Try
                If m_scoDBConnection.State = ConnectionState.Closed Then
                    m_scoDBConnection.Open()
                End If
            Catch ex As Exception
                Throw New Exception("clsConnectionProvider::OpenConnection::Error occured.", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Schliesst die Verbindung; eine offene Transaktion wird je nach Argument bestätigt oder
        ''' zurückgesetzt. Eine bereits geschlossene Verbindung bleibt geschlossen.
        ''' </summary>
        Public Sub CloseConnection(ByVal bCommitPendingTransaction As Boolean)
            Try
                If bIsTransactionPending Then
                    If bCommitPendingTransaction Then
                        m_stCurrentTransaction.Commit()
                    Else
                        m_stCurrentTransaction.Rollback()
                    End If
                    m_stCurrentTransaction.Dispose()
                    m_stCurrentTransaction = Nothing
                End If
                m_scoDBConnection.Close()
            Catch ex As Exception
                Throw New Exception("clsConnectionProvider::CloseConnection::Error occured.", ex)
            End Try
        End Sub

    End Class
End Namespace
