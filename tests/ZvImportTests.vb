Imports EDKB01.edokadb

''' <summary>
''' ZV and AZV import into ZVBelege_import.
''' </summary>
Public Class ZvImportTests
    ''' <summary>
    ''' A ZV line with nineteen fields. The document number, value date, amount and partner vary,
    ''' and the last field is a fixed date "2026-05-31".
    ''' </summary>
    Public Shared Function ZvLine(ByVal nrdoc00 As String, ByVal dmval00 As String, ByVal btbet00 As String, ByVal nrpar00 As String) As String
        Return ProgramRun.IndexLine("DOT", "BEE", "VARC", "REF", "ZAH", "PCK", "BCL", "VVG1", nrdoc00, "BES", dmval00, "CHF", btbet00, nrpar00, "VVG2", "VVG0", "POS", "AUF", "2026-05-31")
    End Function

    <Fact>
    Public Sub ZvImportsDeletesAndRenames()
        Using run As New ProgramRun()
            ' The third line of the OK file carries the ZV count, 3 for three lines.
            run.WriteFile("hostindex.ok", "0", "0", "3", "0", "0", "0")
            run.WriteFile("ZVindex.txt", ZvLine("Z1", "2026-04-15", "12345", "4711"), ZvLine("Z2", "", "500", "123456789"), ZvLine("Z3", "", "1", "1"))
            run.WriteFile("ZVindex.del", "Z3")
            run.Start("ZV")

            Dim rows As DataRow() = run.SelectAll(New clsZVBelege_import()).Rows.Cast(Of DataRow)().OrderBy(Function(r) r("NRDOC00")).ToArray()
            Assert.Equal({"Z1", "Z2"}, rows.Select(Function(r) r("NRDOC00").ToString()))
            ' The amount is read in hundredths: "12345" gives 123.45 and "500" gives 5.0.
            Assert.Equal({123.45, 5.0}, rows.Select(Function(r) CDbl(r("betrag"))))
            ' The partner is left-padded with zeros to nine digits: "4711" gives "000004711", and
            ' "123456789" is kept as it is.
            Assert.Equal({"000004711", "123456789"}, rows.Select(Function(r) r("NRPAR00").ToString()))
            ' Z1 takes its value date 2026-04-15. Z2 has an empty value date and takes the line's
            ' last field, 2026-05-31.
            Assert.Equal({New Date(2026, 4, 15), New Date(2026, 5, 31)}, rows.Select(Function(r) CDate(r("valdat"))))
            Assert.True(run.Renamed("_zvindex.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub AzvImportsIntoTheZvTable()
        Using run As New ProgramRun()
            ' The sixth line of the OK file carries the AZV count.
            run.WriteFile("hostindex.ok", "0", "0", "0", "0", "0", "1")
            run.WriteFile("AZVindex.txt", ZvLine("A1", "2026-04-15", "100", "1"))
            run.Start("AZV")

            ' AZV lines go into the same ZV import table, and the renamed file ends in
            ' "_azvindex.txt".
            Assert.Equal("A1", Assert.Single(run.SelectAll(New clsZVBelege_import()).Rows.Cast(Of DataRow)())("NRDOC00").ToString())
            Assert.True(run.Renamed("_azvindex.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub AzvWithoutItsCountStops()
        Using run As New ProgramRun()
            ' With only five lines the OK file has no AZV count. The run stops, nothing is
            ' imported and the index file is kept.
            run.WriteFile("hostindex.ok", "0", "0", "0", "0", "0")
            run.WriteFile("AZVindex.txt", ZvLine("A1", "2026-04-15", "100", "1"))
            Assert.Contains("keine Anzahl der gelieferten AZV Dokumente", run.Start("AZV"))

            Assert.Empty(run.SelectAll(New clsZVBelege_import()).Rows)
            Assert.True(IO.File.Exists(run.Files & "AZVindex.txt"))
        End Using
    End Sub
End Class
