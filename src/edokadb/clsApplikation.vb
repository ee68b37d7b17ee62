Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Namespace edokadb
''' <summary>
''' Data access for one application row of the pr_Applikation_* procedures. Every method either
''' succeeds or throws.
''' </summary>
Public Class clsApplikation
    Inherits clsDBInteractionBase

    Private m_iApplikationnr As SqlInt32
    Private m_daLastrun As SqlDateTime

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Rewrites the last run time of the row chosen by iApplikationnr.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim updateCommand As SqlCommand

        updateCommand = New SqlCommand

        'Prepare Update-Command
        updateCommand.CommandText = "dbo.[pr_Applikation_Update]"
        updateCommand.CommandType = CommandType.StoredProcedure
        ' When the object owns its connection, this method opens and closes it. After
        ' cpMainConnectionProvider was set, it is the provider's shared connection, which is not
        ' opened here, so the provider must open it before Update or ExecuteNonQuery throws.
        updateCommand.Connection = Me.m_scoMainConnection

        Try
            'Parameters to be passed..
            updateCommand.Parameters.Add(New SqlParameter("@iapplikationnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, Me.m_iApplikationnr))
            ' The parameter values are copied from the value-type fields when the parameters are
            ' built, so setting the properties afterwards does not change this call.
            updateCommand.Parameters.Add(New SqlParameter("@dalastrun", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, Me.m_daLastrun))

            'Parameters to be returned
            updateCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))

            'Execute query..
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                Me.m_scoMainConnection.Open()
            Else
                If Me.m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    ' SqlClient refuses to execute a command on a connection with a pending local
                    ' transaction unless the command's Transaction is set to it, so the provider's
                    ' transaction is attached here.
                    updateCommand.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            updateCommand.ExecuteNonQuery()
            ' Once the call has returned, the output parameter holds the procedure's error code;
            ' anything but 0 becomes an exception just below.
            Me.m_iErrorCode = CType(updateCommand.Parameters("@iErrorCode").Value, SqlInt32)

            If Me.m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                Throw New Exception("Stored Procedure 'pr_Applikation_Update' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If
            Return True

        Catch ex As Exception

            ' Every failure, the error-code one included, is wrapped again, so the procedure's
            ' message is in InnerException; Update therefore never returns False.
            Throw New Exception("clsApplikation::Update::Error occured.", ex)

        Finally

            ' This runs on success and failure alike; a shared connection is left open, to be
            ' closed by the provider's CloseConnection, which also ends its transaction.
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                Me.m_scoMainConnection.Close()
            End If

            updateCommand.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Reads the row chosen by iApplikationnr into a table named "Applikation" and, when a row came
    ''' back, into the fields.
    ''' </summary>
    Public Overrides Function SelectOne() As DataTable
        Dim returnDataTable As DataTable
        Dim selectOneCommand As SqlCommand
        Dim daSelectOne As SqlDataAdapter

        selectOneCommand = New SqlCommand

        'Prepare SelectOne-Command
        selectOneCommand.CommandText = "dbo.[pr_Applikation_SelectOne]"
        selectOneCommand.CommandType = CommandType.StoredProcedure
        returnDataTable = New DataTable("Applikation")

        daSelectOne = New SqlDataAdapter(selectOneCommand)
        selectOneCommand.Connection = Me.m_scoMainConnection

        Try
            'Parameters to be passed..
            selectOneCommand.Parameters.Add(New SqlParameter("@iapplikationnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, Me.m_iApplikationnr))

            'Parameters to be returned
            selectOneCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))

            'Execute query..
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                Me.m_scoMainConnection.Open()
            Else
                If Me.m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    selectOneCommand.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' Unlike ExecuteNonQuery in Update, Fill opens a closed connection itself and closes
            ' it afterwards, so on a shared connection this step also works when the provider has
            ' not opened it.
            daSelectOne.Fill(returnDataTable)
            ' Output parameters are filled only after the result set has been read to its end,
            ' which Fill has done.
            Me.m_iErrorCode = CType(selectOneCommand.Parameters("@iErrorCode").Value, SqlInt32)

            If Me.m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                Throw New Exception("Stored Procedure 'pr_Applikation_SelectOne' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If

            ' With no matching row, the fields keep their previous values and an empty table is
            ' still returned, so callers must check Rows.Count; of several rows, only the first is
            ' copied into the fields.
            If returnDataTable.Rows.Count > 0 Then
                Me.m_iApplikationnr = New SqlInt32(CType(returnDataTable.Rows(0)("applikationnr"), Integer))
                ' A NULL lastrun must map to SqlDateTime.Null, because the Date cast fails on
                ' DBNull.
                If returnDataTable.Rows(0)("lastrun") Is System.DBNull.Value Then
                    Me.m_daLastrun = SqlDateTime.Null
                Else
                    Me.m_daLastrun = New SqlDateTime(CType(returnDataTable.Rows(0)("lastrun"), Date))
                End If
            End If

            Return returnDataTable

        Catch ex As Exception

            Throw New Exception("clsApplikation::SelectOne::Error occured.", ex)

        Finally

            If Me.m_bMainConnectionIsCreatedLocal = True Then
                Me.m_scoMainConnection.Close()
            End If

            selectOneCommand.Dispose()
            daSelectOne.Dispose()
        End Try

    End Function

    'PUBLIC Properties..
    Public Property iApplikationnr() As SqlInt32
        Get
            Return m_iApplikationnr
        End Get
        Set(ByVal Value As SqlInt32)
            m_iApplikationnr = Value
        End Set
    End Property
    Public Property daLastrun() As SqlDateTime
        Get
            Return m_daLastrun
        End Get
        Set(ByVal Value As SqlDateTime)
            m_daLastrun = Value
        End Set
    End Property

End Class
End Namespace
