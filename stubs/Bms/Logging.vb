' Stand-in for the bank's BMS library (bms.Logging): writes the run's log lines to standard output.
Namespace bms
    Public Class Logging
        Private m_applicationId As Integer
        Private m_jobType As Common.Common.JobType

        Public Sub New(ByVal applicationId As Integer, ByVal jobType As Common.Common.JobType)
            m_applicationId = applicationId
            m_jobType = jobType
        End Sub

        Public Sub Start()
            Console.WriteLine("BMS Start: application " & m_applicationId & " " & m_jobType.ToString())
        End Sub

        Public Sub Log(ByVal message As String)
            Log(message, Common.Common.JournalEntryType.Information)
        End Sub

        Public Sub Log(ByVal message As String, ByVal entryType As Common.Common.JournalEntryType)
            Console.WriteLine("BMS " & entryType.ToString() & ": " & message)
        End Sub

        Public Sub Ende()
            Console.WriteLine("BMS Ende: application " & m_applicationId)
        End Sub
    End Class
End Namespace
