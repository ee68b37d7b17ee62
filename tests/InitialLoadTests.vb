Imports EDKB01.edokadb

''' <summary>
''' Initial load of every file of a folder, for HOST, ZV and UVM.
''' </summary>
Public Class InitialLoadTests
    ''' <summary>
    ''' Writes each string array as one file, index0.txt, index1.txt and so on, in a folder under
    ''' the run root rather than under files/. Each line ends in CR LF.
    ''' </summary>
    Private Shared Function LoadFolder(ByVal run As ProgramRun, ByVal ParamArray files As String()()) As String
        Dim folder As String = IO.Path.Combine(run.Root, "initial")
        IO.Directory.CreateDirectory(folder)
        For i As Integer = 0 To files.Length - 1
            IO.File.WriteAllText(IO.Path.Combine(folder, "index" & i & ".txt"), String.Concat(files(i).Select(Function(l) l & vbCrLf)))
        Next
        Return folder
    End Function

    ''' <summary>
    ''' Builds a host line that differs only in its document id, which is enough for counting loaded
    ''' rows.
    ''' </summary>
    Private Shared Function HostLine(ByVal dokumentid As String) As String
        Return ProgramRun.IndexLine("MP1", "Produkt", "1001", "1001", "VV1", "VV2", "Muster", "Muster", "2026-01-10", "2026-01-11", "7890", "E", dokumentid, "2", "N", "MT", "OT", "42", "M1", "Betreff", "X1", "2026-01-12", "L1")
    End Function

    <Fact>
    Public Sub HostLoadsEveryFileAndRenamesNone()
        Using run As New ProgramRun()
            Dim folder As String = LoadFolder(run, {HostLine("H1"), HostLine("H2")}, {HostLine("H3")})
            ' The initial load takes the folder as a third argument. It needs no OK file, and the
            ' test writes none.
            run.Start("HOST", "INITIALLOAD", folder)

            ' Three documents arrive from two files (two lines and one), and all three are loaded.
            Assert.Equal(3, run.SelectAll(New clsHost_dokument_import()).Rows.Count)
            ' The closing journal entry carries the total over all files. Note the two spaces
            ' before the number.
            Assert.Contains(run.SelectAll(New clsJournaleintrag()).Rows.Cast(Of DataRow)(), Function(r) r("eintrag").Equals("Ende Initialload - Anzahl Dokumente:  3"))
            ' Initial load leaves every file in the folder under its own name.
            Assert.Equal({"index0.txt", "index1.txt"}, IO.Directory.GetFiles(folder).Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f))
        End Using
    End Sub

    <Fact>
    Public Sub ZvAndUvmLoadTheirFiles()
        Using run As New ProgramRun()
            ' ZV and UVM share one run, so the database is started once and keeps the ZV row while
            ' UVM loads.
            run.Start("ZV", "INITIALLOAD", LoadFolder(run, {ZvImportTests.ZvLine("Z1", "2026-04-15", "100", "1")}))
            Assert.Equal("Z1", Assert.Single(run.SelectAll(New clsZVBelege_import()).Rows.Cast(Of DataRow)())("NRDOC00").ToString())
            ' The folder is removed and rebuilt so that the UVM load reads only UVM lines.
            IO.Directory.Delete(IO.Path.Combine(run.Root, "initial"), True)
            run.Start("UVM", "INITIALLOAD", LoadFolder(run, {UvmImportTests.UvmLine("U1")}))
            Assert.Equal("U1", Assert.Single(run.SelectAll(New clsUvm_import()).Rows.Cast(Of DataRow)())("NRDOC00").ToString())
        End Using
    End Sub
End Class
