Imports EDKB01.edokadb

''' <summary>
''' UVM import into uvm_import.
''' </summary>
Public Class UvmImportTests
    ''' <summary>
    ''' A UVM line with six fields: the document number varies, and the partner "000004711" and both
    ''' dates are fixed.
    ''' </summary>
    Public Shared Function UvmLine(ByVal nrdoc00 As String) As String
        Return ProgramRun.IndexLine("DOT", nrdoc00, "000004711", "AUF", "2026-01-02", "2026-01-03")
    End Function

    <Fact>
    Public Sub UvmImportsDeletesAndRenames()
        Using run As New ProgramRun()
            ' The fourth line of the OK file carries the UVM count. It is 3, matching the three
            ' lines delivered.
            run.WriteFile("hostindex.ok", "0", "0", "0", "3", "0", "0")
            run.WriteFile("UVMindex.txt", UvmLine("U1"), UvmLine("U2"), UvmLine("U3"))
            run.WriteFile("UVMindex.del", "U3")
            run.Start("UVM")

            Dim rows As DataRow() = run.SelectAll(New clsUvm_import()).Rows.Cast(Of DataRow)().OrderBy(Function(r) r("NRDOC00")).ToArray()
            Assert.Equal({"U1", "U2"}, rows.Select(Function(r) r("NRDOC00").ToString()))
            ' Unlike the host import, both dates are stored as delivered, "2026-01-02" and
            ' "2026-01-03", and the partner keeps its leading zeros.
            Assert.Equal({"DOT", "U1", "000004711", "AUF", "2026-01-02", "2026-01-03"}, ProgramRun.Fields(rows(0), "NRDOT00", "NRDOC00", "NRPAR00", "NRAUF00", "DMERS00", "DMARC00"))
            Assert.True(run.Renamed("_uvmindex.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub MissingIndexFileDeletesNothing()
        Using run As New ProgramRun()
            ' The seed row U9 is written before the first Start so that the database loads it.
            IO.File.WriteAllText(IO.Path.Combine(run.Data, "uvm_import.csv"), "NRDOC00;NRDOT00" & vbLf & "U9;DOT" & vbLf)
            run.WriteFile("hostindex.ok", "0", "0", "0", "1", "0", "0")
            run.WriteFile("UVMindex.del", "U9")
            ' Without UVMindex.txt the run stops before the delete file is applied.
            Assert.Contains("UVMindex.txt ist nicht vorhanden", run.Start("UVM"))

            ' U9 survives even though UVMindex.del names it.
            Assert.Equal("U9", Assert.Single(run.SelectAll(New clsUvm_import()).Rows.Cast(Of DataRow)())("NRDOC00").ToString())
        End Using
    End Sub
End Class
