' Maps one journal row onto typed fields and moves it between the object and SQL Server through
' stored procedures for insert, update, delete and select-all. Each method builds a SqlCommand on
' the inherited main connection, binds the fields as parameters and runs the procedure. It then
' reads an @iErrorCode output and treats any value other than 0 as failure. A connection flagged
' as created locally is opened by the method and closed in its Finally block; otherwise the method
' joins the provider's pending transaction, if there is one. Callers set the properties first, and
' Insert writes the new journal number back into the object.
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Namespace edokadb
Public Class clsJournal
    Inherits clsDBInteractionBase

    ''' <summary>
    ''' Column values of one journal row, kept as SqlTypes so each can hold SQL NULL. The properties
    ''' fill them, each command passes them as parameter values, and Insert overwrites the journal
    ''' number with the key the procedure returns.
    ''' </summary>
    Private m_bFehlerhaft As SqlBoolean
    Private m_daEnde As SqlDateTime
    Private m_daStart As SqlDateTime
    Private m_iJournalnr As SqlInt32
    Private m_iApplikationnr As SqlInt32
    Private m_sFehlerbeschreibung As SqlString

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Adds the row held in the fields by calling pr_Journal_Insert. It returns True on success,
    ''' and every failure, including a nonzero error code from the procedure, surfaces as an
    ''' exception, so the method never returns False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim insertCommand As SqlCommand

        insertCommand = New SqlCommand

        'Prepare Insert-Command
        insertCommand.CommandText = "dbo.[pr_Journal_Insert]"
        insertCommand.CommandType = CommandType.StoredProcedure

        ' The command only borrows the inherited connection; whether it is opened and closed here
        ' depends on m_bMainConnectionIsCreatedLocal below, and disposing the command in Finally
        ' leaves the connection itself undisposed.
        insertCommand.Connection = Me.m_scoMainConnection

        Try
            'Parameters to be passed..
            insertCommand.Parameters.Add(New SqlParameter("@iapplikationnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iApplikationnr))
            insertCommand.Parameters.Add(New SqlParameter("@dastart", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, Me.m_daStart))
            insertCommand.Parameters.Add(New SqlParameter("@daende", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, Me.m_daEnde))
            insertCommand.Parameters.Add(New SqlParameter("@bfehlerhaft", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, Me.m_bFehlerhaft))
            ' With a VarChar parameter of size 1024, at most 1024 characters of
            ' sFehlerbeschreibung are sent to the procedure.
            insertCommand.Parameters.Add(New SqlParameter("@sfehlerbeschreibung", SqlDbType.VarChar, 1024, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sFehlerbeschreibung))

            'Parameters to be returned
            insertCommand.Parameters.Add(New SqlParameter("@ijournalnr", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iJournalnr))
            ' After execution the procedure's output values are read back into m_iJournalnr and
            ' m_iErrorCode, so both fields reflect the last call rather than what was set before
            ' it.
            insertCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))

            'Execute query..
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                ' A locally created connection is opened for this call alone and closed again in
                ' Finally; opening one that is already open throws, and that exception is wrapped
                ' below like any other.
                Me.m_scoMainConnection.Open()
            Else
                ' A shared connection is taken as already open and is not touched. The command
                ' must carry the pending transaction explicitly, because SqlClient refuses to run
                ' a command on a connection with an open transaction unless the command is
                ' enlisted in it.
                If Me.m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    insertCommand.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            insertCommand.ExecuteNonQuery()
            ' The generated key goes straight into the field, bypassing the iJournalnr setter and
            ' its NULL check, so a later Update or Delete on this object targets the new row.
            Me.m_iJournalnr = CType(insertCommand.Parameters("@ijournalnr").Value, SqlInt32)
            Me.m_iErrorCode = CType(insertCommand.Parameters("@iErrorCode").Value, SqlInt32)

            ' For example, if the procedure reports 2, this Throw runs inside the Try and is
            ' caught by the Catch below. It is rethrown wrapped, so callers see
            ' 'clsJournal::Insert::Error occured.' with the error-code message as InnerException.
            If Me.m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                Throw New Exception("Stored Procedure 'pr_Journal_Insert' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If
            Return True

        Catch ex As Exception

            ' Every failure, from opening the connection to the error-code check, is wrapped once
            ' in a generic Exception, and the original stays reachable through InnerException.
            Throw New Exception("clsJournal::Insert::Error occured.", ex)

        Finally


            ' Runs on success and failure alike, so a locally created connection never stays open,
            ' while a shared one is left as the provider had it.
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                Me.m_scoMainConnection.Close()
            End If

            insertCommand.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Sends all current field values to pr_Journal_Update for the key held in m_iJournalnr. Fields
    ''' left NULL are passed as NULL rather than skipped, and the method returns True or throws,
    ''' like Insert.
    ''' </summary>
    Public Overrides Function Update() As Boolean

        Dim updateCommand As SqlCommand

        updateCommand = New SqlCommand

        'Prepare Update-Command
        updateCommand.CommandText = "dbo.[pr_Journal_Update]"

        updateCommand.CommandType = CommandType.StoredProcedure
        updateCommand.Connection = Me.m_scoMainConnection

        ' Here the key is an input marked non-nullable and no key is returned, so the procedure
        ' receives whatever iJournalnr holds, whether it came from the property or from an earlier
        ' Insert.
        Try

            'Parameters to be passed..
            updateCommand.Parameters.Add(New SqlParameter("@ijournalnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, Me.m_iJournalnr))
            updateCommand.Parameters.Add(New SqlParameter("@iapplikationnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iApplikationnr))
            updateCommand.Parameters.Add(New SqlParameter("@dastart", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, Me.m_daStart))
            updateCommand.Parameters.Add(New SqlParameter("@daende", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, Me.m_daEnde))
            updateCommand.Parameters.Add(New SqlParameter("@bfehlerhaft", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, Me.m_bFehlerhaft))
            updateCommand.Parameters.Add(New SqlParameter("@sfehlerbeschreibung", SqlDbType.VarChar, 1024, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sFehlerbeschreibung))

            'Parameters to be returned
            updateCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))

            'Execute query..

            If Me.m_bMainConnectionIsCreatedLocal = True Then
                Me.m_scoMainConnection.Open()
            Else
                If Me.m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    updateCommand.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            updateCommand.ExecuteNonQuery()
            Me.m_iErrorCode = CType(updateCommand.Parameters("@iErrorCode").Value, SqlInt32)

            If Me.m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                Throw New Exception("Stored Procedure 'pr_Journal_Update' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If
            Return True

        Catch ex As Exception

            Throw New Exception("clsJournal::Update::Error occured.", ex)

        Finally

            If Me.m_bMainConnectionIsCreatedLocal = True Then
                Me.m_scoMainConnection.Close()
            End If

            updateCommand.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Passes only m_iJournalnr to pr_Journal_Delete. The other fields are neither sent nor
    ''' cleared, so the object still holds the deleted row's values afterwards.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim deleteCommand As SqlCommand

        deleteCommand = New SqlCommand

        'Prepare Delete-Command
        deleteCommand.CommandText = "dbo.[pr_Journal_Delete]"

        deleteCommand.CommandType = CommandType.StoredProcedure
        deleteCommand.Connection = Me.m_scoMainConnection

        Try
            'Parameters to be passed..
            deleteCommand.Parameters.Add(New SqlParameter("@ijournalnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, Me.m_iJournalnr))

            'Parameters to be returned
            deleteCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))

            'Execute query..
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                Me.m_scoMainConnection.Open()
            Else
                If Me.m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    deleteCommand.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            deleteCommand.ExecuteNonQuery()
            Me.m_iErrorCode = CType(deleteCommand.Parameters("@iErrorCode").Value, SqlInt32)

            If Me.m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                Throw New Exception("Stored Procedure 'pr_Journal_Delete' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If

            Return True

        Catch ex As Exception

            Throw New Exception("clsJournal::Delete::Error occured.", ex)

        Finally

            If Me.m_bMainConnectionIsCreatedLocal = True Then
                Me.m_scoMainConnection.Close()
            End If

            deleteCommand.Dispose()
        End Try

    End Function 'Delete

    ''' <summary>
    ''' Returns the rows pr_Journal_SelectAll produces as a new DataTable named Journal. Apart from
    ''' m_iErrorCode, this object's fields are neither read nor changed.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim returnDataTable As DataTable
        Dim selectAllCommand As SqlCommand
        Dim daSelectAll As SqlDataAdapter

        selectAllCommand = New SqlCommand

        'Prepare SelectAll-Command
        selectAllCommand.CommandText = "dbo.[pr_Journal_SelectAll]"
        selectAllCommand.CommandType = CommandType.StoredProcedure
        returnDataTable = New DataTable("Journal")

        ' The adapter wraps the same command object, so the Transaction assigned below also
        ' applies to the Fill; the command and the adapter are both disposed in Finally.
        daSelectAll = New SqlDataAdapter(selectAllCommand)
        selectAllCommand.Connection = Me.m_scoMainConnection

        Try
            'Parameters to be returned
            selectAllCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))

            'Execute query..
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                Me.m_scoMainConnection.Open()
            Else
                If Me.m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    selectAllCommand.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' Fill runs the procedure and reads all result rows, and @iErrorCode is read only
            ' afterwards, since SqlClient sets output parameters once the reader is closed. An
            ' empty result gives an empty table, not an error.
            daSelectAll.Fill(returnDataTable)
            Me.m_iErrorCode = CType(selectAllCommand.Parameters("@iErrorCode").Value, SqlInt32)

            If Me.m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                Throw New Exception("Stored Procedure 'pr_Journal_SelectAll' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If

            ' Although the Return sits inside the Try, Finally still runs before the table reaches
            ' the caller: it closes a local connection and disposes the command and the adapter.
            Return returnDataTable

        Catch ex As Exception

            Throw New Exception("clsJournal::SelectAll::Error occured.", ex)

        Finally

            If Me.m_bMainConnectionIsCreatedLocal = True Then
                Me.m_scoMainConnection.Close()
            End If

            selectAllCommand.Dispose()
            daSelectAll.Dispose()
        End Try

    End Function

    'PUBLIC Properties..
    Public Property iJournalnr() As SqlInt32
        Get
            Return m_iJournalnr
        End Get
        Set(ByVal Value As SqlInt32)
            ' The key is the only property here that rejects SqlInt32.Null, which it does by
            ' throwing ArgumentOutOfRangeException. The other setters accept NULL, and the
            ' commands pass it on to the procedures as NULL.
            If Value.IsNull = True Then
                Throw New System.ArgumentOutOfRangeException("iJournalnr", "iJournalnr can't be NULL")
            End If
            m_iJournalnr = Value
        End Set
    End Property
    Public Property iApplikationnr() As SqlInt32
        Get
            Return m_iApplikationnr
        End Get
        Set(ByVal Value As SqlInt32)

            m_iApplikationnr = Value
        End Set
    End Property
    Public Property daStart() As SqlDateTime
        Get
            Return m_daStart
        End Get
        Set(ByVal Value As SqlDateTime)

            m_daStart = Value
        End Set
    End Property
    Public Property daEnde() As SqlDateTime
        Get
            Return m_daEnde
        End Get
        Set(ByVal Value As SqlDateTime)

            m_daEnde = Value
        End Set
    End Property
    Public Property bFehlerhaft() As SqlBoolean
        Get
            Return m_bFehlerhaft
        End Get
        Set(ByVal Value As SqlBoolean)

            m_bFehlerhaft = Value
        End Set
    End Property
    Public Property sFehlerbeschreibung() As SqlString
        Get
            Return m_sFehlerbeschreibung
        End Get
        Set(ByVal Value As SqlString)

            m_sFehlerbeschreibung = Value
        End Set
    End Property

End Class
End Namespace
