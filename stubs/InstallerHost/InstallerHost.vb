' Stand-in for Windows Installer, which is not on this machine. It does the installer's part for this
' setup only: where they are missing, it seeds the registry keys that Windows and Office leave
' (HKCR\Directory\shell, HKCR\<ext> with its ProgID, HKCR\<ProgID>\shell), creates the settings key
' as the package's registry table does, then runs CustumAction's Install or Uninstall with an
' InstallContext that holds the /dir= and /langID= parameters.
' Usage: InstallerHost.exe install|uninstall /dir=<folder of OfficePWCom.exe>\ /langID=1041|1033
Imports Microsoft.Win32

Module InstallerHost
    Private ReadOnly ProgIds(,) As String = {{".doc", "Word.Document.8"}, {".docx", "Word.Document.12"}, {".xls", "Excel.Sheet.8"},
                                             {".xlsx", "Excel.Sheet.12"}, {".ppt", "PowerPoint.Show.8"}, {".pptx", "PowerPoint.Show.12"}}

    Function Main(ByVal args() As String) As Integer
        Registry.ClassesRoot.CreateSubKey("Directory\shell").Close()
        For i As Integer = 0 To ProgIds.GetUpperBound(0)
            Using ext As RegistryKey = Registry.ClassesRoot.CreateSubKey(ProgIds(i, 0))
                If CStr(ext.GetValue("")) = "" Then ext.SetValue("", ProgIds(i, 1))
                Registry.ClassesRoot.CreateSubKey(CStr(ext.GetValue("")) & "\shell").Close()
            End Using
        Next
        Registry.LocalMachine.CreateSubKey("Software\DorteDor\OfficePw").Close()

        Dim action As New CustumSetup.CustumAction()
        ' Mono's InstallContext does not parse "/name=value" as Windows Installer hands it on (it keeps
        ' the "/" and lowercases the value), so the parameters are set here.
        action.Context = New Configuration.Install.InstallContext()
        For Each arg As String In args.Skip(1)
            Dim pair() As String = arg.TrimStart("/"c).Split(New Char() {"="c}, 2)
            action.Context.Parameters(pair(0)) = pair(1)
        Next
        Try
            If args(0) = "install" Then
                action.Install(New Hashtable())
            Else
                action.Uninstall(Nothing)
            End If
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try
        Return 0
    End Function
End Module
