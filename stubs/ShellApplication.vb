' Stands in for the Windows Shell's Shell.Application COM object off Windows, with only what UnZip calls.
<ProgId("Shell.Application")>
Public Class ShellApplication
    ' A folder or zip file, found without regard to case; Nothing where the path does not exist.
    Public Function [NameSpace](path As String) As ShellFolder
        Dim full = IO.Path.GetFullPath(path)
        For Each entry In IO.Directory.GetFileSystemEntries(IO.Path.GetDirectoryName(full))
            If String.Equals(entry, full, StringComparison.OrdinalIgnoreCase) Then Return New ShellFolder With {.Path = entry}
        Next
        Return Nothing
    End Function
End Class

Public Class ShellFolder
    Public Path As String

    ' A zip's entries: the zip itself, whose entries CopyHere extracts.
    Public ReadOnly Property Items As ShellFolder
        Get
            Return Me
        End Get
    End Property

    Public Sub CopyHere(items As ShellFolder, options As Integer)
        IO.Compression.ZipFile.ExtractToDirectory(items.Path, Path)
    End Sub
End Class
