' Sets a password on, or clears it from, a batch of Word, Excel, PowerPoint and PDF files, one
' file at a time. On load the form picks its message strings by culture, logs the command line,
' and collects target paths into pFiles through file_check. It then starts TimerFile. Each tick
' takes the file at index pCount, checks with CheckApp that a handler is present, dispatches by
' extension to Word, Excel, PowerPoint or Pdf, and ORs the 0 or 1 result into pError. After the
' last file the form hides, shows either the log in FmError or a completion message, and ends the
' process.
Imports System
Imports System.Threading
Imports Microsoft.Office.Core
Imports Word = Microsoft.Office.Interop.Word
Imports Excel = Microsoft.Office.Interop.Excel
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Reflection
Imports Microsoft.VisualBasic
Imports System.Globalization.CultureInfo
Imports Microsoft.Win32
Imports System.Text.RegularExpressions

Public Class FmExecuting
	''' <summary>
	''' Each automation field is assigned a new instance inside its handler and set back to Nothing
	''' after Quit, so one application instance is used per file.
	''' </summary>
	Dim objWord As Word.Application                    'Word
	Dim objExcel As Excel.Application                  'Excel
	Dim objPp As PowerPoint.Application                'PowerPoint
	''' <summary>
	''' Copied into pPassword on load. It is used both to open the file and, when gMode is True, as
	''' the password the file is saved with.
	''' </summary>
	Public gPassword As String
	''' <summary>
	''' True saves each file with the password; False saves it with an empty password, which removes
	''' protection.
	''' </summary>
	Public gMode As Boolean
	''' <summary>
	''' Set on load from FmMain.pLogFile. Every handler appends to it, and the whole file is read
	''' back for FmError at the end.
	''' </summary>
	Public gLogFile As String = ""

	''' <summary>
	''' Index into pFiles of the file the next tick handles. It is also the count of files already
	''' finished, which is shown in LblPass and the progress bar.
	''' </summary>
	Dim pCount As Integer = 0
	Dim pPassword As String = ""
	''' <summary>
	''' Set only by BtnCancel and read at the start of a tick, so the file in progress always
	''' finishes first.
	''' </summary>
	Dim pCancel As Boolean = False
	''' <summary>
	''' Full paths in the order file_check found them; ticks consume them by index.
	''' </summary>
	Dim pFiles As New ArrayList()
	Dim m_file_con As Integer = 0
	Dim m_correction_value As Integer = 0
	''' <summary>
	''' Bitwise OR of every handler result. Because handlers return 0 or 1, it becomes 1 on the
	''' first failure and stays 1.
	''' </summary>
	Dim pError As Integer = 0
	''' <summary>
	''' Makes the missing-pdftk message box appear once per run, even though each affected PDF is
	''' still logged.
	''' </summary>
	Dim pdftkErrorFlag As Boolean = False

	'----------------------------------------------------------------------
	' Messages
	'----------------------------------------------------------------------
	Private RTITLE As String
	''' <summary>
	''' These strings are filled in FmExecuting_Load and used for the status bar, the log lines and
	''' message boxes.
	''' </summary>
	Private Error3 As String
	Private Error6 As String
	Private IsError As String
	Private IsComplete As String
	Private IsComplete2 As String
	Private NotInstalled_Word As String
	Private NotInstalled_Excel As String
	Private NotInstalled_PP As String
	Private NotInstalled_PDFtk As String
	Private NotFoundPDFtk1 As String
	Private NotFoundPDFtk2 As String
	Private PDFtkURL As String
	Private StopMsg As String
	Private FileNotFound As String
	'----------------------------------------------------------------------
	'End of code
	'----------------------------------------------------------------------

	'----------------------------------------------------------------------
	' Form load
	'----------------------------------------------------------------------
	Private Sub FmExecuting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		'----------------------------------------------------------------------
		' for future language
		'----------------------------------------------------------------------
		If (System.Globalization.CultureInfo.CurrentCulture.ToString() = "ja-JP") Then
			' The ja-JP culture reads the default resource set; every other culture reads
			' Resource_en.
			RTITLE = My.Resources.RTITLE
			Error3 = My.Resources.Error3
			Error6 = My.Resources.Error6
			IsError = My.Resources.IsError
			IsComplete = My.Resources.IsComplete
			IsComplete2 = My.Resources.IsComplete2
			NotInstalled_Word = My.Resources.NotWordInstalled
			NotInstalled_Excel = My.Resources.NotExcelInstalled
			NotInstalled_PP = My.Resources.NotPPInstalled
			NotInstalled_PDFtk = My.Resources.NotPDFtkInstalled
			StopMsg = My.Resources.StopMsg
			NotFoundPDFtk1 = My.Resources.NotFoundPDFtk1
			NotFoundPDFtk2 = My.Resources.NotFoundPDFtk2
			FileNotFound = My.Resources.FileNotFound
		Else
			RTITLE = My.Resources.Resource_en.RTITLE
			Error3 = My.Resources.Resource_en.Error3
			Error6 = My.Resources.Resource_en.Error6
			IsError = My.Resources.Resource_en.IsError
			IsComplete = My.Resources.Resource_en.IsComplete
			IsComplete2 = My.Resources.Resource_en.IsComplete2
			NotInstalled_Word = My.Resources.Resource_en.NotWordInstalled
			NotInstalled_Excel = My.Resources.Resource_en.NotExcelInstalled
			NotInstalled_PP = My.Resources.Resource_en.NotPPInstalled
			NotInstalled_PDFtk = My.Resources.Resource_en.NotPDFtkInstalled
			StopMsg = My.Resources.Resource_en.StopMsg
			NotFoundPDFtk1 = My.Resources.Resource_en.NotFoundPDFtk1
			NotFoundPDFtk2 = My.Resources.Resource_en.NotFoundPDFtk2
			FileNotFound = My.Resources.Resource_en.FileNotFound
		End If
		' Taken from the default resources whatever the culture.
		PDFtkURL = My.Resources.PDFtkURL
		'----------------------------------------------------------------------
		'End of code
		'----------------------------------------------------------------------

		Dim cmds() As String = System.Environment.GetCommandLineArgs()
		Dim str As String = ""
		Dim CurrentDir() As String = Nothing

		For i As Integer = 0 To cmds.Length - 1
			' Joins all arguments with a trailing space for the log, for example "app.exe C:\a.doc
			' ".
			str = str & cmds(i) & " "
		Next
		' A failing log write is swallowed here, so an unusable log path does not stop the form
		' from loading.
		Try
			gLogFile = FmMain.pLogFile
			My.Computer.FileSystem.WriteAllText(gLogFile, "ARGS : " & str & vbCrLf, True)
			My.Computer.FileSystem.WriteAllText(gLogFile, "---" & vbCrLf, True)
		Catch ex As Exception
		End Try

		' With fewer than two entries no target was given, so the process ends with exit code 1.
		If cmds.Length < 2 Then    '実行パス,モード
			Environment.Exit(1)
		End If
		ToolStripStatusLblMessage.Text = "OfficePw Ver." & Application.ProductVersion

		' When the first argument is a folder, only that folder is scanned and any further
		' arguments are ignored. With CbSubFolder checked, subfolder entries go to file_check,
		' which recurses into them; otherwise only files directly in the folder are checked.
		If System.IO.Directory.Exists(cmds(1)) Then
			If FmMain.CbSubFolder.Checked = True Then
				CurrentDir = System.IO.Directory.GetFileSystemEntries(cmds(1))
				For i As Integer = 0 To CurrentDir.Length - 1
					file_check(CurrentDir(i))
				Next
			Else
				CurrentDir = System.IO.Directory.GetFiles(cmds(1))
				For i As Integer = 0 To CurrentDir.Length - 1
					file_check(CurrentDir(i))
				Next
				If pFiles.Count = 0 Then
					MessageBox.Show(Me, Error3 & vbCrLf & Error6, RTITLE, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
					System.Environment.Exit(0)
				End If
			End If
		Else
			' Each argument from index 1 on is checked as a file or folder. A folder named here is
			' scanned recursively whatever CbSubFolder says.
			CurrentDir = cmds
			For j As Integer = 1 To CurrentDir.Length - 1
				file_check(CurrentDir(j))
			Next
		End If
		' Shown without an owner: for a missing argument file_check's Application.Exit has closed this form.
		If pFiles.Count = 0 Then
			' This runs when nothing usable was collected, including the case where every argument
			' had an unsupported extension.
			MessageBox.Show(Error3, RTITLE, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
			System.Environment.Exit(0)
		End If

		pCount = 0
		pPassword = gPassword
		' For 3 files the bar spans 0 to 3, starts at 1, and is then set to pCount after each
		' file.
		ProgressBarPass.Maximum = pFiles.Count
		ProgressBarPass.Minimum = pCount
		ProgressBarPass.Step = 1
		ProgressBarPass.Value = 1
		' Lets the form paint before work starts, since the handlers block the UI thread.
		Application.DoEvents()
		pError = 0

		' Processing begins on the timer so that Load can return and the form can show.
		TimerFile.Start()
	End Sub

	'----------------------------------------------------------------------
	' Exec Word API
	'----------------------------------------------------------------------
	Private Function Word(ByVal mode As Boolean, ByVal filename As String, ByVal password As String)
		Dim doc As Word.Document
		' The result is saved beside the original with a "~wk" prefix, so C:\d\a.doc becomes
		' C:\d\~wka.doc. The original is replaced only after the save succeeds.
		Dim tmpfname As String = IO.Path.GetDirectoryName(filename) & "\~wk" & IO.Path.GetFileName(filename)
		Dim oldfname As String = filename

		Try
			' A COMException here means Word could not be started; the log line then uses
			' NotInstalled_Word.
			objWord = New Word.Application()
		Catch ex As System.Runtime.InteropServices.COMException
			ToolStripStatusLblMessage.Text = IsError & " : " & ex.Message
			My.Computer.FileSystem.WriteAllText(gLogFile, filename & " : " & mode.ToString & NotInstalled_Word & ex.Message & ")" & vbCrLf, True)
			' The UI thread pauses 2.5 seconds so the error stays readable in the status bar.
			System.Threading.Thread.Sleep(2500)
			doc = Nothing
			Return 1
		End Try

		Try
			' The password goes in the fifth position, PasswordDocument, so a protected document
			' can be opened.
			doc = objWord.Documents.Open(filename, Missing.Value, Missing.Value, Missing.Value, password)
			If mode = True Then
				' The fourth SaveAs argument is the open password; an empty string saves the
				' document unprotected.
				doc.SaveAs(tmpfname, , , password, , , False)
			Else
				doc.SaveAs(tmpfname, , , "", , , False)
			End If
			doc.Close()
			doc = Nothing

			oldfname = filename
			'再変換が終わった場合は元ファイルを削除し、新しいファイルに変更する
			If File.Exists(oldfname) Then File.Delete(oldfname)
			' The original is deleted first because MoveFile is called without overwrite, so the
			' temp file takes the original name.
			My.Computer.FileSystem.MoveFile(tmpfname, oldfname)
			ToolStripStatusLblMessage.Text = IsComplete
			My.Computer.FileSystem.WriteAllText(gLogFile, filename & " : " & mode.ToString & " : " & IsComplete & vbCrLf, True)

			objWord.Quit()
			objWord = Nothing
			Return 0
		Catch ex As Exception
			' Any failure after Word starts, such as a wrong password on Open, ends here; Word is
			' still quit and the function returns 1.
			ToolStripStatusLblMessage.Text = IsError & " : " & ex.Message
			My.Computer.FileSystem.WriteAllText(gLogFile, filename & " : " & mode.ToString & " : " & IsError & "(" & ex.Message & ")" & vbCrLf, True)
			System.Threading.Thread.Sleep(2500)
			doc = Nothing
			objWord.Quit()
			objWord = Nothing
			Return 1
		End Try
	End Function

	'----------------------------------------------------------------------
	' Execution Excel API
	'----------------------------------------------------------------------
	Private Function Excel(ByVal mode As Boolean, ByVal filename As String, ByVal password As String)
		Dim xls As Excel.Workbook
		Dim tmpfname As String = IO.Path.GetDirectoryName(filename) & "\~wk" & IO.Path.GetFileName(filename)
		Dim oldfname As String = filename

		Try
			objExcel = New Excel.Application()
		Catch ex As System.Runtime.InteropServices.COMException
			ToolStripStatusLblMessage.Text = IsError & " : " & ex.Message
			My.Computer.FileSystem.WriteAllText(gLogFile, filename & " : " & mode.ToString & NotInstalled_Excel & ex.Message & ")" & vbCrLf, True)
			System.Threading.Thread.Sleep(2500)
			objExcel = Nothing
			Return 1
		End Try

		Try
			' For Workbooks.Open the password is the fifth argument.
			xls = objExcel.Workbooks.Open(filename, , , , password)

			If mode = True Then
				' The third SaveAs argument is the workbook open password, and xlNoChange keeps
				' the access mode unchanged. The steps then follow the same temp-then-replace
				' order as Word.
				xls.SaveAs(tmpfname, , password, , False, , Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange)
			Else
				xls.SaveAs(tmpfname, , "", , False, , Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange)
			End If
			xls.Close()
			xls = Nothing

			oldfname = filename
			'再変換が終わった場合は元ファイルを削除し、新しいファイルに変更する
			If File.Exists(oldfname) Then File.Delete(oldfname)
			My.Computer.FileSystem.MoveFile(tmpfname, oldfname)
			ToolStripStatusLblMessage.Text = IsComplete
			My.Computer.FileSystem.WriteAllText(gLogFile, filename & " : " & mode.ToString & " : " & IsComplete & vbCrLf, True)

			objExcel.Quit()
			objExcel = Nothing
			Return 0
		Catch ex As Exception
			ToolStripStatusLblMessage.Text = IsError & " : " & ex.Message
			My.Computer.FileSystem.WriteAllText(gLogFile, filename & " : " & mode.ToString & " : " & IsError & "(" & ex.Message & ")" & vbCrLf, True)
			System.Threading.Thread.Sleep(2500)
			xls = Nothing
			objExcel.Quit()
			objExcel = Nothing
			Return 1
		End Try
	End Function

	'----------------------------------------------------------------------
	' Execution PowerPoint API
	'----------------------------------------------------------------------
	Private Function PowerPoint(ByVal mode As Boolean, ByVal filename As String, ByVal password As String)
		Dim ppt As PowerPoint.Presentation
		Dim tmpfname As String = IO.Path.GetDirectoryName(filename) & "\~wk" & IO.Path.GetFileName(filename)
		Dim oldfname As String = filename

		Try
			objPp = New PowerPoint.Application()
		Catch ex As System.Runtime.InteropServices.COMException
			ToolStripStatusLblMessage.Text = IsError & " : " & ex.Message
			My.Computer.FileSystem.WriteAllText(gLogFile, filename & " : " & mode.ToString & NotInstalled_PP & ex.Message & ")" & vbCrLf, True)
			System.Threading.Thread.Sleep(2500)
			objPp = Nothing
			Return 1
		End Try

		Try
			'PowerPointは保存するとき、パスワードファイルの時、再度パスワードを入力しないと保存できない
			'クリアするためにダミーのパスワードを渡す
			If password = "" Then
				' This substitution happens before the mode check, so in mode True an empty
				' password is saved as this dummy value.
				password = "dummypassword"
			End If
			' PowerPoint takes the password appended to the path after "::". The file opens
			' editable and without a window.
			ppt = objPp.Presentations.Open(filename & "::" & password, MsoTriState.msoFalse, MsoTriState.msoFalse, MsoTriState.msoFalse)
			If mode = True Then
				' Setting Password to a value protects the presentation on save; setting it to an
				' empty string clears protection.
				ppt.Password = password
			Else
				ppt.Password = ""
			End If
			ppt.SaveAs(tmpfname, Microsoft.Office.Interop.PowerPoint.PpSaveAsFileType.ppSaveAsDefault)
			ppt.Close()
			ppt = Nothing

			oldfname = filename
			'再変換が終わった場合は元ファイルを削除し、新しいファイルに変更する
			If File.Exists(oldfname) Then File.Delete(oldfname)
			My.Computer.FileSystem.MoveFile(tmpfname, oldfname)
			ToolStripStatusLblMessage.Text = IsComplete
			My.Computer.FileSystem.WriteAllText(gLogFile, filename & " : " & mode.ToString & " : " & IsComplete & vbCrLf, True)

			objPp.Quit()
			objPp = Nothing
			Return 0
		Catch ex As Exception
			ToolStripStatusLblMessage.Text = IsError & " : " & ex.Message
			My.Computer.FileSystem.WriteAllText(gLogFile, filename & " : " & mode.ToString & " : " & IsError & "(" & ex.Message & ")" & vbCrLf, True)
			System.Threading.Thread.Sleep(2500)
			ppt = Nothing
			objPp.Quit()
			objPp = Nothing
			Return 1
		End Try
	End Function

	'----------------------------------------------------------------------
	' Execution pdftk
	'----------------------------------------------------------------------
	Private Function Pdf(ByVal mode As Boolean, ByVal filename As String, ByVal password As String)
		Try
			' A missing file returns 1 without a log line.
			If File.Exists(filename) = False Then
				Return 1
			End If
			Dim shortName As String = Path.GetFileName(filename)
			' The original is renamed with a "_temp_OfficePW_" prefix; pdftk reads it and writes
			' its output at the original path.
			Dim tempFilename As String = Path.GetDirectoryName(filename) & "\" & "_temp_OfficePW_" & shortName
			' File.Delete does not fail when the file is absent, so this only clears a leftover
			' from an earlier run.
			File.Delete(tempFilename)
			File.Move(filename, tempFilename)

			Dim p As New System.Diagnostics.Process()
			' The executable is located by the normal process search, which includes PATH;
			' CheckApp looked there beforehand.
			p.StartInfo.FileName = "pdftk.exe"
			p.StartInfo.UseShellExecute = False
			p.StartInfo.CreateNoWindow = True

			'引数で指定したアプリケーションを実行するためのコマンドを生成
			Dim inputPw = " input_pw " & QuoteArg(password)
			' input_pw opens the source. user_pw is added only in mode True, so in mode False the
			' output has no password.
			Dim userPw As String = ""
			If mode Then
				userPw = " user_pw " & QuoteArg(password)
			End If
			' For C:\d\a.pdf, password abc and mode True this gives "C:\d\_temp_OfficePW_a.pdf"
			' input_pw "abc" output "C:\d\a.pdf" user_pw "abc".
			p.StartInfo.Arguments = """" + tempFilename + """" + inputPw + " output " + """" + filename + """" + userPw
			p.Start()
			p.WaitForExit()
			'終了コードを確認
			If p.ExitCode <> 0 Then
				' On a nonzero exit code any output is removed and the renamed original is moved
				' back under its own name.
				File.Delete(filename)
				File.Move(tempFilename, filename)
				ToolStripStatusLblMessage.Text = IsError
				My.Computer.FileSystem.WriteAllText(gLogFile, filename & " : " & mode.ToString & " : " & IsError & vbCrLf, True)
				System.Threading.Thread.Sleep(2500)
				'ファイルを戻す
				Return 1
			ElseIf p.ExitCode = 0 Then
				' On success only the renamed original is removed, leaving pdftk's output in
				' place.
				File.Delete(tempFilename)
				My.Computer.FileSystem.WriteAllText(gLogFile, filename & " : " & mode.ToString & " : " & IsComplete & vbCrLf, True)
			End If

		Catch ex As Exception
			ToolStripStatusLblMessage.Text = IsError & " : " & ex.Message
			My.Computer.FileSystem.WriteAllText(gLogFile, filename & " : " & mode.ToString & " : " & IsError & "(" & ex.Message & ")" & vbCrLf, True)
			Return 1
		End Try
		Return 0
	End Function

	'----------------------------------------------------------------------
	' Quote a command line argument
	'----------------------------------------------------------------------
	Private Function QuoteArg(ByVal value As String) As String
		' Nothing is treated as empty, which yields "".
		If value Is Nothing Then value = ""
		' Backslashes that come before a quote are doubled and the quote is escaped, following
		' Windows argument parsing, so ab"c becomes ab\"c.
		value = Regex.Replace(value, "(\\*)""", "$1$1\""")
		' Trailing backslashes are doubled so they cannot escape the closing quote added next; for
		' example, x\ becomes "x\\".
		value = Regex.Replace(value, "(\\+)$", "$1$1")
		Return """" & value & """"
	End Function

	'----------------------------------------------------------------------
	' Start Timer
	'----------------------------------------------------------------------
	Private Sub TimerFile_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerFile.Tick
		Dim result As Integer = 0

		'----------------------------------------------------------------------
		' Confirm termination at end of processing
		'----------------------------------------------------------------------
		TimerFile.Stop()
		' The timer was stopped just above, so no tick can start while this file is processed or a
		' dialog is open. Answering No continues with the next file.
		If pCancel Then
			If MessageBox.Show(Me, StopMsg, RTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
				Environment.Exit(0)
			End If
		End If

		'----------------------------------------------------------------------
		' Processing start
		'----------------------------------------------------------------------
		pCancel = False
		' Shows the files finished before this one, so the first file shows "0/3".
		LblPass.Text = pCount.ToString & "/" & pFiles.Count.ToString
		Me.TbFile.Text = CStr(pFiles.Item(pCount))
		Application.DoEvents()

		'----------------------------------------------------------------------
		' Judgment for being Word file
		'----------------------------------------------------------------------
		If File.Exists(CStr(pFiles.Item(pCount))) Then
			' And does not short-circuit, so CheckApp runs for each branch tested until one
			' matches. A missing file or unregistered extension leaves result at 0.
			If CheckApp(".doc") And IO.Path.GetExtension(CStr(pFiles.Item(pCount))).ToLower = ".doc" Then
				' The extension is lowercased before comparison, so ".DOC" also matches.
				result = Word(gMode, CStr(pFiles.Item(pCount)), pPassword)

			ElseIf CheckApp(".docx") And IO.Path.GetExtension(CStr(pFiles.Item(pCount))).ToLower = ".docx" Then
				result = Word(gMode, CStr(pFiles.Item(pCount)), pPassword)

			ElseIf CheckApp(".xls") And IO.Path.GetExtension(CStr(pFiles.Item(pCount))).ToLower = ".xls" Then
				result = Excel(gMode, CStr(pFiles.Item(pCount)), pPassword)

			ElseIf CheckApp(".xlsx") And IO.Path.GetExtension(CStr(pFiles.Item(pCount))).ToLower = ".xlsx" Then
				result = Excel(gMode, CStr(pFiles.Item(pCount)), pPassword)

			ElseIf CheckApp(".ppt") And IO.Path.GetExtension(CStr(pFiles.Item(pCount))).ToLower = ".ppt" Then
				result = PowerPoint(gMode, CStr(pFiles.Item(pCount)), pPassword)

			ElseIf CheckApp(".pptx") And IO.Path.GetExtension(CStr(pFiles.Item(pCount))).ToLower = ".pptx" Then
				result = PowerPoint(gMode, CStr(pFiles.Item(pCount)), pPassword)

			ElseIf IO.Path.GetExtension(CStr(pFiles.Item(pCount))).ToLower = ".pdf" Then
				' The extension is tested first here, so CheckApp(".pdf") starts a process only
				' for PDF files.
				If CheckApp(".pdf") Then
					result = Pdf(gMode, CStr(pFiles.Item(pCount)), pPassword)
				Else
					My.Computer.FileSystem.WriteAllText(gLogFile, pFiles.Item(pCount) + " : " + gMode.ToString + NotInstalled_PDFtk + ")" + vbCrLf, True)
					If pdftkErrorFlag = False Then
						MessageBox.Show(NotFoundPDFtk1 + vbCrLf + vbCrLf + NotFoundPDFtk2 + vbCrLf + PDFtkURL + vbCrLf, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
						pdftkErrorFlag = True
					End If
					result = 1
				End If
			End If
		End If

		' Nonzero results accumulate here; a missing file contributes 0.
		pError = pError Or result
		pCount += 1
		' The end is reached once the last index has been handled; with 3 files that happens when
		' pCount becomes 3.
		If pCount > pFiles.Count - 1 Then
			Me.Visible = False
			If pError Then
				With New FmError()
					' Shows the whole log, including the ARGS line from load and anything the file
					' already held.
					.TbError.Text = My.Computer.FileSystem.ReadAllText(gLogFile)
					.ShowDialog(Me)
				End With
			Else
				MessageBox.Show(Me, IsComplete2, RTITLE, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
			End If
			Environment.Exit(0)
		Else
			' Shows the number of files completed, matching pCount.
			ProgressBarPass.Value = pCount
		End If
		TimerFile.Start()
	End Sub
	'----------------------------------------------------------------------
	' キャンセルボタン押下
	'----------------------------------------------------------------------
	Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
		' The flag is only read when the next tick starts.
		pCancel = True
	End Sub

	'-----------------------------------------------------------------------
	' インストール確認
	'-----------------------------------------------------------------------
	Private Function CheckApp(ByVal ext As String)
		' For PDF, "where $path:pdftk" searches the folders in PATH; only exit code 1 counts as
		' not found. Any other code returns True.
		If ext.ToLower = ".pdf" Then
			Dim p As New System.Diagnostics.Process()
			p.StartInfo.FileName = "cmd.exe"
			p.StartInfo.UseShellExecute = False
			p.StartInfo.CreateNoWindow = True
			p.StartInfo.Arguments = "/c where $path:pdftk"
			p.Start()
			p.WaitForExit()
			If p.ExitCode = 1 Then
				Return False
			End If
		Else
			Dim appKey As RegistryKey = Nothing
			Try
				' For Office formats, any HKEY_CLASSES_ROOT subkey named for the extension counts
				' as installed, whichever application it refers to.
				appKey = Registry.ClassesRoot.OpenSubKey(ext)
				If appKey Is Nothing Then
					Return False
				End If
				appKey.Close()
			Catch ex As UnauthorizedAccessException
				' Only access denial is caught; other registry exceptions reach the caller.
				Return False
			End Try
		End If
		Return True
	End Function

	'----------------------------------------------------------------------
	' ファイルを検索してチェックする
	'----------------------------------------------------------------------
	Private Sub file_check(ByVal startdir As String)
		Dim fa As System.IO.FileAttributes
		Dim ext As String = ""
		Try
			' GetAttributes throws when the path does not exist. Application.Exit does not stop
			' the caller's loop, so the remaining arguments are still checked.
			fa = System.IO.File.GetAttributes(startdir)
		Catch
			MessageBox.Show(FileNotFound)
			Application.Exit()
			Exit Sub
		End Try
		If (fa And System.IO.FileAttributes.Directory) <> System.IO.FileAttributes.Directory Then
			'拡張子が対象の場合（ファイルの場合）
			ext = System.IO.Path.GetExtension(startdir)
			' The comparison ignores case, so "Report.PDF" is added, while ".docm" is not.
			If String.Compare(ext, ".doc", True) = 0 Or String.Compare(ext, ".docx", True) = 0 Or String.Compare(ext, ".xls", True) = 0 Or _
			   String.Compare(ext, ".xlsx", True) = 0 Or String.Compare(ext, ".ppt", True) = 0 Or String.Compare(ext, ".pptx", True) = 0 Or _
			   String.Compare(ext, ".pdf", True) = 0 Then
				pFiles.Add(startdir)
			End If
		Else
			'フォルダの場合
			' フォルダ中のすべてのファイルを調べる
			Dim files As String() = System.IO.Directory.GetFiles(startdir)
			' The files in a folder are added before recursing, so a folder's files come ahead of
			' those in its subfolders.
			For Each file As String In files
				'拡張子が対象の場合（ファイルの場合）
				ext = System.IO.Path.GetExtension(file)
				If String.Compare(ext, ".doc", True) = 0 Or String.Compare(ext, ".docx", True) = 0 Or String.Compare(ext, ".xls", True) = 0 Or _
				   String.Compare(ext, ".xlsx", True) = 0 Or String.Compare(ext, ".ppt", True) = 0 Or String.Compare(ext, ".pptx", True) = 0 Or _
				   String.Compare(ext, ".pdf", True) = 0 Then
					pFiles.Add(file)
				End If
			Next file

			'サブフォルダにも同じソース（このプロシージャ）を実行する
			Dim subdirectories As String() = System.IO.Directory.GetDirectories(startdir)
			' Each subfolder goes through the same check, so the whole tree below startdir is
			' collected.
			For Each subdirectory As String In subdirectories
				file_check(subdirectory)
			Next subdirectory
		End If
	End Sub
End Class
