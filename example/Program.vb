' Stands for the setup program: hands Installer1 the install folder as its CustomActionData
' /arg1=[TARGETDIR], calls Install, then raises AfterInstall as Mono's installutil does.
Public Module Program
    Public Sub Main(ByVal args() As String)
        RunInstall(args(0))
    End Sub

    Public Sub RunInstall(ByVal installFolder As String)
        Dim installer As New ClsCustomeSetup.Installer1()
        Dim state As New Hashtable()
        installer.Context = New InstallContext()
        installer.Context.Parameters("arg1") = installFolder
        installer.Install(state)
        GetType(Installer).GetMethod("OnAfterInstall", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(installer, {state})
    End Sub
End Module
