' Stores and reads rows of a single table through two stored procedures, one per operation.
' Callers set the row's values through the properties, then call Insert, which maps each backing
' field to a same-named procedure parameter. SelectAll ignores those fields and returns every row
' the select procedure yields as a DataTable. Both operations share one pattern with the base
' class: open the connection only when this object created it, otherwise join the provider's
' pending transaction. They then execute, read the @iErrorCode output back into m_iErrorCode, and
' throw on any non-zero code.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Imports BMS.CustomExceptions
Imports BMS.DebugHelper
Imports EDKB01.edokadb.clsDBInteractionBase


Namespace edokadb
''' <summary>
''' A single instance holds the values of one row for Insert; it can also serve SelectAll, which
''' reads no row fields.
''' </summary>
Public Class clsEDEX_BL_Hostdokument
    Inherits clsDBInteractionBase

    'Member variables
    Private m_sPartnernr_inhaber As SqlTypes.SqlString
    Private m_sPartnernr_zusteller As SqlTypes.SqlString
    Private m_sPartnername_inhaber As SqlTypes.SqlString
    Private m_sPartnername_zusteller As SqlTypes.SqlString
    Private m_sReferenzzeile1 As SqlTypes.SqlString
    Private m_sReferenzzeile2 As SqlTypes.SqlString
    Private m_sValutadatum As SqlTypes.SqlString
    Private m_sValutadatum1 As SqlTypes.SqlString
    Private m_sValorennr As SqlTypes.SqlString
    Private m_sIsinnr As SqlTypes.SqlString
    Private m_sDokumentid As SqlTypes.SqlString
    Private m_sAnzahlseiten As SqlTypes.SqlString
    Private m_sNachvollziehbarkeit As SqlTypes.SqlString
    Private m_sArchivdatum As SqlTypes.SqlString
    Private m_sVvextern1 As SqlTypes.SqlString
    Private m_sVvextern2 As SqlTypes.SqlString
    Private m_sEx As SqlTypes.SqlString
    Private m_sStandamdatum As SqlTypes.SqlString
    Private m_sDokumenttypnr As SqlTypes.SqlString
    Private m_sLoadid As SqlTypes.SqlString
    ''' <summary>
    ''' Sent as a DateTime parameter with precision 23 and scale 3, the shape of a SQL Server
    ''' datetime value.
    ''' </summary>
    Private m_daInserttimestamp As SqlTypes.SqlDateTime
    ''' <summary>
    ''' Status value passed as a 4-byte Int parameter; this class gives it no meaning of its own.
    ''' </summary>
    Private m_iBl_status As SqlTypes.SqlInt32
    Private m_sRes1 As SqlTypes.SqlString
    Private m_sRes2 As SqlTypes.SqlString
    Private m_sRes3 As SqlTypes.SqlString
    Private m_iAuslieferung_nr As SqlTypes.SqlInt32
    ''' <summary>
    ''' These five fields are plain Strings although their properties expose SqlString, so every get
    ''' and set converts between the two types.
    ''' </summary>
    Private m_sMailingProductID As String
    Private m_sMailingProductBezeichnung As String
    Private m_sMetaType As String
    Private m_sOrderType As String
    ''' <summary>
    ''' Readable and writable through sTransactnr, but Insert does not send it to the procedure.
    ''' </summary>
    Private m_sTransactnr As String

    ''' <summary>
    ''' Sends the current field values as one row to the insert procedure and returns True only when
    ''' the procedure reports error code 0; every failure surfaces as an exception, never as False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean

		' Each call builds a fresh command, which the Finally block disposes, so no parameter
		' state carries over between calls.
		Dim scmInsertCommand As SqlCommand = New SqlCommand
		scmInsertCommand.CommandText = "dbo.[pr_edex_bl_EDEX_BL_Hostdokument_Insert]"
		scmInsertCommand.CommandType = CommandType.StoredProcedure
		' The connection is shared state owned by the base class; whether it is opened here
		' depends on m_bMainConnectionIsCreatedLocal below.
		scmInsertCommand.Connection = m_scoMainConnection

		Try

			' The arguments are name, type, size, direction, nullable, precision, scale, source
			' column, row version and value. Source column and row version have no effect because
			' no adapter update uses this command. A string longer than the size is cut to that
			' size when sent, so a 300-character value reaches the procedure as its first 255
			' characters.
			scmInsertCommand.Parameters.Add(New SqlParameter("@spartnernr_inhaber", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sPartnernr_inhaber))
			scmInsertCommand.Parameters.Add(New SqlParameter("@spartnernr_zusteller", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sPartnernr_zusteller))
			scmInsertCommand.Parameters.Add(New SqlParameter("@spartnername_inhaber", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sPartnername_inhaber))
			scmInsertCommand.Parameters.Add(New SqlParameter("@spartnername_zusteller", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sPartnername_zusteller))
			scmInsertCommand.Parameters.Add(New SqlParameter("@sreferenzzeile1", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sReferenzzeile1))
			scmInsertCommand.Parameters.Add(New SqlParameter("@sreferenzzeile2", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sReferenzzeile2))
			' Date-like values travel as text with a 50-character limit, so their format is
			' whatever the caller put into the property.
			scmInsertCommand.Parameters.Add(New SqlParameter("@svalutadatum", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sValutadatum))
			scmInsertCommand.Parameters.Add(New SqlParameter("@svalutadatum1", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sValutadatum1))
			scmInsertCommand.Parameters.Add(New SqlParameter("@svalorennr", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sValorennr))
			scmInsertCommand.Parameters.Add(New SqlParameter("@sisinnr", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sIsinnr))
			scmInsertCommand.Parameters.Add(New SqlParameter("@sdokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDokumentid))
			scmInsertCommand.Parameters.Add(New SqlParameter("@sanzahlseiten", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sAnzahlseiten))
			scmInsertCommand.Parameters.Add(New SqlParameter("@snachvollziehbarkeit", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNachvollziehbarkeit))
			scmInsertCommand.Parameters.Add(New SqlParameter("@sarchivdatum", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sArchivdatum))
			scmInsertCommand.Parameters.Add(New SqlParameter("@svvextern1", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sVvextern1))
			scmInsertCommand.Parameters.Add(New SqlParameter("@svvextern2", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sVvextern2))
			scmInsertCommand.Parameters.Add(New SqlParameter("@sex", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sEx))
			scmInsertCommand.Parameters.Add(New SqlParameter("@sstandamdatum", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sStandamdatum))
			scmInsertCommand.Parameters.Add(New SqlParameter("@sdokumenttypnr", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDokumenttypnr))
			scmInsertCommand.Parameters.Add(New SqlParameter("@sloadid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sLoadid))
			scmInsertCommand.Parameters.Add(New SqlParameter("@dainserttimestamp", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daInserttimestamp))
			scmInsertCommand.Parameters.Add(New SqlParameter("@ibl_status", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iBl_status))
			scmInsertCommand.Parameters.Add(New SqlParameter("@sres1", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sRes1))
			scmInsertCommand.Parameters.Add(New SqlParameter("@sres2", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sRes2))
			scmInsertCommand.Parameters.Add(New SqlParameter("@sres3", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sRes3))
			scmInsertCommand.Parameters.Add(New SqlParameter("@iauslieferung_nr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iAuslieferung_nr))
			' These values come from the plain String fields, so an unset one is Nothing rather
			' than SqlString.Null.
			scmInsertCommand.Parameters.Add(New SqlParameter("@sMailingProductID", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_sMailingProductID))
			scmInsertCommand.Parameters.Add(New SqlParameter("@sMailingProductBezeichnung", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_sMailingProductBezeichnung))
			scmInsertCommand.Parameters.Add(New SqlParameter("@sMetaType", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_sMetaType))
			scmInsertCommand.Parameters.Add(New SqlParameter("@sOrderType", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_sOrderType))
			' The output parameter is seeded from m_iErrorCode, which this class does not declare.
			' The procedure's value overwrites it once the command has run.
			scmInsertCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

			' A locally created connection is opened and later closed by this method. A provider's
			' connection is left as the provider holds it, and the command must join any pending
			' transaction or SQL Server rejects it.
			If m_bMainConnectionIsCreatedLocal = True Then
				m_scoMainConnection.Open()
			Else
				If (m_cpMainConnectionProvider.bIsTransactionPending) Then
					scmInsertCommand.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If

			' The row count is discarded; success is judged only by the error-code output below.
			scmInsertCommand.ExecuteNonQuery()

			' Output parameters are filled only after execution, so this read must follow
			' ExecuteNonQuery.
			Me.m_iErrorCode = CType(scmInsertCommand.Parameters("@iErrorCode").Value, SqlTypes.SqlInt32)

			' A code of 5, for example, raises "...reported the ErrorCode: 5", which the Catch
			' below then wraps.
			If (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0)) = False) Then
				Throw New Exception("Stored Procedure 'pr_edex_bl_EDEX_BL_Hostdokument_Insert' reported the ErrorCode: " & m_iErrorCode.ToString())
			End If
			' Reached only when the procedure reported exactly 0.
			Return True
		Catch expError As Exception

			' Every exception, including the error-code one thrown above, is wrapped with the
			' class and method name. The original stays available as InnerException.
			Throw New Exception("clsEDEX_BL_Hostdokument::Insert::Error occured.", expError)
		Finally

			' Runs on success and failure alike, so a locally opened connection is never left open
			' by this method.
			If m_bMainConnectionIsCreatedLocal = True Then
				m_scoMainConnection.Close()
			End If

			scmInsertCommand.Dispose()
		End Try

    End Function


    ''' <summary>
    ''' Runs the select-all procedure and returns its result set in a new DataTable. It uses the
    ''' same connection, transaction and error-code rules as Insert, and no row field is read or
    ''' changed.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable

		Dim scmSelectAllCommand As SqlCommand = New SqlCommand

        scmSelectAllCommand.CommandText = "dbo.[pr_edex_bl_EDEX_BL_Hostdokument_SelectAll]"
		scmSelectAllCommand.CommandType = CommandType.StoredProcedure

		' The table name is fixed, so any DataSet the caller adds it to sees it under this name.
		Dim dtbResultTable As DataTable = New DataTable("EDEX_BL_Hostdokument")

		' The adapter wraps the command before the command's connection is set; that is enough
		' because Fill only needs the connection at execution time.
		Dim sdaDataAdapter As New SqlDataAdapter(scmSelectAllCommand)

        scmSelectAllCommand.Connection = m_scoMainConnection

		Try

			' The only parameter: the select procedure takes no input here and reports its status
			' solely through this output.
			scmSelectAllCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

			' The connection is opened here when owned locally. Fill then finds it open and leaves
			' it open, so the Finally block is what closes it.
			If m_bMainConnectionIsCreatedLocal = True Then
				m_scoMainConnection.Open()
			Else
				If (m_cpMainConnectionProvider.bIsTransactionPending) Then
					scmSelectAllCommand.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If

			' Fill reads the result set to its end and closes the reader, which is what makes the
			' output parameter readable on the next line.
			sdaDataAdapter.Fill(dtbResultTable)

			' A non-zero code discards the already filled table, because the throw below leaves
			' the method before it is returned.
			Me.m_iErrorCode = CType(scmSelectAllCommand.Parameters("@iErrorCode").Value, SqlTypes.SqlInt32)
			If (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0)) = False) Then
				Throw New Exception("Stored Procedure 'pr_edex_bl_EDEX_BL_Hostdokument_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString())
			End If

			' An empty result set still yields a table with its columns and zero rows.
			Return dtbResultTable

		Catch expError As Exception
			' Wraps every failure, including a non-zero error code, with the class and method name
			' for tracing.
			Throw New Exception("clsEDEX_BL_Hostdokument::SelectAll::Error occured.", expError)
		Finally

			' The connection is closed before the command and adapter are disposed, on every path
			' out of the method.
			If m_bMainConnectionIsCreatedLocal = True Then
				m_scoMainConnection.Close()
            End If
            scmSelectAllCommand.Dispose()
			sdaDataAdapter.Dispose()
		End Try

    End Function

    ''' <summary>
    ''' Each property stores its value unchanged with no validation; checks on length or format are
    ''' left to SQL Server and the size limits in Insert.
    ''' </summary>
    Public Property sPartnernr_inhaber() As SqlTypes.SqlString
        Get
            Return Me.m_sPartnernr_inhaber
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            Me.m_sPartnernr_inhaber = Value
        End Set
    End Property

Public Property sPartnernr_zusteller() As SqlTypes.SqlString
    Get
        Return Me.m_sPartnernr_zusteller
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sPartnernr_zusteller = Value
    End Set
End Property

Public Property sPartnername_inhaber() As SqlTypes.SqlString
    Get
        Return Me.m_sPartnername_inhaber
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sPartnername_inhaber = Value
    End Set
End Property

    ''' <summary>
    ''' The getter converts the String field back to SqlString, so a field holding Nothing is what
    ''' the caller receives in converted form.
    ''' </summary>
    Public Property sMailingProductID() As SqlTypes.SqlString
        Get
            Return Me.m_sMailingProductID
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            Me.m_sMailingProductID = Value
        End Set
    End Property

Public Property sMailingProductBezeichnung() As SqlTypes.SqlString
    Get
        Return Me.m_sMailingProductBezeichnung
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sMailingProductBezeichnung = Value
    End Set
End Property

Public Property sMetaType() As SqlTypes.SqlString
    Get
        Return Me.m_sMetaType
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sMetaType = Value
    End Set
End Property

    Public Property sOrderType() As SqlTypes.SqlString
        Get
            Return Me.m_sOrderType
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            Me.m_sOrderType = Value
        End Set
    End Property

''' <summary>
''' Kept on the object only; neither Insert nor SelectAll reads it.
''' </summary>
Public Property sTransactnr() As SqlTypes.SqlString
    Get
        Return Me.m_sTransactnr
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sTransactnr = Value
    End Set
