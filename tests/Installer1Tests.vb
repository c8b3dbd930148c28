Imports ClsCustomeSetup

Public Class Installer1Tests
    Private Function NewFolder() As String
        ' A random name under the temp path gives each test a fresh, empty folder.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    <Fact>
    Public Sub ExecuteCommandReturnsTheExitCode()
        ' The shell exits with code 3, and that number must come back as the result.
        Assert.Equal(3, Installer1.ExecuteCommand("sh", "-c ""exit 3""", 10000))
    End Sub

    <Fact>
    Public Sub SetDirectoryAccessControlOnAMissingFolderIsFalse()
        ' A folder that does not exist must give False rather than throw.
        Assert.False(New Installer1().SetDirectoryAccessControl(Path.Combine(NewFolder(), "missing")))
    End Sub

    <Fact>
    Public Sub CreateShortCutIntoAMissingFolderIsFalseAndWritesNothing()
        Dim desktop As String = Path.Combine(NewFolder(), "missing")
        Assert.False(New Installer1().CreateShortCut("Full Customize Address Book", desktop, "/x/AddressBook.exe", "/x", "/x/AddressBook.exe", 0))
        ' A failed call must not create the missing desktop folder.
        Assert.False(Directory.Exists(desktop))
    End Sub

    <Fact>
    Public Sub CreateShortCutReplacesAnExistingShortcut()
        Dim desktop As String = NewFolder()
        Dim link As String = Path.Combine(desktop, "Full Customize Address Book.lnk")
        File.WriteAllText(link, "old shortcut")
        Assert.True(New Installer1().CreateShortCut("Full Customize Address Book", desktop, "/x/AddressBook.exe", "/x", "/x/AddressBook.exe", 0))
        ' The old file's text is gone, and its first line is now the target, so the existing
        ' shortcut was replaced.
        Assert.Equal("/x/AddressBook.exe", File.ReadAllLines(link)(0))
    End Sub
End Class
