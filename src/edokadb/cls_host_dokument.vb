' Wraps one table behind stored procedures for insert, update, delete, single-row select and
' all-row select. The table is keyed by a partner number and a document type number and holds four
' optional varchar date fields. Every method follows the same path: build a stored-procedure
' command on the inherited connection, bind the fields plus an @iErrorCode output, open the
' connection or join the provider's pending transaction, execute, and turn a nonzero error code
' into an exception. Callers set the key properties before calling a method. SelectOne writes the
' fetched dates back into the same fields that Insert and Update send.
Option Strict On
Option Explicit On
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports EDKB01.edokadb


Namespace edokadb



''' <summary>
''' The connection, its provider, the local-creation flag, the error code and AsSqlString come from
''' clsDBInteractionBase. This class supplies only the table-specific procedure names, parameters
''' and fields.
''' </summary>
Public Class cls_host_dokument

    Inherits clsDBInteractionBase

    ' local member for holding the sPartnernr_inhaber
    ' DBType=varchar(255), IsNullable=False, NumericPrecision=0, NumericScale=0, IsPK=True, HasDefault=False, IsIdentity=False
    Private m_sPartnernr_inhaber As SqlTypes.SqlString
    ' local member for holding the sDokumenttypnr
    ' DBType=varchar(255), IsNullable=False, NumericPrecision=0, NumericScale=0, IsPK=True, HasDefault=False, IsIdentity=False
    Private m_sDokumenttypnr As SqlTypes.SqlString
    ' local member for holding the sDatumvon
    ' DBType=varchar(50), IsNullable=True, NumericPrecision=0, NumericScale=0, IsPK=False, HasDefault=True, IsIdentity=False
    Private m_sDatumvon As SqlTypes.SqlString
    ' local member for holding the sDatumbis
    ' DBType=varchar(50), IsNullable=True, NumericPrecision=0, NumericScale=0, IsPK=False, HasDefault=True, IsIdentity=False
    Private m_sDatumbis As SqlTypes.SqlString
    ' local member for holding the sDatumvon1
    ' DBType=varchar(50), IsNullable=True, NumericPrecision=0, NumericScale=0, IsPK=False, HasDefault=True, IsIdentity=False
    Private m_sDatumvon1 As SqlTypes.SqlString
    ' local member for holding the sDatumbis1
    ' DBType=varchar(50), IsNullable=True, NumericPrecision=0, NumericScale=0, IsPK=False, HasDefault=True, IsIdentity=False
    Private m_sDatumbis1 As SqlTypes.SqlString

    ''' <summary>
    ''' Inserts in dbo__host_dokument
    ''' </summary>
    Public Overrides Function Insert() As Boolean

        ' Insert sends all six fields. The command is created before the Try so that the Finally
        ' block can always dispose it.
        Dim cmdToExecute As SqlCommand = New SqlCommand()
        cmdToExecute.CommandText = "dbo.[pr__host_dokument_Insert]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = m_scoMainConnection

        Try

            ' Each parameter uses the full SqlParameter constructor: name, type, size, direction,
            ' nullable flag, precision, scale, source column, row version and value. The source
            ' column and row version only matter to data adapters, so the value is what the
            ' procedure receives. The key parameters are non-nullable with size 255, matching the
            ' key columns.
            cmdToExecute.Parameters.Add(New SqlParameter("@spartnernr_inhaber", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sPartnernr_inhaber))
            cmdToExecute.Parameters.Add(New SqlParameter("@sdokumenttypnr", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sDokumenttypnr))
            ' The four date parameters are nullable varchar(50), so a Null SqlString in a date
            ' field is passed to the procedure as a database NULL.
            cmdToExecute.Parameters.Add(New SqlParameter("@sdatumvon", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDatumvon))
            cmdToExecute.Parameters.Add(New SqlParameter("@sdatumbis", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDatumbis))
            cmdToExecute.Parameters.Add(New SqlParameter("@sdatumvon1", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDatumvon1))
            cmdToExecute.Parameters.Add(New SqlParameter("@sdatumbis1", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDatumbis1))
            ' The error code is an output parameter. The procedure overwrites it, and it is read
            ' back after execution.
            cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            ' When the base class created the connection itself, this method opens it here and
            ' closes it in Finally. Otherwise the provider owns the open connection and this
            ' method neither opens nor closes it.
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Open()
            Else
                ' SqlClient refuses to run a command on a connection with a pending local
                ' transaction unless the command carries that transaction, so the provider's
                ' transaction is attached here. Without a pending transaction the command runs on
                ' its own.
                If Me.m_cpMainConnectionProvider.bIsTransactionPending Then
                    cmdToExecute.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' The affected-row count returned by ExecuteNonQuery is discarded. Success is judged
            ' only by the procedure's error code.
            cmdToExecute.ExecuteNonQuery()

            Me.m_iErrorCode = CType(cmdToExecute.Parameters.Item("@iErrorCode").Value, SqlInt32)

            ' Any value other than 0 throws. For example, code 3 gives "...reported the ErrorCode:
            ' 3". The Catch below wraps that exception, so callers receive it as the inner
            ' exception. Return True is the only normal exit, which means failures surface as
            ' exceptions, never as False.
            If (Not (m_iErrorCode.Equals(New SqlInt32(0)))) Then
                Throw New System.Exception("Stored Procedure 'pr__host_dokument_Insert' reported the ErrorCode: " & m_iErrorCode.ToString())
            Else
                Return True
            End If

        Catch objException As System.Exception

            ' some error occured. Bubble it to caller and encapsulate Exception object
            Throw New System.Exception("cls_host_dokument::Insert::Error occured.", objException)

        Finally

            ' Close connection.
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Close()
            End If

            ' Disposal sits in Finally so it runs on both the success path and the
            ' wrapped-exception path.
            cmdToExecute.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Update dbo__host_dokument
    ''' </summary>
    Public Overrides Function Update() As Boolean

        ' Update sends the same six values as Insert. Date fields that were never set or were set
        ' to Null are passed as NULL rather than left out.
        Dim cmdToExecute As SqlCommand = New SqlCommand()
        cmdToExecute.CommandText = "dbo.[pr__host_dokument_Update]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = m_scoMainConnection

        Try

            cmdToExecute.Parameters.Add(New SqlParameter("@spartnernr_inhaber", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sPartnernr_inhaber))
            cmdToExecute.Parameters.Add(New SqlParameter("@sdokumenttypnr", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sDokumenttypnr))
            cmdToExecute.Parameters.Add(New SqlParameter("@sdatumvon", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDatumvon))
            cmdToExecute.Parameters.Add(New SqlParameter("@sdatumbis", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDatumbis))
            cmdToExecute.Parameters.Add(New SqlParameter("@sdatumvon1", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDatumvon1))
            cmdToExecute.Parameters.Add(New SqlParameter("@sdatumbis1", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDatumbis1))
            cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            If Me.m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Open()
            Else
                ' The transaction rule is the same as in Insert: without this assignment the
                ' command would fail on a provider connection with a pending transaction.
                If Me.m_cpMainConnectionProvider.bIsTransactionPending Then
                    cmdToExecute.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            cmdToExecute.ExecuteNonQuery()

            Me.m_iErrorCode = CType(cmdToExecute.Parameters.Item("@iErrorCode").Value, SqlInt32)

            If (Not (m_iErrorCode.Equals(New SqlInt32(0)))) Then
                ' The wrapped message names Update, so a caller's log shows which operation
                ' failed.
                Throw New System.Exception("Stored Procedure 'pr__host_dokument_Update' reported the ErrorCode: " & m_iErrorCode.ToString())
            Else
                Return True
            End If

        Catch objException As System.Exception

            ' some error occured. Bubble it to caller and encapsulate Exception object
            Throw New System.Exception("cls_host_dokument::Update::Error occured.", objException)

        Finally

            ' Close connection.
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Close()
            End If

            cmdToExecute.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Deletes a record from table dbo__host_dokument by a composite primary key.
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Overrides Function Delete() As Boolean

        ' Only the two key fields are bound. The date fields are not sent and keep their values in
        ' this object after the delete.
        Dim cmdToExecute As SqlCommand = New SqlCommand()
        cmdToExecute.CommandText = "dbo.[pr__host_dokument_Delete]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = m_scoMainConnection

        Try

            cmdToExecute.Parameters.Add(New SqlParameter("@spartnernr_inhaber", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sPartnernr_inhaber))
            cmdToExecute.Parameters.Add(New SqlParameter("@sdokumenttypnr", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sDokumenttypnr))
            cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            If Me.m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Open()
            Else
                If Me.m_cpMainConnectionProvider.bIsTransactionPending Then
                    cmdToExecute.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            cmdToExecute.ExecuteNonQuery()

            Me.m_iErrorCode = CType(cmdToExecute.Parameters.Item("@iErrorCode").Value, SqlInt32)

            ' A delete that affects no row is reported only if the procedure sets a nonzero code,
            ' because the row count is ignored here.
            If (Not (m_iErrorCode.Equals(New SqlInt32(0)))) Then
                Throw New System.Exception("Stored Procedure 'pr__host_dokument_Delete' reported the ErrorCode: " & m_iErrorCode.ToString())
            Else
                Return True
            End If

        Catch objException As System.Exception

            ' some error occured. Bubble it to caller and encapsulate Exception object
            Throw New System.Exception("cls_host_dokument::Delete::Error occured.", objException)

        Finally

            ' Close connection.
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Close()
            End If

            cmdToExecute.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Selects the record of the composite primary key and loads its dates into the fields.
    ''' </summary>
    ''' <returns>DataTable</returns>
    Public Overrides Function SelectOne() As DataTable

        ' The adapter is built on this command before the parameters are added. It keeps a
        ' reference to the same command object, so Fill still uses the parameters added later.
        Dim cmdToExecute As SqlCommand = New SqlCommand()
        cmdToExecute.CommandText = "dbo.[pr__host_dokument_SelectOne]"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim dtToReturn As DataTable = New DataTable("_host_dokument")
        Dim sdaToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

        cmdToExecute.Connection = m_scoMainConnection

        Try

            cmdToExecute.Parameters.Add(New SqlParameter("@spartnernr_inhaber", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sPartnernr_inhaber))
            cmdToExecute.Parameters.Add(New SqlParameter("@sdokumenttypnr", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sDokumenttypnr))
            cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            If Me.m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Open()
            Else
                If Me.m_cpMainConnectionProvider.bIsTransactionPending Then
                    cmdToExecute.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' Fill runs the procedure and reads all result rows. Output parameter values become
            ' available only after the results have been read, which is why @iErrorCode is read
            ' after Fill.
            sdaToFill.Fill(dtToReturn)

            Me.m_iErrorCode = CType(cmdToExecute.Parameters.Item("@iErrorCode").Value, SqlInt32)

            ' The error code is checked before any field is loaded, so a failed select leaves the
            ' date fields unchanged.
            If (Not (m_iErrorCode.Equals(New SqlInt32(0)))) Then
                Throw New System.Exception("Stored Procedure 'pr__host_dokument_SelectOne' reported the ErrorCode: " & m_iErrorCode.ToString())
            End If

            ' With no matching row the table is empty, no exception is thrown, and the date fields
            ' keep their earlier values. Callers must check Rows.Count to tell a miss from a hit.
            ' If several rows come back, only the first is loaded.
            If dtToReturn.Rows.Count > 0 Then
                ' Columns are looked up by name, so a renamed column in the procedure's result
                ' raises an exception, which the Catch below wraps.
                m_sDatumvon = AsSqlString(dtToReturn.Rows(0)("datumvon"))
                m_sDatumbis = AsSqlString(dtToReturn.Rows(0)("datumbis"))
                m_sDatumvon1 = AsSqlString(dtToReturn.Rows(0)("datumvon1"))
                m_sDatumbis1 = AsSqlString(dtToReturn.Rows(0)("datumbis1"))
            End If

            ' The table is returned as well as loaded into the fields, so callers can use either
            ' one.
            Return dtToReturn

        Catch objException As System.Exception

            ' some error occured. Bubble it to caller and encapsulate Exception object
            Throw New System.Exception("cls_host_dokument::SelectOne::Error occured.", objException)

        Finally

            ' Close connection.
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Close()
            End If

            cmdToExecute.Dispose()
            ' Both the command and the adapter are disposed. The returned DataTable does not
            ' depend on them and stays usable.
            sdaToFill.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Selects all records from table dbo__host_dokument.
    ''' </summary>
    ''' <returns>DataTable</returns>
    Public Overrides Function SelectAll() As DataTable

        ' SelectAll binds no key and changes none of the fields. Only the error code parameter is
        ' bound.
        Dim cmdToExecute As SqlCommand = New SqlCommand()
        cmdToExecute.CommandText = "dbo.[pr__host_dokument_SelectAll]"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim dtToReturn As DataTable = New DataTable("_host_dokument")
        Dim sdaToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

        cmdToExecute.Connection = m_scoMainConnection

        Try

            cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            If Me.m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Open()
            Else
                If Me.m_cpMainConnectionProvider.bIsTransactionPending Then
                    cmdToExecute.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' An empty result table means the table has no rows, not an error. Only the error code
            ' decides failure.
            sdaToFill.Fill(dtToReturn)

            Me.m_iErrorCode = CType(cmdToExecute.Parameters.Item("@iErrorCode").Value, SqlInt32)

            If (Not (m_iErrorCode.Equals(New SqlInt32(0)))) Then
                Throw New System.Exception("Stored Procedure 'pr__host_dokument_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString())
            Else
                Return dtToReturn
            End If

        Catch objException As System.Exception

            ' some error occured. Bubble it to caller and encapsulate Exception object
            Throw New System.Exception("cls_host_dokument::SelectAll::Error occured.", objException)

        Finally

            ' Close connection.
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Close()
            End If

            cmdToExecute.Dispose()
            sdaToFill.Dispose()

        End Try

    End Function

#Region " Class Property Declarations "

    Public Property sPartnernr_inhaber() As SqlTypes.SqlString
        Get
            Return Me.m_sPartnernr_inhaber
        End Get
        Set(ByVal Value As SqlTypes.SqlString)

            ' The key setters reject SqlString.Null with ArgumentOutOfRangeException, matching the
            ' non-nullable key columns. An empty string is not Null and passes.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("sPartnernr_inhaber", "sPartnernr_inhaber can't be NULL")
            Else
                m_sPartnernr_inhaber = Value
            End If

        End Set
    End Property

    Public Property sDokumenttypnr() As SqlTypes.SqlString
        Get
            Return Me.m_sDokumenttypnr
        End Get
        Set(ByVal Value As SqlTypes.SqlString)

            If Value.IsNull Then
                ' This is the same Null rule as sPartnernr_inhaber, because both values are needed
                ' to address a row.
                Throw New ArgumentOutOfRangeException("sDokumenttypnr", "sDokumenttypnr can't be NULL")
            Else
                m_sDokumenttypnr = Value
            End If

        End Set
    End Property

    Public Property sDatumvon() As SqlTypes.SqlString
        Get
            Return Me.m_sDatumvon
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            ' The date setters accept Null because the columns are nullable. SelectOne writes
            ' these fields directly and does not go through the setters.
            Me.m_sDatumvon = Value
        End Set
    End Property


    Public Property sDatumbis() As SqlTypes.SqlString
        Get
            Return Me.m_sDatumbis
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            Me.m_sDatumbis = Value
        End Set
    End Property

    Public Property sDatumvon1() As SqlTypes.SqlString
        Get
            Return Me.m_sDatumvon1
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            Me.m_sDatumvon1 = Value
        End Set
    End Property


    Public Property sDatumbis1() As SqlTypes.SqlString
        Get
            Return Me.m_sDatumbis1
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            Me.m_sDatumbis1 = Value
        End Set
    End Property

#End Region

End Class

End Namespace