End Property

Public Property sPartnername_zusteller() As SqlTypes.SqlString
    Get
        Return Me.m_sPartnername_zusteller
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sPartnername_zusteller = Value
    End Set
End Property

Public Property sReferenzzeile1() As SqlTypes.SqlString
    Get
        Return Me.m_sReferenzzeile1
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sReferenzzeile1 = Value
    End Set
End Property

Public Property sReferenzzeile2() As SqlTypes.SqlString
    Get
        Return Me.m_sReferenzzeile2
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sReferenzzeile2 = Value
    End Set
End Property

Public Property sValutadatum() As SqlTypes.SqlString
    Get
        Return Me.m_sValutadatum
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sValutadatum = Value
    End Set
End Property

Public Property sValutadatum1() As SqlTypes.SqlString
    Get
        Return Me.m_sValutadatum1
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sValutadatum1 = Value
    End Set
End Property

Public Property sValorennr() As SqlTypes.SqlString
    Get
        Return Me.m_sValorennr
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sValorennr = Value
    End Set
End Property

Public Property sIsinnr() As SqlTypes.SqlString
    Get
        Return Me.m_sIsinnr
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sIsinnr = Value
    End Set
End Property

Public Property sDokumentid() As SqlTypes.SqlString
    Get
        Return Me.m_sDokumentid
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sDokumentid = Value
    End Set
