''' <summary>Install and uninstall, through CustumAction as the Windows Installer stand-in runs it.</summary>
Public Class SetupTests
    ''' <summary>
    ''' Settings key under LocalMachine that holds the trial dates; RegFile lowers any key anyway,
    ''' because Mono names its key folders in lower case.
    ''' </summary>
    Private Const KEY As String = "software\dortedor\officepw"
    ''' <summary>
    ''' Expected value of every menu command key: the built program in the test's output folder,
    ''' because Install passes Bin as /dir, followed by the clicked path as a quoted %1.
    ''' </summary>
    Private ReadOnly Command As String = Sandbox.Bin & "OfficePWCom.exe ""%1"""
    Private ReadOnly Progids() As String = {"word.document.8", "word.document.12", "excel.sheet.8", "excel.sheet.12", "powerpoint.show.8", "powerpoint.show.12"}
    ''' <summary>
    ''' Paired with Progids by index; each Japanese caption becomes part of that progid's menu key
    ''' name in the 1041 install.
    ''' </summary>
    Private ReadOnly Captions() As String = {"word文書", "word文書", "excel文書", "excel文書", "powerpoint文書", "powerpoint文書"}

    ''' <summary>
    ''' Install writes one element per menu entry into this file, and uninstall deletes it.
    ''' </summary>
    Private Shared Function MenuRecord(ByVal box As Sandbox) As String
        Return Path.Combine(box.Home, ".local/share/DorteDor/OfficePW/menudat.xml")
    End Function

    <Fact>
    Public Sub InstallAddsTheMenuEntriesAndStartsTheTrialFromToday()
        Using box As New Sandbox()
            Assert.Equal(0, box.Install("1041"))
            ' The stored date is encoded, so it is compared with StoredDate(Today) rather than
            ' with plain text.
            Assert.Equal(Sandbox.StoredDate(Today), box.RegValue("LocalMachine", KEY, "Date"))
            For i As Integer = 0 To Progids.Length - 1
                ' Mono's registry makes the "/" in a caption a nested key.
                Assert.Equal(Command, box.RegValue("ClassesRoot", Progids(i) & "\shell\" & Captions(i) & "のパスワードを設定\解除...\command", ""))
            Next
            Assert.Equal("オフィス文書のパスワードを設定/解除...", box.RegValue("ClassesRoot", "directory\shell\officepw", ""))
            Assert.Equal(Command, box.RegValue("ClassesRoot", "directory\shell\officepw\command", ""))
            ' 7 = the six progid entries plus the folder entry.
            Assert.Equal(7, XElement.Load(MenuRecord(box)).Elements().Count())

            ' A second install, in English, adds English captions and keeps the first install's date.
            box.SetRegValue("LocalMachine", KEY, "Date", Sandbox.StoredDate(Today.AddDays(-3)))
            Assert.Equal(0, box.Install("1033"))
            Assert.Equal(Sandbox.StoredDate(Today.AddDays(-3)), box.RegValue("LocalMachine", KEY, "Date"))
            ' In English, the "/" in "Set/Cancel" also nests keys, and Mono's folder names make
            ' the caption lower case.
            Assert.Equal(Command, box.RegValue("ClassesRoot", "excel.sheet.12\shell\password of excel document set\cancel...\command", ""))
            Assert.Equal("Password of OFFICE document Set/Cancel...", box.RegValue("ClassesRoot", "directory\shell\officepw", ""))

            ' The menu's command starts the program, whose trial counts from the recorded date.
            box.SetRegValue("LocalMachine", KEY, "Date", Sandbox.StoredDate(Today))
            Dim menu As String = box.RegValue("ClassesRoot", "word.document.12\shell\password of word document set\cancel...\command", "")
            ' Dropping the quoted %1 leaves an absolute path, and Path.Combine(Bin, path) returns
            ' an absolute second path as it is, so the menu's own program is the one run.
            box.Start(menu.Replace(" ""%1""", ""), box.Document("a.docx"))
            WaitForm("Set/Remove password Ver.", " (Trial: 14 days left)")
        End Using
    End Sub

    <Fact>
    Public Sub UninstallRemovesEveryRecordedEntryAndKeepsTheDate()
        Using box As New Sandbox()
            Assert.Equal(0, box.Install())
            ' Uninstall gets no /dir, so it has to find its entries from what install recorded.
            Assert.Equal(0, Sandbox.ExitCode(box.Start("InstallerHost.exe", "uninstall", "/langID=1033")))
            For Each progid As String In Progids
                ' The progid's first part gives the English caption, e.g. "excel.sheet.12" makes
                ' "password of excel document set/cancel...".
                Assert.False(Directory.Exists(Path.Combine(box.Root, "reg/ClassesRoot", progid, "shell/password of " & progid.Split("."c)(0) & " document set/cancel...")))
            Next
            Assert.False(Directory.Exists(Path.Combine(box.Root, "reg/ClassesRoot/directory/shell/officepw")))
            Assert.False(IO.File.Exists(MenuRecord(box)))
            Assert.Equal(Sandbox.StoredDate(Today), box.RegValue("LocalMachine", KEY, "Date"))
        End Using
    End Sub

    <Fact>
    Public Sub InstallFailsWhenReginiFails()
        Using box As New Sandbox()
            ' A TEMP folder that is never created makes the regini step fail, as the expected
            ' message shows.
            box.TempFolder = Path.Combine(box.Root, "missing")
            Assert.Equal(1, box.Install())
            ' Output collects only the installer's standard error lines.
            Assert.Contains("レジストリアクセス権限の設定に失敗しました。", box.Output.ToString())
            Assert.Null(box.RegValue("LocalMachine", KEY, "Date"))
            Assert.False(IO.File.Exists(MenuRecord(box)))
        End Using
    End Sub
End Class
