Imports EDKB01.edokadb

''' <summary>
''' HOST import, and the checks it rests on.
''' </summary>
Public Class HostImportTests
    ''' <summary>
    ''' The partner fills both partner fields. The two value dates, the valor and the document id
    ''' vary per line, and every other field is fixed.
    ''' </summary>
    Private Shared Function HostLine(ByVal partner As String, ByVal valuta As String, ByVal valuta1 As String, ByVal valor As String, ByVal dokumentid As String) As String
        Return ProgramRun.IndexLine("MP1", "Produkt", partner, partner, "VV1", "VV2", "Muster", "Muster", valuta, valuta1, valor, "E", dokumentid, "2", "N", "MT", "OT", "42", "M1", "Betreff", "X1", "2026-01-12", "L1")
    End Function

    ''' <summary>
    ''' The OK file carries okFirstLine as its first line and the host count as its second. The
    ''' three index lines are followed by a delete file that names DOC3.
    ''' </summary>
    Private Shared Sub Deliver(ByVal run As ProgramRun, ByVal okFirstLine As String, ByVal hostCount As Integer)
        run.WriteFile("hostindex.ok", okFirstLine, hostCount.ToString(), "0", "0", "0", "0")
        run.WriteFile("Hostindex.txt",
            HostLine("1001", "2026-01-10", "2026-01-11", "123456CH0012345678", "DOC1"),
            HostLine("1001", "2026-03-01", "2026-03-02", "7890", "DOC2"),
            HostLine("2002", "2026-02-01", "2026-02-02", "555", "DOC3"))
        ' DOC3 is delivered and then listed for deletion. After a good run only DOC1 and DOC2
        ' remain.
        run.WriteFile("Hostindex.del", "DOC3")
    End Sub

    <Fact>
    Public Sub ImportsDeletesAndRenames()
        Using run As New ProgramRun()
            Deliver(run, "0", 3)
            run.Start("HOST")

            Dim rows As DataRow() = run.SelectAll(New clsHost_dokument_import()).Rows.Cast(Of DataRow)().OrderBy(Function(r) r("dokumentid")).ToArray()
            Assert.Equal({"DOC1", "DOC2"}, rows.Select(Function(r) r("dokumentid").ToString()))
            ' The valor "123456CH0012345678" is split into valor number "123456" and ISIN
            ' "CH0012345678". Dates such as "2026-01-10" become "20260110".
            Assert.Equal({"123456", "CH0012345678", "20260110", "20260111", "MP1"}, ProgramRun.Fields(rows(0), "valorennr", "isinnr", "valutadatum", "valutadatum1", "dokumenttypnr"))
            ' A valor with no ISIN part, such as "7890", leaves isinnr empty.
            Assert.Equal({"7890", ""}, ProgramRun.Fields(rows(1), "valorennr", "isinnr"))
            ' Each partner gets one range row in host_dokument. Partner 1001 has DOC1 and DOC2.
            Dim range As DataRow = run.SelectAll(New cls_host_dokument()).Rows.Cast(Of DataRow)().Single(Function(r) r("partnernr_inhaber").Equals("1001"))
            ' The range spans both documents of partner 1001. datumvon is the earlier valuta
            ' 20260110 and datumbis the later 20260301; the second pair gives 20260111 to
            ' 20260302.
            Assert.Equal({"MP1", "20260110", "20260301", "20260111", "20260302"}, ProgramRun.Fields(range, "dokumenttypnr", "datumvon", "datumbis", "datumvon1", "datumbis1"))
            Assert.True(run.Renamed("_hostindex.txt"))
            ' After the rename no file keeps the delivered name.
            Assert.False(IO.File.Exists(run.Files & "Hostindex.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub OkFileNotZeroStopsBeforeImport()
        Using run As New ProgramRun()
            ' A first line of "1" in the OK file stops the run before any line is read. The import
            ' table stays empty and the index file is kept.
            Deliver(run, "1", 3)
            Assert.Contains("Hostindex.ok beinhaltet einen Wert <> 0", run.Start("HOST"))

            Assert.Empty(run.SelectAll(New clsHost_dokument_import()).Rows)
            Assert.True(IO.File.Exists(run.Files & "Hostindex.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub LineWithUnreadableDateIsNotInserted()
        Using run As New ProgramRun()
            run.WriteFile("hostindex.ok", "0", "2", "0", "0", "0", "0")
            ' The count of 2 matches the two lines. The second line carries its value date as
            ' "31.12.2026" rather than "2026-02-01".
            run.WriteFile("Hostindex.txt", HostLine("1001", "2026-01-10", "2026-01-11", "7890", "DOC1"), HostLine("2002", "31.12.2026", "2026-02-02", "555", "DOC2"))
            Assert.Contains("HOST'-Dateiimport fehlerhaft beendet", run.Start("HOST"))

            ' DOC1, before the bad line, stays inserted. DOC2 with the unreadable date is not
            ' inserted, and the file is not renamed.
            Assert.Equal("DOC1", Assert.Single(run.SelectAll(New clsHost_dokument_import()).Rows.Cast(Of DataRow)())("dokumentid").ToString())
            Assert.False(run.Renamed("_hostindex.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub CountMismatchDeletesAndRenamesNothing()
        Using run As New ProgramRun()
            ' The OK file announces 4 documents but only 3 lines are delivered. All lines are
            ' still inserted, yet the run fails.
            Deliver(run, "0", 4)
            Assert.Contains("HOST'-Dateiimport fehlerhaft beendet", run.Start("HOST"))

            ' DOC3 is still present, so the delete file is not applied after a count mismatch.
            Assert.Contains(run.SelectAll(New clsHost_dokument_import()).Rows.Cast(Of DataRow)(), Function(r) r("dokumentid").Equals("DOC3"))
            Assert.True(IO.File.Exists(run.Files & "Hostindex.txt"))
            Assert.False(run.Renamed("_hostindex.txt"))
        End Using
    End Sub
End Class
