' Maps one row shape of the table host_dokument_data onto typed fields and passes them to two
' stored procedures: one inserts a row, the other returns every row as a DataTable. Callers fill
' the fields through the properties and then call Insert. The setters of the six columns that the
' insert marks as not nullable reject SqlString.Null. Both methods share the connection fields
' m_scoMainConnection, m_bMainConnectionIsCreatedLocal and m_cpMainConnectionProvider. Both report
' problems the same way: the procedure writes an @iErrorCode output, and any non-zero value
' becomes an exception.
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Namespace edokadb


'-----------------------------------------------------------------------------
'
'   class for table host_dokument_data                      
'
'-----------------------------------------------------------------------------
Public Class clsHost_dokument_data
    Inherits clsDBInteractionBase


#Region "Methods"

    'Default constructor 
    Public Sub New()
        ' Connection setup is left entirely to the base constructor; every field here starts at
        ' its type's default.
        MyBase.New()
    End Sub

    'Insert/SelectAll
    Public Overrides Function Insert() As Boolean

        ' A new command is built on each call and disposed in Finally, so no command state carries
        ' over between calls.
        Dim stCom As SqlClient.SqlCommand = New SqlClient.SqlCommand

        ' The procedure name is bracketed and schema-qualified and is run as a stored procedure,
        ' so the parameters below are bound by name rather than by position.
        stCom.CommandText = "dbo.[pr_host_dokument_data_Insert]"
        stCom.CommandType = CommandType.StoredProcedure

        ' The command only borrows the shared connection; who opens and closes it is decided
        ' further down.
        stCom.Connection = m_scoMainConnection

        Try
            ' The constructor arguments are name, type, size, direction, nullable flag, precision,
            ' scale, source column, row version and value. The values are the current field
            ' contents, so anything set after this point is not sent.
            stCom.Parameters.Add(New SqlParameter("@spartnernr_inhaber", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sPartnernr_inhaber))
            stCom.Parameters.Add(New SqlParameter("@spartnernr_zusteller", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sPartnernr_zusteller))
            stCom.Parameters.Add(New SqlParameter("@spartnername_inhaber", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sPartnername_inhaber))
            stCom.Parameters.Add(New SqlParameter("@spartnername_zusteller", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sPartnername_zusteller))
            stCom.Parameters.Add(New SqlParameter("@sreferenzzeile1", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sReferenzzeile1))
            stCom.Parameters.Add(New SqlParameter("@sreferenzzeile2", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sReferenzzeile2))
            ' Dates and the page count are sent as VarChar(50) text, so no date or number parsing
            ' happens here and the stored text is exactly what the caller set.
            stCom.Parameters.Add(New SqlParameter("@svalutadatum", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sValutadatum))
            stCom.Parameters.Add(New SqlParameter("@svalutadatum1", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sValutadatum1))
            stCom.Parameters.Add(New SqlParameter("@svalorennr", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sValorennr))
            stCom.Parameters.Add(New SqlParameter("@sisinnr", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sIsinnr))
            stCom.Parameters.Add(New SqlParameter("@sdokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sDokumentid))
            stCom.Parameters.Add(New SqlParameter("@sanzahlseiten", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sAnzahlseiten))
            stCom.Parameters.Add(New SqlParameter("@snachvollziehbarkeit", SqlDbType.VarChar, 255, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sNachvollziehbarkeit))
            stCom.Parameters.Add(New SqlParameter("@sarchivdatum", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sArchivdatum))
            stCom.Parameters.Add(New SqlParameter("@svvextern1", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sVvextern1))
            stCom.Parameters.Add(New SqlParameter("@svvextern2", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sVvextern2))
            stCom.Parameters.Add(New SqlParameter("@sex", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sEx))
            stCom.Parameters.Add(New SqlParameter("@sstandamdatum", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sStandamdatum))
            stCom.Parameters.Add(New SqlParameter("@sdokumenttypnr", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDokumenttypnr))
            stCom.Parameters.Add(New SqlParameter("@sloadid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sLoadid))
            ' This is the only typed date value: DateTime with precision 23 and scale 3, taken
            ' straight from daInserttimestamp.
            stCom.Parameters.Add(New SqlParameter("@dainserttimestamp", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daInserttimestamp))
            ' This output parameter is where the procedure reports its status. The value it is
            ' seeded with from m_iErrorCode is not what gets read back.
            stCom.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            ' If this object created the connection itself, it opens it here and closes it in
            ' Finally. Otherwise the connection provider owns the open state.
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Open()
            Else
                ' A command on a connection with a pending local transaction must be enlisted in
                ' that transaction, or ADO.NET refuses to execute it. This line joins the
                ' provider's transaction so the insert commits or rolls back with it.
                If m_cpMainConnectionProvider.bIsTransactionPending Then
                    stCom.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' No row count is checked; success is judged only by the error code read next.
            stCom.ExecuteNonQuery()

            ' Output parameter values are readable only after the command has finished, which is
            ' why this read comes after ExecuteNonQuery.
            Me.m_iErrorCode = stCom.Parameters("@iErrorCode").Value
            ' Only an exact zero counts as success. For example, a code of 5 throws "Stored
            ' Procedure 'pr_host_dokument_data_Insert' reported the ErrorCode: 5".
            If Not m_iErrorCode.Equals(New SqlTypes.SqlInt32(0)) Then
                Throw New Exception("Stored Procedure 'pr_host_dokument_data_Insert' " & "reported the ErrorCode: " & m_iErrorCode.ToString)
            End If

            ' Insert never returns False: it either returns True here or throws.
            Return True
        Catch exp As Exception
            ' Every failure is rewrapped here, including the error-code exception thrown inside
            ' this same Try. Callers always see this generic message, and the real cause is in
            ' InnerException.
            Throw New Exception("clsHost_dokument_data::Insert::Error occured.", exp)
        Finally
            ' The connection is closed only when it was opened locally, so a provider-owned
            ' connection and its transaction stay open for later calls.
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Close()
            End If
            ' The command is disposed whether or not the call succeeded; the fields keep their
            ' values for a retry.
            stCom.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Loads the complete result of the select procedure into a fresh table. An empty result gives
    ''' an empty table, not Nothing.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable

        Dim stSelectCom As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim dtResultTable As DataTable
        Dim daAdapter As SqlDataAdapter

        ' This procedure takes no filter, so the whole table comes back in one DataTable.
        stSelectCom.CommandText = "dbo.[pr_host_dokument_data_SelectAll]"
        stSelectCom.CommandType = CommandType.StoredProcedure

        ' The table is named after the database table, so that name shows up if it is later added
        ' to a DataSet.
        dtResultTable = New DataTable("host_dokument_data")

        ' The adapter uses this command as its SelectCommand. The connection is assigned to the
        ' command afterwards, which still works because Fill only reads it at execution time.
        daAdapter = New SqlDataAdapter(stSelectCom)

        stSelectCom.Connection = m_scoMainConnection

        Try
            ' @iErrorCode is the only parameter here, and it is used purely for the status check
            ' below.
            stSelectCom.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            ' This follows the same connection and transaction rules as Insert. Because the
            ' connection is already open, Fill leaves it open, and Finally closes it.
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending Then
                    stSelectCom.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' Fill reads every row and closes its data reader before returning. Output parameters
            ' are only filled in once the reader is closed, which is what lets the next line see
            ' the procedure's code.
            daAdapter.Fill(dtResultTable)

            ' The same zero-means-success check as in Insert is used, so a table that was already
            ' filled is thrown away when the procedure reports a non-zero code.
            Me.m_iErrorCode = stSelectCom.Parameters("@iErrorCode").Value
            If Not m_iErrorCode.Equals(New SqlTypes.SqlInt32(0)) Then
                Throw New Exception("Stored Procedure 'pr_host_dokument_data_SelectAll' " & "reported the ErrorCode: " & m_iErrorCode.ToString)
            End If

            ' The caller owns the returned table; this class keeps no reference to it.
            Return dtResultTable
        Catch exp As Exception
            ' As in Insert, the caller receives a generic wrapper, and the specific failure is in
            ' InnerException.
            Throw New Exception("clsHost_dokument_data::SelectAll::Error occured.", exp)
        Finally
            ' Close runs even if Open failed; closing a connection that is not open raises no
            ' error.
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Close()
            End If
            stSelectCom.Dispose()
            ' Both the adapter and its command are disposed; the returned DataTable is unaffected.
            daAdapter.Dispose()
        End Try

    End Function

#End Region


#Region "Properties"

    Public Property sPartnernr_inhaber() As SqlTypes.SqlString 
        Get 
            Return m_sPartnernr_inhaber
        End Get 
        Set (Value As SqlTypes.SqlString)
            ' The only check is IsNull, so an empty string is still accepted.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("sPartnernr_inhaber", "sPartnernr_inhaber can't be NULL")
            Else 
                m_sPartnernr_inhaber = Value
            End If
        End Set
    End Property

    Public Property sPartnernr_zusteller() As SqlTypes.SqlString 
        Get 
            Return m_sPartnernr_zusteller
        End Get 
        Set (Value As SqlTypes.SqlString)
            m_sPartnernr_zusteller = Value
        End Set
    End Property

    Public Property sPartnername_inhaber() As SqlTypes.SqlString 
        Get 
            Return m_sPartnername_inhaber
        End Get 
        Set (Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("sPartnername_inhaber", "sPartnername_inhaber can't be NULL")
            Else 
                m_sPartnername_inhaber = Value
            End If
        End Set
    End Property

    Public Property sPartnername_zusteller() As SqlTypes.SqlString 
        Get 
            Return m_sPartnername_zusteller
        End Get 
        Set (Value As SqlTypes.SqlString)
            m_sPartnername_zusteller = Value
        End Set
    End Property

    Public Property sReferenzzeile1() As SqlTypes.SqlString 
        Get 
            Return m_sReferenzzeile1
        End Get 
        Set (Value As SqlTypes.SqlString)
            m_sReferenzzeile1 = Value
        End Set
    End Property

    Public Property sReferenzzeile2() As SqlTypes.SqlString 
        Get 
            Return m_sReferenzzeile2
        End Get 
        Set (Value As SqlTypes.SqlString)
            m_sReferenzzeile2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Required and held as text, so any string that is not Null is accepted here, whether or not
    ''' it is a valid date.
    ''' </summary>
    Public Property sValutadatum() As SqlTypes.SqlString 
        Get 
            Return m_sValutadatum
        End Get 
        Set (Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("sValutadatum", "sValutadatum can't be NULL")
            Else 
                m_sValutadatum = Value
            End If
        End Set
    End Property

    Public Property sValutadatum1() As SqlTypes.SqlString 
        Get 
            Return m_sValutadatum1
        End Get 
        Set (Value As SqlTypes.SqlString)
            m_sValutadatum1 = Value
        End Set
    End Property

    Public Property sValorennr() As SqlTypes.SqlString 
        Get 
            Return m_sValorennr
        End Get 
        Set (Value As SqlTypes.SqlString)
            m_sValorennr = Value
        End Set
    End Property

    Public Property sIsinnr() As SqlTypes.SqlString 
        Get 
            Return m_sIsinnr
        End Get 
        Set (Value As SqlTypes.SqlString)
            m_sIsinnr = Value
        End Set
    End Property

    Public Property sDokumentid() As SqlTypes.SqlString 
        Get 
            Return m_sDokumentid
        End Get 
        Set (Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("sDokumentid", "sDokumentid can't be NULL")
            Else 
                m_sDokumentid = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The page count is a required string, not a number, so values such as "12" pass through
    ''' without numeric validation.
    ''' </summary>
    Public Property sAnzahlseiten() As SqlTypes.SqlString 
        Get 
            Return m_sAnzahlseiten
        End Get 
        Set (Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("sAnzahlseiten", "sAnzahlseiten can't be NULL")
            Else 
                m_sAnzahlseiten = Value
            End If
        End Set
    End Property

    Public Property sNachvollziehbarkeit() As SqlTypes.SqlString 
        Get 
            Return m_sNachvollziehbarkeit
        End Get 
        Set (Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("sNachvollziehbarkeit", "sNachvollziehbarkeit can't be NULL")
            Else 
                m_sNachvollziehbarkeit = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Required text column. Like sValutadatum, its format is not checked before it reaches the
    ''' procedure.
    ''' </summary>
    Public Property sArchivdatum() As SqlTypes.SqlString 
        Get 
            Return m_sArchivdatum
        End Get 
        Set (Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("sArchivdatum", "sArchivdatum can't be NULL")
            Else 
                m_sArchivdatum = Value
            End If
        End Set
    End Property

    Public Property sVvextern1() As SqlTypes.SqlString 
        Get 
            Return m_sVvextern1
        End Get 
        Set (Value As SqlTypes.SqlString)
            m_sVvextern1 = Value
        End Set
    End Property

    Public Property sVvextern2() As SqlTypes.SqlString 
        Get 
            Return m_sVvextern2
        End Get 
        Set (Value As SqlTypes.SqlString)
            m_sVvextern2 = Value
        End Set
    End Property

    Public Property sEx() As SqlTypes.SqlString 
        Get 
            Return m_sEx
        End Get 
        Set (Value As SqlTypes.SqlString)
            m_sEx = Value
        End Set
    End Property

    Public Property sStandamdatum() As SqlTypes.SqlString 
        Get 
            Return m_sStandamdatum
        End Get 
        Set (Value As SqlTypes.SqlString)
            m_sStandamdatum = Value
        End Set
    End Property

    Public Property sDokumenttypnr() As SqlTypes.SqlString 
        Get 
            Return m_sDokumenttypnr
        End Get 
        Set (Value As SqlTypes.SqlString)
            m_sDokumenttypnr = Value
        End Set
    End Property

    Public Property sLoadid() As SqlTypes.SqlString 
        Get 
            Return m_sLoadid
        End Get 
        Set (Value As SqlTypes.SqlString)
            m_sLoadid = Value
        End Set
    End Property

    Public Property daInserttimestamp() As SqlTypes.SqlDateTime 
        Get 
            Return m_daInserttimestamp
        End Get 
        Set (Value As SqlTypes.SqlDateTime)
            m_daInserttimestamp = Value
        End Set
    End Property


#End Region


#Region "Variables"

    'Field m_sPartnernr_inhaber
    Private m_sPartnernr_inhaber As SqlTypes.SqlString 

    'Field m_sPartnernr_zusteller
    Private m_sPartnernr_zusteller As SqlTypes.SqlString 

    'Field m_sPartnername_inhaber
    Private m_sPartnername_inhaber As SqlTypes.SqlString 

    'Field m_sPartnername_zusteller
    Private m_sPartnername_zusteller As SqlTypes.SqlString 

    'Field m_sReferenzzeile1
    Private m_sReferenzzeile1 As SqlTypes.SqlString 

    'Field m_sReferenzzeile2
    Private m_sReferenzzeile2 As SqlTypes.SqlString 

    'Field m_sValutadatum
    Private m_sValutadatum As SqlTypes.SqlString 

    'Field m_sValutadatum1
    Private m_sValutadatum1 As SqlTypes.SqlString 

    'Field m_sValorennr
    Private m_sValorennr As SqlTypes.SqlString 

    'Field m_sIsinnr
    Private m_sIsinnr As SqlTypes.SqlString 

    'Field m_sDokumentid
    Private m_sDokumentid As SqlTypes.SqlString 

    'Field m_sAnzahlseiten
    Private m_sAnzahlseiten As SqlTypes.SqlString 

    'Field m_sNachvollziehbarkeit
    Private m_sNachvollziehbarkeit As SqlTypes.SqlString 

    'Field m_sArchivdatum
    Private m_sArchivdatum As SqlTypes.SqlString 

    'Field m_sVvextern1
    Private m_sVvextern1 As SqlTypes.SqlString 

    'Field m_sVvextern2
    Private m_sVvextern2 As SqlTypes.SqlString 

    'Field m_sEx
    Private m_sEx As SqlTypes.SqlString 

    'Field m_sStandamdatum
    Private m_sStandamdatum As SqlTypes.SqlString 

    'Field m_sDokumenttypnr
    Private m_sDokumenttypnr As SqlTypes.SqlString 

    'Field m_sLoadid
    Private m_sLoadid As SqlTypes.SqlString 

    'Field m_daInserttimestamp
    Private m_daInserttimestamp As SqlTypes.SqlDateTime 

#End Region


End Class 'clsHost_dokument_data


End Namespace
