''' <summary>
''' Runs the built Setup.exe under mono in a new temporary folder, drives its windows with xdotool,
''' then checks what it wrote there. Install types a choice, clicks the form, waits for the Success!
''' or Failed! box and confirms it. Find polls for that window, and Xdotool runs each command.
''' Expected paths append the Windows-style install and Start Menu paths to the temporary folder.
''' </summary>
Public Class InstallTests
    ''' <summary>
    ''' Four levels above the test output folder, taken as the repository root.
    ''' </summary>
    Shared ReadOnly Repo As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../.."))
    Const Ipath = "C:\Program Files\Xenon\"
    Const Menu = "C:\ProgramData\Microsoft\Windows\Start Menu\Programs\Xenon\XenonScript\"

    <Fact>
    Sub FullInstall()
        ' On Linux a backslash is no separator, so dir is a single folder named "C:\Program
        ' Files\Xenon\" inside the temporary folder.
        Dim root = Install("1"), dir = root & Ipath
        For Each f In {"Xenon32.exe", "rpc.runtimeconfig.json", "xerpc.exe", "rpc.dll", "discord-rpc.dll", "XSCC.exe"}
            ' Each installed file must match its resource byte for byte.
            Assert.Equal(File.ReadAllBytes(Path.Combine(Repo, "src/Resources", f)), File.ReadAllBytes(dir & f))
        Next
        Assert.True(File.Exists(dir & "Runtime/runtime-placeholder.txt"))
        ' The slash after the folder's closing backslash is harmless.
        Assert.True(File.Exists(dir & "/launcher-placeholder.txt"))
        Assert.False(File.Exists(dir & "rpc_launcher.zip"))
        ' The shortcut is text, holding the bare Windows path without the temporary root.
        Assert.Contains("TargetPath=" & Ipath & "Xenon32.exe", File.ReadAllText(root & Menu & "XenonScript.lnk"))
    End Sub

    <Fact>
    Sub CompilerAndRuntimeOnly()
        Dim root = Install("x"), dir = root & Ipath
        Assert.True(File.Exists(dir & "XSCC.exe"))
        Assert.False(File.Exists(dir & "Xenon32.exe"))
        Assert.True(File.Exists(dir & "Runtime/runtime-placeholder.txt"))
        Assert.Contains("TargetPath=" & Ipath & "XSCC.exe", File.ReadAllText(root & Menu & "XSCC.lnk"))
    End Sub

    <Fact>
    Sub WriteErrorStopsInstall()
        ' A directory named XSCC.exe blocks that file's write. Install then waits for Failed!, and
        ' Find throws if it never appears.
        Install("1", "XSCC.exe")
    End Sub

    ' Starts the setup in a new folder, types the choice, presses Install and confirms the message box.
    Private Shared Function Install(choice As String, Optional blocked As String = "") As String
        Dim dir = Directory.CreateTempSubdirectory().FullName
        If blocked <> "" Then Directory.CreateDirectory(dir & "/" & Ipath & blocked)
        Dim setup = Process.Start(New ProcessStartInfo("mono", Path.Combine(Repo, "src/bin/Debug/net48/Setup.exe")) With {.WorkingDirectory = dir})
        Dim form = Find("^Setup")
        Xdotool("windowfocus --sync " & form)
        Xdotool("type " & choice)
        Xdotool($"mousemove --window {form} 40 50 click 1")
        Xdotool("windowfocus --sync " & Find(If(blocked = "", "^Success!$", "^Failed!$")))
        Xdotool("key Return")
        ' Returned with a trailing slash, so paths append directly.
        If Not setup.WaitForExit(20000) Then setup.Kill()
        Return dir & "/"
    End Function

    Private Shared Function Find(name As String) As String
        ' 40 tries 500 ms apart is about 20 seconds.
        For i = 1 To 40
            Dim found = Xdotool($"search --onlyvisible --name ""{name}""")
            If found <> "" Then Return found.Split(vbLf)(0)
            Threading.Thread.Sleep(500)
        Next
        Throw New TimeoutException(name)
    End Function

    Private Shared Function Xdotool(args As String) As String
        Dim p = Process.Start(New ProcessStartInfo("timeout", "10 xdotool " & args) With {.RedirectStandardOutput = True})
        ' Output is read before WaitForExit, so a full pipe can't stall the child.
        Dim output = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return output.Trim()
    End Function
End Class
