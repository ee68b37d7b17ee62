' Stand-in for the bank's BMS library (Common.Common): job and entry types, and SendMail, which
' writes the mail to standard output.
Namespace Common
    Public Class Common
        Public Enum JobType
            Export
        End Enum

        Public Enum JournalEntryType
            Information
            Warning
            [Error]
        End Enum

        Public Sub SendMail(ByVal address As String, ByVal subject As String, ByVal body As String)
            Console.WriteLine("Mail to " & address & ": " & subject & Environment.NewLine & body)
        End Sub
    End Class
End Namespace
