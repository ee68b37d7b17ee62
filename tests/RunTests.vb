Imports EDKB01.edokadb

''' <summary>
''' The run journal of every run, and the wrong use of the command line.
''' </summary>
Public Class RunTests
    <Fact>
    Public Sub WrongUseEndsWithBmsError()
        Using run As New ProgramRun()
            ' An unknown mode argument is reported with the argument as given.
            Assert.Contains("Error: EDKB01: Ungültiger Parameter: XYZ", run.Start("XYZ"))
        End Using
        ' Started with no arguments at all, the program reports the missing settings folder. No
        ' database is needed for this.
        Assert.Contains("Error: Pfad zu Config Dateien nicht übergeben.", ProgramRun.StartBare())
    End Sub

    <Fact>
    Public Sub EveryRunIsJournaled()
        Using run As New ProgramRun()
            ' No OK file is delivered, so the run stops early but is still journaled.
            Dim output As String = run.Start("HOST")

            Assert.Contains("Hostindex.ok ist nicht vorhanden", output)
            Dim journal As DataRow = Assert.Single(run.SelectAll(New clsJournal()).Rows.Cast(Of DataRow)())
            ' The journal's application number 4 comes from ApplicationID=4 in parameters.cfg.
            Assert.Equal(4, journal("applikationnr"))
            Dim entries As DataTable = run.SelectAll(New clsJournaleintrag())
            ' The end entry must belong to that same journal, so the two are matched on journalnr.
            Assert.Contains(entries.Rows.Cast(Of DataRow)(), Function(r) r("eintrag").Equals("Ende COLD-HOST-Import") AndAlso r("journalnr").Equals(journal("journalnr")))
            Dim applikation As clsApplikation = run.Connected(New clsApplikation())
            applikation.iApplikationnr = New SqlTypes.SqlInt32(4)
            applikation.SelectOne()
            ' The run also stamps the last-run date of application 4.
            Assert.False(applikation.daLastrun.IsNull)
        End Using
    End Sub
End Class
