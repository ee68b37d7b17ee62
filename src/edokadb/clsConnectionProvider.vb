Imports System.Data.SqlClient

Namespace edokadb
''' <summary>
''' Holds one connection that several data objects share. A pending transaction is committed or
''' rolled back when the connection is closed.
''' </summary>
Public Class clsConnectionProvider
    Private m_scoDBConnection As SqlConnection
    Private m_stCurrentTransaction As SqlTransaction

    Public Sub New()
        m_scoDBConnection = New SqlConnection
    End Sub

    ''' <summary>
    ''' Opens the connection when it is not open yet.
    ''' </summary>
    Public Function OpenConnection() As Boolean
        If m_scoDBConnection.State <> ConnectionState.Open Then
            m_scoDBConnection.Open()
        End If
        Return True
    End Function

    Public Function CloseConnection(ByVal bCommitPendingTransaction As Boolean) As Boolean
        If bIsTransactionPending Then
            If bCommitPendingTransaction Then
                m_stCurrentTransaction.Commit()
            Else
                m_stCurrentTransaction.Rollback()
            End If
            m_stCurrentTransaction = Nothing
        End If
        m_scoDBConnection.Close()
        Return True
    End Function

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
End Class
End Namespace
