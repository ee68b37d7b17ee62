''' <summary>
''' Records one run of an application in the journal tables, using the edokadb data classes and the
''' shared conn_journale provider. Startlog must run first. It reads the application record, inserts
''' a journal row stamped with the current time and marked as not failed, and then reads the new
''' journal number back from the data object. InsertJournale echoes each message to the console and
''' stores it as an entry of that journal. StopLog stamps the application's last-run time. Each
''' write opens the shared connection and closes it in a Finally block, so a failed insert still
''' releases it.
''' </summary>
Public Class clsLog
    Private m_journalid As Long
    Private m_applikationid As Long
    Private clsapplikation As edokadb.clsApplikation = New edokadb.clsApplikation
    Private clsjournal As edokadb.clsJournal = New edokadb.clsJournal
    Private clsjournaleintrag As edokadb.clsJournaleintrag = New edokadb.clsJournaleintrag

    Public Sub Startlog(ByVal ApplicationID As Integer)

        clsapplikation.iApplikationnr = New SqlTypes.SqlInt32(ApplicationID)
        clsapplikation.cpMainConnectionProvider = conn_journale
        clsapplikation.SelectOne()
        ' The key is read back from the data object after SelectOne rather than taken from the
        ' argument. It is held as Long and narrowed again with CInt when bound.
        m_applikationid = clsapplikation.iApplikationnr.Value

        'Journal Start
        clsjournal.daStart = New SqlTypes.SqlDateTime(Now)
        clsjournal.iApplikationnr = New SqlTypes.SqlInt32(CInt(m_applikationid))
        clsjournal.bFehlerhaft = New SqlTypes.SqlBoolean(False)
        clsjournal.sFehlerbeschreibung = New SqlTypes.SqlString("")
        clsjournal.cpMainConnectionProvider = conn_journale
        conn_journale.OpenConnection()
        Try
            clsjournal.Insert()
        Finally
            conn_journale.CloseConnection(True)
        End Try
        ' InsertJournale tags every entry with this number, so entries written before Startlog
        ' carry the field's default of 0.
        m_journalid = clsjournal.iJournalnr.Value

    End Sub

    Public Sub InsertJournale(ByVal Message As String)
        clsjournaleintrag.iJournalnr = New SqlTypes.SqlInt32(CInt(m_journalid))
        clsjournaleintrag.daDatumzeit = New SqlTypes.SqlDateTime(Now)
        clsjournaleintrag.sEintrag = New SqlTypes.SqlString(Message)
        clsjournaleintrag.cpMainConnectionProvider = conn_journale
        ' The console echo happens before the insert, so a message still appears even when storing
        ' it fails.
        Console.WriteLine(Message)
        conn_journale.OpenConnection()
        Try
            clsjournaleintrag.Insert()
        Finally
            conn_journale.CloseConnection(True)
        End Try

    End Sub

    Public Sub StopLog(ByVal applicationid As Integer)
        clsapplikation.iApplikationnr = New SqlTypes.SqlInt32(applicationid)
        clsapplikation.cpMainConnectionProvider = conn_journale
        clsapplikation.SelectOne()
        clsapplikation.daLastrun = New SqlTypes.SqlDateTime(Now)
        conn_journale.OpenConnection()
        Try
            clsapplikation.Update()
        Finally
            conn_journale.CloseConnection(True)
        End Try

    End Sub
End Class