End Property

Public Property sAnzahlseiten() As SqlTypes.SqlString
    Get
        Return Me.m_sAnzahlseiten
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sAnzahlseiten = Value
    End Set
End Property

Public Property sNachvollziehbarkeit() As SqlTypes.SqlString
    Get
        Return Me.m_sNachvollziehbarkeit
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sNachvollziehbarkeit = Value
    End Set
End Property

Public Property sArchivdatum() As SqlTypes.SqlString
    Get
        Return Me.m_sArchivdatum
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sArchivdatum = Value
    End Set
End Property

Public Property sVvextern1() As SqlTypes.SqlString
    Get
        Return Me.m_sVvextern1
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sVvextern1 = Value
    End Set
End Property

Public Property sVvextern2() As SqlTypes.SqlString
    Get
        Return Me.m_sVvextern2
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sVvextern2 = Value
    End Set
End Property

Public Property sEx() As SqlTypes.SqlString
    Get
        Return Me.m_sEx
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sEx = Value
    End Set
End Property

Public Property sStandamdatum() As SqlTypes.SqlString
    Get
        Return Me.m_sStandamdatum
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sStandamdatum = Value
    End Set
End Property

Public Property sDokumenttypnr() As SqlTypes.SqlString
    Get
        Return Me.m_sDokumenttypnr
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sDokumenttypnr = Value
    End Set
