' Maps one host_dokument record to twenty SqlString fields and moves it to and from SQL Server
' through four stored procedures: insert, update, delete by document id, and select-all. Callers
' fill the fields through the properties, then call a method. Each method builds a fresh
' SqlCommand, binds the fields plus an @iErrorCode output parameter, and runs it on the connection
' inherited from clsDBInteractionBase. Base-class state decides whether that connection is opened
' and closed here or borrowed from a shared provider along with its pending transaction. A nonzero
' @iErrorCode or any ADO.NET error reaches the caller as a wrapped System.Exception, so success
' shows as True or a table and failure as an exception.
Option Strict On
Option Explicit On 

Imports System
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace edokadb
    ''' <summary>
    ''' Holds one record's values between property writes and the next database call. The
    ''' connection, connection provider and error-code state it uses all come from the base class.
    ''' </summary>
    Public Class clsHost_dokument
        Inherits clsDBInteractionBase

#Region " Class Member Declarations "
        ''' <summary>
        ''' A field that is never assigned keeps the default SqlString value, which is sent to the
        ''' procedure as a database NULL. Only the setters reject Null for the required columns, so
        ''' an unset required field still reaches the procedure unchecked.
        ''' </summary>
        Private m_sPartnernr_inhaber, m_sPartnernr_zusteller, m_sPartnername_inhaber, m_sPartnername_zusteller, m_sReferenzzeile1, m_sReferenzzeile2, m_sValutadatum, m_sValutadatum1, m_sValorennr, m_sIsinnr, m_sDokumentid, m_sAnzahlseiten, m_sNachvollziehbarkeit, m_sArchivdatum, m_sVvextern1, m_sVvextern2, m_sEx, m_sStandamdatum, m_sDokumenttypnr, m_sLoadid As SqlString
#End Region

        ''' <summary>
        ''' The class needs no setup of its own; the base constructor prepares the connection state
        ''' that every method reads.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Returns True only when the procedure finishes and reports error code 0. Every failure
        ''' path throws, so False is never returned.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            ' The schema-qualified, bracketed name is run as a stored procedure, so the parameter
            ' names below must match that procedure's declared parameters.
            cmdToExecute.CommandText = "dbo.[pr_host_dokument_Insert]"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' Use base class' connection object
            cmdToExecute.Connection = m_scoMainConnection

            Try
                ' Every column is bound as VarChar input carrying the field's SqlString value. The
                ' nullable flag passed here is only metadata and enforces nothing; a Null value
                ' travels as database NULL. Values longer than the given size (255 or 50) are cut
                ' to that length when sent.
                cmdToExecute.Parameters.Add(New SqlParameter("@spartnernr_inhaber", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sPartnernr_inhaber))
                cmdToExecute.Parameters.Add(New SqlParameter("@spartnernr_zusteller", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sPartnernr_zusteller))
                cmdToExecute.Parameters.Add(New SqlParameter("@spartnername_inhaber", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sPartnername_inhaber))
                cmdToExecute.Parameters.Add(New SqlParameter("@spartnername_zusteller", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sPartnername_zusteller))
                cmdToExecute.Parameters.Add(New SqlParameter("@sreferenzzeile1", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sReferenzzeile1))
                cmdToExecute.Parameters.Add(New SqlParameter("@sreferenzzeile2", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sReferenzzeile2))
                ' Dates and the page count are stored in the fields as strings and sent as
                ' VarChar(50), so the procedure receives them as text with no conversion done
                ' here.
                cmdToExecute.Parameters.Add(New SqlParameter("@svalutadatum", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sValutadatum))
                cmdToExecute.Parameters.Add(New SqlParameter("@svalutadatum1", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sValutadatum1))
                cmdToExecute.Parameters.Add(New SqlParameter("@svalorennr", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sValorennr))
                cmdToExecute.Parameters.Add(New SqlParameter("@sisinnr", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sIsinnr))
                cmdToExecute.Parameters.Add(New SqlParameter("@sdokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sDokumentid))
                cmdToExecute.Parameters.Add(New SqlParameter("@sanzahlseiten", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sAnzahlseiten))
                cmdToExecute.Parameters.Add(New SqlParameter("@snachvollziehbarkeit", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sNachvollziehbarkeit))
                cmdToExecute.Parameters.Add(New SqlParameter("@sarchivdatum", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sArchivdatum))
                cmdToExecute.Parameters.Add(New SqlParameter("@svvextern1", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sVvextern1))
                cmdToExecute.Parameters.Add(New SqlParameter("@svvextern2", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sVvextern2))
                cmdToExecute.Parameters.Add(New SqlParameter("@sex", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sEx))
                cmdToExecute.Parameters.Add(New SqlParameter("@sstandamdatum", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sStandamdatum))
                cmdToExecute.Parameters.Add(New SqlParameter("@sdokumenttypnr", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDokumenttypnr))
                cmdToExecute.Parameters.Add(New SqlParameter("@sloadid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sLoadid))
                ' The output slot starts from the base-class m_iErrorCode value, and the procedure
                ' overwrites it. Passing a SqlInt32 here is what lets the later DirectCast to
                ' SqlInt32 work.
                cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                ' Execute the command
                If (m_bMainConnectionIsCreatedLocal) Then
                    ' When the base class created the connection itself, this method owns its
                    ' lifetime: it opens it here and the Finally block closes it.
                    m_scoMainConnection.Open()
                Else
                    ' With a provider-owned connection, this method neither opens nor closes it,
                    ' so the caller must keep it open. The command only joins the provider's
                    ' transaction while one is pending; otherwise it runs outside any transaction.
                    If (m_cpMainConnectionProvider.bIsTransactionPending = True) Then
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                ' Any returned row count is ignored. The result is judged solely by the
                ' @iErrorCode output read next.
                cmdToExecute.ExecuteNonQuery()
                ' The output parameter's value is only filled in after execution, so it cannot be
                ' read any earlier. The value is stored in the shared base-class field, where it
                ' stays after this method returns.
                m_iErrorCode = DirectCast(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)

                ' For example, if the procedure sets @iErrorCode to 5, this line throws "…reported
                ' the ErrorCode: 5". The catch below then wraps that exception, so callers find it
                ' as the InnerException.
                If (Not m_iErrorCode.Equals(New SqlInt32(0))) Then
                    Throw New System.Exception("Stored Procedure 'pr_host_dokument_Insert' reported the ErrorCode: " & m_iErrorCode.ToString())
                End If

                Return True
            Catch ex As System.Exception
                ' Only Insert echoes the failing document id and the message to the console before
                ' rethrowing. A Null id prints as SqlString's text for Null rather than failing.
                System.Console.WriteLine(m_sDokumentid.ToString() + " : " + ex.Message)
                ' Both procedure-reported and ADO.NET errors are rethrown under one fixed message,
                ' with the original exception kept as the inner exception.
                Throw New System.Exception("clsHost_dokument::Insert::Error occured.", ex)
            Finally
                ' Runs on success and on failure alike, so a locally created connection is not
                ' left open after a thrown error.
                If (m_bMainConnectionIsCreatedLocal) Then
                    m_scoMainConnection.Close()
                End If

                ' Disposing the command releases it. The connection is untouched, which matters
                ' when the provider shares it across calls.
                cmdToExecute.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Follows the same steps as Insert against the update procedure and sends the same twenty
        ''' values. Which row is changed is decided inside the procedure from these values.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "dbo.[pr_host_dokument_Update]"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' Use base class' connection object
            cmdToExecute.Connection = m_scoMainConnection

            Try
                ' The parameter list must stay in step with Insert's and with the update
                ' procedure. The same required and optional split, sizes and types apply.
                cmdToExecute.Parameters.Add(New SqlParameter("@spartnernr_inhaber", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sPartnernr_inhaber))
                cmdToExecute.Parameters.Add(New SqlParameter("@spartnernr_zusteller", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sPartnernr_zusteller))
                cmdToExecute.Parameters.Add(New SqlParameter("@spartnername_inhaber", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sPartnername_inhaber))
                cmdToExecute.Parameters.Add(New SqlParameter("@spartnername_zusteller", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sPartnername_zusteller))
                cmdToExecute.Parameters.Add(New SqlParameter("@sreferenzzeile1", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sReferenzzeile1))
                cmdToExecute.Parameters.Add(New SqlParameter("@sreferenzzeile2", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sReferenzzeile2))
                cmdToExecute.Parameters.Add(New SqlParameter("@svalutadatum", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sValutadatum))
                cmdToExecute.Parameters.Add(New SqlParameter("@svalutadatum1", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sValutadatum1))
                cmdToExecute.Parameters.Add(New SqlParameter("@svalorennr", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sValorennr))
                cmdToExecute.Parameters.Add(New SqlParameter("@sisinnr", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sIsinnr))
                cmdToExecute.Parameters.Add(New SqlParameter("@sdokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sDokumentid))
                cmdToExecute.Parameters.Add(New SqlParameter("@sanzahlseiten", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sAnzahlseiten))
                cmdToExecute.Parameters.Add(New SqlParameter("@snachvollziehbarkeit", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sNachvollziehbarkeit))
                cmdToExecute.Parameters.Add(New SqlParameter("@sarchivdatum", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sArchivdatum))
                cmdToExecute.Parameters.Add(New SqlParameter("@svvextern1", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sVvextern1))
                cmdToExecute.Parameters.Add(New SqlParameter("@svvextern2", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sVvextern2))
                cmdToExecute.Parameters.Add(New SqlParameter("@sex", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sEx))
                cmdToExecute.Parameters.Add(New SqlParameter("@sstandamdatum", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sStandamdatum))
                cmdToExecute.Parameters.Add(New SqlParameter("@sdokumenttypnr", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDokumenttypnr))
                cmdToExecute.Parameters.Add(New SqlParameter("@sloadid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sLoadid))
                cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                ' Execute the command
                If (m_bMainConnectionIsCreatedLocal) Then
                    m_scoMainConnection.Open()
                Else
                    If (m_cpMainConnectionProvider.bIsTransactionPending = True) Then
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                ' The connection and transaction choice above must be made before this call,
                ' because the command needs an open connection at execution time.
                cmdToExecute.ExecuteNonQuery()
                m_iErrorCode = DirectCast(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)

                If (Not m_iErrorCode.Equals(New SqlInt32(0))) Then
                    ' Unlike Insert, no console output is written here. The failure surfaces only
                    ' through the thrown exception.
                    Throw New System.Exception("Stored Procedure 'pr_host_dokument_Update' reported the ErrorCode: " & m_iErrorCode.ToString())
                End If

                Return True
            Catch ex As System.Exception
                ' Callers identify the failing operation by the "Update" segment of this message.
                Throw New System.Exception("clsHost_dokument::Update::Error occured.", ex)
            Finally
                ' Closes only a connection this object opened, and a provider-owned one stays open
                ' for later calls.
                If (m_bMainConnectionIsCreatedLocal) Then
                    m_scoMainConnection.Close()
                End If

                cmdToExecute.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Sends only the document id, so callers must set sDokumentid before calling. The other
        ''' fields are ignored and left unchanged.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "dbo.[pr_host_dokument_Delete]"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' Use base class' connection object
            cmdToExecute.Connection = m_scoMainConnection

            Try
                ' The id is the only input. A Null id, possible if sDokumentid was never set, goes
                ' to the procedure as database NULL.
                cmdToExecute.Parameters.Add(New SqlParameter("@sdokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sDokumentid))
                cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                ' Execute the command
                If (m_bMainConnectionIsCreatedLocal) Then
                    m_scoMainConnection.Open()
                Else
                    If (m_cpMainConnectionProvider.bIsTransactionPending = True) Then
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                ' A delete that matches no row still returns True unless the procedure sets a
                ' nonzero error code.
                cmdToExecute.ExecuteNonQuery()
                m_iErrorCode = DirectCast(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)

                If (Not m_iErrorCode.Equals(New SqlInt32(0))) Then
                    Throw New System.Exception("Stored Procedure 'pr_host_dokument_Delete' reported the ErrorCode: " & m_iErrorCode.ToString())
                End If

                Return True
            Catch ex As System.Exception
                ' Both errors reported by the procedure and errors thrown by ADO.NET end up under
                ' this one wrapper message.
                Throw New System.Exception("clsHost_dokument::Delete::Error occured.", ex)
            Finally
                If (m_bMainConnectionIsCreatedLocal) Then
                    m_scoMainConnection.Close()
                End If

                cmdToExecute.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Returns every row the select-all procedure yields as a new DataTable; no field of this
        ''' object is read or changed except the error code.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            Dim daAdapter As SqlDataAdapter
            ' The table is named after the record type. With no rows it comes back empty, not
            ' Nothing, provided the error code is 0.
            Dim dtResult As DataTable = New DataTable("host_dokument")

            cmdToExecute.CommandText = "dbo.[pr_host_dokument_SelectAll]"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' The adapter keeps a reference to this command, so assigning the connection and
            ' parameters afterwards still applies when it fills the table.
            daAdapter = New SqlDataAdapter(cmdToExecute)

            ' Use base class' connection object
            cmdToExecute.Connection = m_scoMainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                ' Execute the command
                If (m_bMainConnectionIsCreatedLocal) Then
                    m_scoMainConnection.Open()
                Else
                    If (m_cpMainConnectionProvider.bIsTransactionPending = True) Then
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                ' Fill reads the whole result set and closes its reader, and only then does the
                ' output parameter become readable on the next line.
                Call daAdapter.Fill(dtResult)
                ' If the procedure reports an error after rows were loaded, those rows are
                ' discarded because the exception below replaces the return value.
                m_iErrorCode = DirectCast(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)

                If (Not m_iErrorCode.Equals(New SqlInt32(0))) Then
                    Throw New System.Exception("Stored Procedure 'pr_host_dokument_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString())
                End If

                ' The table is built fresh on each call, so callers may change it without
                ' affecting this object.
                Return dtResult
            Catch ex As System.Exception
                Throw New System.Exception("clsHost_dokument::SelectAll::Error occured.", ex)
            Finally
                If (m_bMainConnectionIsCreatedLocal) Then
                    m_scoMainConnection.Close()
                End If

                cmdToExecute.Dispose()
                ' The adapter is disposed together with the command, since each call creates its
                ' own pair.
                daAdapter.Dispose()
            End Try
        End Function

#Region "Field Propertys"
        ''' <summary>
        ''' Required columns such as this one reject Null at assignment time, throwing
        ''' ArgumentOutOfRangeException with the property name. An empty but non-Null string is
        ''' still accepted.
        ''' </summary>
        Public Property sPartnernr_inhaber() As SqlString
            Get
                Return m_sPartnernr_inhaber
            End Get
            Set(ByVal Value As SqlString)
                ' Only the Null state is checked. Length is not, so anything over 255 characters
                ' is trimmed when sent.
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("sPartnernr_inhaber", "sPartnernr_inhaber can't be NULL")
                End If

                m_sPartnernr_inhaber = Value
            End Set
        End Property
        ''' <summary>
        ''' Optional columns take any value, including Null, which reaches the procedure as database
        ''' NULL.
        ''' </summary>
        Public Property sPartnernr_zusteller() As SqlString
            Get
                Return m_sPartnernr_zusteller
            End Get
            Set(ByVal Value As SqlString)
                m_sPartnernr_zusteller = Value
            End Set
        End Property
        Public Property sPartnername_inhaber() As SqlString
            Get
                Return m_sPartnername_inhaber
            End Get
            Set(ByVal Value As SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("sPartnername_inhaber", "sPartnername_inhaber can't be NULL")
                End If

                m_sPartnername_inhaber = Value
            End Set
        End Property
        Public Property sPartnername_zusteller() As SqlString
            Get
                Return m_sPartnername_zusteller
            End Get
            Set(ByVal Value As SqlString)
                m_sPartnername_zusteller = Value
            End Set
        End Property
        Public Property sReferenzzeile1() As SqlString
            Get
                Return m_sReferenzzeile1
            End Get
            Set(ByVal Value As SqlString)
                m_sReferenzzeile1 = Value
            End Set
        End Property
        Public Property sReferenzzeile2() As SqlString
            Get
                Return m_sReferenzzeile2
            End Get
            Set(ByVal Value As SqlString)
                m_sReferenzzeile2 = Value
            End Set
        End Property
        ''' <summary>
        ''' The value date is required and kept as text. Its format is not checked here and is
        ''' passed to the procedure as given.
        ''' </summary>
        Public Property sValutadatum() As SqlString
            Get
                Return m_sValutadatum
            End Get
            Set(ByVal Value As SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("sValutadatum", "sValutadatum can't be NULL")
                End If

                m_sValutadatum = Value
            End Set
        End Property
        Public Property sValutadatum1() As SqlString
            Get
                Return m_sValutadatum1
            End Get
            Set(ByVal Value As SqlString)
                m_sValutadatum1 = Value
            End Set
        End Property
        Public Property sValorennr() As SqlString
            Get
                Return m_sValorennr
            End Get
            Set(ByVal Value As SqlString)
                m_sValorennr = Value
            End Set
        End Property
        Public Property sIsinnr() As SqlString
            Get
                Return m_sIsinnr
            End Get
            Set(ByVal Value As SqlString)
                m_sIsinnr = Value
            End Set
        End Property
        ''' <summary>
        ''' The document id is required here, is the only value Delete sends, and is what Insert
        ''' prints when it fails.
        ''' </summary>
        Public Property sDokumentid() As SqlString
            Get
                Return m_sDokumentid
            End Get
            Set(ByVal Value As SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("sDokumentid", "sDokumentid can't be NULL")
                End If

                m_sDokumentid = Value
            End Set
        End Property
        ''' <summary>
        ''' The page count is held as a string, not a number, so non-numeric text passes this setter
        ''' unchecked.
        ''' </summary>
        Public Property sAnzahlseiten() As SqlString
            Get
                Return m_sAnzahlseiten
            End Get
            Set(ByVal Value As SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("sAnzahlseiten", "sAnzahlseiten can't be NULL")
                End If

                m_sAnzahlseiten = Value
            End Set
        End Property
        Public Property sNachvollziehbarkeit() As SqlString
            Get
                Return m_sNachvollziehbarkeit
            End Get
            Set(ByVal Value As SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("sNachvollziehbarkeit", "sNachvollziehbarkeit can't be NULL")
                End If

                m_sNachvollziehbarkeit = Value
            End Set
        End Property
        ''' <summary>
        ''' The archive date is required and, like the value date, is kept as unchecked text up to
        ''' the 50-character parameter size.
        ''' </summary>
        Public Property sArchivdatum() As SqlString
            Get
                Return m_sArchivdatum
            End Get
            Set(ByVal Value As SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("sArchivdatum", "sArchivdatum can't be NULL")
                End If

                m_sArchivdatum = Value
            End Set
        End Property
        ''' <summary>
        ''' External values 1 and 2 are optional and unchecked, and both are sent as VarChar(255).
        ''' </summary>
        Public Property sVvextern1() As SqlString
            Get
                Return m_sVvextern1
            End Get
            Set(ByVal Value As SqlString)
                m_sVvextern1 = Value
            End Set
        End Property
        Public Property sVvextern2() As SqlString
            Get
                Return m_sVvextern2
            End Get
            Set(ByVal Value As SqlString)
                m_sVvextern2 = Value
            End Set
        End Property
        Public Property sEx() As SqlString
            Get
                Return m_sEx
            End Get
            Set(ByVal Value As SqlString)
                m_sEx = Value
            End Set
        End Property
        ''' <summary>
        ''' This date is optional, so unlike the value and archive dates it may be Null, which is
        ''' sent as a 50-character VarChar parameter.
        ''' </summary>
        Public Property sStandamdatum() As SqlString
            Get
                Return m_sStandamdatum
            End Get
            Set(ByVal Value As SqlString)
                m_sStandamdatum = Value
            End Set
        End Property
        Public Property sDokumenttypnr() As SqlString
            Get
                Return m_sDokumenttypnr
            End Get
            Set(ByVal Value As SqlString)
                m_sDokumenttypnr = Value
            End Set
        End Property
        Public Property sLoadid() As SqlString
            Get
                Return m_sLoadid
            End Get
            Set(ByVal Value As SqlString)
                m_sLoadid = Value
            End Set
        End Property
#End Region
    End Class
End Namespace
