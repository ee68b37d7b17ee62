' Stand-in for the run-time's Rename, which throws PlatformNotSupportedException on this machine.
' A module of the global namespace is found before the project imports, so Module1's call
' reaches this one. It fails when the target exists or the source is missing.
Public Module RuntimeRename
    Public Sub Rename(ByVal OldPath As String, ByVal NewPath As String)
        System.IO.File.Move(OldPath, NewPath)
    End Sub
End Module
