' A stand-in for the Windows Script Host shell (WScript.Shell), which has no COM here:
' CreateShortcut gives a shortcut whose Save() writes its values into the file, a line each.
<ProgId("WScript.Shell")>
Public Class WScriptShell
    Public Function CreateShortcut(ByVal path As String) As WScriptShortcut
        Return New WScriptShortcut(path)
    End Function
End Class

Public Class WScriptShortcut
    Private ReadOnly FullName As String
    Public Property TargetPath As String
    Public Property WorkingDirectory As String
    Public Property WindowStyle As Integer
    Public Property IconLocation As String

    Public Sub New(ByVal path As String)
        FullName = path
    End Sub

    Public Sub Save()
        File.WriteAllLines(FullName, {TargetPath, WorkingDirectory, CStr(WindowStyle), IconLocation})
    End Sub
End Class
