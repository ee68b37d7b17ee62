Imports System.Data.SqlClient
Imports EDKB01.edokadb

''' <summary>
''' BL import, with a mail for each document of a VI partner.
''' </summary>
Public Class BlImportTests
    ''' <summary>
    ''' Builds one BL index line with only the holder partner and the document id varying. The value
    ''' date "2026-06-30" comes back from the table as "20260630".
    ''' </summary>
    Private Shared Function BlLine(ByVal partner As String, ByVal dokumentid As String) As String
        Return ProgramRun.IndexLine("2026-06-30", partner, "Muster", "MP7", "Produkt", dokumentid, "MT", "OT", "42", "-", "L1")
    End Function

    <Fact>
    Public Sub ImportsAndMailsViPartnerDocuments()
        Using run As New ProgramRun()
            ' The fifth line of the OK file carries the BL count. It is 2 here, matching the two
            ' lines of BLindex.txt. The first line must stay "0" for any import to start.
            run.WriteFile("hostindex.ok", "0", "0", "0", "0", "2", "0")
            run.WriteFile("BLindex.txt", BlLine("1001", "B1"), BlLine("3003", "B2"))
            run.Start("BL")

            ' Rows are ordered by document id so that the assertions can index B1 and B2 by
            ' position.
            Dim rows As DataRow() = run.SelectAll(New clsEDEX_BL_Hostdokument()).Rows.Cast(Of DataRow)().OrderBy(Function(r) r("dokumentid")).ToArray()
            Assert.Equal({"B1", "B2"}, rows.Select(Function(r) r("dokumentid").ToString()))
            ' Both date columns hold the same delivered date, reformatted from "2026-06-30" to
            ' "20260630". The new document starts with status "0".
            Assert.Equal({"20260630", "20260630", "0"}, ProgramRun.Fields(rows(0), "valutadatum", "standamdatum", "bl_status"))
            Dim mails As New DataTable()
            ' The adapter opens the closed connection for Fill and closes it again afterwards.
            Using command As New SqlCommand("dbo.[pr_edex_bl_hdmail_SelectAll]", New SqlConnection(run.ConnectionString))
                command.CommandType = CommandType.StoredProcedure
                Using adapter As New SqlDataAdapter(command)
                    adapter.Fill(mails)
                End Using
            End Using
            ' Exactly one mail row is expected: B1 of partner 1001 goes to recipient "501", and B2
            ' of partner 3003 gets no mail.
            Assert.Equal({"501", "B1"}, ProgramRun.Fields(Assert.Single(mails.Rows.Cast(Of DataRow)()), "empfaenger", "dokumentid"))
            ' A successful import renames the index file to fourteen digits followed by
            ' "_blindex.txt".
            Assert.True(run.Renamed("_blindex.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub FailedPartnerCheckFailsTheCount()
        Using run As New ProgramRun()
            ' The seed file replaces the shipped partner table before the first Start, because the
            ' database loads the data folder only when it starts. Partner 1003 is listed with an
            ' empty manr.
            IO.File.WriteAllText(IO.Path.Combine(run.Data, "edex_bl_vipartner.csv"), "nrpar00;manr" & vbLf & "1003;" & vbLf)
            run.WriteFile("hostindex.ok", "0", "0", "0", "0", "1", "0")
            run.WriteFile("BLindex.txt", BlLine("1003", "B1"))
            Dim output As String = run.Start("BL")

            ' The failing partner check names its stored procedure in the output. The run then
            ' ends as a failed import.
            Assert.Contains("BL-Import: EDKB01::check_Vi::dbo.sp_edex_bl_check_vipartner", output)
            Assert.Contains("BL-Dateiimport fehlerhaft beendet", output)
            ' On failure the index file keeps its delivered name; Files already ends with a
            ' separator.
            Assert.True(IO.File.Exists(run.Files & "BLindex.txt"))
        End Using
    End Sub

    ''' <summary>
    ''' A holder of "ABC" is not a number, so the run fails and BLindex.txt stays in place.
    ''' </summary>
    <Fact>
    Public Sub HolderThatIsNoNumberFailsTheCount()
        Using run As New ProgramRun()
            run.WriteFile("hostindex.ok", "0", "0", "0", "0", "1", "0")
            run.WriteFile("BLindex.txt", BlLine("ABC", "B1"))
            Assert.Contains("BL-Dateiimport fehlerhaft beendet", run.Start("BL"))

            Assert.True(IO.File.Exists(run.Files & "BLindex.txt"))
        End Using
    End Sub
End Class
