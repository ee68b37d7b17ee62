Option Strict ON

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports Microsoft.VisualBasic

Namespace edokadb

''' <summary>
''' Writes and lists rows through the pr_uvm_import stored procedures. The connection members and
''' m_iErrorCode come from clsDBInteractionBase. The fields are SqlTypes, so any field left unset is
''' sent as NULL.
''' </summary>
Public Class clsUvm_import
	Inherits clsDBInteractionBase

#Region " Member-Variablen "
    Private m_daInserttimestamp As SqlDateTime
    Private m_sDMERS00 As SqlString
    Private m_sDMARC00 As SqlString
    Private m_sNRAUF00 As SqlString
    Private m_sNRDOT00 As SqlString
    Private m_sNRDOC00 As SqlString
    Private m_sNRPAR00 As SqlString

#End Region

#Region " Public method Insert() "

    ''' <summary>
    ''' Inserts one row from the current field values. A nonzero error code is thrown and then
    ''' wrapped by the catch below, so the only value this ever returns is True.
    ''' </summary>
    Public Overrides Function Insert() As Boolean

        Dim scoComm As SqlCommand

        ' Initialize SqlCommand for calling the stored procedure
        scoComm = New SqlCommand
        scoComm.CommandText = "dbo.[pr_uvm_import_Insert]"
        scoComm.CommandType = CommandType.StoredProcedure
        scoComm.Connection = m_scoMainConnection

        ' Catch all Errors thrown, create a new Exception describing this Problem, including the original Exception
        Try

            ' Specifying the Parameters of the Insert Stored Procedure
            scoComm.Parameters.Add(New SqlParameter("@sNRDOT00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRDOT00))
            ' Every text parameter here has Size 50. Longer values are cut to 50 characters on the
            ' way in, not rejected.
            scoComm.Parameters.Add(New SqlParameter("@sNRDOC00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRDOC00))
            scoComm.Parameters.Add(New SqlParameter("@sNRPAR00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRPAR00))
            scoComm.Parameters.Add(New SqlParameter("@sNRAUF00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRAUF00))
            scoComm.Parameters.Add(New SqlParameter("@sDMERS00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDMERS00))
            scoComm.Parameters.Add(New SqlParameter("@sDMARC00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDMARC00))
            ' SqlDateTime rounds to the SQL datetime tick of one three-hundredth of a second, so
            ' the stored time can differ slightly from the .NET value it was built from.
            scoComm.Parameters.Add(New SqlParameter("@dainserttimestamp", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daInserttimestamp))
            scoComm.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            ' Whether to open or not open the Connection (Transaction pending)
            If m_bMainConnectionIsCreatedLocal = True Then
                ' Open the Connection
                m_scoMainConnection.Open()
            Else
                ' If there is currently a transaction pending,
                ' we have to assign the current running transaction to the command
                If m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    ' A command on a connection with a pending local transaction must carry that
                    ' transaction, or SqlClient refuses to execute it.
                    scoComm.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' Execute the stored procedure
            scoComm.ExecuteNonQuery()

            ' Get the output parameters from the stored procedure
            Me.m_iErrorCode = CType(scoComm.Parameters("@iErrorCode").Value, SqlInt32)

            ' Has the stored procedure been successfull ?
            If (Me.m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                ' No, we have to throw an error
                Throw New Exception("Stored Procedure 'pr_uvm_import_Insert' reported the ErrorCode: " + Me.m_iErrorCode.ToString)
            End If

            Return True

        Catch eError As Exception

            ' This also catches the error-code exception thrown above, so the procedure's code
            ' ends up in InnerException of what the caller receives.
            Throw New Exception("clsUvm_import::Insert::Error occured.", eError)

        Finally

            ' Close the Connection
            If m_bMainConnectionIsCreatedLocal = True Then
                ' Only a connection this object opened is closed here. A connection from the
                ' provider stays open for its owner.
                m_scoMainConnection.Close()
            End If

            ' Clean up
            scoComm.Dispose()

        End Try

    End Function


#End Region

#Region " Public Method SelectAll() "

    Public Overrides Function SelectAll() As DataTable

        Dim scoComm As SqlCommand
        Dim dtUvm_import As DataTable
        Dim scaAdapter As SqlDataAdapter

        ' Initialize SqlCommand for calling the stored procedure
        scoComm = New SqlCommand
        scoComm.CommandText = "dbo.[pr_uvm_import_SelectAll]"
        scoComm.CommandType = CommandType.StoredProcedure

        ' Initialize the DataTable for holding the selected data
        dtUvm_import = New DataTable("uvm_import")

        ' Initialize the Adapter for the selected data
        scaAdapter = New SqlDataAdapter(scoComm)

        ' The adapter was built on this same command object, so setting the connection now still
        ' reaches it.
        scoComm.Connection = m_scoMainConnection

        ' Catch all Errors thrown, create a new Exception describing this Problem, including the original Exception
        Try

            ' Specifying the Parameters of the SelectAll Stored Procedure
            scoComm.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            ' Whether to open or not open the Connection (Transaction pending)
            If m_bMainConnectionIsCreatedLocal = True Then
                ' Open the Connection
                m_scoMainConnection.Open()
            Else
                ' If there is currently a transaction pending,
                ' we have to assign the current running transaction to the command
                If m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    scoComm.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' Execute the stored procedure
            scaAdapter.Fill(dtUvm_import)

            ' Get the output parameters from the stored procedure
            Me.m_iErrorCode = CType(scoComm.Parameters("@iErrorCode").Value, SqlInt32)

            ' Has the stored procedure been successfull ?
            If (Me.m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                ' No, we have to throw an error
                Throw New Exception("Stored Procedure 'pr_uvm_import_SelectAll' reported the ErrorCode: " + Me.m_iErrorCode.ToString)
            End If

            Return dtUvm_import

        Catch eError As Exception

            Throw New Exception("clsUvm_import::SelectAll::Error occured.", eError)

        Finally

            ' Close the Connection
            If m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Close()
            End If

            ' Clean up
            scoComm.Dispose()
            ' Disposing the adapter and the command leaves the returned DataTable usable.
            scaAdapter.Dispose()

        End Try

	End Function

#End Region

#Region " Public Method SelectOne() "

    ''' <summary>
    ''' Reads the row of sNRDOC00 and, when one came back, loads its columns into the fields.
    ''' </summary>
    Public Overrides Function SelectOne() As DataTable

        Dim scoComm As SqlCommand
        Dim dtUvm_import As DataTable
        Dim scaAdapter As SqlDataAdapter

        ' Initialize SqlCommand for calling the stored procedure
        scoComm = New SqlCommand
        scoComm.CommandText = "dbo.[pr_uvm_import_SelectOne]"
        scoComm.CommandType = CommandType.StoredProcedure

        ' Initialize the DataTable for holding the selected data
        dtUvm_import = New DataTable("uvm_import")

        ' Initialize the Adapter for the selected data
        scaAdapter = New SqlDataAdapter(scoComm)
        scoComm.Connection = m_scoMainConnection

        ' Catch all Errors thrown, create a new Exception describing this Problem, including the original Exception
        Try

            ' Specifying the Parameters of the SelectOne Stored Procedure
            scoComm.Parameters.Add(New SqlParameter("@sNRDOC00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRDOC00))
            scoComm.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            ' Whether to open or not open the Connection (Transaction pending)
            If m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    scoComm.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' Execute the stored procedure
            scaAdapter.Fill(dtUvm_import)

            ' Get the output parameters from the stored procedure
            Me.m_iErrorCode = CType(scoComm.Parameters("@iErrorCode").Value, SqlInt32)

            ' Has the stored procedure been successfull ?
            If (Me.m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                Throw New Exception("Stored Procedure 'pr_uvm_import_SelectOne' reported the ErrorCode: " + Me.m_iErrorCode.ToString)
            End If

            If dtUvm_import.Rows.Count > 0 Then
                Dim drRow As DataRow = dtUvm_import.Rows(0)
                Me.m_sNRDOT00 = AsSqlString(drRow("NRDOT00"))
                Me.m_sNRDOC00 = AsSqlString(drRow("NRDOC00"))
                Me.m_sNRPAR00 = AsSqlString(drRow("NRPAR00"))
                Me.m_sNRAUF00 = AsSqlString(drRow("NRAUF00"))
                Me.m_sDMERS00 = AsSqlString(drRow("DMERS00"))
                Me.m_sDMARC00 = AsSqlString(drRow("DMARC00"))
                Me.m_daInserttimestamp = AsSqlDateTime(drRow("inserttimestamp"))
            End If

            Return dtUvm_import

        Catch eError As Exception

            Throw New Exception("clsUvm_import::SelectOne::Error occured.", eError)

        Finally

            ' Close the Connection
            If m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Close()
            End If

            ' Clean up
            scoComm.Dispose()
            scaAdapter.Dispose()

        End Try

    End Function

#End Region

#Region " Public method Delete() "

    ''' <summary>
    ''' Deletes the row of sNRDOC00. Every failure ends in an exception, so the only value this
    ''' ever returns is True.
    ''' </summary>
    Public Overrides Function Delete() As Boolean

        Dim scoComm As SqlCommand

        ' Initialize SqlCommand for calling the stored procedure
        scoComm = New SqlCommand
        scoComm.CommandText = "dbo.[pr_uvm_import_Delete]"
        scoComm.CommandType = CommandType.StoredProcedure
        scoComm.Connection = m_scoMainConnection

        ' Catch all Errors thrown, create a new Exception describing this Problem, including the original Exception
        Try

            ' Specifying the Parameters of the Delete Stored Procedure
            scoComm.Parameters.Add(New SqlParameter("@sNRDOC00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRDOC00))
            scoComm.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            ' Whether to open or not open the Connection (Transaction pending)
            If m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    scoComm.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' Execute the stored procedure
            scoComm.ExecuteNonQuery()

            ' Get the output parameters from the stored procedure
            Me.m_iErrorCode = CType(scoComm.Parameters("@iErrorCode").Value, SqlInt32)

            ' Has the stored procedure been successfull ?
            If (Me.m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                Throw New Exception("Stored Procedure 'pr_uvm_import_Delete' reported the ErrorCode: " + Me.m_iErrorCode.ToString)
            End If

            Return True

        Catch eError As Exception

            Throw New Exception("clsUvm_import::Delete::Error occured.", eError)

        Finally

            ' Close the Connection
            If m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Close()
            End If

            ' Clean up
            scoComm.Dispose()

        End Try

    End Function

#End Region

#Region " Instance Methods & Properties "

    Sub New()

        ' Call Constructor of base class
        MyBase.New()

    End Sub

#End Region


#Region "  Public Property sNRDOT00 "

    Public Property sNRDOT00() As SqlString

        Get
            Return Me.m_sNRDOT00
        End Get

        Set(ByVal Value As SqlString)
            Me.m_sNRDOT00 = Value
        End Set

    End Property

#End Region

#Region "  Public Property sNRDOC00 "

    Public Property sNRDOC00() As SqlString

        Get
            Return Me.m_sNRDOC00
        End Get

        Set(ByVal Value As SqlString)
            Me.m_sNRDOC00 = Value
        End Set

    End Property


#End Region

#Region "  Public Property sNRPAR00 "

    Public Property sNRPAR00() As SqlString

        Get
            Return Me.m_sNRPAR00
        End Get

        Set(ByVal Value As SqlString)
            Me.m_sNRPAR00 = Value
        End Set

    End Property

#End Region

#Region "  Public Property sNRAUF00 "

    Public Property sNRAUF00() As SqlString

        Get
            Return Me.m_sNRAUF00
        End Get

        Set(ByVal Value As SqlString)
            Me.m_sNRAUF00 = Value
        End Set

    End Property

#End Region

#Region "  Public Property sDMERS00 "

    Public Property sDMERS00() As SqlString

        Get
            Return Me.m_sDMERS00
        End Get

        Set(ByVal Value As SqlString)
            Me.m_sDMERS00 = Value
        End Set

    End Property

#End Region

#Region "  Public Property sDMARC00 "

    Public Property sDMARC00() As SqlString

        Get
            Return Me.m_sDMARC00
        End Get

        Set(ByVal Value As SqlString)
            Me.m_sDMARC00 = Value
        End Set

    End Property

#End Region

#Region "  Public Property daInserttimestamp "

    Public Property daInserttimestamp() As SqlDateTime

        Get
            Return Me.m_daInserttimestamp
        End Get

        Set(ByVal Value As SqlDateTime)
            Me.m_daInserttimestamp = Value
        End Set

    End Property

#End Region

End Class

End Namespace
