' Maps one row of ZVBelege_import to fields and moves it to and from SQL Server through stored
' procedures. Insert writes every field, SelectOne loads the row keyed by sNRDOC00 into the
' fields, SelectAll returns all rows without touching them, and Delete removes the row keyed by
' sNRDOC00. Each method runs its procedure on the base class's m_scoMainConnection. It opens and
' closes that connection only when the base class created it locally, and otherwise joins the
' provider's pending transaction. Each method checks the @iErrorCode output and rethrows any
' failure wrapped with the class and method name. Callers set the properties before calling a
' method.
Option Strict On

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Imports BMS.SqlDBAccess.SqlConnectionProvider
Imports BMS.SqlDBAccess.SqlConnectionProvider.IsolationLevel


Namespace edokadb
''' <summary>
''' The connection fields, m_iErrorCode and the As* conversion helpers come from
''' clsDBInteractionBase, which also declares the four data methods as overridable.
''' </summary>
Public Class clsZVBelege_import
	Inherits clsDBInteractionBase


	''' <summary>
	''' The nineteen text columns are held as SqlString, so an unset field is Null and a database
	''' Null can be stored. Each is passed as a nullable VarChar parameter of size 50.
	''' </summary>
	Private m_sNRDOT00 As SqlString
	Private m_sBEEAD00 As SqlString
	Private m_sCDVARC00 As SqlString
	Private m_sNRREF00 As SqlString
	Private m_sCDZAH00 As SqlString
	Private m_sNRPCK00 As SqlString
	Private m_sNRBCL00 As SqlString
	Private m_sNEVVG01 As SqlString
	''' <summary>
	''' This is the only field SelectOne and Delete send; it picks the row they act on.
	''' </summary>
	Private m_sNRDOC00 As SqlString
	Private m_sBESAD00 As SqlString
	Private m_sDMVAL00 As SqlString
	Private m_sCDWAEAI As SqlString
	Private m_sBTBET00 As SqlString
	Private m_sNRPAR00 As SqlString
	Private m_sNEVVG02 As SqlString
	Private m_sNEVVG00 As SqlString
	Private m_sNRPOS00 As SqlString
	Private m_sNRAUF00 As SqlString
	Private m_sDMARC00 As SqlString
	
	''' <summary>
	''' The two dates and the amount are the only non-text columns. They map to the InsertTimestamp,
	''' valdat and betrag columns and are sent as DateTime and Float parameters.
	''' </summary>
	Private m_daInsertTimestamp As SqlDateTime
	Private m_daValdat As sqlDateTime
	
	Private m_fBetrag As sqlDouble


	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Sends every field as an input parameter in one call and returns True. It never returns
	''' False, because every failure, including a non-zero procedure error code, is thrown.
	''' </summary>
	Public Overrides Function Insert() As Boolean
		Dim stCmdToExecute As SqlCommand = New SqlCommand
		stCmdToExecute.CommandText = "dbo.[pr_ZVBelege_import_Insert]"
		stCmdToExecute.CommandType = CommandType.StoredProcedure

		stCmdToExecute.Connection = m_scoMainConnection

		Try
			' Each parameter takes the field's value at the moment it is added, so all properties
			' must be set before Insert is called. The empty source column and DataRowVersion
			' arguments matter only to data adapters.
			stCmdToExecute.Parameters.Add(New sqlParameter("@sNRDOT00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sNRDOT00))
			stCmdToExecute.Parameters.Add(New sqlParameter("@sBEEAD00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sBEEAD00))
			stCmdToExecute.Parameters.Add(New sqlParameter("@sCDVARC00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sCDVARC00))
			stCmdToExecute.Parameters.Add(New sqlParameter("@sNRREF00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sNRREF00))
			stCmdToExecute.Parameters.Add(New sqlParameter("@sCDZAH00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sCDZAH00))
			stCmdToExecute.Parameters.Add(New sqlParameter("@sNRPCK00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sNRPCK00))
			stCmdToExecute.Parameters.Add(New sqlParameter("@sNRBCL00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sNRBCL00))
			stCmdToExecute.Parameters.Add(New sqlParameter("@sNEVVG01", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sNEVVG01))
			stCmdToExecute.Parameters.Add(New sqlParameter("@sNRDOC00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sNRDOC00))
			stCmdToExecute.Parameters.Add(New sqlParameter("@sBESAD00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sBESAD00))
			stCmdToExecute.Parameters.Add(New sqlParameter("@sDMVAL00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sDMVAL00))
			stCmdToExecute.Parameters.Add(New sqlParameter("@sCDWAEAI", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sCDWAEAI))
			stCmdToExecute.Parameters.Add(New sqlParameter("@sBTBET00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sBTBET00))
			stCmdToExecute.Parameters.Add(New sqlParameter("@sNRPAR00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sNRPAR00))
			stCmdToExecute.Parameters.Add(New sqlParameter("@sNEVVG02", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sNEVVG02))
			stCmdToExecute.Parameters.Add(New sqlParameter("@sNEVVG00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sNEVVG00))
			stCmdToExecute.Parameters.Add(New sqlParameter("@sNRPOS00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sNRPOS00))
			stCmdToExecute.Parameters.Add(New sqlParameter("@sNRAUF00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sNRAUF00))
			stCmdToExecute.Parameters.Add(New sqlParameter("@sDMARC00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sDMARC00))
			
			' A Null SqlDateTime or SqlDouble in these fields reaches the procedure as a database
			' Null.
			stCmdToExecute.Parameters.Add(New sqlParameter("@daInsertTimestamp", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daInsertTimestamp))
			stCmdToExecute.Parameters.Add(New sqlParameter("@davaldat", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daValdat))
			stCmdToExecute.Parameters.Add(New sqlParameter("@fbetrag", SqlDbType.Float, 8, ParameterDirection.Input, True, 38, Nothing, "", DataRowVersion.Proposed, m_fBetrag))

			' The procedure's error code is read back from this parameter after execution.
			stCmdToExecute.Parameters.Add(New sqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, Nothing, "", DataRowVersion.Proposed, m_iErrorCode))

			'Check if we need to open a connection.
			If m_bMainConnectionIsCreatedLocal Then
				m_scoMainConnection.Open()
			Else
				' A provider-owned connection is not opened here, so it must already be open.
				' Joining the pending transaction makes the insert commit or roll back with the
				' provider's other work.
				If m_cpMainConnectionProvider.bIsTransactionPending Then
					stCmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If

			' Output parameter values are set only after the command has run, so the error code
			' can be read only after this call.
			stCmdToExecute.ExecuteNonQuery()

			m_iErrorCode = CType(stCmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)
			' Only a code of exactly 0 passes. A code of 3, or a Null code, fails Equals and is
			' thrown with the code's text.
			If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
				Throw New Exception("Stored Procedure 'pr_ZVBelege_import_Insert' reported the ErrorCode: " & m_iErrorCode.ToString())
			End If

			' Reached only after the error code check. The Catch below wraps every exception,
			' including the one for a non-zero code, so callers find the procedure message in
			' InnerException.
			Return True

		Catch stException As Exception
			'Handle Exception
			Throw (New Exception("clsZVBelege_import::Insert::Error occured.", stException))
		Finally
			' Runs on every path. The connection is closed only when this object created it; a
			' provider's connection stays open so later calls can share its transaction.
			If m_bMainConnectionIsCreatedLocal Then
				m_scoMainConnection.Close()
			End If

			stCmdToExecute.Dispose()
		End Try
	End Function

	''' <summary>
	''' Returns every row the procedure yields in a new table named "ZVBelege_import". Unlike
	''' SelectOne, it leaves the fields unchanged. An empty result gives a table with no rows rather
	''' than Nothing.
	''' </summary>
	Public Overrides Function SelectAll() As DataTable
		Dim stCmdToExecute As SqlCommand = New SqlCommand
		stCmdToExecute.CommandText = "dbo.[pr_ZVBelege_import_SelectAll]"
		stCmdToExecute.CommandType = CommandType.StoredProcedure

		Dim dtReturnTable As DataTable

		dtReturnTable = New DataTable("ZVBelege_import")

		' The adapter wraps this same command object, so the connection and transaction set on it
		' afterwards still apply when Fill runs.
		Dim sdaSqlDataAdapter As SqlDataAdapter = New SqlDataAdapter(stCmdToExecute)

		stCmdToExecute.Connection = m_scoMainConnection

		Try
			stCmdToExecute.Parameters.Add(New sqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, Nothing, "", DataRowVersion.Proposed, m_iErrorCode))

			'Check if we need to open a connection.
			If m_bMainConnectionIsCreatedLocal Then
				m_scoMainConnection.Open()
			Else
				If m_cpMainConnectionProvider.bIsTransactionPending Then
					stCmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If

			' Fill runs the procedure and adds its columns to the table. Because the connection is
			' already open here, Fill leaves it open, and the Finally block decides whether to
			' close it.
			sdaSqlDataAdapter.Fill(dtReturnTable)

			m_iErrorCode = CType(stCmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)
			If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
				Throw New Exception("Stored Procedure 'pr_ZVBelege_import_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString())
			End If

			Return dtReturnTable

		Catch stException As Exception
			'Handle Exception
			Throw (New Exception("clsZVBelege_import::SelectAll::Error occured.", stException))
		Finally
			If m_bMainConnectionIsCreatedLocal Then
				m_scoMainConnection.Close()
			End If

			stCmdToExecute.Dispose()
			sdaSqlDataAdapter.Dispose()
		End Try
	End Function

	''' <summary>
	''' Reads the voucher of sNRDOC00 into a table named "ZVBelege_import" and, when a row came
	''' back, loads its columns into the fields.
	''' </summary>
	Public Overrides Function SelectOne() As DataTable
		Dim stCmdToExecute As SqlCommand = New SqlCommand
		stCmdToExecute.CommandText = "dbo.[pr_ZVBelege_import_SelectOne]"
		stCmdToExecute.CommandType = CommandType.StoredProcedure

		' The returned table and the fields are filled from the same result, so callers may use
		' either.
		Dim dtReturnTable As DataTable = New DataTable("ZVBelege_import")
		Dim sdaSqlDataAdapter As SqlDataAdapter = New SqlDataAdapter(stCmdToExecute)

		stCmdToExecute.Connection = m_scoMainConnection

		Try
			' Only the key is sent. The other fields play no part in the lookup and are
			' overwritten below when a row is found.
			stCmdToExecute.Parameters.Add(New sqlParameter("@sNRDOC00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sNRDOC00))
			stCmdToExecute.Parameters.Add(New sqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, Nothing, "", DataRowVersion.Proposed, m_iErrorCode))

			'Check if we need to open a connection.
			If m_bMainConnectionIsCreatedLocal Then
				m_scoMainConnection.Open()
			Else
				If m_cpMainConnectionProvider.bIsTransactionPending Then
					stCmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If

			sdaSqlDataAdapter.Fill(dtReturnTable)

			m_iErrorCode = CType(stCmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)
			If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
				Throw New Exception("Stored Procedure 'pr_ZVBelege_import_SelectOne' reported the ErrorCode: " & m_iErrorCode.ToString())
			End If

			' With no row, the fields keep their previous values and no error is raised, so
			' callers must check Rows.Count to tell a miss from a hit. With several rows, only the
			' first is loaded.
			If dtReturnTable.Rows.Count > 0 Then
				Dim drRow As DataRow = dtReturnTable.Rows(0)
				' The column names must match the procedure's result set; a missing column makes
				' the DataRow indexer throw, and the call fails as a whole.
				m_sNRDOT00 = AsSqlString(drRow("NRDOT00"))
				m_sBEEAD00 = AsSqlString(drRow("BEEAD00"))
				m_sCDVARC00 = AsSqlString(drRow("CDVARC00"))
				m_sNRREF00 = AsSqlString(drRow("NRREF00"))
				m_sCDZAH00 = AsSqlString(drRow("CDZAH00"))
				m_sNRPCK00 = AsSqlString(drRow("NRPCK00"))
				m_sNRBCL00 = AsSqlString(drRow("NRBCL00"))
				m_sNEVVG01 = AsSqlString(drRow("NEVVG01"))
				m_sNRDOC00 = AsSqlString(drRow("NRDOC00"))
				m_sBESAD00 = AsSqlString(drRow("BESAD00"))
				m_sDMVAL00 = AsSqlString(drRow("DMVAL00"))
				m_sCDWAEAI = AsSqlString(drRow("CDWAEAI"))
				m_sBTBET00 = AsSqlString(drRow("BTBET00"))
				m_sNRPAR00 = AsSqlString(drRow("NRPAR00"))
				m_sNEVVG02 = AsSqlString(drRow("NEVVG02"))
				m_sNEVVG00 = AsSqlString(drRow("NEVVG00"))
				m_sNRPOS00 = AsSqlString(drRow("NRPOS00"))
				m_sNRAUF00 = AsSqlString(drRow("NRAUF00"))
				m_sDMARC00 = AsSqlString(drRow("DMARC00"))
				' These three columns are named without the field prefixes and go through the date
				' and double helpers instead of AsSqlString.
				m_daInsertTimestamp = AsSqlDateTime(drRow("InsertTimestamp"))
				m_daValdat = AsSqlDateTime(drRow("valdat"))
				m_fBetrag = AsSqlDouble(drRow("betrag"))
			End If

			Return dtReturnTable

		Catch stException As Exception
			'Handle Exception
			Throw (New Exception("clsZVBelege_import::SelectOne::Error occured.", stException))
		Finally
			If m_bMainConnectionIsCreatedLocal Then
				m_scoMainConnection.Close()
			End If

			stCmdToExecute.Dispose()
			sdaSqlDataAdapter.Dispose()
		End Try
	End Function

	''' <summary>
	''' Deletes the voucher of sNRDOC00. Returns True on success; every failure is thrown.
	''' </summary>
	Public Overrides Function Delete() As Boolean
		Dim stCmdToExecute As SqlCommand = New SqlCommand
		stCmdToExecute.CommandText = "dbo.[pr_ZVBelege_import_Delete]"
		stCmdToExecute.CommandType = CommandType.StoredProcedure

		stCmdToExecute.Connection = m_scoMainConnection

		Try
			' Only sNRDOC00 is sent, so every other field is ignored and keeps its value after the
			' delete.
			stCmdToExecute.Parameters.Add(New sqlParameter("@sNRDOC00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, m_sNRDOC00))
			stCmdToExecute.Parameters.Add(New sqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, Nothing, "", DataRowVersion.Proposed, m_iErrorCode))

			'Check if we need to open a connection.
			If m_bMainConnectionIsCreatedLocal Then
				m_scoMainConnection.Open()
			Else
				If m_cpMainConnectionProvider.bIsTransactionPending Then
					stCmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If

			' No affected-row count is checked; success is judged only by the error code read
			' next.
			stCmdToExecute.ExecuteNonQuery()

			m_iErrorCode = CType(stCmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)
			If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
				Throw New Exception("Stored Procedure 'pr_ZVBelege_import_Delete' reported the ErrorCode: " & m_iErrorCode.ToString())
			End If

			Return True

		Catch stException As Exception
			'Handle Exception
			Throw (New Exception("clsZVBelege_import::Delete::Error occured.", stException))
		Finally
			If m_bMainConnectionIsCreatedLocal Then
				m_scoMainConnection.Close()
			End If

			stCmdToExecute.Dispose()
		End Try
	End Function

	''' <summary>
	''' Every property below is a plain get and set over its field, with no validation. Values set
	''' here reach the database only on the next Insert, and a SelectOne that finds a row overwrites
	''' them.
	''' </summary>
	Public Property sNRDOT00() As SqlString
		Get
			Return m_sNRDOT00
		End Get
		Set(ByVal Value As SqlString)
			m_sNRDOT00 = Value
		End Set
	End Property

	Public Property sBEEAD00() As SqlString
		Get
			Return m_sBEEAD00
		End Get
		Set(ByVal Value As SqlString)
			m_sBEEAD00 = Value
		End Set
	End Property

	Public Property sCDVARC00() As SqlString
		Get
			Return m_sCDVARC00
		End Get
		Set(ByVal Value As SqlString)
			m_sCDVARC00 = Value
		End Set
	End Property

	Public Property sNRREF00() As SqlString
		Get
			Return m_sNRREF00
		End Get
		Set(ByVal Value As SqlString)
			m_sNRREF00 = Value
		End Set
	End Property

	Public Property sCDZAH00() As SqlString
		Get
			Return m_sCDZAH00
		End Get
		Set(ByVal Value As SqlString)
			m_sCDZAH00 = Value
		End Set
	End Property

	Public Property sNRPCK00() As SqlString
		Get
			Return m_sNRPCK00
		End Get
		Set(ByVal Value As SqlString)
			m_sNRPCK00 = Value
		End Set
	End Property

	Public Property sNRBCL00() As SqlString
		Get
			Return m_sNRBCL00
		End Get
		Set(ByVal Value As SqlString)
			m_sNRBCL00 = Value
		End Set
	End Property

	Public Property sNEVVG01() As SqlString
		Get
			Return m_sNEVVG01
		End Get
		Set(ByVal Value As SqlString)
			m_sNEVVG01 = Value
		End Set
	End Property

	''' <summary>
	''' Setting this chooses the row that SelectOne and Delete act on.
	''' </summary>
	Public Property sNRDOC00() As SqlString
		Get
			Return m_sNRDOC00
		End Get
		Set(ByVal Value As SqlString)
			m_sNRDOC00 = Value
		End Set
	End Property

	Public Property sBESAD00() As SqlString
		Get
			Return m_sBESAD00
		End Get
		Set(ByVal Value As SqlString)
			m_sBESAD00 = Value
		End Set
	End Property

	Public Property sDMVAL00() As SqlString
		Get
			Return m_sDMVAL00
		End Get
		Set(ByVal Value As SqlString)
			m_sDMVAL00 = Value
		End Set
	End Property

	Public Property sCDWAEAI() As SqlString
		Get
			Return m_sCDWAEAI
		End Get
		Set(ByVal Value As SqlString)
			m_sCDWAEAI = Value
		End Set
	End Property

	Public Property sBTBET00() As SqlString
		Get
			Return m_sBTBET00
		End Get
		Set(ByVal Value As SqlString)
			m_sBTBET00 = Value
		End Set
	End Property

	Public Property sNRPAR00() As SqlString
		Get
			Return m_sNRPAR00
		End Get
		Set(ByVal Value As SqlString)
			m_sNRPAR00 = Value
		End Set
	End Property

	Public Property sNEVVG02() As SqlString
		Get
			Return m_sNEVVG02
		End Get
		Set(ByVal Value As SqlString)
			m_sNEVVG02 = Value
		End Set
	End Property

	Public Property sNEVVG00() As SqlString
		Get
			Return m_sNEVVG00
		End Get
		Set(ByVal Value As SqlString)
			m_sNEVVG00 = Value
		End Set
	End Property

	Public Property sNRPOS00() As SqlString
		Get
			Return m_sNRPOS00
		End Get
		Set(ByVal Value As SqlString)
			m_sNRPOS00 = Value
		End Set
	End Property

	Public Property sNRAUF00() As SqlString
		Get
			Return m_sNRAUF00
		End Get
		Set(ByVal Value As SqlString)
			m_sNRAUF00 = Value
		End Set
	End Property

	Public Property sDMARC00() As SqlString
		Get
			Return m_sDMARC00
		End Get
		Set(ByVal Value As SqlString)
			m_sDMARC00 = Value
		End Set
	End Property
	
	''' <summary>
	''' The class never fills this itself. Insert sends whatever the caller set, so an unset value
	''' goes as a Null SqlDateTime.
	''' </summary>
	Public Property daInsertTimestamp() As SqlDateTime
		Get
			Return m_daInsertTimestamp
		End Get
		Set(ByVal Value As SqlDateTime)
			m_daInsertTimestamp = Value
		End Set
	End Property

	Public Property daValdat() As SqlDateTime
		Get
			Return m_daValdat
		End Get
		Set(ByVal Value As SqlDateTime)
			m_daValdat = Value
		End Set
	End Property

	''' <summary>
	''' Sent as a Float parameter by Insert and loaded from the betrag column by SelectOne.
	''' </summary>
	Public Property fBetrag() As sqlDouble
		Get
			Return m_fBetrag
		End Get
		Set(ByVal Value As sqlDouble)
			m_fBetrag = Value
		End Set
	End Property
	
End Class
End Namespace