End Property

Public Property sLoadid() As SqlTypes.SqlString
    Get
        Return Me.m_sLoadid
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sLoadid = Value
    End Set
End Property

''' <summary>
''' Sent with millisecond scale 3, so sub-millisecond parts of the value are not represented by the
''' parameter.
''' </summary>
Public Property daInserttimestamp() As SqlTypes.SqlDateTime
    Get
        Return Me.m_daInserttimestamp
    End Get
    Set(ByVal Value As SqlTypes.SqlDateTime)
        Me.m_daInserttimestamp = Value
    End Set
End Property

''' <summary>
''' SqlInt32 lets the status be left as SqlInt32.Null, which Insert passes on as a database NULL.
''' </summary>
Public Property iBl_status() As SqlTypes.SqlInt32
    Get
        Return Me.m_iBl_status
    End Get
    Set(ByVal Value As SqlTypes.SqlInt32)
        Me.m_iBl_status = Value
    End Set
End Property

Public Property sRes1() As SqlTypes.SqlString
    Get
        Return Me.m_sRes1
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sRes1 = Value
    End Set
End Property

Public Property sRes2() As SqlTypes.SqlString
    Get
        Return Me.m_sRes2
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sRes2 = Value
    End Set
End Property

Public Property sRes3() As SqlTypes.SqlString
    Get
        Return Me.m_sRes3
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
        Me.m_sRes3 = Value
    End Set
End Property

''' <summary>
''' Sent as a 4-byte Int parameter to Insert; like the other row values it has no effect on
''' SelectAll.
''' </summary>
Public Property iAuslieferung_nr() As SqlTypes.SqlInt32
    Get
        Return Me.m_iAuslieferung_nr
    End Get
    Set(ByVal Value As SqlTypes.SqlInt32)
        Me.m_iAuslieferung_nr = Value
    End Set
End Property

End Class
End Namespace
