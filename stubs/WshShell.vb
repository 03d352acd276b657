' Stands in for Windows Script Host's WScript.Shell COM object off Windows, with only what Module1 calls.
<ProgId("WScript.Shell")>
Public Class WshShell
    Public Function CreateShortcut(path As String) As WshShortcut
        Return New WshShortcut With {.Path = path}
    End Function
End Class

Public Class WshShortcut
    Public Path, Arguments, Description, TargetPath, WorkingDirectory As String
    Public WindowStyle As Integer

    ' A text file that lists the values stands in for the binary .lnk format.
    Public Sub Save()
        IO.File.WriteAllLines(Path, {"TargetPath=" & TargetPath, "Arguments=" & Arguments, "Description=" & Description,
            "WindowStyle=" & WindowStyle, "WorkingDirectory=" & WorkingDirectory})
    End Sub
End Class
