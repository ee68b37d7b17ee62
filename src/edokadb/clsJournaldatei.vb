' Maps one row holding a binary payload (blobDatei) together with a name, a description and a
' journal number onto typed fields. It moves that row between the object and SQL Server through
' stored procedures for insert, update, delete and select-all. Each method builds a SqlCommand on
' the inherited main connection, binds the fields, runs the procedure, then reads @iErrorCode and
' throws on any nonzero value. Locally created connections are opened and closed per call, while
' shared ones join the provider's pending transaction. The row key iJournaldateinr is always
' supplied by the caller and never returned.
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Namespace edokadb
Public Class clsJournaldatei
    Inherits clsDBInteractionBase

    ''' <summary>
    ''' Column values of one row as SqlTypes, so each can be SQL NULL. m_iJournaldateinr is the key
    ''' used by Update and Delete, while m_iJournalnr is sent as an ordinary column alongside it.
    ''' </summary>
    Private m_blobDatei As SqlBinary
    Private m_iJournalnr As SqlInt32
    Private m_iJournaldateinr As SqlInt32
    Private m_sDateiname As SqlString
    Private m_sBezeichnung As SqlString


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Stores the fields as a new row through pr_Journaldatei_Insert. The key is bound as an input,
    ''' not an output, so it comes from iJournaldateinr; a key that was never set is the default
    ''' SqlInt32, which is NULL. The method returns True or throws.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim insertCommand As SqlCommand

        insertCommand = New SqlCommand

        'Prepare Insert-Command
        insertCommand.CommandText = "dbo.[pr_Journaldatei_Insert]"
        insertCommand.CommandType = CommandType.StoredProcedure

        ' The command borrows the inherited connection without owning it; only a locally created
        ' connection is opened and closed by this method.
        insertCommand.Connection = Me.m_scoMainConnection

        'Initialisieren
        Dim imagesize As Integer

        Try
            'Parameters to be passed..
            insertCommand.Parameters.Add(New SqlParameter("@ijournaldateinr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, Me.m_iJournaldateinr))
            insertCommand.Parameters.Add(New SqlParameter("@ijournalnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iJournalnr))
            insertCommand.Parameters.Add(New SqlParameter("@sbezeichnung", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sBezeichnung))
            ' The Image parameter's size follows the payload, so a 2048-byte blobDatei gives size
            ' 2048 and a NULL blob leaves 0. IsNull is checked first because reading Length on a
            ' NULL SqlBinary throws SqlNullValueException.
            imagesize = 0
            If Not m_blobDatei.IsNull Then
                imagesize = m_blobDatei.Length
            End If
            insertCommand.Parameters.Add(New SqlParameter("@blobdatei", SqlDbType.Image, imagesize, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_blobDatei))
            ' The VarChar sizes cap what is sent: at most 50 characters of sDateiname and 255 of
            ' sBezeichnung reach the procedure.
            insertCommand.Parameters.Add(New SqlParameter("@sdateiname", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sDateiname))

            'Parameters to be returned
            insertCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))

            'Execute query..
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                Me.m_scoMainConnection.Open()
            Else
                ' With a shared connection, the command is enlisted in the provider's open
                ' transaction, since SqlClient rejects commands on a connection with a pending
                ' transaction unless they carry it.
                If Me.m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    insertCommand.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            insertCommand.ExecuteNonQuery()
            Me.m_iErrorCode = CType(insertCommand.Parameters("@iErrorCode").Value, SqlInt32)

            ' Any nonzero code is thrown inside the Try, so the Catch below rewraps it; callers
            ' get 'clsJournaldatei::Insert::Error occured.' with the code message as
            ' InnerException.
            If Me.m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                Throw New Exception("Stored Procedure 'pr_Journaldatei_Insert' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If
            Return True

        Catch ex As Exception
            Throw New Exception("clsJournaldatei::Insert::Error occured.", ex)

        Finally
            ' Runs whether the call succeeded or threw, so a locally created connection is always
            ' closed again.
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                Me.m_scoMainConnection.Close()
            End If

            insertCommand.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Sends every field, including the whole payload, to pr_Journaldatei_Update for the key in
    ''' m_iJournaldateinr. Changing only the name or description still resends the blob, and a NULL
    ''' blob is sent as NULL.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim updateCommand As SqlCommand

        updateCommand = New SqlCommand

        'Prepare Update-Command
        updateCommand.CommandText = "dbo.[pr_Journaldatei_Update]"

        updateCommand.CommandType = CommandType.StoredProcedure
        updateCommand.Connection = Me.m_scoMainConnection

        'Initialisieren
        Dim imagesize As Integer

        Try

            'Parameters to be passed..
            updateCommand.Parameters.Add(New SqlParameter("@ijournaldateinr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, Me.m_iJournaldateinr))
            updateCommand.Parameters.Add(New SqlParameter("@ijournalnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iJournalnr))
            updateCommand.Parameters.Add(New SqlParameter("@sbezeichnung", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sBezeichnung))
            ' The size is computed at call time from the current blob, just as in Insert, so a
            ' payload replaced through blobDatei since the last call is sized correctly.
            imagesize = 0
            If Not m_blobDatei.IsNull Then
                imagesize = m_blobDatei.Length
            End If
            updateCommand.Parameters.Add(New SqlParameter("@blobdatei", SqlDbType.Image, imagesize, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_blobDatei))
            updateCommand.Parameters.Add(New SqlParameter("@sdateiname", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sDateiname))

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
                Throw New Exception("Stored Procedure 'pr_Journaldatei_Update' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If
            Return True

        Catch ex As Exception
            Throw New Exception("clsJournaldatei::Update::Error occured.", ex)

        Finally
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                Me.m_scoMainConnection.Close()
            End If

            updateCommand.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Passes only m_iJournaldateinr to pr_Journaldatei_Delete. The other fields, including the
    ''' payload, stay in the object after the row is deleted.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim deleteCommand As SqlCommand

        deleteCommand = New SqlCommand

        'Prepare Delete-Command
        deleteCommand.CommandText = "dbo.[pr_Journaldatei_Delete]"

        deleteCommand.CommandType = CommandType.StoredProcedure
        deleteCommand.Connection = Me.m_scoMainConnection

        Try
            'Parameters to be passed..
            deleteCommand.Parameters.Add(New SqlParameter("@ijournaldateinr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, Me.m_iJournaldateinr))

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
                Throw New Exception("Stored Procedure 'pr_Journaldatei_Delete' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If

            Return True

        Catch ex As Exception
            Throw New Exception("clsJournaldatei::Delete::Error occured.", ex)

        Finally

            If Me.m_bMainConnectionIsCreatedLocal = True Then
                Me.m_scoMainConnection.Close()
            End If

            deleteCommand.Dispose()
        End Try

    End Function 'Delete

    ''' <summary>
    ''' Returns the rows pr_Journaldatei_SelectAll produces as a new DataTable named Journaldatei,
    ''' with no filter parameter, so every row the procedure returns is loaded into memory at once.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim returnDataTable As DataTable
        Dim selectAllCommand As SqlCommand
        Dim daSelectAll As SqlDataAdapter

        selectAllCommand = New SqlCommand

        'Prepare SelectAll-Command
        selectAllCommand.CommandText = "dbo.[pr_Journaldatei_SelectAll]"
        selectAllCommand.CommandType = CommandType.StoredProcedure
        returnDataTable = New DataTable("Journaldatei")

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

            ' The @iErrorCode output becomes readable only after Fill has consumed and closed the
            ' result reader, which is why it is read on the next line and not before.
            daSelectAll.Fill(returnDataTable)
            Me.m_iErrorCode = CType(selectAllCommand.Parameters("@iErrorCode").Value, SqlInt32)

            If Me.m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                Throw New Exception("Stored Procedure 'pr_Journaldatei_SelectAll' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If

            Return returnDataTable

        Catch ex As Exception
            Throw New Exception("clsJournaldatei::SelectAll::Error occured.", ex)

        Finally
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                Me.m_scoMainConnection.Close()
            End If

            selectAllCommand.Dispose()
            daSelectAll.Dispose()
        End Try

    End Function

    'PUBLIC Properties..
    Public Property iJournaldateinr() As SqlInt32
        Get
            Return m_iJournaldateinr
        End Get
        Set(ByVal Value As SqlInt32)
            ' NULL is refused for the key with ArgumentOutOfRangeException, although the field
            ' itself starts out as NULL until this setter is called.
            If Value.IsNull = True Then
                Throw New System.ArgumentOutOfRangeException("iJournaldateinr", "iJournaldateinr can't be NULL")
            End If
            m_iJournaldateinr = Value
        End Set
    End Property

    Public Property iJournalnr() As SqlInt32
        Get
            Return m_iJournalnr
        End Get
        Set(ByVal Value As SqlInt32)

            m_iJournalnr = Value
        End Set
    End Property

    Public Property sBezeichnung() As SqlString
        Get
            Return m_sBezeichnung
        End Get
        Set(ByVal Value As SqlString)

            m_sBezeichnung = Value

        End Set
    End Property
    ''' <summary>
    ''' The setter accepts NULL and any length; Insert and Update derive the parameter size from
    ''' whatever is stored here when they run.
    ''' </summary>
    Public Property blobDatei() As SqlBinary
        Get
            Return m_blobDatei
        End Get
        Set(ByVal Value As SqlBinary)
            m_blobDatei = Value
        End Set
    End Property
    Public Property sDateiname() As SqlString
        Get
            Return m_sDateiname
        End Get
        Set(ByVal Value As SqlString)

            m_sDateiname = Value
        End Set

    End Property


End Class
End Namespace
