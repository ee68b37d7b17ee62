' Maps one row of the table host_dokument_import to an object and moves it to and from the
' database through four stored procedures: Insert, SelectAll, SelectOne and Delete. The private
' fields hold the row's columns. The properties fill them before Insert or Delete, and SelectOne
' refills them from the row it reads. Each method decides from the base class's
' m_bMainConnectionIsCreatedLocal flag whether to open and close its own connection or join the
' provider's pending transaction. Each method then reads @iErrorCode and turns any nonzero code
' into an exception wrapped with the class and method name.
Option Strict On
Option Explicit On 

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace edokadb

''' <summary>
''' One instance stands for one row. Its key is m_sDokumentid, which SelectOne and Delete send as
''' their only input and which Insert sends along with the other columns.
''' </summary>
Public Class clsHost_dokument_import
    Inherits clsDBInteractionBase

    ' Spaltenvariablen der Tabelle 'host_dokument_import'
    Private m_daInserttimestamp As SqlDateTime
	''' <summary>
	''' Dates such as Archivdatum, Valutadatum and Standamdatum are kept and sent as text (VarChar
	''' 50), not as SqlDateTime; only the insert timestamp is a real date type.
	''' </summary>
	Private m_sArchivdatum As SqlString
    Private m_sVvextern1 As SqlString
    ''' <summary>
    ''' The page count is also carried as text and sent as VarChar 50, so no numeric check happens
    ''' on this side.
    ''' </summary>
    Private m_sAnzahlseiten As SqlString
    Private m_sNachvollziehbarkeit As SqlString
    Private m_sVvextern2 As SqlString
    Private m_sDokumenttypnr As SqlString
    Private m_sLoadid As SqlString
    Private m_sEx As SqlString
    Private m_sStandamdatum As SqlString
    ''' <summary>
    ''' Key of the row; SelectOne and Delete look the row up by this value alone.
    ''' </summary>
    Private m_sDokumentid As SqlString
    Private m_sPartnername_zusteller As SqlString
    Private m_sReferenzzeile1 As SqlString
    Private m_sPartnername_inhaber As SqlString
    Private m_sPartnernr_inhaber As SqlString
    Private m_sPartnernr_zusteller As SqlString
    Private m_sValorennr As SqlString
    Private m_sIsinnr As SqlString
    Private m_sValutadatum1 As SqlString
    Private m_sReferenzzeile2 As SqlString
    Private m_sValutadatum As SqlString
    Private m_sMetatype As SqlString
    Private m_sOrdertype1 As SqlString
    Private m_sOrdertype2 As SqlString
    ''' <summary>
    ''' Held as a string here but sent to the procedure as an Int, and read back from the row as a
    ''' string again.
    ''' </summary>
    Private m_sTransactnr As SqlString
    Private m_sManr As SqlString
    Private m_sMailingProduct As SqlString
    Private m_sMailingProductBezeichnung As SqlString
    Private m_sBetreffzeile As SqlString
    Private m_sXomaDocID As SqlString

    ''' <summary>
    ''' Sends every column field to pr_host_dokument_import_Insert. It returns True when the
    ''' procedure reports error code 0; otherwise it throws.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmdInsert As SqlCommand = New SqlCommand

        ' Parameter und Prozedurname setzen
        cmdInsert.CommandText = "dbo.[pr_host_dokument_import_Insert]"
        ' With CommandType.StoredProcedure, parameters are matched to the procedure by name, so
        ' the order of the Add calls below does not matter.
        cmdInsert.CommandType = CommandType.StoredProcedure
        ' The connection comes from the base class; whether it still has to be opened is decided
        ' further down, after the parameters are built.
        cmdInsert.Connection = Me.m_scoMainConnection

        Try
            ' The arguments are name, type, size, direction, isNullable, precision, scale, source
            ' column, row version and value. The seven parameters marked False here match the
            ' seven properties whose setters reject NULL.
            cmdInsert.Parameters.Add(New SqlParameter("@spartnernr_inhaber", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me.m_sPartnernr_inhaber))
            cmdInsert.Parameters.Add(New SqlParameter("@spartnernr_zusteller", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sPartnernr_zusteller))
            cmdInsert.Parameters.Add(New SqlParameter("@spartnername_inhaber", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me.m_sPartnername_inhaber))
            cmdInsert.Parameters.Add(New SqlParameter("@spartnername_zusteller", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sPartnername_zusteller))
            cmdInsert.Parameters.Add(New SqlParameter("@sreferenzzeile1", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sReferenzzeile1))
            cmdInsert.Parameters.Add(New SqlParameter("@sreferenzzeile2", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sReferenzzeile2))
            ' For VarChar parameters the size caps what is sent: a value longer than 50 or 255
            ' characters is cut to that length before it reaches the procedure.
            cmdInsert.Parameters.Add(New SqlParameter("@svalutadatum", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me.m_sValutadatum))
            cmdInsert.Parameters.Add(New SqlParameter("@svalutadatum1", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sValutadatum1))
            cmdInsert.Parameters.Add(New SqlParameter("@svalorennr", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sValorennr))
            cmdInsert.Parameters.Add(New SqlParameter("@sisinnr", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sIsinnr))
            cmdInsert.Parameters.Add(New SqlParameter("@sdokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me.m_sDokumentid))
            cmdInsert.Parameters.Add(New SqlParameter("@sanzahlseiten", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me.m_sAnzahlseiten))
            cmdInsert.Parameters.Add(New SqlParameter("@snachvollziehbarkeit", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me.m_sNachvollziehbarkeit))
            cmdInsert.Parameters.Add(New SqlParameter("@sarchivdatum", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me.m_sArchivdatum))
            cmdInsert.Parameters.Add(New SqlParameter("@svvextern1", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sVvextern1))
            cmdInsert.Parameters.Add(New SqlParameter("@svvextern2", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sVvextern2))
            cmdInsert.Parameters.Add(New SqlParameter("@sex", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sEx))
            cmdInsert.Parameters.Add(New SqlParameter("@sstandamdatum", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sStandamdatum))
            cmdInsert.Parameters.Add(New SqlParameter("@sMailingProduct", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sMailingProduct))
            cmdInsert.Parameters.Add(New SqlParameter("@sloadid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sLoadid))
            cmdInsert.Parameters.Add(New SqlParameter("@sdokumenttypnr", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sDokumenttypnr))
            cmdInsert.Parameters.Add(New SqlParameter("@sMailingProductBezeichnung", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sMailingProductBezeichnung))
            ' This one reads through the property getter instead of the field; the getter returns
            ' m_sBetreffzeile unchanged, so the value is the same.
            cmdInsert.Parameters.Add(New SqlParameter("@sBetreffzeile", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.sBetreffzeile))
            cmdInsert.Parameters.Add(New SqlParameter("@sMetatype", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sMetatype))
            cmdInsert.Parameters.Add(New SqlParameter("@sOrdertype", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sOrdertype1))
            ' ToSqlInt32 parses the text, so "42" is sent as 42 and a NULL string as a NULL int.
            ' Text that is not a number throws here, and the Catch below wraps that exception.
            cmdInsert.Parameters.Add(New SqlParameter("@sTransactnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sTransactnr.ToSqlInt32()))
            cmdInsert.Parameters.Add(New SqlParameter("@sManr", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sManr))
            cmdInsert.Parameters.Add(New SqlParameter("@sXomaDocID", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sXomaDocID))
            ' Precision 23 and scale 3 describe a DateTime with millisecond digits; an unset
            ' timestamp goes out as NULL because the parameter allows it.
            cmdInsert.Parameters.Add(New SqlParameter("@dainserttimestamp", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, Me.m_daInserttimestamp))
            ' Output parameter through which the procedure reports success (0) or a failure code;
            ' its seed value from m_iErrorCode is ignored on the way in.
            cmdInsert.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))

            ' Verbindung herstellen, falls notwendig
            If m_bMainConnectionIsCreatedLocal Then
                ' A locally created connection is opened here and closed again in Finally, so each
                ' call uses its own open/close cycle.
                Me.m_scoMainConnection.Open()
            ElseIf Me.m_cpMainConnectionProvider.bIsTransactionPending Then
                ' With a shared connection the provider owns opening and closing. The command only
                ' has to join the pending transaction, or it would run outside that transaction.
                cmdInsert.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
            End If

            ' Datensatz einfügen
            cmdInsert.ExecuteNonQuery()

            ' ErrorCode abfragen
            Me.m_iErrorCode = CType(cmdInsert.Parameters("@iErrorCode").Value, SqlInt32)
            ' Any nonzero code fails the call. For example, code 5 throws "…reported the
            ' ErrorCode: 5", which the Catch below wraps as the inner exception.
            If Not Me.m_iErrorCode.Equals(New SqlInt32(0)) Then
                Throw New Exception("Stored Procedure 'pr_host_dokument_import_Insert' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If

            ' Reached only after a zero error code; there is no False path, since every failure
            ' leaves through the Catch.
            Return True
        Catch exp As Exception
            ' Every failure, including the error-code exception raised above, is rethrown with the
            ' class and method name, and the cause is kept as the inner exception.
            Throw New Exception("clsHost_dokument_import::Insert::Error occured.", exp)
        Finally
            ' Verbindung schliessen, falls lokal erzeugt
            If m_bMainConnectionIsCreatedLocal Then
                ' Only a connection this object opened is closed, so a provider connection stays
                ' open for the other commands in its transaction.
                Me.m_scoMainConnection.Close()
            End If

            ' Disposing the command in Finally releases it whether the insert succeeded or threw.
            cmdInsert.Dispose()
        End Try
    End Function



    ''' <summary>
    ''' Returns every row the SelectAll procedure yields, as a table named host_dokument_import.
    ''' Unlike SelectOne, it leaves the column fields of this object untouched.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        ' Name der Stored Procedure festlegen
        cmdToExecute.CommandText = "dbo.[pr_host_dokument_import_SelectAll]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ' The table is named after the database table, so callers can tell the results of the two
        ' select methods apart in a DataSet.
        Dim dtReturnTable As New DataTable("host_dokument_import")
        Dim adpFillDataTable As New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = Me.m_scoMainConnection

        Try
            ' The only parameter is the error-code output; the procedure takes no filter.
            cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))

            ' Verbindung herstellen, falls notwendig
            If m_bMainConnectionIsCreatedLocal Then
                Me.m_scoMainConnection.Open()
            ElseIf Me.m_cpMainConnectionProvider.bIsTransactionPending Then
                cmdToExecute.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
            End If

            ' Datensätze abfragen
            adpFillDataTable.Fill(dtReturnTable)

            ' ErrorCode abfragen
            Me.m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)
            ' The error code is checked only after Fill, so a nonzero code throws even when rows
            ' were already loaded into the table.
            If Not Me.m_iErrorCode.Equals(New SqlInt32(0)) Then
                Throw New Exception("Stored Procedure 'pr_host_dokument_import_SelectAll' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If

            ' With no rows and error code 0, this is an empty table with the procedure's columns,
            ' not Nothing.
            Return dtReturnTable
        Catch exp As Exception
            Throw New Exception("clsHost_dokument_import::SelectAll::Error occured.", exp)
        Finally
            ' Verbindung schliessen, falls lokal erzeugt
            If m_bMainConnectionIsCreatedLocal Then
                Me.m_scoMainConnection.Close()
            End If

            cmdToExecute.Dispose()
            ' The adapter is disposed along with the command, because it was built around that
            ' command.
            adpFillDataTable.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reads the row of sDokumentid and, when one came back, loads its columns into the fields.
    ''' </summary>
    Public Overrides Function SelectOne() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        ' Name der Stored Procedure festlegen
        cmdToExecute.CommandText = "dbo.[pr_host_dokument_import_SelectOne]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim dtReturnTable As New DataTable("host_dokument_import")
        Dim adpFillDataTable As New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = Me.m_scoMainConnection

        Try
            ' The key goes in as a non-nullable VarChar(255); a NULL key is possible only when
            ' sDokumentid was never set, since its setter refuses NULL.
            cmdToExecute.Parameters.Add(New SqlParameter("@sdokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me.m_sDokumentid))
            cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))

            ' Verbindung herstellen, falls notwendig
            If m_bMainConnectionIsCreatedLocal Then
                Me.m_scoMainConnection.Open()
            ElseIf Me.m_cpMainConnectionProvider.bIsTransactionPending Then
                cmdToExecute.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
            End If

            ' Datensatz abfragen
            adpFillDataTable.Fill(dtReturnTable)

            ' ErrorCode abfragen
            Me.m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)
            If Not Me.m_iErrorCode.Equals(New SqlInt32(0)) Then
                Throw New Exception("Stored Procedure 'pr_host_dokument_import_SelectOne' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If

            ' With zero rows the fields keep their earlier values, so callers must check the
            ' returned table's row count to know whether the key was found. When several rows come
            ' back, only the first is loaded.
            If dtReturnTable.Rows.Count > 0 Then
                Dim drRow As DataRow = dtReturnTable.Rows(0)
                Me.m_sPartnernr_inhaber = AsSqlString(drRow("partnernr_inhaber"))
                Me.m_sPartnernr_zusteller = AsSqlString(drRow("partnernr_zusteller"))
                Me.m_sPartnername_inhaber = AsSqlString(drRow("partnername_inhaber"))
                Me.m_sPartnername_zusteller = AsSqlString(drRow("partnername_zusteller"))
                Me.m_sReferenzzeile1 = AsSqlString(drRow("referenzzeile1"))
                Me.m_sReferenzzeile2 = AsSqlString(drRow("referenzzeile2"))
                Me.m_sValutadatum = AsSqlString(drRow("valutadatum"))
                Me.m_sValutadatum1 = AsSqlString(drRow("valutadatum1"))
                Me.m_sValorennr = AsSqlString(drRow("valorennr"))
                Me.m_sIsinnr = AsSqlString(drRow("isinnr"))
                Me.m_sDokumentid = AsSqlString(drRow("dokumentid"))
                Me.m_sAnzahlseiten = AsSqlString(drRow("anzahlseiten"))
                Me.m_sNachvollziehbarkeit = AsSqlString(drRow("nachvollziehbarkeit"))
                Me.m_sArchivdatum = AsSqlString(drRow("archivdatum"))
                Me.m_sVvextern1 = AsSqlString(drRow("vvextern1"))
                Me.m_sVvextern2 = AsSqlString(drRow("vvextern2"))
                Me.m_sEx = AsSqlString(drRow("ex"))
                Me.m_sStandamdatum = AsSqlString(drRow("standamdatum"))
                Me.m_sMailingProduct = AsSqlString(drRow("MailingProduct"))
                Me.m_sLoadid = AsSqlString(drRow("loadid"))
                Me.m_sDokumenttypnr = AsSqlString(drRow("dokumenttypnr"))
                Me.m_sMailingProductBezeichnung = AsSqlString(drRow("MailingProductBezeichnung"))
                Me.m_sBetreffzeile = AsSqlString(drRow("Betreffzeile"))
                Me.m_sMetatype = AsSqlString(drRow("Metatype"))
                Me.m_sOrdertype1 = AsSqlString(drRow("Ordertype"))
                ' The column Transactnr is stored into the string field, the same one that Insert
                ' later parses back to an Int.
                Me.m_sTransactnr = AsSqlString(drRow("Transactnr"))
                Me.m_sManr = AsSqlString(drRow("Manr"))
                Me.m_sXomaDocID = AsSqlString(drRow("XomaDocID"))
                ' The timestamp is the one column read as SqlDateTime; every other column goes
                ' through AsSqlString into its string field.
                Me.m_daInserttimestamp = AsSqlDateTime(drRow("inserttimestamp"))
            End If

            ' The same table is returned whether or not a row was found, so the caller also gets
            ' the raw row data.
            Return dtReturnTable
        Catch exp As Exception
            Throw New Exception("clsHost_dokument_import::SelectOne::Error occured.", exp)
        Finally
            ' Verbindung schliessen, falls lokal erzeugt
            If m_bMainConnectionIsCreatedLocal Then
                Me.m_scoMainConnection.Close()
            End If

            cmdToExecute.Dispose()
            adpFillDataTable.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Deletes the row of sDokumentid. It returns True only when the procedure reports error
    ''' code 0; every other outcome throws.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmdDelete As SqlCommand = New SqlCommand

        ' Parameter und Prozedurname setzen
        cmdDelete.CommandText = "dbo.[pr_host_dokument_import_Delete]"
        cmdDelete.CommandType = CommandType.StoredProcedure
        cmdDelete.Connection = Me.m_scoMainConnection

        Try
            ' Only the key is sent, so the row deleted is the one whose dokumentid equals the
            ' current value of m_sDokumentid.
            cmdDelete.Parameters.Add(New SqlParameter("@sdokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me.m_sDokumentid))
            cmdDelete.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))

            ' Verbindung herstellen, falls notwendig
            If m_bMainConnectionIsCreatedLocal Then
                Me.m_scoMainConnection.Open()
            ElseIf Me.m_cpMainConnectionProvider.bIsTransactionPending Then
                cmdDelete.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
            End If

            ' Datensatz löschen
            cmdDelete.ExecuteNonQuery()

            ' ErrorCode abfragen
            Me.m_iErrorCode = CType(cmdDelete.Parameters("@iErrorCode").Value, SqlInt32)
            If Not Me.m_iErrorCode.Equals(New SqlInt32(0)) Then
                Throw New Exception("Stored Procedure 'pr_host_dokument_import_Delete' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If

            ' True means only that the procedure reported code 0; the method does not check how
            ' many rows were removed.
            Return True
        Catch exp As Exception
            Throw New Exception("clsHost_dokument_import::Delete::Error occured.", exp)
        Finally
            ' Verbindung schliessen, falls lokal erzeugt
            If m_bMainConnectionIsCreatedLocal Then
                Me.m_scoMainConnection.Close()
            End If

            cmdDelete.Dispose()
        End Try
    End Function

    ' ########################################################
    ' Properties
    ' ########################################################
	Public Property sPartnernr_inhaber() As SqlString
		Get
			Return Me.m_sPartnernr_inhaber
		End Get
		Set(ByVal Value As SqlString)
			' Setting NULL throws ArgumentOutOfRangeException and keeps the old value. The field
			' still starts out NULL until a value is first assigned, so it must be set before
			' Insert.
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("sPartnernr_inhaber", "sPartnernr_inhaber can't be NULL")
			Else
				Me.m_sPartnernr_inhaber = Value
			End If
		End Set
	End Property
	

	''' <summary>
	''' This setter and the other unguarded setters accept NULL, which goes to the procedure as a
	''' NULL parameter.
	''' </summary>
	Public Property sPartnernr_zusteller() As SqlString
		Get
			Return Me.m_sPartnernr_zusteller
		End Get
		Set(ByVal Value As SqlString)
			Me.m_sPartnernr_zusteller = Value
		End Set
	End Property
	

	Public Property sPartnername_inhaber() As SqlString
		Get
			Return Me.m_sPartnername_inhaber
		End Get
		Set(ByVal Value As SqlString)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("sPartnername_inhaber", "sPartnername_inhaber can't be NULL")
			Else
				Me.m_sPartnername_inhaber = Value
			End If
		End Set
	End Property
	

	Public Property sPartnername_zusteller() As SqlString
		Get
			Return Me.m_sPartnername_zusteller
		End Get
		Set(ByVal Value As SqlString)
			Me.m_sPartnername_zusteller = Value
		End Set
	End Property
	

	Public Property sReferenzzeile1() As SqlString
		Get
			Return Me.m_sReferenzzeile1
		End Get
		Set(ByVal Value As SqlString)
			Me.m_sReferenzzeile1 = Value
		End Set
	End Property

    Public Property sReferenzzeile2() As SqlString
        Get
            Return Me.m_sReferenzzeile2
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sReferenzzeile2 = Value
        End Set
    End Property
	
	Public Property sValutadatum() As SqlString
		Get
			Return Me.m_sValutadatum
		End Get
		Set(ByVal Value As SqlString)
			' Valutadatum is required, while Valutadatum1 below accepts NULL; both are sent as
			' VarChar 50.
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("sValutadatum", "sValutadatum can't be NULL")
			Else
				Me.m_sValutadatum = Value
			End If
		End Set
	End Property
	

	Public Property sValutadatum1() As SqlString
		Get
			Return Me.m_sValutadatum1
		End Get
		Set(ByVal Value As SqlString)
			Me.m_sValutadatum1 = Value
		End Set
	End Property
	

	Public Property sValorennr() As SqlString
		Get
			Return Me.m_sValorennr
		End Get
		Set(ByVal Value As SqlString)
			Me.m_sValorennr = Value
		End Set
	End Property


	Public Property sIsinnr() As SqlString
		Get
			Return Me.m_sIsinnr
		End Get
		Set(ByVal Value As SqlString)
			Me.m_sIsinnr = Value
		End Set
	End Property


	''' <summary>
	''' Setting the key is the precondition for SelectOne and Delete, and NULL is refused here for
	''' that reason.
	''' </summary>
	Public Property sDokumentid() As SqlString
		Get
			Return Me.m_sDokumentid
		End Get
		Set(ByVal Value As SqlString)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("sDokumentid", "sDokumentid can't be NULL")
			Else
				Me.m_sDokumentid = Value
			End If
		End Set
	End Property

    Public Property sAnzahlseiten() As SqlString
        Get
            Return Me.m_sAnzahlseiten
        End Get
        Set(ByVal Value As SqlString)
            ' Required, like the other guarded columns; empty text is accepted, and only NULL is
            ' refused.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("sAnzahlseiten", "sAnzahlseiten can't be NULL")
            Else
                Me.m_sAnzahlseiten = Value
            End If
        End Set
    End Property

    Public Property sNachvollziehbarkeit() As SqlString
        Get
            Return Me.m_sNachvollziehbarkeit
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("sNachvollziehbarkeit", "sNachvollziehbarkeit can't be NULL")
            Else
                Me.m_sNachvollziehbarkeit = Value
            End If
        End Set
    End Property

    Public Property sArchivdatum() As SqlString
        Get
            Return Me.m_sArchivdatum
        End Get
        Set(ByVal Value As SqlString)
            ' Like the other dates, the archive date is accepted as any non-NULL text; its format
            ' is not checked here.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("sArchivdatum", "sArchivdatum can't be NULL")
            Else
                Me.m_sArchivdatum = Value
            End If
        End Set
    End Property

    Public Property sVvextern1() As SqlString
        Get
            Return Me.m_sVvextern1
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sVvextern1 = Value
        End Set
    End Property

    Public Property sVvextern2() As SqlString
        Get
            Return Me.m_sVvextern2
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sVvextern2 = Value
        End Set
    End Property

    Public Property sEx() As SqlString
        Get
            Return Me.m_sEx
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sEx = Value
        End Set
    End Property


    Public Property sStandamdatum() As SqlString
        Get
            Return Me.m_sStandamdatum
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sStandamdatum = Value
        End Set
    End Property


    Public Property sDokumenttypnr() As SqlString
        Get
            Return Me.m_sDokumenttypnr
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sDokumenttypnr = Value
        End Set
    End Property


    Public Property sLoadid() As SqlString
        Get
            Return Me.m_sLoadid
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sLoadid = Value
        End Set
    End Property

    Public Property sMetatype() As SqlString
        Get
            Return Me.m_sMetatype
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sMetatype = Value
        End Set
    End Property

    Public Property sOrdertype1() As SqlString
        Get
            Return Me.m_sOrdertype1
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sOrdertype1 = Value
        End Set
    End Property

    Public Property sOrdertype2() As SqlString
        Get
            Return Me.m_sOrdertype2
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sOrdertype2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Any text is accepted here. Whether it parses as an integer is found out only when Insert
    ''' calls ToSqlInt32 on it.
    ''' </summary>
    Public Property sTransactnr() As SqlString
        Get
            Return Me.m_sTransactnr
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sTransactnr = Value
        End Set
    End Property

    Public Property sManr() As SqlString
        Get
            Return Me.m_sManr
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sManr = Value
        End Set
    End Property

    ''' <summary>
    ''' Sent to Insert as a DateTime parameter that allows NULL, and refilled by SelectOne from the
    ''' column inserttimestamp.
    ''' </summary>
    Public Property daInserttimestamp() As SqlDateTime
        Get
            Return Me.m_daInserttimestamp
        End Get
        Set(ByVal Value As SqlDateTime)
            Me.m_daInserttimestamp = Value
        End Set
    End Property

    ''' <summary>
    ''' Sent as VarChar 255, while the matching Bezeichnung below is capped at 50 characters.
    ''' </summary>
    Public Property sMailingProduct() As SqlString
        Get
            Return Me.m_sMailingProduct
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sMailingProduct = Value
        End Set
    End Property

    Public Property sMailingProductBezeichnung() As SqlString
        Get
            Return Me.m_sMailingProductBezeichnung
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sMailingProductBezeichnung = Value
        End Set
    End Property

    Public Property sBetreffzeile() As SqlString
        Get
            Return Me.m_sBetreffzeile
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sBetreffzeile = Value
        End Set
    End Property

    ''' <summary>
    ''' Sent as VarChar 50 and refilled by SelectOne from the column XomaDocID.
    ''' </summary>
    Public Property sXomaDocID() As SqlString
        Get
            Return Me.m_sXomaDocID
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sXomaDocID = Value
        End Set
    End Property
End Class

End Namespace
