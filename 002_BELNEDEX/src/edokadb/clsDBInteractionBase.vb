Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace edokadb
    ''' <summary>
    ''' Basis aller generierten Tabellenklassen in edokadb. Ohne Provider arbeitet eine Klasse mit
    ''' einer eigenen Verbindung auf die EDOKA-Datenbank, die sie pro Aufruf öffnet und schliesst.
    ''' Mit gesetztem cpMainConnectionProvider nutzt sie dessen Verbindung, die der Aufrufer öffnet.
    ''' </summary>
    Public Class clsDBInteractionBase
        Implements IDisposable

        Protected m_scoMainConnection As SqlConnection
        Protected m_cpMainConnectionProvider As clsConnectionProvider
        Protected m_bMainConnectionIsCreatedLocal As Boolean
        Protected m_iErrorCode As SqlInt32

        Public Sub New()
            ' Eigene Verbindung; der Connection-String ist erst gesetzt, wenn DB_Connection gelaufen ist.
            m_scoMainConnection = New SqlConnection(sConnectionString_edoka)
            m_bMainConnectionIsCreatedLocal = True
        End Sub

        ''' <summary>
        ''' Setzen ersetzt die eigene Verbindung durch die des Providers.
        ''' </summary>
        Public Property cpMainConnectionProvider() As clsConnectionProvider
            Get
                Return m_cpMainConnectionProvider
            End Get
            Set(ByVal Value As clsConnectionProvider)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("cpMainConnectionProvider", "cpMainConnectionProvider can't be NULL")
                End If
                If m_bMainConnectionIsCreatedLocal Then
                    m_scoMainConnection.Dispose()
                End If
                m_cpMainConnectionProvider = Value
                m_scoMainConnection = Value.scoDBConnection
                m_bMainConnectionIsCreatedLocal = False
            End Set
        End Property

        Public Overridable Function Insert() As Boolean
            Throw New NotImplementedException(Me.GetType.Name & "::Insert ist nicht implementiert.")
        End Function

        Public Overridable Function Update() As Boolean
            Throw New NotImplementedException(Me.GetType.Name & "::Update ist nicht implementiert.")
        End Function

        Public Overridable Function Delete() As Boolean
            Throw New NotImplementedException(Me.GetType.Name & "::Delete ist nicht implementiert.")
        End Function

        Public Overridable Function SelectOne() As DataTable
            Throw New NotImplementedException(Me.GetType.Name & "::SelectOne ist nicht implementiert.")
        End Function

        Public Overridable Function SelectAll() As DataTable
            Throw New NotImplementedException(Me.GetType.Name & "::SelectAll ist nicht implementiert.")
        End Function

        ''' <summary>
        ''' Gibt nur die eigene Verbindung frei; die Verbindung eines Providers gehört dem Aufrufer.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Dispose()
            End If
        End Sub

    End Class
End Namespace
