' Startup form that collects a password and hands it to FmExecuting with a mode flag: True from
' the set button, False from the unset button. Load runs in a fixed order: it picks Japanese or
' English strings by the current culture, recreates the log in My Documents, gates on
' LicenseChecker results, and then scans the command-line targets. check_files, file_check and
' CheckExt share the check_con flag, which turns True once any target has one of the pExt
' extensions. If check_con stays False, the process exits with a message. The set path first asks
' for the password again through FmSamePassword.
Imports System
Imports System.IO
Imports System.Globalization

Public Class FmMain
    Public Declare Function GetCurrentDirectory Lib "kernel32" Alias "GetCurrentDirectoryA" (ByVal CurrentDirSize As Long, ByVal CurrentDir As String) As Long
    '------------------------------------------------------------------------------
    Public Shared sw_ok As Boolean = False
    Public Const CLOG As String = "OP.log"
    Public pInsDir As String = ""
    Public pLogFile As String = ""
    ''' <summary>
    ''' Starts False, and only CheckExt changes it, always to True. check_files reads it after
    ''' scanning to decide whether any supported file was found.
    ''' </summary>
    Public check_con As Boolean = False

    Friend IsInstallNormal As String
    Friend Check As String
    Friend TimeLimit1 As String
    Friend TimeLimit2 As String
    Friend TimeOver1 As String
    Friend TimeOver2 As String
    Friend TimeOver3 As String
    Friend Message As String
    Friend RTITLE As String
    Friend Error1 As String
    Friend Error2 As String
    Friend Error3 As String
    Friend Error4 As String
    Friend Error5 As String
    Friend MultipleSelection As String

    ''' <summary>
    ''' Accepted target extensions, including the leading dot. CheckExt compares against them
    ''' ignoring case, so ".DOCX" also matches.
    ''' </summary>
    Private pExt() As String = New String() {".doc", ".docx", ".xls", ".xlsx", ".ppt", ".pptx", ".pdf"}
    Private Sub FmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim obj As LicenseChecker = New LicenseChecker()
        Dim tmp As Integer
        Dim cont As Integer = 0

        ' Only the exact culture name ja-JP gets the Japanese strings; every other culture name
        ' falls back to English.
        If System.Globalization.CultureInfo.CurrentCulture.ToString() = "ja-JP" Then
            IsInstallNormal = My.Resources.IsInstallNormal
            Check = My.Resources.Check
            TimeLimit1 = My.Resources.TimeLimit1
            TimeLimit2 = My.Resources.TimeLimit2
            TimeOver1 = My.Resources.TimeOver1
            TimeOver2 = My.Resources.TimeOver2
            TimeOver3 = My.Resources.TimeOver3
            Message = My.Resources.Message
            RTITLE = My.Resources.RTITLE
            Error1 = My.Resources.Error1
            Error2 = My.Resources.Error2
            Error3 = My.Resources.Error3
            Error4 = My.Resources.Error4
            Error5 = My.Resources.Error5
            MultipleSelection = My.Resources.MultipleSelection
        Else
            IsInstallNormal = My.Resources.Resource_en.IsInstallNormal
            Check = My.Resources.Resource_en.Check
            TimeLimit1 = My.Resources.Resource_en.TimeLimit1
            TimeLimit2 = My.Resources.Resource_en.TimeLimit2A
            TimeOver1 = My.Resources.Resource_en.TimeOver1
            TimeOver2 = My.Resources.Resource_en.TimeOver2
            TimeOver3 = My.Resources.Resource_en.TimeOver3
            Message = My.Resources.Resource_en.Message
            RTITLE = My.Resources.Resource_en.RTITLE
            Error1 = My.Resources.Resource_en.Error1
            Error2 = My.Resources.Resource_en.Error2
            Error3 = My.Resources.Resource_en.Error3
            Error4 = My.Resources.Resource_en.Error4
            Error5 = My.Resources.Resource_en.Error5
            MultipleSelection = My.Resources.Resource_en.MultipleSelection
        End If

        Text = Text & " Ver." & Application.ProductVersion
        Try
            pInsDir = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            pLogFile = pInsDir + "\" + CLOG
            ' Removes the previous run's log so each start begins a fresh file. WriteAllText with
            ' append True then creates the file when it is absent.
            System.IO.File.Delete(pLogFile)
            My.Computer.FileSystem.WriteAllText(pLogFile, "OfficePW Ver." & Application.ProductVersion & "  LOG [" & Now.ToString() & "]" + vbCrLf, True)
            If obj.check_inst() = False Then
                MessageBox.Show(Me, IsInstallNormal, Check, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                System.Environment.Exit(1)
            End If
        Catch ex As Exception
        End Try
        If obj.check_ok() = True Then
            sw_ok = True
        End If
        ' Without sw_ok, the form continues only when check_time returns 0 and check_lastdate
        ' returns nonzero. In that case tmp, filled by check_time, is shown in the title, e.g.
        ' TimeLimit1 & "5" & TimeLimit2. Every other outcome sets cont to 1, which leads to the
        ' exit below.
        If sw_ok = False Then
            If obj.check_time(tmp) = 0 Then
                cont = 0
                If obj.check_lastdate() = 0 Then
                    cont = 1
                Else
                    ' In English a count of exactly 1 swaps in TimeLimit2B, so the title reads
                    ' TimeLimit1 & "1" & TimeLimit2B.
                    If tmp.ToString() = "1" And System.Globalization.CultureInfo.CurrentCulture.ToString() <> "ja-JP" Then
                        TimeLimit2 = My.Resources.Resource_en.TimeLimit2B
                    End If
                    Text = Text & TimeLimit1 & tmp.ToString & TimeLimit2
                End If
            Else
                cont = 1
            End If
        End If
        ' These two calls run on every start, whichever way the checks above went, and before the
        ' exit decision.
        If (obj.check_boot = 1) Then
            obj.init_boot()
        End If

        obj.last_date()

        If (cont <> 0) Then
            MessageBox.Show(Me, TimeOver1 & TimeOver2 + vbCrLf + TimeOver3, [Message], MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            System.Environment.Exit(1)
        End If

        check_files()

        TbPassword.Focus()
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Close()
    End Sub

    Private Sub BtnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSet.Click
        ' Whitespace-only input counts as empty. The password passed on is trimmed, so leading and
        ' trailing spaces never reach FmExecuting.
        If TbPassword.Text.Trim() = "" Then
            TbPassword.Focus()
            Exit Sub
        End If
        Dim FmSamePassword = New FmSamePassword() With {
                            .pPassword1 = TbPassword.Text,
                            .pPwCheck = CbDispPass.Checked
                            }
        ' Modal. Execution starts only if FmSamePassword leaves pCancel False, which its set
        ' button does only when the retyped password matches.
        FmSamePassword.ShowDialog()

        If Not FmSamePassword.pCancel Then
            Dim FmExecuting = New FmExecuting() With {
                                .gPassword = TbPassword.Text.Trim(),
                                .gMode = True
                                }
            FmExecuting.Show()
            Visible = False
        End If
    End Sub

    Private Sub BtnUnset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUnset.Click
        If TbPassword.Text.Trim() = "" Then
            TbPassword.Focus()
            Exit Sub
        End If

        Dim FmExecuting = New FmExecuting() With {
                            .gPassword = TbPassword.Text.Trim(),
                            .gMode = False
                            }
        ' Unset skips the confirmation dialog and shows FmExecuting owned by this form.
        FmExecuting.Show(Me)
        Visible = False
    End Sub

    Private Sub check_files()
        Dim command() As String = System.Environment.GetCommandLineArgs()

        If command.Length < 2 Then
            MessageBox.Show(Me, Error1 + vbCrLf + Error2, RTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            System.Environment.Exit(1)
        End If

        ' Element 0 of the arguments is the program path, so command(1) is the first target. A
        ' directory there selects folder mode; anything else, including a path that does not
        ' exist, is treated as a list of files.
        If System.IO.Directory.Exists(command(1)) Then
            ' file_check descends into every subfolder here regardless of CbSubFolder, and one
            ' supported file anywhere is enough to continue.
            Dim Directories() As String = System.IO.Directory.GetFileSystemEntries(command(1))
            Dim i As Integer
            For i = 0 To Directories.Length - 1
                file_check(Directories(i))
            Next i

            If check_con = False Then
                MessageBox.Show(Me, Error3 + vbCrLf + command(1), [Message], MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                System.Environment.Exit(1)
            End If

            LblFileName.Visible = False
            LblDirName.Visible = True
            LblDirName.Top = LblFileName.Top
            LblDirName.Left = LblFileName.Left
            CbSubFolder.Visible = True
            LblTbFileName.Text = System.IO.Path.GetFileName(command(1))
        Else
            CbSubFolder.Enabled = False
            Dim i As Integer
            ' The loop starts at 0, so the program path is checked too. For example, args {exe,
            ' report.docx} check ".exe" (no match) and then ".docx" (match), and the label shows
            ' report.docx.
            For i = 0 To command.Length - 1
                CheckExt(System.IO.Path.GetExtension(command(i)))
            Next i

            LblFileName.Visible = True
            LblDirName.Visible = False
            CbSubFolder.Visible = False
            LblTbFileName.Size = New System.Drawing.Size(250, 12)
            ' Exactly one file shows its name. Several files show the MultipleSelection text and
            ' pass if any one of them has a supported extension.
            If command.Length = 2 Then
                If check_con = False Then
                    MessageBox.Show(Me, Error4 + vbCrLf + command(1), [Message], MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Environment.Exit(1)
                End If
                LblTbFileName.Text = System.IO.Path.GetFileName(command(1))
            Else
                If check_con = False Then
                    MessageBox.Show(Me, Error5, [Message], MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    System.Environment.Exit(1)
                End If
                LblTbFileName.Text = MultipleSelection
            End If
        End If
    End Sub

    Private Sub CbDispPass_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CbDispPass.CheckedChanged
        ' Checked masks the text with *, while NullChar turns masking off so the password shows as
        ' typed. FmSamePassword receives this setting through pPwCheck.
        If CbDispPass.Checked Then
            TbPassword.PasswordChar = "*"c
        Else
            TbPassword.PasswordChar = ControlChars.NullChar
        End If
    End Sub

    Private Sub file_check(ByVal startdir As String)
        Dim entry As String
        ' A plain file path is checked directly. A directory has its own files checked first, and
        ' then each subdirectory is recursed into, depth first.
        If (File.GetAttributes(startdir) And FileAttributes.Directory) <> FileAttributes.Directory Then
            CheckExt(System.IO.Path.GetExtension(startdir))
        Else
            For Each entry In Directory.GetFiles(startdir)
                CheckExt(System.IO.Path.GetExtension(entry))
            Next
            For Each entry In Directory.GetDirectories(startdir)
                file_check(entry)
            Next
        End If
    End Sub

    Private Sub CheckExt(ByVal ext As String)
        Dim i As Integer
        For i = 0 To pExt.Length - 1 Step 1
            ' Case-insensitive exact match. The loop does not stop on a match and never clears the
            ' flag, so one hit keeps check_con True for the rest of the run.
            If String.Compare(ext, pExt(i), True) = 0 Then
                check_con = True
            End If
        Next i
    End Sub
End Class
