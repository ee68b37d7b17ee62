' Imports delimited index files into database tables in batch, with the kind of data chosen by a
' command-line keyword: HOST, ZV, UVM, BL or AZV. Main starts the logging, maps the keyword to the
' numeric kind held in Verarbeitungsart and calls Verarbeiten. Verarbeiten either loads every file
' in a directory (initial load) or does a normal run: it reads the expected counts from
' hostindex.ok, imports the matching index file line by line, applies the .del file and renames
' the index file with a timestamp. Each line is split on "{" and every field is unwrapped by
' sstring, then set on one data-access object that is reused for all lines before its Insert is
' called. Counters kept in module fields (zz, zzz, InsertCounter, FileSizeD, TotalImport) are
' shared between methods, so the order of resets and calls matters.
Imports System.Data.SqlClient

Module Module1
    ''' <summary>
    ''' GetCommandLineArgs puts the executable path at index 0, so the code reads args(1) as the
    ''' config path, args(2) as the keyword, args(3) as the optional INITIALLOAD switch and args(4)
    ''' as the directory for an initial load.
    ''' </summary>
    Dim args() As String = System.Environment.GetCommandLineArgs()
    Dim initialload As Boolean
    Dim s As String
    ''' <summary>
    ''' One instance per kind serves every line of a run: each insert_data_* overwrites its
    ''' properties and calls Insert, and Daten_Import or initialload_verarbeiten sets its connection
    ''' provider before the loop starts.
    ''' </summary>
    Private hostdata As edokadb.clsHost_dokument_import = New edokadb.clsHost_dokument_import
    Private zvdata As edokadb.clsZVBelege_import = New edokadb.clsZVBelege_import
    Private uvmdata As edokadb.clsUvm_import = New edokadb.clsUvm_import
    Private bldata As edokadb.clsEDEX_BL_Hostdokument = New edokadb.clsEDEX_BL_Hostdokument
    ''' <summary>
    ''' zz counts lines inside the current block of 10000 and zzz counts finished blocks. After
    ''' 25003 lines, zzz = 2 and zz = 5003, so zzz * 10000 + zz gives 25003 again; zzzz adds these
    ''' totals over all files of an initial load.
    ''' </summary>
    Dim zz As Long
    Dim zzz As Long
    Dim zzzz As Long
    Public m_Log As bms.Logging
    Dim Filename, Dokumentid As String
    Dim d1, d2, d3 As Date
    ''' <summary>
    ''' Main sets 1 = HOST, 2 = ZV, 3 = UVM, 4 = BL, 5 = AZV. Every Select Case in the module
    ''' branches on these values.
    ''' </summary>
    Dim Verarbeitungsart As Integer = 0 'bedeutet nicht bestimmt
    ''' <summary>
    ''' FileSizeO is the length of the index file on disk. FileSizeD adds up Len(line) + 2 for each
    ''' line read, and Daten_Import compares the two to confirm the whole file was consumed.
    ''' </summary>
    Dim FileSizeO As Long
    Dim FileSizeD As Long
    Dim TotalImport As Long
    Dim TotalDelete As Long
    Dim TotalDokumente As Long
    Dim TotalDokumenteHost As Long
    Dim TotalDokumenteZV As Long
    Dim TotalDokumenteUVM As Long
    Dim TotalDokumenteBL As Long
    Dim TotalDokumenteAZV As Long
    ''' <summary>
    ''' Daten_Import copies InsertCounter into the field for the kind just imported, once the read
    ''' loop has finished.
    ''' </summary>
    Dim InsertHost, InsertZV, InsertUVM, InsertBL, InsertAZV As Integer
    Dim log As clsLog = New clsLog
    ''' <summary>
    ''' Raised only after an Insert succeeds, so a line whose insert fails is read and counted in
    ''' TotalImport but not here; Daten_Import compares this value with the count from hostindex.ok.
    ''' </summary>
    Dim InsertCounter As Long = 0
    Dim Ret As String
    Dim db_conn() As EDOKA.DB_Connection

    Sub Main()
        ' Logging is started first because every later error path reports through m_Log. If it
        ' can't start, the message is appended to Error.txt beside the executable and the job
        ' ends.
        Try 'run Logging
            m_Log = New bms.Logging(3, Common.Common.JobType.Export)
            m_Log.Start()
        Catch ex As Exception
            WriteLog("BMS-Connection / XML: " & ex.Message, ApplicationPath() & "Error.txt")
            Exit Sub
        End Try
        Try
            If Not CheckArg() Then Exit Sub
            Dim db_conn As EDOKA.DB_Connection = New EDOKA.DB_Connection
            ' The keyword match is case-sensitive. With too few arguments, args(2) throws, and the
            ' outer Catch logs that as a general error.
            Select Case args(2)
                Case "HOST"
                    Verarbeitungsart = 1
                    log.Startlog(4)
                    m_Log.Log("EDKB01: Start COLD-HOST-Import")
                    Verarbeiten()
                    m_Log.Log("EDKB01: Ende COLD-HOST-Import")
                    log.InsertJournale("Ende COLD-HOST-Import")
                    log.StopLog(4)
                Case "ZV"
                    Verarbeitungsart = 2
                    log.Startlog(4)
                    m_Log.Log("EDKB01: Start ZV-Import")
                    Verarbeiten()
                    m_Log.Log("EDKB01: Ende ZV-Import ")
                    log.InsertJournale("Ende COLD-ZV-Import")
                    log.StopLog(4)
                Case "UVM"
                    Verarbeitungsart = 3 'uvm
                    m_Log.Log("EDKB01: Start UVM-Import")
                    log.Startlog(4)
                    Verarbeiten()
                    m_Log.Log("EDKB01: Ende UVM-Import")
                    log.InsertJournale("Ende COLD-UVM-Import")
                    log.StopLog(4)
                Case "BL"
                    Verarbeitungsart = 4 'BANKLAGERND
                    m_Log.Log("EDKB01: Start Banklagernd-Import")
                    log.Startlog(4)
                    Verarbeiten()
                    m_Log.Log("EDKB01: Ende Banklagernd-Import")
                    log.InsertJournale("Ende COLD-Banklagernd-Import")
                    log.StopLog(4)
                Case "AZV"
                    Verarbeitungsart = 5
                    m_Log.Log("EDKB01: Start AZV-Import")
                    log.Startlog(4)
                    Verarbeiten()
                    m_Log.Log("EDKB01: Ende AZV-Import")
                    log.InsertJournale("Ende AZV-Import")
                    log.StopLog(4)
                ' An unknown keyword is only logged; no import runs and Verarbeitungsart stays 0.
                Case Else
                    m_Log.Log("EDKB01: Ungültiger Parameter: " & args(2), Common.Common.JournalEntryType.Error)
            End Select
            ' Ende is reached on the normal path and in the Catch, so the logging session is
            ' closed in both cases.
            m_Log.Ende()

        Catch ex As Exception
            m_Log.Log("EDKB01: Allgemeiner Fehler: " & ex.Message, Common.Common.JournalEntryType.Error)

            m_Log.Ende()
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Calls korrzv once with empty keys and function 0 to get the rows, then once per row with
    ''' function 1 and that row's BTBET00 divided by 100. A progress line is written to the console
    ''' about every 10000 rows.
    ''' </summary>
    Private Sub korr_zv()
        Console.WriteLine(Now)
        Dim b As Double
        Dim dt1 As DataTable = New DataTable
        zvdata.cpMainConnectionProvider = conn_zv
        dt1 = korrzv("", "", "", 0, 0)
        Dim l As Integer = 0
        Dim cml As Integer = 0
        Dim cack As Integer = 0
        Dim i As Integer = 100000000
        For i = 0 To dt1.Rows.Count - 1
            Try
                l = l + 1
                If l > 9999 Then
                    cml = cml + 1
                    l = 1
                    Console.WriteLine(Trim(Str(cack)) & ": Anzahl: " & Trim(Str(cml * 10000)) & " " & Now)
                End If
                ' Dividing by 100 turns a stored 12345 into 123.45.
                b = dt1.Rows(i)("BTBET00") / 100
                korrzv(dt1.Rows(i)("nrdot00"), dt1.Rows(i)("nrdoc00"), dt1.Rows(i)("nrauf00"), b, 1)
            Catch
                Console.WriteLine("Fehler: " + dt1.Rows(i)("btbet00"))
                m_Log.Log("EDKB01: Fehler: " + dt1.Rows(i)("btbet00"), Common.Common.JournalEntryType.Warning)
            End Try
        Next
        Console.WriteLine(Trim(Str(cack)) & ": " & Now)

    End Sub

    ''' <summary>
    ''' Runs the stored procedure sp_korr_betrag on the ZV connection with three key strings, an
    ''' amount and a function code, and returns whatever it selects as a DataTable. On error it logs
    ''' and returns Nothing; command and adapter are disposed either way.
    ''' </summary>
    Private Function korrzv(ByVal nrdot00 As String, ByVal nrdoc00 As String, ByVal nrauf00 As String, ByVal betrag As Double, ByVal fnkt As Integer) As DataTable
        Dim oCommand As New SqlCommand
        With oCommand
            .Connection = conn_zv.scoDBConnection
            .CommandText = "dbo.sp_korr_betrag"
            .Parameters.Add( _
            New SqlParameter("@nrdot00", SqlDbType.VarChar, 36, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, nrdot00))
            .Parameters.Add( _
             New SqlParameter("@nrdoc00", SqlDbType.VarChar, 36, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, nrdoc00))
            .Parameters.Add( _
            New SqlParameter("@nrauf00", SqlDbType.VarChar, 36, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, nrauf00))
            .Parameters.Add( _
            New SqlParameter("@betrag", SqlDbType.Float, 8, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, betrag))
            .Parameters.Add( _
             New SqlParameter("@fnkt", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, fnkt))
            .CommandType = CommandType.StoredProcedure
        End With
        Dim dt As DataTable = New DataTable
        Dim dataAdapter As New SqlClient.SqlDataAdapter(oCommand)
        oCommand.Connection = conn_zv.scoDBConnection
        Try
            dataAdapter.Fill(dt)
            Return dt
        Catch ex As Exception
            m_Log.Log("EDKB01: Fehler: " & ex.Message, Common.Common.JournalEntryType.Error)
            Return Nothing
        Finally
            oCommand.Dispose()
            dataAdapter.Dispose()
        End Try
    End Function

    Private Function Verarbeiten() As Boolean
        Try
            ' If args(3) is absent, the indexing throws, the empty Catch swallows it and
            ' initialload keeps its prior value, False by default.
            If UCase(args(3)) = "INITIALLOAD" Then initialload = True Else initialload = False
        Catch
        End Try
        ' Loadparameters returns an empty string on success; any other text means failure and is
        ' appended to the logged message.
        Ret = Params.Loadparameters()
        If Ret <> "" Then
            m_Log.Log("EDKB01: Fehler: Datei  c:\prg\edoka\edkb01\parameters.cfg ist nicht vorhanden oder ungültig" & Ret, Common.Common.JournalEntryType.Error)
            Return False
        End If
        zz = 0
        zzz = 0
        zzzz = 0
        ' An initial load skips the hostindex.ok check, the count comparison, the .del file and
        ' the rename.
        If initialload = True Then
            initialload_verarbeiten(Verarbeitungsart)
        Else
            ' Besides validating the file, Check_OK_File fills TotalDokumenteHost through
            ' TotalDokumenteAZV, which Daten_Import needs for its count check; it must run before
            ' Daten_Import.
            If Check_OK_File(Verarbeitungsart) = False Then
                Return False
            End If
            Try
                ' Any open EDOKA connection is closed before the run; an error here is ignored.
                conn_edoka.CloseConnection(True)
            Catch
            End Try

            ' All five cases follow the same order: import, delete, rename. A False from
            ' Daten_Import returns at once, so the index file keeps its fixed name. An exception
            ' from Daten_Import is only logged, and deletion and renaming still go ahead.
            Select Case Verarbeitungsart
                Case 1
                    log.InsertJournale("Start Host-Dokumente laden")
                    Try
                        If Daten_Import(Verarbeitungsart) = False Then
                            Return False
                        End If
                    Catch ex As Exception
                        m_Log.Log("EDKB01: Fehler: Modul1 Verarbeiten: " & ex.Message, Common.Common.JournalEntryType.Error)
                    End Try
                    Try
                        ' For kinds 4 and 5 Delete_Daten has no .del file name and returns True
                        ' without deleting anything.
                        If Delete_Daten(Verarbeitungsart) = False Then
                            Return False
                        End If
                    Catch ex As Exception
                        m_Log.Log("EDKB01: Fehler: Modul1 Verarbeiten: " & ex.Message, Common.Common.JournalEntryType.Error)
                    End Try

                    ' The rename happens only after import and deletion have not returned False.
                    Files_Rename(Verarbeitungsart)
                    Return True
                Case 2
                    log.InsertJournale("Start ZV-Dokumente laden")
                    Try
                        If Daten_Import(Verarbeitungsart) = False Then
                            Return False
                        End If
                    Catch ex As Exception
                        m_Log.Log("EDKB01: Fehler: Modul1 Verarbeiten: " & ex.Message, Common.Common.JournalEntryType.Error)
                    End Try
                    Try
                        If Delete_Daten(Verarbeitungsart) = False Then
                            Return False
                        End If
                    Catch ex As Exception
                        m_Log.Log("EDKB01: Fehler: Modul1 Verarbeiten: " & ex.Message, Common.Common.JournalEntryType.Error)
                    End Try

                    Files_Rename(Verarbeitungsart)
                    Return True
                Case 3
                    log.InsertJournale("Start UVM-Dokumente laden")
                    Try
                        If Daten_Import(Verarbeitungsart) = False Then
                            Return False
                        End If
                    Catch ex As Exception
                        m_Log.Log("EDKB01: Fehler: Modul1 Verarbeiten: " & ex.Message, Common.Common.JournalEntryType.Error)
                    End Try
                    Try
                        If Delete_Daten(Verarbeitungsart) = False Then
                            Return False
                        End If
                    Catch ex As Exception
                        m_Log.Log("EDKB01: Fehler: Modul1 Verarbeiten: " & ex.Message, Common.Common.JournalEntryType.Error)
                    End Try
                    Files_Rename(Verarbeitungsart)
                    Return True
                Case 4
                    log.InsertJournale("Start BL-Dokumente laden")
                    Try
                        If Daten_Import(Verarbeitungsart) = False Then
                            Return False
                        End If
                    Catch ex As Exception
                        m_Log.Log("EDKB01: Fehler: Modul1 Verarbeiten: " & ex.Message, Common.Common.JournalEntryType.Error)
                    End Try
                    Try
                        If Delete_Daten(Verarbeitungsart) = False Then
                            Return False
                        End If
                    Catch ex As Exception
                        m_Log.Log("EDKB01: Fehler: Modul1 Verarbeiten: " & ex.Message, Common.Common.JournalEntryType.Error)
                    End Try
                    Files_Rename(Verarbeitungsart)
                    Return True
                Case 5
                    log.InsertJournale("Start AZV-Dokumente laden")
                    Try
                        If Daten_Import(Verarbeitungsart) = False Then
                            Return False
                        End If
                    Catch ex As Exception
                        m_Log.Log("EDKB01: ehler: Modul1 Verarbeiten Case 5: " & ex.Message, Common.Common.JournalEntryType.Error)
                    End Try
                    Try
                        If Delete_Daten(Verarbeitungsart) = False Then
                            Return False
                        End If
                    Catch ex As Exception
                        m_Log.Log("EDKB01: ehler: Modul1 Verarbeiten Case 5: " & ex.Message, Common.Common.JournalEntryType.Error)
                    End Try
                    Files_Rename(Verarbeitungsart)
                    Return True
            End Select
        End If
    End Function

    ''' <summary>
    ''' hostindex.ok must exist and start with a line reading exactly "0". The next five lines hold
    ''' the delivered counts for HOST, ZV, UVM, BL and AZV. A missing HOST, ZV or UVM line fails the
    ''' check; a missing BL line only sets 0 with a warning; a missing AZV line fails only when the
    ''' run is AZV. Val turns non-numeric text into 0 and does not throw.
    ''' </summary>
    Private Function Check_OK_File(ByVal verarbeitungsart As Integer) As Boolean
        If Not System.IO.File.Exists(Params.Filepfad & "hostindex.ok") Then
            m_Log.Log("EDKB01: ehler: Datei " & Params.Filepfad & "Hostindex.ok ist nicht vorhanden.", Common.Common.JournalEntryType.Error)
            Return False
        End If
        Try
            ' File number 1 is used by every reader in the module, so only one such file may be
            ' open at a time. Each path out of this method closes it before returning.
            FileOpen(1, Params.Filepfad & "hostindex.ok", OpenMode.Input)
            s = LineInput(1)
            If s <> "0" Then
                FileClose(1)
                m_Log.Log("EDKB01: ehler: Datei " & Params.Filepfad & "Hostindex.ok beinhaltet einen Wert <> 0", Common.Common.JournalEntryType.Error)
                Return False
            End If
            Try
                ' LineInput throws at end of file, and that is how a missing count line reaches
                ' its Catch.
                s = LineInput(1)
                TotalDokumenteHost = Val(s)
            Catch
                m_Log.Log("EDKB01: ehler: Datei " & Params.Filepfad & "Hostindex.ok beinhaltet keine Anzahl der gelieferten HOST Dokumente", Common.Common.JournalEntryType.Error)
                FileClose(1)
                Return False
            End Try
            Try
                s = LineInput(1)
                TotalDokumenteZV = Val(s)
            Catch
                m_Log.Log("EDKB01: ehler: Datei " & Params.Filepfad & "Hostindex.ok beinhaltet keine Anzahl der gelieferten ZV Dokumente", Common.Common.JournalEntryType.Error)
                FileClose(1)
                Return False
            End Try
            Try
                s = LineInput(1)
                TotalDokumenteUVM = Val(s)
            Catch
                m_Log.Log("EDKB01: ehler: Datei " & Params.Filepfad & "Hostindex.ok beinhaltet keine Anzahl der gelieferten UVM Dokumente", Common.Common.JournalEntryType.Error)
                FileClose(1)
                Return False
            End Try
            Try
                s = LineInput(1)
                TotalDokumenteBL = Val(s)
            Catch
                TotalDokumenteBL = 0
                m_Log.Log("EDKB01: ehler: Datei " & Params.Filepfad & "Hostindex.ok beinhaltet keine Anzahl der gelieferten BL Dokumente", Common.Common.JournalEntryType.Warning)
            End Try
            Try
                s = LineInput(1)
                TotalDokumenteAZV = Val(s)
            Catch
                If Verarbeitungsart = 5 Then
                    m_Log.Log("EDKB01: ehler: Datei " & Params.Filepfad & "Hostindex.ok beinhaltet keine Anzahl der gelieferten AZV Dokumente", Common.Common.JournalEntryType.Error)
                    FileClose(1)
                    Return False
                Else
                    TotalDokumenteAZV = 0
                    m_Log.Log("EDKB01: ehler: Datei " & Params.Filepfad & "Hostindex.ok beinhaltet keine Anzahl der gelieferten AZV Dokumente", Common.Common.JournalEntryType.Warning)
                End If
            End Try
            Try
                FileClose(1)
            Catch
            End Try
        Catch
            FileClose(1)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Processes every file in the directory args(4) in whatever order GetFiles returns them. For
    ''' each file it opens the connection for the kind, inserts every line, closes the connection
    ''' and journals the counts. Only kinds 1 to 3 open a connection and insert lines.
    ''' </summary>
    Private Sub initialload_verarbeiten(ByVal verarbeitungsart As Integer)
        InsertCounter = 0
        d1 = Now
        Dim di As New System.IO.DirectoryInfo(args(4))
        Dim aryFi As System.IO.FileInfo() = di.GetFiles()
        Dim fi As System.IO.FileInfo
        For Each fi In aryFi
            Select Case verarbeitungsart
                Case 1
                    log.InsertJournale("Start Initialload HOST-Dokumente")
                    conn_edoka.OpenConnection()
                    hostdata.cpMainConnectionProvider = conn_edoka
                Case 2
                    log.InsertJournale("Start Initialload ZV-Belege")
                    conn_zv.OpenConnection()
                    zvdata.cpMainConnectionProvider = conn_zv
                Case 3
                    log.InsertJournale("Start Initialload UVM-Belege")
                    conn_uvm.OpenConnection()
                    uvmdata.cpMainConnectionProvider = conn_uvm
            End Select
            ' Every line of the file is handed to the insert routine; no header line is skipped.
            log.InsertJournale(fi.FullName)
            FileOpen(1, fi.FullName, OpenMode.Input)
            Do While Not EOF(1)
                s = LineInput(1)
                Select Case verarbeitungsart
                    Case 1
                        insert_data_host(s)
                    Case 2
                        insert_data_zv(s)
                    Case 3
                        insert_data_uvm(s)
                End Select

                zz = zz + 1
                ' Writes a journal entry with the running count every 10000 lines of the current
                ' file.
                If zz > 9999 Then
                    zzz = zzz + 1
                    zz = 0
                    log.InsertJournale(Now & Str(zzz * 10000))
                End If
            Loop
            FileClose(1)
            Select Case verarbeitungsart
                Case 1
                    conn_edoka.CloseConnection(True)
                Case 2
                    conn_zv.CloseConnection(True)
                Case 3
                    conn_uvm.CloseConnection(True)
            End Select
            ' InsertCounter is logged and reset per file, while the line total from zz and zzz is
            ' added to zzzz before zz and zzz are cleared for the next file.
            log.InsertJournale("Ende: " & fi.FullName & ":" & Str(InsertCounter))
            InsertCounter = 0
            log.InsertJournale("Ende " & fi.FullName & ":" & Str(zzz * 10000 + zz))
            zzzz = zzzz + zzz * 10000 + zz
            log.InsertJournale("Total Dokumente:" & Str(zzzz))
            d2 = Now
            ' d1 is set once at the start, so each file's minute figure is the time elapsed since
            ' the whole load began, not the time for that file.
            log.InsertJournale("Zeit in Minuten: " & Str(DateDiff(DateInterval.Minute, d1, d2)))
            log.InsertJournale("--------------")
            zz = 0
            zzz = 0
        Next
        log.InsertJournale("Ende Initialload - Anzahl Dokumente: " & Str(zzzz))
        d2 = Now
        log.InsertJournale("Zeit in Minuten: " & Str(DateDiff(DateInterval.Minute, d1, d2)))
    End Sub

    ''' <summary>
    ''' Picks the fixed index file name and the expected count for the kind, opens that kind's
    ''' connection, inserts every line and then checks two things: that the bytes read equal the
    ''' file size and that the successful inserts equal the count from hostindex.ok. It returns True
    ''' only if both hold. AZV lines are inserted through the ZV routine on the ZV connection.
    ''' </summary>
    Private Function Daten_Import(ByVal verarbeitungsart As Integer) As Boolean
        InsertCounter = 0
        Dim filename As String = ""
        Select Case verarbeitungsart
            Case 1
                filename = Params.Filepfad & "Hostindex.txt"
                TotalDokumente = TotalDokumenteHost
            Case 2
                filename = Params.Filepfad & "ZVindex.txt"
                TotalDokumente = TotalDokumenteZV
            Case 3
                filename = Params.Filepfad & "UVMindex.txt"
                TotalDokumente = TotalDokumenteUVM
            Case 4
                filename = Params.Filepfad & "BLindex.txt"
                TotalDokumente = TotalDokumenteBL
            Case 5
                filename = Params.Filepfad & "AZVindex.txt"
                TotalDokumente = TotalDokumenteAZV
        End Select
        ' If the index file is absent, the run returns False, so Verarbeiten skips deletion and
        ' renaming.
        If Not System.IO.File.Exists(filename) Then
            m_Log.Log("EDKB01: ehler: Datei " & filename & " ist nicht vorhanden", Common.Common.JournalEntryType.Error)
            Return False 'File ist nicht da!
        End If
        Select Case verarbeitungsart
            Case 1
                conn_edoka.OpenConnection()
                hostdata.cpMainConnectionProvider = conn_edoka
            Case 2
                conn_zv.OpenConnection()
                zvdata.cpMainConnectionProvider = conn_zv
            Case 3
                conn_uvm.OpenConnection()
                uvmdata.cpMainConnectionProvider = conn_uvm
            Case 4
                conn_bl.OpenConnection()
                bldata.cpMainConnectionProvider = conn_bl
            Case 5
                conn_zv.OpenConnection()
                zvdata.cpMainConnectionProvider = conn_zv
        End Select
        Try
            FileOpen(1, filename, OpenMode.Input)
            Dim oFi As System.IO.FileInfo = New System.IO.FileInfo(filename)
            FileSizeO = oFi.Length
            FileSizeD = 0
            TotalImport = 0
            Do While Not EOF(1)
                s = LineInput(1)
                ' LineInput drops the line break, so 2 is added back for CR LF. A file with lines
                ' "ab" and "cde" and CRLF endings is 9 bytes long, and 4 + 5 = 9 matches. LF-only
                ' endings or a missing final break give a different sum.
                FileSizeD = FileSizeD + Len(s) + 2
                Select Case verarbeitungsart
                    Case 1
                        insert_data_host(s)
                    Case 2
                        insert_data_zv(s)
                    Case 3
                        insert_data_uvm(s)
                    Case 4
                        insert_data_bl(s)
                    Case 5
                        insert_data_zv(s)
                End Select
                TotalImport = TotalImport + 1
                ' zz is not reset here; Verarbeiten sets zz and zzz to 0 before calling this
                ' method.
                zz = zz + 1

                If zz > 9999 Then
                    zzz = zzz + 1
                    zz = 0

                    Console.WriteLine(Now & Str(zzz * 10000))
                    m_Log.Log(Now & Str(zzz * 10000), Common.Common.JournalEntryType.Information)
                End If
            Loop
            FileClose(1)
            Select Case verarbeitungsart
                Case 1
                    s = "HOST'"
                    InsertHost = InsertCounter
                Case 2
                    s = "ZV"
                    InsertZV = InsertCounter
                Case 3
                    s = "UVM"
                    InsertUVM = InsertCounter
                Case 4
                    s = "BL"
                    InsertBL = InsertCounter
                Case 5
                    s = "AZV"
                    InsertAZV = InsertCounter
            End Select
            ' The size check comes first; if it fails, the count check is not reached and the
            ' result is False.
            If FileSizeO <> FileSizeD Then
                Dim s1 As String = "1: " & s & "-Dateiimport beendet - Anzahl Dokumente: " & Str(TotalImport) & " Anzahl Bytes Original: " & Str(FileSizeO) & " Anzahl Bytes verarbeitet: " & Str(FileSizeD)
                m_Log.Log(s1, Common.Common.JournalEntryType.Error)
                log.InsertJournale(s1)
                Return False
            End If
            'Check Number of Anzahl Dokumente there.
            If InsertCounter <> TotalDokumente Then
                ' TotalImport counts lines read, but InsertCounter counts only successful inserts.
                ' If hostindex.ok reports 500 and two inserts fail, 498 is not equal to 500, and
                ' the import returns False.
                m_Log.Log("Anzahl Dokumente eingelesen: " & Str(InsertCounter) & vbCrLf & "Anzahl von COLD gemeldet   : " & Str(TotalDokumente), Common.Common.JournalEntryType.Information)
                Dim s1 As String = "1: " & s & "-Dateiimport fehlerhaft beendet - Anzahl Dokumente: " & Str(InsertCounter) & " Anzahl Bytes Original: " & Str(FileSizeO) & " Anzahl von COLD gemeldet: " & Str(TotalDokumente)
                log.InsertJournale(s1)
                m_Log.Log(s1, Common.Common.JournalEntryType.Error)
                Return False
            End If
            Dim s2 As String = "0: " & s & "-Dateiimport beendet - Anzahl Dokumente: " & Str(TotalImport) & " Verarbeitete Bytes: Input:" & Str(FileSizeO) & " Output:" & Str(FileSizeD)
            log.InsertJournale(s2)
            m_Log.Log(s2, Common.Common.JournalEntryType.Information)
            Return True
        Catch ex As Exception
            ' Reaches here when a line can't be parsed outside an insert routine's own Try, for
            ' example a bad date in a ZV, UVM or BL line. FileSizeD in the message shows how far
            ' reading got before the abort.
            m_Log.Log("Verarbeitung abgebrochen. Fehler bei Import: " & Get_ApplName(verarbeitungsart) & " Originalfile: " & Str(FileSizeO) & " verarbeitet: " & Str(FileSizeD) & vbCrLf & ex.Message & ex.StackTrace, Common.Common.JournalEntryType.Error)
            FileClose(1)
            Return False
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Gives the label for a kind number, used in the import error message, with a placeholder for
    ''' any value outside 1 to 5.
    ''' </summary>
    Private Function Get_ApplName(ByVal verarbeitungsart As Integer) As String
        Select Case verarbeitungsart
            Case 1
                Return "HOST"
            Case 2
                Return "ZV"
            Case 3
                Return "UVM"
            Case 4
                Return "BL"
            Case 5
                Return "AZV"
            Case Else
                Return "-kein ApplName-"
        End Select
    End Function

    ''' <summary>
    ''' Reads a .del file of document identifiers, one per line, and deletes each matching row for
    ''' the kind. Only kinds 1 to 3 have a file name. An empty name or a missing file makes
    ''' File.Exists false, and the method returns True with nothing deleted.
    ''' </summary>
    Private Function Delete_Daten(ByVal verarbeitungsart As Integer) As Boolean
        Select Case verarbeitungsart
            Case 1
                log.InsertJournale("Start gelöschte Host-Dokumente")
            Case 2
                log.InsertJournale("Start gelöschte ZV-Dokumente")
            Case 3
                log.InsertJournale("Start gelöschte UVM-Dokumente")
        End Select

        TotalDelete = 0
        Dim filename As String = ""
        Select Case verarbeitungsart
            Case 1
                filename = Params.Filepfad & "Hostindex.del"
            Case 2
                filename = Params.Filepfad & "ZVindex.del"
            Case 3
                filename = Params.Filepfad & "UVMindex.del"
        End Select
        If Not System.IO.File.Exists(filename) Then
            Return True 'File ist nicht da!
        End If
        Try
            ' Only zz is reset; zzz still holds the import's block count, so the console progress
            ' numbers continue from it.
            zz = 0
            FileOpen(1, filename, OpenMode.Input)
            Do While Not EOF(1)
                s = LineInput(1)
                ' Counts lines read, not rows actually removed, because the delete routines
                ' swallow their own errors.
                TotalDelete = TotalDelete + 1
                Select Case verarbeitungsart
                    Case 1
                        delete_data_host(s)
                    Case 2
                        delete_data_zv(s)
                    Case 3
                        delete_data_uvm(s)
                End Select
                zz = zz + 1
                If zz > 9999 Then
                    zzz = zzz + 1
                    zz = 0
                    Console.WriteLine(Now & Str(zzz * 10000))
                End If
            Loop
            FileClose(1)
            log.InsertJournale("Löschen beendet: " & Str(TotalDelete) & " Dokumente gelöscht")
            m_Log.Log("Löschen beendet: " & Str(TotalDelete) & " Dokumente gelöscht", Common.Common.JournalEntryType.Information)
            Return True
        Catch
            m_Log.Log("EDKB01: ehler Anzahl Dateien eingelesen und gelöscht: " & Str(TotalDelete), Common.Common.JournalEntryType.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Maps fields 1 to 23 of a "{"-split line onto the host object; cc(0), the text before the
    ''' first "{", is ignored. A line with fewer fields, or a date CDate can't parse, is logged and
    ''' skipped without an insert. Both value dates become yyyyMMdd text, which keeps chronological
    ''' order when compared as strings.
    ''' </summary>
    Private Sub insert_data_host(ByVal s As String)
        Dim cc() As String = Split(s, Chr(123), , CompareMethod.Text)
        Try
            hostdata.sMailingProduct = Trim(sstring(cc(1)))
            hostdata.sMailingProductBezeichnung = Trim(sstring(cc(2)))
            hostdata.sPartnernr_inhaber = Trim(sstring(cc(3)))
            hostdata.sPartnernr_zusteller = Trim(sstring(cc(4)))
            hostdata.sVvextern1 = Trim(sstring(cc(5)))
            hostdata.sVvextern2 = Trim(sstring(cc(6)))
            hostdata.sPartnername_inhaber = Trim(sstring(cc(7)))
            hostdata.sPartnername_zusteller = Trim(sstring(cc(8)))
            hostdata.sValutadatum = Format(CDate(Trim(sstring(cc(9)))), "yyyyMMdd")
            hostdata.sValutadatum1 = Format(CDate(Trim(sstring(cc(10)))), "yyyyMMdd")
            hostdata.sValorennr = Trim(sstring(cc(11)))
            hostdata.sEx = Trim(sstring(cc(12)))
            hostdata.sDokumentid = Trim(sstring(cc(13)))
            hostdata.sAnzahlseiten = Trim(sstring(cc(14)))
            hostdata.sNachvollziehbarkeit = Trim(sstring(cc(15)))
            hostdata.sMetatype = Trim(sstring(cc(16)))
            hostdata.sOrdertype1 = Trim(sstring(cc(17)))
            hostdata.sTransactnr = Trim(sstring(cc(18)))
            hostdata.sManr = Trim(sstring(cc(19)))
            hostdata.sBetreffzeile = Trim(sstring(cc(20)))
            hostdata.sXomaDocID = Trim(sstring(cc(21)))
            hostdata.sArchivdatum = Trim(sstring(cc(22)))
            hostdata.sLoadid = Trim(sstring(cc(23)))
            hostdata.sReferenzzeile1 = ""
            hostdata.sReferenzzeile2 = ""
            hostdata.sStandamdatum = ""
            ' The document type number is taken to be the mailing product code.
            hostdata.sDokumenttypnr = hostdata.sMailingProduct
        Catch ex As Exception
            m_Log.Log(ex.Message, Common.Common.JournalEntryType.Error)
            Return
        End Try
        ' Splits a value of 12 or more characters when its 12th character from the end is not a
        ' digit: the last 12 characters become the ISIN and the rest becomes the Valorennr. For
        ' "98765XX0000000001", Valorennr = "98765" and Isin = "XX0000000001". Shorter values, or
        ' ones where that character is a digit, stay whole in Valorennr.
        Try 'Valorenr trennen in valorennr und ISIN
            Dim vnr As String = ""
            Dim isin As String = ""
            Dim s1 As String = ""
            Dim c As String = ""
            hostdata.sValorennr = ""
            hostdata.sIsinnr = ""
            vnr = sstring(cc(11))
            If vnr.Length < 12 Then
                hostdata.sValorennr = vnr
            Else
                s1 = Left(vnr, Len(vnr) - 12)
                isin = Right(vnr, 12)
                c = Left(isin, 1)
                If c <> "1" And c <> "2" And c <> "3" And c <> "4" And c <> "5" And c <> "6" And c <> "7" And c <> "8" And c <> "9" And c <> "0" Then
                    hostdata.sValorennr = s1
                    hostdata.sIsinnr = isin
                Else
                    hostdata.sValorennr = vnr
                End If
            End If
        Catch
            hostdata.sValorennr = sstring(cc(11))
        End Try

        hostdata.daInserttimestamp = Now
        ' Dokumentid is set only here and is used only in error messages; ZV, UVM and BL messages
        ' show whatever value it last held.
        Dokumentid = hostdata.sDokumentid.Value & " Partner: " & hostdata.sPartnername_inhaber.Value

        Try
            hostdata.Insert()
            ' The line is counted as soon as Insert succeeds, so if update_hostdokument then
            ' throws, the error is logged but the count stands.
            InsertCounter = InsertCounter + 1
            update_hostdokument()
        Catch ex As Exception
            m_Log.Log("HOST Import: " & ex.Message, Common.Common.JournalEntryType.Error)
            m_Log.Log("HOST_Import: " & ex.Message & " Dokumentid: " & Dokumentid, Common.Common.JournalEntryType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps one summary row per partner and document type holding the earliest and latest of both
    ''' value dates. If the row exists, each bound is widened only when the new date lies outside
    ''' it, and Update runs only if something changed; otherwise a new row starts with both bounds
    ''' equal to the new dates. The comparisons are string comparisons, which work because the dates
    ''' are yyyyMMdd.
    ''' </summary>
    Private Sub update_hostdokument()
        Dim hostdok As edokadb.cls_host_dokument = New edokadb.cls_host_dokument
        Dim DtMod As Boolean = False
        Dim DtTable As DataTable
        hostdok.cpMainConnectionProvider = conn_edoka
        hostdok.sPartnernr_inhaber = hostdata.sPartnernr_inhaber.Value
        hostdok.sDokumenttypnr = hostdata.sDokumenttypnr.Value
        DtTable = hostdok.SelectOne
        If DtTable.Rows.Count > 0 Then
            If hostdok.sDatumbis.Value < hostdata.sValutadatum.Value Then DtMod = True : hostdok.sDatumbis = hostdata.sValutadatum.Value
            If hostdok.sDatumvon.Value > hostdata.sValutadatum.Value Then DtMod = True : hostdok.sDatumvon = hostdata.sValutadatum.Value
            If hostdok.sDatumbis1.Value < hostdata.sValutadatum1.Value Then DtMod = True : hostdok.sDatumbis1 = hostdata.sValutadatum1.Value
            If hostdok.sDatumvon1.Value > hostdata.sValutadatum1.Value Then DtMod = True : hostdok.sDatumvon1 = hostdata.sValutadatum1.Value
            If DtMod = True Then hostdok.Update()
            Return
        End If
        hostdok.sPartnernr_inhaber = hostdata.sPartnernr_inhaber.Value
        hostdok.sDokumenttypnr = hostdata.sDokumenttypnr.Value
        hostdok.sDatumbis = hostdata.sValutadatum.Value
        hostdok.sDatumvon = hostdata.sValutadatum.Value
        hostdok.sDatumbis1 = hostdata.sValutadatum1.Value
        hostdok.sDatumvon1 = hostdata.sValutadatum1.Value
        hostdok.Insert()

    End Sub

    ''' <summary>
    ''' Each .del line is used as the document id; any failure, including no matching row, is
    ''' silently ignored.
    ''' </summary>
    Private Sub delete_data_host(ByVal s As String)
        Try
            hostdata.sDokumentid = s
            hostdata.SelectOne()
            hostdata.Delete()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Maps fields 1 to 19 onto the ZV object. Only the insert is guarded, so a short line or a bad
    ''' date throws into Daten_Import's Catch and ends the whole import with False.
    ''' </summary>
    Private Sub insert_data_zv(ByVal s As String)
        Dim cc() As String = Split(s, Chr(123), , CompareMethod.Text)
        Dim nrpar00 As String
        Dim betrag As Double

        zvdata.sNRDOT00 = sstring(cc(1))
        zvdata.sBEEAD00 = sstring(cc(2))
        zvdata.sCDVARC00 = sstring(cc(3))
        zvdata.sNRREF00 = sstring(cc(4))
        zvdata.sCDZAH00 = sstring(cc(5))
        zvdata.sNRPCK00 = sstring(cc(6))
        zvdata.sNRBCL00 = sstring(cc(7))
        zvdata.sNEVVG01 = sstring(cc(8))
        zvdata.sNRDOC00 = sstring(cc(9))
        zvdata.sBESAD00 = sstring(cc(10))
        zvdata.sDMVAL00 = sstring(cc(11))
        zvdata.sCDWAEAI = sstring(cc(12))
        zvdata.sBTBET00 = sstring(cc(13))
        ' BTBET00 is stored unchanged and also as an amount divided by 100. Val reads only the
        ' leading number, so "12345" gives 123.45 and "12a" gives 0.12.
        If sstring(cc(13)) = "" Then
            zvdata.fBetrag = 0.0
        Else
            Try
                betrag = Val(sstring(cc(13)))
                betrag = betrag / 100
                zvdata.fBetrag = betrag
            Catch
                betrag = 0
                zvdata.fBetrag = betrag
            End Try
        End If
        ' When DMVAL00 (field 11) is empty, the value date falls back to DMARC00 (field 19).
        If sstring(cc(11)) = "" Then
            zvdata.daValdat = CDate(sstring(cc(19)))
        Else
            zvdata.daValdat = CDate(sstring(cc(11)))
        End If

        nrpar00 = sstring(cc(14))
        ' Pads with zeros on the left to nine characters, so "12345" becomes "000012345"; longer
        ' values are left as they are.
        While Len(nrpar00) < 9
            nrpar00 = "0" & nrpar00
        End While
        zvdata.sNRPAR00 = nrpar00
        zvdata.sNEVVG02 = sstring(cc(15))
        zvdata.sNEVVG00 = sstring(cc(16))
        zvdata.sNRPOS00 = sstring(cc(17))
        zvdata.sNRAUF00 = sstring(cc(18))
        zvdata.sDMARC00 = sstring(cc(19))
        zvdata.daInsertTimestamp = Now
        Try
            zvdata.Insert()
            InsertCounter = InsertCounter + 1
        Catch ex As Exception
            log.InsertJournale("insert_data_zv: " & ex.Message & " Dokumentid: " & Dokumentid)
        End Try
    End Sub

    ''' <summary>
    ''' Calls sp_get_nrpar00 on the ZV connection and reads its integer output. It returns "" when
    ''' the output is 0 or when any error occurs, and otherwise pads it with zeros to nine
    ''' characters. The result is built in the module field s.
    ''' </summary>
    Private Function get_nrpar00_from_vv(ByVal vvnr As String) As String
        Dim oCommand As SqlCommand = New SqlCommand
        With oCommand
            .CommandText = "dbo.sp_get_nrpar00"
            .CommandType = CommandType.StoredProcedure
            .Parameters.Add( _
             New SqlParameter("@nevvg00", SqlDbType.VarChar, 16, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, vvnr))
            .Parameters.Add( _
             New SqlParameter("@nrpar00", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, 0))
            .Connection = conn_zv.scoDBConnection
            Try
                .ExecuteNonQuery()
                s = oCommand.Parameters("@nrpar00").Value
                s = Trim(s)
                If s = "0" Then Return ""
                While Len(s) < 9
                    s = "0" & s
                End While
                Return s
            Catch ex As Exception
                Return ""
            Finally
                .Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Looks up the ZV row by NRDOC00, taken from the .del line, and deletes it; errors are
    ''' swallowed.
    ''' </summary>
    Private Sub delete_data_zv(ByVal s As String)
        Try
            zvdata.sNRDOC00 = s
            zvdata.SelectOne()
            zvdata.Delete()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Maps fields 1 to 6 onto the UVM object; as with ZV, only Insert is guarded, so a parse error
    ''' aborts the import.
    ''' </summary>
    Private Sub insert_data_uvm(ByVal s As String)
        Dim cc() As String = Split(s, Chr(123), , CompareMethod.Text)
        uvmdata.sNRDOT00 = sstring(cc(1))
        uvmdata.sNRDOC00 = sstring(cc(2))
        uvmdata.sNRPAR00 = sstring(cc(3))
        uvmdata.sNRAUF00 = sstring(cc(4))
        uvmdata.sDMERS00 = sstring(cc(5))
        uvmdata.sDMARC00 = sstring(cc(6))
        uvmdata.daInserttimestamp = Now
        Try
            uvmdata.Insert()
            InsertCounter = InsertCounter + 1
        Catch ex As Exception
            log.InsertJournale("UVM_Import: " & ex.Message & " Dokumentid: " & Dokumentid)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as delete_data_zv, keyed on NRDOC00 for the UVM table.
    ''' </summary>
    Private Sub delete_data_uvm(ByVal s As String)
        Try
            uvmdata.sNRDOC00 = s
            uvmdata.SelectOne()
            uvmdata.Delete()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Field 1 fills both Valutadatum and Standamdatum, field 10 is not read, and every new row
    ''' starts with status 0. The date and field parsing is outside the Try, so a bad line aborts
    ''' the import.
    ''' </summary>
    Private Sub insert_data_bl(ByVal s As String)
        Dim cc() As String = Split(s, Chr(123), , CompareMethod.Text)
        bldata.sValutadatum = Format(CDate(Trim(sstring(cc(1)))), "yyyyMMdd")
        bldata.sStandamdatum = Format(CDate(Trim(sstring(cc(1)))), "yyyyMMdd")
        bldata.sPartnernr_inhaber = Trim(sstring(cc(2)))
        bldata.sPartnername_inhaber = Trim(sstring(cc(3)))
        bldata.sMailingProductID = Trim(sstring(cc(4)))
        bldata.sMailingProductBezeichnung = Trim(sstring(cc(5)))
        bldata.sDokumentid = Trim(sstring(cc(6)))
        bldata.sMetaType = Trim(sstring(cc(7)))
        bldata.sOrderType = Trim(sstring(cc(8)))
        bldata.sTransactnr = Trim(sstring(cc(9)))
        bldata.iBl_status = 0
        bldata.sLoadid = Trim(sstring(cc(11)))
        bldata.daInserttimestamp = Now
        Try
            bldata.Insert()
            'hier überprüfen ob Vi oder keiner
            Dim vimanr As Integer
            ' Runs after Insert has succeeded, so if CInt or check_Vi throws, the row is already
            ' stored but the Catch skips InsertCounter, and the count check in Daten_Import then
            ' fails.
            vimanr = check_Vi(CInt(bldata.sPartnernr_inhaber.Value))
            If vimanr > 0 Then
                Send_KubeMail(vimanr, bldata.sDokumentid.Value)
            End If
            InsertCounter = InsertCounter + 1
        Catch ex As Exception
            log.InsertJournale("BL-Import: " & ex.Message & " Dokumentid: " & Dokumentid)
            Console.WriteLine("BL-Import: " & ex.Message & " Dokumentid: " & Dokumentid)
        End Try
    End Sub

    ''' <summary>
    ''' Calls sp_edex_bl_check_vipartner for the partner number and reads two outputs: it returns
    ''' MANR when OK is 0 and returns 0 otherwise. Errors are wrapped and rethrown, so the caller's
    ''' Catch logs them.
    ''' </summary>
    Private Function check_Vi(ByVal nrpar00 As Integer) As Integer
        Dim oCommand As SqlCommand = New SqlCommand
        With oCommand
            .Connection = conn_bl.scoDBConnection
            .CommandText = "dbo.sp_edex_bl_check_vipartner"
            .Parameters.Add( _
            New SqlParameter("@nrPAR00", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, nrpar00))

            .Parameters.Add( _
             New SqlParameter("@OK", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, 0))

            .Parameters.Add( _
             New SqlParameter("@MANR", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, 0))

            .CommandType = CommandType.StoredProcedure
        End With

        Dim dt As DataTable = New DataTable
        Dim dataAdapter As New SqlClient.SqlDataAdapter(oCommand)

        Try
            dataAdapter.Fill(dt)
            ' The output parameters can be read here because Fill has already run the procedure.
            If oCommand.Parameters("@ok").Value = 0 Then
                Return oCommand.Parameters("@manr").Value
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw New System.Exception("EDKB01::check_Vi::" & oCommand.CommandText & "::Error occured." & ex.Message, ex)
        Finally
            oCommand.Dispose()
            dataAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Calls SP_edex_bl_hdmail on the BL connection with the recipient number and document id, and
    ''' returns any rows it selects. Failures are wrapped and rethrown.
    ''' </summary>
    Private Function Send_KubeMail(ByVal empf As Integer, ByVal dokumentid As String) As DataTable
        Dim oCommand As SqlCommand = New SqlCommand
        With oCommand
            .CommandText = "dbo.SP_edex_bl_hdmail"
            .CommandType = CommandType.StoredProcedure
            Dim dt As DataTable = New DataTable
            Dim dataAdapter As New SqlClient.SqlDataAdapter(oCommand)
            .Connection = conn_bl.scoDBConnection
            Try
                ' The adapter was given this same command object, so parameters added now are the
                ' ones Fill sends.
                .Parameters.Add( _
                New SqlParameter("@empfaenger", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, empf))
                .Parameters.Add( _
                 New SqlParameter("@dokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, dokumentid))
                dataAdapter.Fill(dt)
                Return dt
            Catch ex As Exception
                Throw New System.Exception("Dokumenterstellung::Generic_Select::" & oCommand.CommandText + "::Error occured." + ex.Message, ex)
            Finally
                oCommand.Dispose()
                dataAdapter.Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Rename moves the file to the new path. A failure is logged and not rethrown, so the Try
    ''' blocks in Files_Rename never see it.
    ''' </summary>
    Public Sub renamefile(ByVal filename As String, ByVal NEWFILENAME As String)
        Try
            Rename(filename, NEWFILENAME)
            log.InsertJournale("EDOKA-Host-Dokumente: File umbenannt: " & filename & " - " & NEWFILENAME)
        Catch ex As Exception
            m_Log.Log("EDKB01: ehler: " & ex.Message, Common.Common.JournalEntryType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Unwraps one field of the form "value"} as left by splitting on "{". It drops a leading
    ''' quote, cuts trailing characters back to the last "}", removes that brace and a quote before
    ''' it, then trims. For "abc"} the result is abc. A field with no "}" at all shrinks to empty,
    ''' and Left with a negative length then throws.
    ''' </summary>
    Private Function sstring(ByVal s As String) As String
        Dim ss As String = s
        If Left(ss, 1) = Chr(34) Then ss = Right(s, Len(ss) - 1)
        While Right(ss, 1) <> Chr(125)
            ss = Left(ss, Len(ss) - 1)
        End While
        ss = Left(ss, Len(ss) - 1) 'letztes Zeichen abtrennen
        If Right(ss, 1) = Chr(34) Then ss = Left(ss, Len(ss) - 1) 'letztes Zeichen abtrennen
        Return Trim(ss)
    End Function

    ''' <summary>
    ''' Same steps and result as sstring.
    ''' </summary>
    Private Function sstring1(ByVal s As String) As String
        Dim ss As String = s
        If Left(ss, 1) = Chr(34) Then ss = Right(s, Len(ss) - 1)
        While Right(ss, 1) <> Chr(125)
            ss = Left(ss, Len(ss) - 1)
        End While
        ss = Left(ss, Len(ss) - 1) 'letztes Zeichen abtrennen
        If Right(ss, 1) = Chr(34) Then ss = Left(ss, Len(ss) - 1) 'letztes Zeichen abtrennen
        Return Trim(ss)
    End Function

    ''' <summary>
    ''' Adds a yyyyMMddHHmmss prefix, so Hostindex.txt becomes something like 14 digits followed by
    ''' _hostindex.txt. Daten_Import looks only for the fixed name, so a renamed file is not read
    ''' again.
    ''' </summary>
    Private Sub Files_Rename(ByVal verArbeitungsArtNr As Integer)
        Dim dateiname As String = Format(Now, "yyyyMMddHHmmss")
        Select Case verArbeitungsArtNr
            Case 1  'HOST - Dateien
                Try
                    renamefile(Params.Filepfad & "Hostindex.txt", Params.Filepfad & dateiname & "_hostindex.txt")
                Catch
                End Try
            Case 2  'zv
                Try
                    renamefile(Params.Filepfad & "ZVindex.txt", Params.Filepfad & dateiname & "_zvindex.txt")
                Catch
                End Try
            Case 3  'uvm
                Try
                    renamefile(Params.Filepfad & "UVMindex.txt", Params.Filepfad & dateiname & "_uvmindex.txt")
                Catch
                End Try
            Case 4  'BL - Dateien
                Try
                    renamefile(Params.Filepfad & "BLindex.txt", Params.Filepfad & dateiname & "_blindex.txt")
                Catch
                End Try
            Case 5  'AZV - Dateien
                Try
                    renamefile(Params.Filepfad & "AZVindex.txt", Params.Filepfad & dateiname & "_azvindex.txt")
                Catch
                End Try
            Case 6 'Hostindex.ok
                Try
                    renamefile(Params.Filepfad & "hostindex.ok", Params.Filepfad & dateiname & "_hostindex.ok")
                Catch
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Only message 0 builds a subject and body, filled from TotalImport and TotalDelete; any other
    ''' value sends empty text. Both parts are logged first, and a send error is logged and gives
    ''' False.
    ''' </summary>
    Public Function Sendmail(ByVal email As String, ByVal msg As Integer) As Boolean
        Dim mbody As String = ""
        Dim mSubject As String = ""
        Dim mailSender As Common.Common = New Common.Common
        Select Case msg
            Case 0
                mSubject = "EDKB01 - Return 0: Verarbeitung ordnungsgemäss durchgeführt - " & Format(Now, "yyyyMMddHHmmss")
                mbody = "Anzahl Dateien eingelesen und verarbeitet: " & Str(TotalImport) & vbCrLf & "Anzahl Dateien eingelesen und gelöscht   : " & Str(TotalDelete) & vbCrLf & vbCrLf & "Dieses Mail wurde durch den Hob EDKB01 ausgelöst" & vbCrLf & "------------------------------------------------"
        End Select

        m_Log.Log("Mail: " & mSubject, Common.Common.JournalEntryType.Information)
        m_Log.Log("Mail: " & mbody, Common.Common.JournalEntryType.Information)
        Try
            mailSender.SendMail(email, mSubject, mbody)
            Return True
        Catch ex As Exception
            m_Log.Log("EDKB01: ehler: Sendmail: " & ex.Message, Common.Common.JournalEntryType.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Used when m_Log is not available. It appends a timestamp line and the text, creating the
    ''' file if needed, and ignores any error.
    ''' </summary>
    Private Sub WriteLog(ByVal stext As String, ByVal sPfad As String)
        Try
            Dim datei As New System.IO.FileStream(sPfad, System.IO.FileMode.Append)
            Dim dateiWrite As New System.IO.StreamWriter(datei)
            dateiWrite.WriteLine("Fehler: " & Now)
            dateiWrite.WriteLine("Fehlertext:" & stext)
            dateiWrite.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The directory of the entry assembly, with a trailing backslash so a file name can be
    ''' appended directly.
    ''' </summary>
    Public Function ApplicationPath() As String
        Return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly.Location) & "\"
    End Function

    ''' <summary>
    ''' Returns False only when reading args(1) throws, which happens when no argument follows the
    ''' executable path. Otherwise it returns True even after taking the IsNothing branch.
    ''' </summary>
    Private Function CheckArg() As Boolean
        Try
            If IsNothing(args(1)) Then
                m_Log.Log("Pfad zu Config Dateien nicht übergeben.", Common.Common.JournalEntryType.Error)
                m_Log.Ende()
            End If
            Return True
        Catch ex As Exception
            m_Log.Log("Pfad zu Config Dateien nicht übergeben.", Common.Common.JournalEntryType.Error)
            m_Log.Ende()
            Return False
        End Try
    End Function
End Module
