' Maps one row of the ZVBelege_data table onto typed SQL fields, writes it with one stored
' procedure and reads the whole table with another. Callers set the properties, which fill the
' private fields, then call Insert, which passes every field as an input parameter. Both Insert
' and SelectAll read an output error code into the inherited m_iErrorCode and throw if it is not
' zero. If the base class created the connection locally, each method opens and closes it;
' otherwise the command joins the provider's pending transaction and leaves the connection state
' to the provider.
Option Strict On
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports BMS.ApplicationException
Imports BMS.LogManagement
Imports BMS.AdminData


Namespace edokadb
''' <summary>
''' Holds one record's values between the property setters and Insert; the connection, provider and
''' error code fields come from clsDBInteractionBase.
''' </summary>
Public Class clsZVBelege_data
	Inherits clsDBInteractionBase  

#Region "constructors & destructors"
	''' <summary>
	''' Does no setup of its own, so every field starts as the default SqlString, SqlDateTime or
	''' SqlDouble until a setter runs.
	''' </summary>
	Public Sub New()
	End Sub
#End Region 


#Region "class methods"
	''' <summary>
	''' Returns True only when the procedure reports error code 0. Every failure comes out as an
	''' Exception with the message "clsZVBelege_data::Insert::Error occured." and the real cause in
	''' InnerException.
	''' </summary>
	Public Overrides Function Insert() As Boolean
		' The command is created per call and disposed in Finally, so nothing is shared between
		' calls except the connection.
		Dim cmdInsert As New SqlCommand 
		cmdInsert.CommandText = "dbo.[pr_ZVBelege_data_Insert]"   
		cmdInsert.CommandType = CommandType.StoredProcedure
		cmdInsert.Connection = m_scoMainConnection 
		Try 


			' Each parameter is sent with its matching field's value. ADO.NET passes at most the
			' declared size of 50 characters for these VarChar parameters. The isNullable flags
			' are only metadata, and null checks happen in the property setters.
			cmdInsert.Parameters.Add( new SqlParameter("@sNRDOT00", SqlDbType.VarChar, 50, ParameterDirection.Input, false, 0, 0, "", DataRowVersion.Proposed, m_sNRDOT00) )
			cmdInsert.Parameters.Add( new SqlParameter("@sBEEAD00", SqlDbType.VarChar, 50, ParameterDirection.Input, true, 0, 0, "", DataRowVersion.Proposed, m_sBEEAD00) )
			cmdInsert.Parameters.Add( new SqlParameter("@sCDVARC00", SqlDbType.VarChar, 50, ParameterDirection.Input, true, 0, 0, "", DataRowVersion.Proposed, m_sCDVARC00) )
			cmdInsert.Parameters.Add( new SqlParameter("@sNRREF00", SqlDbType.VarChar, 50, ParameterDirection.Input, true, 0, 0, "", DataRowVersion.Proposed, m_sNRREF00) )
			cmdInsert.Parameters.Add( new SqlParameter("@sCDZAH00", SqlDbType.VarChar, 50, ParameterDirection.Input, true, 0, 0, "", DataRowVersion.Proposed, m_sCDZAH00) )
			cmdInsert.Parameters.Add( new SqlParameter("@sNRPCK00", SqlDbType.VarChar, 50, ParameterDirection.Input, true, 0, 0, "", DataRowVersion.Proposed, m_sNRPCK00) )
			cmdInsert.Parameters.Add( new SqlParameter("@sNRBCL00", SqlDbType.VarChar, 50, ParameterDirection.Input, true, 0, 0, "", DataRowVersion.Proposed, m_sNRBCL00) )
			cmdInsert.Parameters.Add( new SqlParameter("@sNEVVG01", SqlDbType.VarChar, 50, ParameterDirection.Input, true, 0, 0, "", DataRowVersion.Proposed, m_sNEVVG01) )
			cmdInsert.Parameters.Add( new SqlParameter("@sNRDOC00", SqlDbType.VarChar, 50, ParameterDirection.Input, false, 0, 0, "", DataRowVersion.Proposed, m_sNRDOC00) )
			cmdInsert.Parameters.Add( new SqlParameter("@sBESAD00", SqlDbType.VarChar, 50, ParameterDirection.Input, true, 0, 0, "", DataRowVersion.Proposed, m_sBESAD00) )
			cmdInsert.Parameters.Add( new SqlParameter("@sDMVAL00", SqlDbType.VarChar, 50, ParameterDirection.Input, true, 0, 0, "", DataRowVersion.Proposed, m_sDMVAL00) )
			cmdInsert.Parameters.Add( new SqlParameter("@sCDWAEAI", SqlDbType.VarChar, 50, ParameterDirection.Input, true, 0, 0, "", DataRowVersion.Proposed, m_sCDWAEAI) )
			cmdInsert.Parameters.Add( new SqlParameter("@sBTBET00", SqlDbType.VarChar, 50, ParameterDirection.Input, true, 0, 0, "", DataRowVersion.Proposed, m_sBTBET00) )
			cmdInsert.Parameters.Add( new SqlParameter("@sNRPAR00", SqlDbType.VarChar, 50, ParameterDirection.Input, true, 0, 0, "", DataRowVersion.Proposed, m_sNRPAR00) )
			cmdInsert.Parameters.Add( new SqlParameter("@sNEVVG02", SqlDbType.VarChar, 50, ParameterDirection.Input, true, 0, 0, "", DataRowVersion.Proposed, m_sNEVVG02) )
			cmdInsert.Parameters.Add( new SqlParameter("@sNEVVG00", SqlDbType.VarChar, 50, ParameterDirection.Input, true, 0, 0, "", DataRowVersion.Proposed, m_sNEVVG00) )
			cmdInsert.Parameters.Add( new SqlParameter("@sNRPOS00", SqlDbType.VarChar, 50, ParameterDirection.Input, true, 0, 0, "", DataRowVersion.Proposed, m_sNRPOS00) )
			cmdInsert.Parameters.Add( new SqlParameter("@sNRAUF00", SqlDbType.VarChar, 50, ParameterDirection.Input, false, 0, 0, "", DataRowVersion.Proposed, m_sNRAUF00) )
			cmdInsert.Parameters.Add( new SqlParameter("@sDMARC00", SqlDbType.VarChar, 50, ParameterDirection.Input, true, 0, 0, "", DataRowVersion.Proposed, m_sDMARC00) )
			' DateTime parameters use precision 23 and scale 3, which describes SQL Server's
			' datetime type.
			cmdInsert.Parameters.Add( new SqlParameter("@daInsertTimestamp", SqlDbType.DateTime, 8, ParameterDirection.Input, true, 23, 3, "", DataRowVersion.Proposed, m_daInsertTimestamp) )
			cmdInsert.Parameters.Add( new SqlParameter("@davaldat", SqlDbType.DateTime, 8, ParameterDirection.Input, true, 23, 3, "", DataRowVersion.Proposed, m_daValdat) )
			' The amount is sent as an 8-byte SQL float, matching the SqlDouble field.
			cmdInsert.Parameters.Add( new SqlParameter("@fbetrag", SqlDbType.Float, 8, ParameterDirection.Input, true, 38, 0, "", DataRowVersion.Proposed, m_fBetrag) )

			' The procedure fills this parameter with its status. The value passed in is ignored
			' because the direction is Output.
			cmdInsert.Parameters.Add( new SqlParameter("@iErrorCode",  SqlDbType.Int,  4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode) )


			' A locally created connection is opened here and closed in Finally. A provider-owned
			' connection is used as it is, so it must already be open.
			If ( m_bMainConnectionIsCreatedLocal ) Then
				m_scoMainConnection.Open()
			Else
				' Enlisting in the pending transaction lets this insert commit or roll back
				' together with other work on the same provider.
				If ( m_cpMainConnectionProvider.bIsTransactionPending )   Then
					cmdInsert.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If

			' The output parameter is only filled once the procedure has finished, so it is read
			' after this call.
			cmdInsert.ExecuteNonQuery()

			' The cast to SqlInt32 lets the result be compared against SqlInt32(0) on the next
			' line.
			m_iErrorCode = CType(cmdInsert.Parameters("@iErrorCode").Value(), SqlTypes.SqlInt32)

			' Example: if the procedure returns 5, Equals is False and the message ends in
			' "ErrorCode: 5". The Catch below then wraps that exception.
			If Not ( m_iErrorCode.Equals(New SqlTypes.SqlInt32(0)) ) Then
				Throw  new Exception("Stored Procedure 'pr_ZVBelege_data_Insert' reported the ErrorCode: " & m_iErrorCode.ToString())
			End If

			Return True
		Catch ex As Exception 
			' Every exception, including the error-code one above, is wrapped, so callers should
			' look at InnerException for the cause.
			Throw  new Exception("clsZVBelege_data::Insert::Error occured.", ex)
		Finally 
			' Only a locally created connection is closed. A provider's connection stays open for
			' later commands in its transaction.
			If ( m_bMainConnectionIsCreatedLocal ) Then
				m_scoMainConnection.Close
			End If
			cmdInsert.Dispose
		End Try
	End Function

	''' <summary>
	''' Returns every row the procedure yields in a DataTable named "ZVBelege_data". It uses the
	''' same connection and transaction rules as Insert, and an empty result gives a table with no
	''' rows.
	''' </summary>
	Public Overrides Function SelectAll() As DataTable 
		Dim cmdSelect As New SqlCommand 
		cmdSelect.CommandText = "dbo.[pr_ZVBelege_data_SelectAll]"   
		cmdSelect.CommandType = CommandType.StoredProcedure

		' The table name lets callers find it by name if it is added to a DataSet.
		Dim dtReturn As New DataTable("ZVBelege_data") 
		' The adapter runs cmdSelect as its SelectCommand, so the connection and transaction set
		' on cmdSelect below also apply to Fill.
		Dim adReturn As New SqlDataAdapter(cmdSelect)
		cmdSelect.Connection = m_scoMainConnection
		Try 

			' SelectAll sends no filter, only the output status parameter.
			cmdSelect.Parameters.Add( new SqlParameter("@iErrorCode",  SqlDbType.Int,  4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode) )


			If ( m_bMainConnectionIsCreatedLocal ) Then
				m_scoMainConnection.Open()
			Else
				If ( m_cpMainConnectionProvider.bIsTransactionPending )   Then
					cmdSelect.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If

			' Fill reads all rows and closes its reader before returning, and the output parameter
			' is only populated after that. This is why the error code is read after Fill.
			adReturn.Fill(dtReturn)
			m_iErrorCode = CType(cmdSelect.Parameters("@iErrorCode").Value(), SqlTypes.SqlInt32)

			' A nonzero code throws even though dtReturn may already hold rows, so callers get no
			' partial result.
			If Not ( m_iErrorCode.Equals(New SqlTypes.SqlInt32(0)) ) Then
				Throw  new Exception("Stored Procedure 'pr_ZVBelege_data_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString())
			End If

			Return dtReturn 
		Catch ex As Exception 
			Throw  new Exception("clsZVBelege_data::SelectAll::Error occured.", ex)
		Finally 
			' Both the command and the adapter are disposed on every path. The connection is
			' closed only if it was opened locally.
			If ( m_bMainConnectionIsCreatedLocal ) Then
				m_scoMainConnection.Close
			End If
			cmdSelect.Dispose
			adReturn.Dispose
		End Try
	End Function

#End Region 


#Region "class properties"
	''' <summary>
	''' This key-like column is one of three whose setters reject SQL NULL, matching the parameters
	''' Insert marks as not nullable.
	''' </summary>
	Public Property sNRDOT00() As SqlTypes.SqlString
		Get
			Return m_sNRDOT00
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			' A Null value throws ArgumentOutOfRangeException and leaves the stored field
			' unchanged. A field that was never set keeps its default, because the check only runs
			' in the setter.
			If (Value.IsNull) Then
				Throw New ArgumentOutOfRangeException("sNRDOT00", "sNRDOT00 can't be NULL")
			Else 
				m_sNRDOT00 = Value
			End If

		End Set
	End Property

	''' <summary>
	''' Nullable string columns like this one accept any SqlString, including Null, and pass it to
	''' Insert unchanged.
	''' </summary>
	Public Property sBEEAD00() As SqlTypes.SqlString
		Get
			Return m_sBEEAD00
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			m_sBEEAD00 = Value
		End Set
	End Property

	Public Property sCDVARC00() As SqlTypes.SqlString
		Get
			Return m_sCDVARC00
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			m_sCDVARC00 = Value
		End Set
	End Property

	Public Property sNRREF00() As SqlTypes.SqlString
		Get
			Return m_sNRREF00
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			m_sNRREF00 = Value
		End Set
	End Property

	Public Property sCDZAH00() As SqlTypes.SqlString
		Get
			Return m_sCDZAH00
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			m_sCDZAH00 = Value
		End Set
	End Property

	Public Property sNRPCK00() As SqlTypes.SqlString
		Get
			Return m_sNRPCK00
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			m_sNRPCK00 = Value
		End Set
	End Property

	Public Property sNRBCL00() As SqlTypes.SqlString
		Get
			Return m_sNRBCL00
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			m_sNRBCL00 = Value
		End Set
	End Property

	Public Property sNEVVG01() As SqlTypes.SqlString
		Get
			Return m_sNEVVG01
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			m_sNEVVG01 = Value
		End Set
	End Property

	''' <summary>
	''' The setter rejects Null the same way as sNRDOT00.
	''' </summary>
	Public Property sNRDOC00() As SqlTypes.SqlString
		Get
			Return m_sNRDOC00
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			If (Value.IsNull) Then
				Throw New ArgumentOutOfRangeException("sNRDOC00", "sNRDOC00 can't be NULL")
			Else 
				m_sNRDOC00 = Value
			End If

		End Set
	End Property

	Public Property sBESAD00() As SqlTypes.SqlString
		Get
			Return m_sBESAD00
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			m_sBESAD00 = Value
		End Set
	End Property

	Public Property sDMVAL00() As SqlTypes.SqlString
		Get
			Return m_sDMVAL00
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			m_sDMVAL00 = Value
		End Set
	End Property

	Public Property sCDWAEAI() As SqlTypes.SqlString
		Get
			Return m_sCDWAEAI
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			m_sCDWAEAI = Value
		End Set
	End Property

	Public Property sBTBET00() As SqlTypes.SqlString
		Get
			Return m_sBTBET00
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			m_sBTBET00 = Value
		End Set
	End Property

	Public Property sNRPAR00() As SqlTypes.SqlString
		Get
			Return m_sNRPAR00
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			m_sNRPAR00 = Value
		End Set
	End Property

	Public Property sNEVVG02() As SqlTypes.SqlString
		Get
			Return m_sNEVVG02
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			m_sNEVVG02 = Value
		End Set
	End Property

	Public Property sNEVVG00() As SqlTypes.SqlString
		Get
			Return m_sNEVVG00
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			m_sNEVVG00 = Value
		End Set
	End Property

	Public Property sNRPOS00() As SqlTypes.SqlString
		Get
			Return m_sNRPOS00
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			m_sNRPOS00 = Value
		End Set
	End Property

	''' <summary>
	''' The setter rejects Null the same way as sNRDOT00 and sNRDOC00.
	''' </summary>
	Public Property sNRAUF00() As SqlTypes.SqlString
		Get
			Return m_sNRAUF00
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			If (Value.IsNull) Then
				Throw New ArgumentOutOfRangeException("sNRAUF00", "sNRAUF00 can't be NULL")
			Else 
				m_sNRAUF00 = Value
			End If

		End Set
	End Property

	Public Property sDMARC00() As SqlTypes.SqlString
		Get
			Return m_sDMARC00
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			m_sDMARC00 = Value
		End Set
	End Property

	''' <summary>
	''' Insert sends this value as given; the class never fills in the time itself.
	''' </summary>
	Public Property daInsertTimestamp() As SqlTypes.SqlDateTime
		Get
			Return m_daInsertTimestamp
		End Get
		Set(ByVal Value As SqlTypes.SqlDateTime)
			m_daInsertTimestamp = Value
		End Set
	End Property

	Public Property daValdat() As SqlTypes.SqlDateTime
		Get
			Return m_daValdat
		End Get
		Set(ByVal Value As SqlTypes.SqlDateTime)
			m_daValdat = Value
		End Set
	End Property

	''' <summary>
	''' Stored as SqlDouble, so the amount goes to the database as a binary float, and Null is
	''' allowed.
	''' </summary>
	Public Property fBetrag() As SqlTypes.SqlDouble
		Get
			Return m_fBetrag
		End Get
		Set(ByVal Value As SqlTypes.SqlDouble)
			m_fBetrag = Value
		End Set
	End Property

#End Region 


#Region "class member variables"
	''' <summary>
	''' One field per procedure parameter. Each is written by its setter, read by Insert, and never
	''' filled from SelectAll results.
	''' </summary>
	Private m_daInsertTimestamp As SqlTypes.SqlDateTime
	Private m_daValdat As SqlTypes.SqlDateTime
	Private m_fBetrag As SqlTypes.SqlDouble
	Private m_sNRPAR00 As SqlTypes.SqlString
	Private m_sNEVVG02 As SqlTypes.SqlString
	Private m_sCDWAEAI As SqlTypes.SqlString
	Private m_sBTBET00 As SqlTypes.SqlString
	Private m_sNRAUF00 As SqlTypes.SqlString
	Private m_sDMARC00 As SqlTypes.SqlString
	Private m_sNEVVG00 As SqlTypes.SqlString
	Private m_sNRPOS00 As SqlTypes.SqlString
	Private m_sNRREF00 As SqlTypes.SqlString
	Private m_sCDZAH00 As SqlTypes.SqlString
	Private m_sCDVARC00 As SqlTypes.SqlString
	Private m_sNRDOT00 As SqlTypes.SqlString
	Private m_sBEEAD00 As SqlTypes.SqlString
	Private m_sNRPCK00 As SqlTypes.SqlString
	Private m_sBESAD00 As SqlTypes.SqlString
	Private m_sDMVAL00 As SqlTypes.SqlString
	Private m_sNRDOC00 As SqlTypes.SqlString
	Private m_sNRBCL00 As SqlTypes.SqlString
	Private m_sNEVVG01 As SqlTypes.SqlString
#End Region 
End Class

End Namespace
