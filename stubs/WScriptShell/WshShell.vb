'Stand-in for Windows Script Host's WScript.Shell: only what the updater calls.
'A shortcut is saved as a small text file that names its target and working folder.

<ProgId("WScript.Shell")>
Public Class WshShell
    Public Function CreateShortcut(path As String) As WshShortcut
        Return New WshShortcut With {.FullName = path}
    End Function
End Class

Public Class WshShortcut
    Friend FullName As String
    Public TargetPath As String
    Public WorkingDirectory As String

    Public Sub Save()
        File.WriteAllLines(FullName, {"TargetPath=" & TargetPath, "WorkingDirectory=" & WorkingDirectory})
    End Sub
End Class
