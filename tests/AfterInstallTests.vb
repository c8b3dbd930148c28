Imports Example

' Runs the custom action as its setup does, on a Windows folder and an all-users desktop of its own.
Public Class AfterInstallTests
    ''' <summary>
    ''' Each test object gets its own random folder under the temp path, so the Windows folder,
    ''' desktop and install folder of one test never hold files left by another.
    ''' </summary>
    Private ReadOnly Root As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly Install As String = Path.Combine(Root, "Program Files", "Address Book")
    Private ReadOnly Fonts As String = Path.Combine(Root, "Windows", "fonts")

    Public Sub New()
        Directory.CreateDirectory(Install)
        Directory.CreateDirectory(Fonts)
        Directory.CreateDirectory(Path.Combine(Root, "Desktop"))
        File.WriteAllText(Path.Combine(Install, "AddressBook.exe"), "exe")
        ' These process-wide variables point the Windows folder at Root\Windows and the public and
        ' all-users profiles at Root, which is where the assertions look for the font and for
        ' Root\Desktop.
        Environment.SetEnvironmentVariable("windir", Path.Combine(Root, "Windows"))
        Environment.SetEnvironmentVariable("PUBLIC", Root)
        Environment.SetEnvironmentVariable("ALLUSERSPROFILE", Root)
    End Sub

    Private Function ShortcutTarget() As String
        Return File.ReadAllLines(Path.Combine(Root, "Desktop", "Full Customize Address Book.lnk"))(0)
    End Function

    <Fact>
    Public Sub InstallsTheFontAndTheDesktopShortcut()
        File.WriteAllText(Path.Combine(Install, "Shruti.ttf"), "new font")
        Program.RunInstall(Install)
        Assert.Equal("new font", File.ReadAllText(Path.Combine(Fonts, "Shruti.ttf")))
        ' The expected target joins the folder with a backslash, e.g. Install &
        ' "\AddressBook.exe".
        Assert.Equal(Install & "\AddressBook.exe", ShortcutTarget())
    End Sub

    <Fact>
    Public Sub WithoutAFontLeavesFontsAloneAndStillMakesTheShortcut()
        Program.RunInstall(Install)
        Assert.Empty(Directory.GetFiles(Fonts))
        Assert.Equal(Install & "\AddressBook.exe", ShortcutTarget())
    End Sub

    <Fact>
    Public Sub BacksTheOldFontUpOnceIntoOldFont()
        File.WriteAllText(Path.Combine(Fonts, "Shruti.ttf"), "old font")
        File.WriteAllText(Path.Combine(Install, "Shruti.ttf"), "new font")
        Program.RunInstall(Install)
        Assert.Equal("new font", File.ReadAllText(Path.Combine(Fonts, "Shruti.ttf")))
        ' A second install with yet another font must not overwrite the backup, so OldFont should
        ' still hold "old font" and not "new font".
        File.WriteAllText(Path.Combine(Install, "Shruti.ttf"), "newer font")
        Program.RunInstall(Install)
        Assert.Equal("newer font", File.ReadAllText(Path.Combine(Fonts, "Shruti.ttf")))
        Assert.Equal("old font", File.ReadAllText(Path.Combine(Install, "OldFont", "Shruti.ttf")))
    End Sub
End Class
