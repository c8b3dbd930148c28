Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Configuration.Install

''' <summary>
''' Custom installer action that runs after the setup package has copied its files: it opens up the
''' install folder, swaps in a bundled font and puts a shortcut on the all-users desktop.
''' </summary>
Public Class Installer1
    Inherits System.Configuration.Install.Installer
    ''' <summary>
    ''' ANSI gdi32 entry points that register and unregister a font file for the session; every
    ''' caller here ignores the returned value.
    ''' </summary>
    Private Declare Function AddFontResource Lib "gdi32" Alias _
    "AddFontResourceA" (ByVal lpFileName As String) As Long
    Private Declare Function RemoveFontResource Lib "gdi32" Alias _
    "RemoveFontResourceA" (ByVal lpFileName As String) As Long
    Public Sub New()
        MyBase.New()
        'この呼び出しは Windows コンポーネント デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    ''' <summary>
    ''' Expects the install directory in the "arg1" context parameter and builds every later path
    ''' from it, in this order: grant folder access, replace the Shruti font if one was shipped,
    ''' then create the shortcut.
    ''' </summary>
    Private Sub Installer_AfterInstall(sender As Object, e As System.Configuration.Install.InstallEventArgs) Handles Me.AfterInstall
        Dim oldFontPath As String
        Dim status As Boolean
        Dim ex As Exception
        Dim fontsPath As String

        Dim path As String = Context.Parameters("arg1")
        SetDirectoryAccessControl(path)

        fontsPath = Environment.GetEnvironmentVariable("windir") + "\fonts"
        ' Backup folder lives inside the install directory, e.g. arg1 = C:\App gives
        ' C:\App\OldFont.
        oldFontPath = path + "\OldFont"

        ' Font handling runs only when the package placed Shruti.ttf in the install directory.
        status = My.Computer.FileSystem.FileExists(path + "\Shruti.ttf")
        If status = True Then
            ' Set when backing up or removing the existing system font fails; it stops the later
            ' copy so the system font is left as it was.
            Dim IsFontNotUpdate As Boolean = False
            Try
                status = My.Computer.FileSystem.FileExists(fontsPath + "\Shruti.ttf")
                If status = True Then
                    Try
                        'Backup
                        status = My.Computer.FileSystem.DirectoryExists(oldFontPath)
                        If status = False Then
                            My.Computer.FileSystem.CreateDirectory(oldFontPath)
                            System.Threading.Thread.Sleep(200)
                        End If
                        ' An existing backup is kept, so a repeated install does not replace the
                        ' first saved copy.
                        status = My.Computer.FileSystem.FileExists(oldFontPath + "\Shruti.ttf")
                        If status = False Then
                            My.Computer.FileSystem.CopyFile(fontsPath + "\Shruti.ttf", oldFontPath + "\Shruti.ttf")
                        End If
                    Catch ex
                        IsFontNotUpdate = True
                        ' Rethrown to the outer Catch, which shows the message; the flag stays
                        ' True so no new font is copied.
                        Throw
                    End Try
                    Try
                        System.Threading.Thread.Sleep(200)
                        ' The font is unregistered before the delete so the file can be removed;
                        ' the pauses space out the system calls.
                        RemoveFontResource(fontsPath + "\Shruti.ttf")
                        System.Threading.Thread.Sleep(200)
                        My.Computer.FileSystem.DeleteFile(fontsPath + "\Shruti.ttf")
                        System.Threading.Thread.Sleep(200)
                    Catch ex
                        IsFontNotUpdate = True
                        ' If the delete failed but the file is still there, it is registered again
                        ' so the system keeps a usable font.
                        Try
                            status = My.Computer.FileSystem.FileExists(fontsPath + "\Shruti.ttf")
                            If status Then
                                AddFontResource(fontsPath + "\Shruti.ttf")
                            End If
                        Catch
                        End Try
                        MsgBox(ex.Message)
                    End Try
                End If
            Catch ex
                MsgBox(ex.Message)
            End Try
            Try
                ' Copies with overwrite only when no earlier step failed; this also runs when no
                ' system copy existed at all.
                status = Not IsFontNotUpdate
                If status = True Then
                    My.Computer.FileSystem.CopyFile(path + "\Shruti.ttf", fontsPath + "\Shruti.ttf", True)
                    System.Threading.Thread.Sleep(200)
                    AddFontResource(fontsPath + "\Shruti.ttf")
                    System.Threading.Thread.Sleep(200)
                End If
            Catch ex
                MsgBox(ex.Message)
            End Try

        End If

        ' Target and icon are both AddressBook.exe in the install folder, icon index 0; the
        ' returned flag is ignored.
        CreateShortCut("Full Customize Address Book", "ALLUSERDESKTOP", path & "\AddressBook.exe", path, path & "\AddressBook.exe", 0)

        Try
            If Environment.OSVersion.Version.Major = 5 Then
            End If
        Catch ex
        End Try

    End Sub
    'ExecuteCommand
    Public Shared Function ExecuteCommand(ByVal Command1 As String, ByVal Command2 As String, ByVal Timeout As Int32) As Integer
        ' Starts the command without a window and waits up to Timeout milliseconds; returns the
        ' exit code, or -1 when the process has not exited in time, in which case Close only
        ' releases the handle and the process keeps running.
        Dim sti As New ProcessStartInfo(Command1, Command2)
        sti.CreateNoWindow = True
        sti.UseShellExecute = False
        Dim ExitCode As Int32
        Dim ActualProcess As Process
        ActualProcess = Process.Start(sti)
        If ActualProcess.WaitForExit(Timeout) Then
            ExitCode = ActualProcess.ExitCode
        Else
            ExitCode = -1
        End If
        ActualProcess.Close()
        Return ExitCode
    End Function
    'SetDirectoryAccessControl
    Public Function SetDirectoryAccessControl(ByVal path As String) As Boolean
        ' Adds an Allow rule giving the Everyone group Modify rights, inherited by subdirectories;
        ' any exception yields False instead of propagating.
        Try
            Dim directorySecurity As DirectorySecurity = Directory.GetAccessControl(path)
            Dim SID As SecurityIdentifier = New SecurityIdentifier(WellKnownSidType.WorldSid, Nothing)
            directorySecurity.AddAccessRule(New FileSystemAccessRule(SID, FileSystemRights.Modify, InheritanceFlags.ContainerInherit, PropagationFlags.None, AccessControlType.Allow))
            Directory.SetAccessControl(path, directorySecurity)
            Return True
        Catch ex As Exception

        End Try
        Return False
    End Function
    'CreateShortCut
    Public Function CreateShortCut(ByVal shortcutName As String, ByVal creationDir As String, ByVal targetFullpath As String, ByVal workingDir As String, ByVal iconFile As String, ByVal iconNumber As Integer) As Boolean
        ' Returns True only after the shortcut is saved; any failure, including a missing folder,
        ' yields False.
        Try
            Dim shortcut As Object

            ' "ALLUSERDESKTOP" is a token, not a path: it starts as the current user's desktop and
            ' becomes %ALLUSERSPROFILE%\Desktop on major version 5 or %PUBLIC%\Desktop on 6 and
            ' later.
            If creationDir = "ALLUSERDESKTOP" Then
                creationDir = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                If Environment.OSVersion.Version.Major = 5 Then creationDir = Environment.ExpandEnvironmentVariables("%ALLUSERSPROFILE%") & "\Desktop"
                If Environment.OSVersion.Version.Major >= 6 Then creationDir = Environment.ExpandEnvironmentVariables("%PUBLIC%") & "\Desktop"
            End If

            'creationDir
            If Not Directory.Exists(creationDir) = True Then
                ' A missing folder is not created.
                Return False
            End If
            Try
                ' A shortcut of the same name is removed first; if that delete fails the error is
                ' ignored.
                If My.Computer.FileSystem.FileExists(creationDir & "\" & shortcutName & ".lnk") Then
                    My.Computer.FileSystem.DeleteFile(creationDir & "\" & shortcutName & ".lnk")
                End If
            Catch ex As Exception
            End Try

            ' Late-bound call to the Windows Script Host shell object, so shortcut members are
            ' resolved at run time.
            With CreateObject("WScript.Shell")
                shortcut = .CreateShortcut(creationDir & "\" & shortcutName & ".lnk")
                ' Set the shortcut properties. TargetPath is the only mandatory, everything else can be set or read freely.
                shortcut.TargetPath = targetFullpath
                shortcut.WorkingDirectory = workingDir
                ' WindowStyle 1 opens the target in a normal window.
                shortcut.WindowStyle = 1
                ' Format is "file, index", e.g. "C:\App\AddressBook.exe, 0".
                shortcut.IconLocation = iconFile & ", " & iconNumber
                ' Save the shortcut
                shortcut.Save()
            End With
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
