''' <summary>Setting and removing passwords through the program's windows, on files made here.</summary>
Public Class PasswordTests
    ''' <summary>
    ''' FmMain appends the product version after this text, and on a trial run a limit text too, so
    ''' the main window's title only begins with it.
    ''' </summary>
    Private Const MAIN As String = "Set/Remove password Ver."

    ''' <summary>
    ''' Every launch goes through the install step first and fails the test unless it returns 0. The
    ''' process is handed back so that callers can check its exit code.
    ''' </summary>
    Private Shared Function Start(ByVal box As Sandbox, ByVal ParamArray args() As String) As Process
        Assert.Equal(0, box.Install())
        Dim p As Process = box.StartProgram(args)
        Return p
    End Function

    ''' <summary>
    ''' When no form is given, the main window is waited for on each call, so the same helper also
    ''' fills the password box of the confirmation dialog.
    ''' </summary>
    Private Shared Sub TypePassword(ByVal password As String, Optional ByVal form As String = Nothing)
        Click("Password:", If(form, WaitForm(MAIN)))
        TypeText(password)
    End Sub

    ''' <summary>
    ''' Follows the order FmMain needs: password, optional subfolder box, Set, then the retyped
    ''' password and OK in the confirmation dialog. A different again takes the mismatch path.
    ''' </summary>
    Private Shared Sub SetPassword(ByVal password As String, ByVal again As String, Optional ByVal subfolders As Boolean = False)
        TypePassword(password)
        If subfolders Then Click("Include subfolders", WaitForm(MAIN))
        Click("Set", WaitForm(MAIN))
        TypePassword(again, WaitForm("Confirm password"))
        Click("OK", "Confirm password")
    End Sub

    ''' <summary>
    ''' Remove opens no confirmation dialog, so nothing follows the click here.
    ''' </summary>
    Private Shared Sub RemovePassword(ByVal password As String, Optional ByVal subfolders As Boolean = False)
        TypePassword(password)
        If subfolders Then Click("Include subfolders", WaitForm(MAIN))
        Click("Remove", WaitForm(MAIN))
    End Sub

    ''' <summary>
    ''' A finished run shows one message, and the process must end with code 0 once that message is
    ''' dismissed.
    ''' </summary>
    Private Shared Sub Completes(ByVal p As Process)
        Assert.Equal("Processing is complete.", MessageText("OfficePw"))
        Click("OK", "OfficePw")
        Assert.Equal(0, Sandbox.ExitCode(p))
    End Sub

    ''' <summary>
    ''' qpdf --requires-password exits with 0 only for a PDF that needs a password. Any other file
    ''' counts as protected when it starts with the OpenPassword= marker line.
    ''' </summary>
    Private Shared Function IsProtected(ByVal file As String) As Boolean
        If file.EndsWith(".pdf") Then Return Sandbox.Tool("qpdf", "--requires-password", file) = 0
        Return IO.File.ReadAllText(file).StartsWith("OpenPassword=")
    End Function

    <Fact>
    Public Sub BlankIsIgnoredAndAMismatchChangesNothing()
        Using box As New Sandbox()
            Dim doc As String = box.Document("a.docx")
            Start(box, doc)
            ' With a blank password BtnSet_Click returns before it opens the confirmation dialog,
            ' so none is there after the pause.
            Click("Set", WaitForm(MAIN))
            Threading.Thread.Sleep(1500)
            Assert.False(FindWindow("Confirm password").HasValue)
            SetPassword("secret", "other")
            Assert.Equal("The passwords do not match.", MessageText("OfficePw"))
            Click("OK", "OfficePw")
            Threading.Thread.Sleep(1500)
            ' On a mismatch FmSamePassword closes with pCancel True, so neither the dialog nor the
            ' processing window stays open, and the file keeps its content.
            Assert.False(FindWindow("Confirm password").HasValue OrElse FindWindow("Processing").HasValue)
            Assert.Equal("content of a.docx", IO.File.ReadAllText(doc))
        End Using
    End Sub

    <Fact>
    Public Sub SetsThenRemovesThePasswordOfEveryKind()
        Using box As New Sandbox()
            ' One file of each kind, three of them in a subfolder that is only reached when
            ' Include subfolders is checked.
            Dim files() As String = {"a.docx", "b.xlsx", "c.pptx", "d.pdf", "sub/e.doc", "sub/f.xls", "sub/g.ppt"}.Select(Function(f) box.Document(f)).ToArray()
            Dim p As Process = Start(box, box.Docs)
            SetPassword("secret", "secret", True)
            Completes(p)
            Assert.All(files, Sub(f) Assert.True(IsProtected(f), f))
            ' No working copy may be left beside the documents after a successful run.
            Assert.Empty(Directory.GetFiles(box.Docs, "*", SearchOption.AllDirectories).Where(Function(f) f.Contains("~wk") OrElse f.Contains("_temp_OfficePW_")))
            Dim log As String = IO.File.ReadAllText(Path.Combine(box.Home, "OP.log"))
            Assert.All(files, Sub(f) Assert.Contains(f & " : True : Completed", log))

            p = box.StartProgram(box.Docs)
            RemovePassword("secret", True)
            Completes(p)
            Assert.All(files, Sub(f) Assert.False(IsProtected(f), f))
            ' After removal the file holds exactly its first content, with the marker line gone.
            Assert.Equal("content of sub/e.doc", IO.File.ReadAllText(files(4)))
        End Using
    End Sub

    <Fact>
    Public Sub TakesSubfoldersOnlyWhenChecked()
        Using box As New Sandbox()
            Dim top As String = box.Document("top/a.docx")
            Dim inner As String = box.Document("top/sub/b.docx")
            ' Without Include subfolders only the folder's own files are changed.
            Dim p As Process = Start(box, Path.GetDirectoryName(top))
            SetPassword("secret", "secret")
            Completes(p)
            Assert.True(IsProtected(top))
            Assert.False(IsProtected(inner))

            box.Document("only/sub/b.docx")
            p = box.StartProgram(Path.Combine(box.Docs, "only"))
            SetPassword("secret", "secret")
            ' Start-up accepts this folder because its scan reaches every subfolder depth, but the
            ' run without subfolders finds nothing, and its message points to the check box. The
            ' process still ends with 0.
            Assert.Equal("No Word, Excel, PowerPoint or PDF file was found." & vbLf & "To include the files in subfolders, check ""Include subfolders"".", MessageText("OfficePw"))
            Click("OK", "OfficePw")
            Assert.Equal(0, Sandbox.ExitCode(p))

            ' The file is gone by the time Set is pressed: the run with subfolders finds none.
            Dim gone As String = box.Document("gone/sub/c.docx")
            p = box.StartProgram(Path.Combine(box.Docs, "gone"))
            ' The start-up scan has already run once this window is up, so deleting the file now
            ' leaves only the later search to miss it.
            WaitForm(MAIN)
            IO.File.Delete(gone)
            SetPassword("secret", "secret", True)
            ' With subfolders already checked, the message carries no hint about the check box.
            Assert.Equal("No Word, Excel, PowerPoint or PDF file was found.", MessageText("OfficePw"))
            Click("OK", "OfficePw")
            Assert.Equal(0, Sandbox.ExitCode(p))
        End Using
    End Sub

    <Fact>
    Public Sub AWrongPasswordLeavesTheFileAsItWasAndShowsTheLog()
        Using box As New Sandbox()
            Dim doc As String = box.Document("a.docx", "OpenPassword=secret" & vbLf)
            Dim pdf As String = box.Document("plain.pdf")
            ' pdftk writes an encrypted copy with the user password secret, and the plain file is
            ' then removed, so b.pdf is the only PDF.
            Assert.Equal(0, Sandbox.Tool("pdftk", pdf, "output", Path.Combine(box.Docs, "b.pdf"), "user_pw", "secret"))
            IO.File.Delete(pdf)
            pdf = Path.Combine(box.Docs, "b.pdf")
            Dim before() As Byte = IO.File.ReadAllBytes(pdf)
            Start(box, box.Docs)
            ' The wrong password fails both files, and the run ends with the error log window
            ' instead of the completion message.
            RemovePassword("wrong")
            WaitForm("Error log")
            Dim log As String = IO.File.ReadAllText(Path.Combine(box.Home, "OP.log"))
            Assert.Contains(doc & " : False : Error(", log)
            ' The Word file's error line goes on with a bracket, while the PDF's line ends right
            ' after Error.
            Assert.Contains(pdf & " : False : Error" & vbCrLf, log)
            Assert.Equal("OpenPassword=secret" & vbLf & "a.docx", IO.File.ReadAllText(doc))
            Assert.Equal(before, IO.File.ReadAllBytes(pdf))
            ' Both files are byte for byte as before, and no other file is left in the folder.
            Assert.Equal({doc, pdf}, Directory.GetFiles(box.Docs).OrderBy(Function(f) f))
        End Using
    End Sub

    <Fact>
    Public Sub TellsOnceWhenPdftkIsMissingAndLogsEachPdf()
        Using box As New Sandbox()
            Dim pdfs() As String = {box.Document("a.pdf"), box.Document("b.pdf")}
            ' A PATH with cmd.exe alone: "where" finds no pdftk.
            Dim tools As String = Path.Combine(box.Root, "tools")
            Directory.CreateDirectory(tools)
            Assert.Equal(0, Sandbox.Tool("ln", "-s", Path.Combine(Sandbox.Tools, "cmd.exe"), tools))
            ' The install step runs with the normal PATH. The narrowed one is set only afterwards.
            Assert.Equal(0, box.Install())
            box.PathVariable = tools
            box.StartProgram(box.Docs)
            SetPassword("secret", "secret")
            ' The notice comes once, in a box with an empty title, although there are two PDFs.
            Assert.Equal("PDFtk was not found. PDF files cannot be processed." & vbLf & vbLf & "To process PDF files, install PDFtk from this site:" & vbLf & "https://www.pdflabs.com/tools/pdftk-the-pdf-toolkit/", MessageText(""))
            Click("OK", "")
            WaitForm("Error log")
            Dim log As String = IO.File.ReadAllText(Path.Combine(box.Home, "OP.log"))
            ' The middle field follows the mode, True when setting, as in the earlier tests, so
            ' the failure shows only in the last field. Each PDF still gets its own line.
            Assert.All(pdfs, Sub(f) Assert.Contains(f & " : True : Error (PDFtk is not installed)", log))
            Assert.All(pdfs, Sub(f) Assert.False(IsProtected(f)))
            ' The first run is ended before the links for pdftk are added to the same tools
            ' folder.
            box.Quit()

            ' pdftk is there but not the Java it runs on: it fails with 127, and each PDF stays as it was.
            For Each link As String In {Path.Combine(Sandbox.Tools, "pdftk.exe"), "/usr/bin/pdftk", "/bin/sh", "/usr/bin/tr"}
                Assert.Equal(0, Sandbox.Tool("ln", "-s", link, tools))
            Next
            box.StartProgram(box.Docs)
            SetPassword("secret", "secret")
            WaitForm("Error log")
            log = IO.File.ReadAllText(Path.Combine(box.Home, "OP.log"))
            Assert.All(pdfs, Sub(f) Assert.Contains(f & " : True : Error" & vbCrLf, log))
            ' A failing pdftk leaves no extra file in the folder.
            Assert.Equal(pdfs, Directory.GetFiles(box.Docs).OrderBy(Function(f) f))
            Assert.All(pdfs, Sub(f) Assert.False(IsProtected(f)))
        End Using
    End Sub

    <Fact>
    Public Sub CancelAsksBetweenFilesAndStopsOnYes()
        Using box As New Sandbox()
            Dim pdfs() As String = Enumerable.Range(1, 12).Select(Function(i) box.Document(i & ".pdf")).ToArray()
            Dim p As Process = Start(box, box.Docs)
            SetPassword("secret", "secret")
            Click("Cancel", WaitForm("Processing"))
            Assert.Equal("Do you want to stop processing?", MessageText("OfficePw"))
            ' done counts the files already protected while the question is open.
            Dim done As Integer = pdfs.Count(AddressOf IsProtected)
            Click("No", "OfficePw")
            Click("Cancel", "Processing")
            Assert.Equal("Do you want to stop processing?", MessageText("OfficePw"))
            ' Answering No lets the run go on, so at least one more file is protected by the time
            ' of the next question.
            Assert.True(pdfs.Count(AddressOf IsProtected) > done, "No answers with the next file")
            Click("Yes", "OfficePw")
            Assert.Equal(0, Sandbox.ExitCode(p))
            ' Yes stops the run with code 0: at least done + 1 files were protected, but never all
            ' twelve.
            Assert.InRange(pdfs.Count(AddressOf IsProtected), done + 1, pdfs.Length - 1)
        End Using
    End Sub
End Class
