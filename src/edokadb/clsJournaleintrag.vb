Option Strict ON

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports Microsoft.VisualBasic

Namespace edokadb

''' <summary>
''' Data access for one journal entry, read and written through the pr_Journaleintrag stored
''' procedures. The connection members and m_iErrorCode come from clsDBInteractionBase.
''' </summary>
Public Class clsJournaleintrag
	Inherits clsDBInteractionBase

#Region " Member-Variablen "
	''' <summary>
	''' The fields are SqlTypes. A field that is never set stays Null and is sent to the procedures
	''' as NULL.
	''' </summary>
	Private m_daDatumzeit As SqlDateTime
	Private m_iJournalnr As SqlInt32
	Private m_iJournaleintragnr As SqlInt32
	Private m_sEintrag As SqlString

#End Region

#Region " Public method Insert() "

	''' <summary>
	''' Writes a new entry. On success, iJournaleintragnr holds the number the procedure returned.
	''' Every failure, including a nonzero error code, ends in an exception, so the only value this
	''' ever returns is True.
	''' </summary>
	Public Overrides Function Insert() As Boolean

		Dim scoComm As SqlCommand

		' Initialize SqlCommand for calling the stored procedure
		scoComm = New SqlCommand
		scoComm.CommandText = "dbo.[pr_Journaleintrag_Insert]"
		scoComm.CommandType = CommandType.StoredProcedure
		scoComm.Connection = m_scoMainConnection

		' Catch all Errors thrown, create a new Exception describing this Problem, including the original Exception
		Try

			' Specifying the Parameters of the Insert Stored Procedure
			scoComm.Parameters.Add(New SqlParameter("@ijournalnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iJournalnr))
			' The Size of 2048 limits what is sent, so a longer entry is cut to 2048 characters
			' instead of being rejected here.
			scoComm.Parameters.Add(New SqlParameter("@seintrag", SqlDbType.VarChar, 2048, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sEintrag))
			scoComm.Parameters.Add(New SqlParameter("@dadatumzeit", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daDatumzeit))
			' This parameter is output only. The field is overwritten from it after execution, so
			' whatever the field held before plays no part.
			scoComm.Parameters.Add(New SqlParameter("@ijournaleintragnr", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iJournaleintragnr))
			scoComm.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

			' Whether to open or not open the Connection (Transaction pending)
			If m_bMainConnectionIsCreatedLocal = True Then
				' Open the Connection
				m_scoMainConnection.Open()
			Else
				' If there is currently a transaction pending,
				' we have to assign the current running transaction to the command
				If m_cpMainConnectionProvider.bIsTransactionPending = True Then
					' SqlClient will not run a command on a connection with a pending local
					' transaction unless the command carries that transaction, so it has to be
					' attached here.
					scoComm.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If

			' Execute the stored procedure
			scoComm.ExecuteNonQuery()

			' Get the output parameters from the stored procedure
            Me.m_iJournaleintragnr = CType(scoComm.Parameters("@ijournaleintragnr").Value, SqlInt32)
            ' The cast needs Value to hold a SqlInt32, because unboxing a plain Integer into
            ' SqlInt32 fails.
            Me.m_iErrorCode = CType(scoComm.Parameters("@iErrorCode").Value, SqlInt32)

			' Has the stored procedure been successfull ?
            If (Me.m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                ' No, we have to throw an error
                Throw New Exception("Stored Procedure 'pr_Journaleintrag_Insert' reported the ErrorCode: " + Me.m_iErrorCode.ToString)
            End If

			Return True

		Catch eError As Exception

			' This also catches the error-code exception thrown above. The caller gets this
			' message, and the procedure's code is in InnerException.
			Throw New Exception("clsJournaleintrag::Insert::Error occured.", eError)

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

#Region " Public method Update() "

	''' <summary>
	''' Changes the entry identified by iJournaleintragnr, which must be set first. It is the only
	''' parameter declared non-nullable.
	''' </summary>
	Public Overrides Function Update() As Boolean

		Dim scoComm As SqlCommand

		' Initialize SqlCommand for calling the stored procedure
		scoComm = New SqlCommand
		scoComm.CommandText = "dbo.[pr_Journaleintrag_Update]"
		scoComm.CommandType = CommandType.StoredProcedure
		scoComm.Connection = m_scoMainConnection

		' Catch all Errors thrown, create a new Exception describing this Problem, including the original Exception
		Try

			' Specifying the Parameters of the Update Stored Procedure
			scoComm.Parameters.Add(New SqlParameter("@ijournaleintragnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iJournaleintragnr))
			scoComm.Parameters.Add(New SqlParameter("@ijournalnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iJournalnr))
			scoComm.Parameters.Add(New SqlParameter("@seintrag", SqlDbType.VarChar, 2048, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sEintrag))
			scoComm.Parameters.Add(New SqlParameter("@dadatumzeit", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daDatumzeit))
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
			scoComm.ExecuteNonQuery()

			' Get the output parameters from the stored procedure
            Me.m_iErrorCode = CType(scoComm.Parameters("@iErrorCode").Value, SqlInt32)

			' Has the stored procedure been successfull ?
            If (Me.m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                ' No, we have to throw an error
                Throw New Exception("Stored Procedure 'pr_Journaleintrag_Update' reported the ErrorCode: " + Me.m_iErrorCode.ToString)
            End If

			Return True

		Catch eError As Exception

			Throw New Exception("clsJournaleintrag::Update::Error occured.", eError)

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

#Region " Public Method Delete() "

	''' <summary>
	''' Deletes by iJournaleintragnr alone. The other fields are not sent and need not be set.
	''' </summary>
	Public Overrides Function Delete() As Boolean

		Dim scoComm As SqlCommand

		' Initialize SqlCommand for calling the stored procedure
		scoComm = New SqlCommand
		scoComm.CommandText = "dbo.[pr_Journaleintrag_Delete]"
        scoComm.CommandType = CommandType.StoredProcedure
		scoComm.Connection = m_scoMainConnection

		' Catch all Errors thrown, create a new Exception describing this Problem, including the original Exception
		Try

			' Specifying the Parameters of the Delete Stored Procedure
			scoComm.Parameters.Add(New SqlParameter("@ijournaleintragnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iJournaleintragnr))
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
			scoComm.ExecuteNonQuery()

			' Get the output parameters from the stored procedure
			Me.m_iErrorCode = CType(scoComm.Parameters("@iErrorCode").Value, SqlInt32)

			' Has the stored procedure been successfull ?
            If (Me.m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                ' No, we have to throw an error
                Throw New Exception("Stored Procedure 'pr_Journaleintrag_Delete' reported the ErrorCode: " + Me.m_iErrorCode.ToString)
            End If

			Return True

		Catch eError As Exception

			Throw New Exception("clsJournaleintrag::Delete::Error occured.", eError)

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

#Region " Public Method SelectAll() "

	Public Overrides Function SelectAll() As DataTable

		Dim scoComm As SqlCommand
		Dim dtJournaleintrag As DataTable
		Dim scaAdapter As SqlDataAdapter

		' Initialize SqlCommand for calling the stored procedure
		scoComm = New SqlCommand
		scoComm.CommandText = "dbo.[pr_Journaleintrag_SelectAll]"
		scoComm.CommandType = CommandType.StoredProcedure

		' Initialize the DataTable for holding the selected data
		dtJournaleintrag = New DataTable("Journaleintrag")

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
			scaAdapter.Fill(dtJournaleintrag)

			' Get the output parameters from the stored procedure
			Me.m_iErrorCode = CType(scoComm.Parameters("@iErrorCode").Value, SqlInt32)

			' Has the stored procedure been successfull ?
            If (Me.m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                ' No, we have to throw an error
                Throw New Exception("Stored Procedure 'pr_Journaleintrag_SelectAll' reported the ErrorCode: " + Me.m_iErrorCode.ToString)
            End If

			Return dtJournaleintrag

		Catch eError As Exception

			Throw New Exception("clsJournaleintrag::SelectAll::Error occured.", eError)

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


#Region " Instance Methods & Properties "

	Sub New()

		' Call Constructor of base class
		MyBase.New()

	End Sub

#End Region


#Region "  Public Property iJournaleintragnr "

	Public Property iJournaleintragnr() As SqlInt32

		Get
			Return Me.m_iJournaleintragnr
		End Get

		Set(ByVal Value As SqlInt32)

    ' The key may not be Null, so an unset number is caught here rather than by the database. This
    ' check runs only through the property, not when Insert writes the new number back.
    If Value.IsNull = True Then
        Throw New ArgumentOutOfRangeException("iJournaleintragnr", "iJournaleintragnr can't be NULL")
    End If

	Me.m_iJournaleintragnr = Value
		End Set

    End Property

#End Region

#Region "  Public Property iJournalnr "

    Public Property iJournalnr() As SqlInt32

        Get
            Return Me.m_iJournalnr
        End Get

        Set(ByVal Value As SqlInt32)
            ' Null is accepted here and passed to the procedures as NULL.
            Me.m_iJournalnr = Value
        End Set

    End Property

#End Region

#Region "  Public Property sEintrag "

    Public Property sEintrag() As SqlString

        Get
            Return Me.m_sEintrag
        End Get

        Set(ByVal Value As SqlString)
            Me.m_sEintrag = Value
        End Set

    End Property

#End Region

#Region "  Public Property daDatumzeit "

    Public Property daDatumzeit() As SqlDateTime

        Get
            Return Me.m_daDatumzeit
        End Get

        Set(ByVal Value As SqlDateTime)
            Me.m_daDatumzeit = Value
        End Set

    End Property

#End Region

End Class

End Namespace
