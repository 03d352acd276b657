' Installs a scripting toolset from embedded resources into a fixed Program Files folder, choosing
' a full install or a compiler-only install by the number in a form text box. Main clears and
' recreates the folder, writes the resource bytes, adds Start-menu shortcuts through WScript.Shell
' and unpacks zip archives with UnZip, which uses the module's shared Shell.Application object.
' Both paths show a message and then end the program with End. Errors jump to one handler that
' either resumes at the next step or reports the error and exits.
Imports System.IO.Directory
Imports Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports System
Imports Microsoft.Win32

Module Module1
    Dim ipath As String = "C:\Program Files\Xenon\"
    ''' <summary>
    ''' Created once when the module starts and reused by every UnZip call.
    ''' </summary>
    Dim shObj As Object = CreateObject("Shell.Application")
    Sub Main()
        Form1.Hide()
        ' A failing step stops the install at Failed, but an existing Start-menu folder or a
        ' missing file does not stop the install.
        On Error GoTo Failed
        ' Any earlier install is removed first, so the next check finds no folder and the folder
        ' is rebuilt empty with its Runtime subfolder.
        If My.Computer.FileSystem.DirectoryExists(ipath) = True Then
            My.Computer.FileSystem.DeleteDirectory(ipath, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If
        If My.Computer.FileSystem.DirectoryExists(ipath) = False Then
            MkDir(ipath)
            MkDir(ipath + "Runtime")
        End If
        MkDir("C:\Users\" & Environment.GetEnvironmentVariable("USERNAME") + "\Xenon\")
        ' Val reads leading digits and gives 0 for text without any, so "1" takes the full install
        ' while "", "2" or "abc" fall through to the compiler-only steps below.
        If Val(Form1.TextBox2.Text) = 1 Then
            My.Computer.FileSystem.WriteAllBytes(ipath + "Xenon32.exe", My.Resources.Xenon, False)
            My.Computer.FileSystem.WriteAllBytes(ipath + "rpc.runtimeconfig.json", My.Resources.rpc_runtimeconfig, False)
            My.Computer.FileSystem.WriteAllBytes(ipath + "xerpc.exe", My.Resources.xerpc, False)
            My.Computer.FileSystem.WriteAllBytes(ipath + "rpc.dll", My.Resources.rpc, False)
            My.Computer.FileSystem.WriteAllBytes(ipath + "discord-rpc.dll", My.Resources.discord_rpc, False)
            My.Computer.FileSystem.WriteAllBytes(ipath + "data.zip", My.Resources.data, False)
            My.Computer.FileSystem.WriteAllBytes(ipath + "rpc_launcher.zip", My.Resources.rpc_launcher, False)
            My.Computer.FileSystem.WriteAllBytes(ipath + "XSCC.exe", My.Resources.XenonScript_Command_Line_Compiler, False)
            MkDir("C:\ProgramData\Microsoft\Windows\Start Menu\Programs\Xenon\")
            MkDir("C:\ProgramData\Microsoft\Windows\Start Menu\Programs\Xenon\XenonScript\")

            Dim WshShell = CreateObject("WScript.Shell")

            Dim Shortcut = WshShell.CreateShortcut("C:\ProgramData\Microsoft\Windows\Start Menu\Programs\Xenon\XenonScript\XenonScript.lnk")
            'you can add whatever arguments you wish to launch the application with here
            Shortcut.Arguments = ipath + "Xenon32.exe"
            Shortcut.Description = "XenonScript"
            Shortcut.TargetPath = ipath + "Xenon32.exe"
            ' 1 asks for a normal window when the shortcut is launched.
            Shortcut.WindowStyle = 1
            Shortcut.WorkingDirectory = ipath
            Shortcut.Save()

            ' Data.zip matches the data.zip written above because Windows paths ignore case; its
            ' contents go into Runtime, and the launcher archive goes into the install root.
            UnZip(ipath + "Runtime", ipath + "Data.zip")
            UnZip(ipath, ipath + "rpc_launcher.zip")
            ' Only the extracted contents stay; the archives themselves are removed.
            Kill(ipath + "Data.zip")
            Kill(ipath + "rpc_launcher.zip")


            ' After this message, End stops the program so the compiler-only steps below do not
            ' run as well.
            MsgBox("Installed XenonScript on your device.", MsgBoxStyle.OkOnly, "Success!")
            End
        End If
        MkDir("C:\ProgramData\Microsoft\Windows\Start Menu\Programs\Xenon\")
        MkDir("C:\ProgramData\Microsoft\Windows\Start Menu\Programs\Xenon\XenonScript\")
        My.Computer.FileSystem.WriteAllBytes(ipath + "XSCC.exe", My.Resources.XenonScript_Command_Line_Compiler, False)
        My.Computer.FileSystem.WriteAllBytes(ipath + "data.zip", My.Resources.data, False)

        Dim WshShell1 = CreateObject("WScript.Shell")

        Dim Shortcut1 = WshShell1.CreateShortcut("C:\ProgramData\Microsoft\Windows\Start Menu\Programs\Xenon\XenonScript\XSCC.lnk")
        'you can add whatever arguments you wish to launch the application with here
        Shortcut1.Arguments = ipath + "XSCC.exe"
        Shortcut1.Description = "XSCCr"
        Shortcut1.TargetPath = ipath + "XSCC.exe"
        Shortcut1.WindowStyle = 1
        Shortcut1.WorkingDirectory = ipath
        Shortcut1.Save()

        UnZip(ipath + "Runtime", ipath + "Data.zip")
        UnZip(ipath, ipath + "rpc_launcher.zip")
        Kill(ipath + "Data.zip")
        MsgBox("Installed the XenonScript Command Line Compiler and runtime files on your device.", MsgBoxStyle.OkOnly, "Success!")
        End
Failed:
        ' 53, 91: a missing file or archive; 75 (by text: Mono says 57): the folder exists.
        If Err.Number = 53 Or Err.Number = 91 Or Err.Description = ErrorToString(75) Then Resume Next
        ' Any other error is shown as it stands and stops the install.
        MsgBox(Err.Description, MsgBoxStyle.Critical, "Failed!")
        End
    End Sub

    ''' <summary>
    ''' folder is the destination and zipFile the archive; both must already exist for Shell NameSpace
    ''' to open them.
    ''' </summary>
    Public Sub UnZip(folder, zipFile)
        Dim target = shObj.NameSpace(folder)
        Dim archive = shObj.NameSpace(zipFile)
        ' Option 4 suppresses the Shell progress dialog, and Items copies every entry of the
        ' archive into the target folder.
        target.CopyHere(archive.Items, 4)
    End Sub
End Module
