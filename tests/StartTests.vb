''' <summary>Start gate, target check and language, run as the right-click menu starts the program.</summary>
Public Class StartTests
    Private Const KEY As String = "software\dortedor\officepw"

    <Fact>
    Public Sub RefusesToStartWithoutTheSettingsKey()
        Using box As New Sandbox()
            ' No Install is run, so the settings key is absent, and Refusal expects exit code 1.
            Assert.Equal("The software is not installed correctly." & vbLf & "Please install it again.", box.Refusal("Start check", box.Document("a.docx")))
        End Using
    End Sub

    <Fact>
    Public Sub TrialShowsTheDaysLeftAndEndsAfter14DaysOrWhenTheClockWasTurnedBack()
        Using box As New Sandbox()
            Assert.Equal(0, box.Install())
            Dim doc As String = box.Document("a.docx")
            IO.File.WriteAllText(Path.Combine(box.Home, "OP.log"), "an earlier run")
            box.StartProgram(doc)
            WaitForm("Set/Remove password Ver.", " (Trial: 14 days left)")
            ' The first run sets FirstExecuted to an empty string and LastDate to today.
            Assert.Equal("", box.RegValue("LocalMachine", KEY, "FirstExecuted"))
            Assert.Equal(Sandbox.StoredDate(Today), box.RegValue("LocalMachine", KEY, "LastDate"))
            Assert.StartsWith(ChrW(&HFEFF) & "OfficePW Ver.", IO.File.ReadAllText(Path.Combine(box.Home, "OP.log")))
            ' Quit ends the program, so that its window cannot satisfy the next WaitForm.
            box.Quit()

            ' Started 13 days ago: 14 - 13 = 1 day left, with "day" in the singular.
            box.SetRegValue("LocalMachine", KEY, "Date", Sandbox.StoredDate(Today.AddDays(-13)))
            box.StartProgram(doc)
            WaitForm("Set/Remove password Ver.", " (Trial: 1 day left)")
            box.Quit()

            Const OVER As String = "The trial period has ended. To go on using the software," & vbLf & "please purchase the full version."
            ' 14 - 14 = 0 days left, so the program refuses to start.
            box.SetRegValue("LocalMachine", KEY, "Date", Sandbox.StoredDate(Today.AddDays(-14)))
            Assert.Equal(OVER, box.Refusal("Message", doc))

            box.SetRegValue("LocalMachine", KEY, "Date", Sandbox.StoredDate(Today))
            ' A LastDate after today counts as a clock turned back, even though the trial date is
            ' today.
            box.SetRegValue("LocalMachine", KEY, "LastDate", Sandbox.StoredDate(Today.AddDays(1)))
            Assert.Equal(OVER, box.Refusal("Message", doc))
        End Using
    End Sub

    <Fact>
    Public Sub ChecksTheTargetsAndShowsThem()
        Using box As New Sandbox()
            Assert.Equal(0, box.Install())
            Assert.Equal("No file or folder is specified." & vbLf & "Right-click a file or folder in Explorer and start the program from the menu.", box.Refusal("OfficePw"))
            Dim other As String = box.Document("notes/sub/a.txt")
            ' notes is two levels above a.txt, so the folder holds only a .txt file, one subfolder
            ' down.
            Dim notes As String = Path.GetDirectoryName(Path.GetDirectoryName(other))
            Assert.Equal("No Word, Excel, PowerPoint or PDF file was found." & vbLf & notes, box.Refusal("Message", notes))
            Assert.Equal("This file is not supported." & vbLf & other, box.Refusal("Message", other))
            ' With several unsupported files, the message lists no paths.
            Assert.Equal("None of the selected files is supported.", box.Refusal("Message", other, box.Document("b.txt")))

            ' The upper-case ".DOCX" is still accepted further down.
            Dim doc As String = box.Document("docs/sub/a.DOCX")
            box.StartProgram(Path.Combine(box.Docs, "docs"))
            Assert.True(WaitShown("docs"))
            ' Only a folder target shows the "Include subfolders" option.
            Assert.True(IsShown("Folder:") AndAlso IsShown("Include subfolders"))
            box.Quit()

            box.StartProgram(doc)
            Assert.True(WaitShown("a.DOCX"))
            Assert.True(IsShown("File:") AndAlso Not IsShown("Include subfolders"))
            box.Quit()

            ' One supported file among the targets is enough for the form to open.
            box.StartProgram(doc, other)
            Assert.True(WaitShown("(Multiple files)"))
        End Using
    End Sub

    <Fact>
    Public Sub SpeaksJapaneseForJaJPAndEnglishOtherwise()
        Using box As New Sandbox()
            ' Start passes Lang as both LANG and LC_ALL.
            box.Lang = "ja_JP.UTF-8"
            Dim doc As String = box.Document("a.docx")
            Assert.Equal("ソフトウェアが正しくインストールされていません。" & vbLf & "もう一度インストールしてください。", box.Refusal("起動チェック", doc))
            Assert.Equal(0, box.Install())
            ' 13 days back leaves 1 day, shown in the Japanese title.
            box.SetRegValue("LocalMachine", KEY, "Date", Sandbox.StoredDate(Today.AddDays(-13)))
            box.StartProgram(doc)
            WaitForm("パスワード設定/解除 Ver.", " (試用版 残り1日)")
            ' With no form given, FindWindow matches these captions in any window.
            Assert.True(FindWindow("パスワード:").HasValue AndAlso FindWindow("設定").HasValue)
        End Using
    End Sub
End Class
