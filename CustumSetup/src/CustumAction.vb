' This installer custom action runs in two phases. On install, it opens up access to the
' application's machine-wide registry key through regini, writes an encoded first-install date
' there if none exists yet, and adds Explorer context-menu entries that run OfficePWCom.exe on the
' clicked file or folder. Each menu key it creates is recorded in the instMenuPath table, keyed by
' extension or "directory", and written to an XML file under local application data. Uninstall
' reads that file back, deletes every recorded key tree and then removes the file, so the file is
' the only link between the two phases. Both phases choose Japanese captions when langID is 1041
' and finish by calling Environment.Exit(0).
Imports System.Configuration.Install
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports Microsoft.Win32
Imports System.Threading
Imports System.Runtime.InteropServices

''' <summary>
''' RunInstaller(True) lets installer tools such as InstallUtil or a setup project's custom actions
''' find this Installer subclass and call its Install and Uninstall overrides.
''' </summary>
<System.ComponentModel.RunInstaller(True)> Public Class CustumAction
    Inherits System.Configuration.Install.Installer

    Private Const RKEY_WORD2003 As String = ".doc"  'レジストリキー、値：
    Private Const RKEY_WORD2007 As String = ".docx"  'レジストリキー、値：
    Private Const WORDMENU_JP As String = "WORD文書のパスワードを設定/解除..."  'レジストリキー：値
    Private Const WORDMENU_EN As String = "Password of WORD document Set/Cancel..."  'レジストリキー：値
    ''' <summary>
    ''' The caption fields are filled by Install or Uninstall from the langID parameter and stay
    ''' Nothing until one of those runs.
    ''' </summary>
    Private RKEY_WORDMENU As String
    ''' <summary>
    ''' The quoted %1 makes Explorer pass the clicked path as a single argument even when it
    ''' contains spaces; Install builds its own command strings with the install directory in front.
    ''' </summary>
    Private Const RVAL_WORDCOMMAND As String = "OfficePWCom.exe" & " " & """%1""" 'レジストリキー：値
    Private Const RKEY_WORDKEY As String = "word.document"

    Private Const RKEY_EXCEL2003 As String = ".xls"  'レジストリキー、値：
    Private Const RKEY_EXCEL2007 As String = ".xlsx"  'レジストリキー、値：
    Private Const EXCELMENU_JP As String = "EXCEL文書のパスワードを設定/解除..."  'レジストリキー：値
    Private Const EXCELMENU_EN As String = "Password of EXCEL document Set/Cancel..."  'レジストリキー：値
    Private RKEY_EXCELMENU As String
    Private Const RVAL_EXCELCOMMAND As String = "OfficePWCom.exe" & " " & """%1""" 'レジストリキー：値
    Private Const RKEY_EXCELKEY As String = "excel.sheet"

    Private Const RKEY_PP2003 As String = ".ppt"  'レジストリキー、値：
    Private Const RKEY_PP2007 As String = ".pptx"  'レジストリキー、値：
    Private Const PPMENU_JP As String = "POWERPOINT文書のパスワードを設定/解除..."  'レジストリキー：値
    Private Const PPMENU_EN As String = "Password of POWERPOINT document Set/Cancel..."  'レジストリキー：値
    Private RKEY_PPMENU As String
    Private Const RVAL_PPCOMMAND As String = "OfficePWCom.exe" & " " & """%1""" 'レジストリキー：値
    Private Const RKEY_PPKEY As String = "powerpoint.show"

    Private Const RKEY_PDF As String = ".pdf"
    Private Const PDFMENU_JP As String = "PDF文書のパスワードを設定/解除..."
    Private Const PDFMENU_EN As String = "Password of PDF document Set/Cancel..."
    Private RKEY_PDFMENU As String
    Private Const RVAL_PDFCOMMAND As String = "OfficePWCom.exe" & " " & """%1"""
    Private Const RKEY_PDFKEY As String = "acrobat.document"

    Private Const RKEY_DIRTITLE As String = "OfficePw"
    Private Const DIRMENU_JP As String = "オフィス文書のパスワードを設定/解除..."
    Private Const DIRMENU_EN As String = "Password of OFFICE document Set/Cancel..."
    Private RKEY_DIRMENU As String
    Private Const RVAL_DIRCOMMAND As String = "OfficePWCom.exe" & " " & """%1"""
    Private Const RKEY_DIRKEY As String = "Directory"

    ''' <summary>
    ''' This is the pause in milliseconds taken after a caught registry exception, before the method
    ''' carries on.
    ''' </summary>
    Private Const WAITTIME As Integer = 2000

    ''' <summary>
    ''' This field is set from the "dir" parameter, used as the working directory by UpdateReg, and
    ''' concatenated directly before the executable name, so it has to end with a path separator for
    ''' the command path to be valid.
    ''' </summary>
    Private pInsDir As String = ""
    Private Const REGINICOM As String = "regini.exe"
    Private Const REGINIFNAME As String = "FULLACCESS.txt"
    Private Const REGINIFNAME_WOW As String = "FULLACCESS_WOW.txt"

    Public Const NAME_DATE As String = "Date"   'レジストリ名、値の保存場所
    ''' <summary>
    ''' InitDate opens KEY_SET under HKLM first and tries the KEY_SET_WOW path only when the first
    ''' one is missing.
    ''' </summary>
    Public Const KEY_SET As String = "Software\DorteDor\OfficePw"
    Public Const KEY_SET_WOW As String = "Software\WOW6432Node\DorteDor\OfficePw"

    ''' <summary>
    ''' The keys are extensions such as ".docx", or "directory" for folders, and the values are full
    ''' registry names such as "HKEY_CLASSES_ROOT\&lt;ProgID&gt;\shell\&lt;caption&gt;";
    ''' Hashtable.Add throws on a repeated key, so each extension may be added only once per run.
    ''' </summary>
    Private instMenuPath As New Hashtable
    ''' <summary>
    ''' The path resolves to the local application data folder of the user running the installer, so
    ''' Uninstall finds the file only if it resolves to the same folder.
    ''' </summary>
    Private xmlPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\DorteDor\OfficePW\menudat.xml"

    Public Sub New()
    End Sub


    Public Overloads Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
        MyBase.Install(stateSaver)

        Dim dir As String = Context.Parameters("dir")
        ' VB strings have no escapes, so this literal is two backslashes: a value such as
        ' "C:\App\\" is cut to "C:\App\", while a single trailing backslash is kept.
        If Right(dir, 2) = "\\" Then
            dir = Left(dir, dir.Length - 1)
        End If
        ' A langID of 1041 selects the Japanese captions; any other value, or a missing one,
        ' selects the English captions.
        If Context.Parameters("langID") = "1041" Then
            RKEY_WORDMENU = WORDMENU_JP
            RKEY_EXCELMENU = EXCELMENU_JP
            RKEY_PPMENU = PPMENU_JP
            RKEY_DIRMENU = DIRMENU_JP
            RKEY_PDFMENU = PDFMENU_JP
        Else
            RKEY_WORDMENU = WORDMENU_EN
            RKEY_EXCELMENU = EXCELMENU_EN
            RKEY_PPMENU = PPMENU_EN
            RKEY_DIRMENU = DIRMENU_EN
            RKEY_PDFMENU = PDFMENU_EN
        End If

        ' This has to be set before UpdateReg runs, because UpdateReg switches the current
        ' directory to this path.
        pInsDir = dir

        'Reg
        UpdateReg()

        'Date
        InitDate()

        'Menu
        AddMenu(RKEY_WORD2003, RKEY_WORDKEY, RKEY_WORDMENU, pInsDir + "OfficePWCom.exe" & " " & """%1""")
        ' Each AddMenu result is discarded, so a missing association for one extension does not
        ' stop the remaining extensions from being processed.
        AddMenu(RKEY_WORD2007, RKEY_WORDKEY, RKEY_WORDMENU, pInsDir + "OfficePWCom.exe" & " " & """%1""")
        AddMenu(RKEY_EXCEL2003, RKEY_EXCELKEY, RKEY_EXCELMENU, pInsDir + "OfficePWCom.exe" & " " & """%1""")
        AddMenu(RKEY_EXCEL2007, RKEY_EXCELKEY, RKEY_EXCELMENU, pInsDir + "OfficePWCom.exe" & " " & """%1""")
        AddMenu(RKEY_PP2003, RKEY_PPKEY, RKEY_PPMENU, pInsDir + "OfficePWCom.exe" & " " & """%1""")
        AddMenu(RKEY_PP2007, RKEY_PPKEY, RKEY_PPMENU, pInsDir + "OfficePWCom.exe" & " " & """%1""")
        ' The folder entry uses the three-argument overload, which names its key with a fixed
        ' title and puts the caption in the key's default value.
        AddMenu(RKEY_DIRKEY, RKEY_DIRMENU, pInsDir + "OfficePWCom.exe" & " " & """%1""")

        ' StreamWriter does not create missing folders, so the folder for the XML file is created
        ' first.
        If Not System.IO.Directory.Exists(IO.Path.GetDirectoryName(xmlPath)) Then System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(xmlPath))
        XmlSerialize(xmlPath, instMenuPath)

        ' The hosting process ends with exit code 0 as soon as the menu table has been saved.
        Environment.Exit(0)

    End Sub

    Public Overloads Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)
        MyBase.Uninstall(savedState)

        If Context.Parameters("langID") = "1041" Then
            RKEY_WORDMENU = WORDMENU_JP
            RKEY_EXCELMENU = EXCELMENU_JP
            RKEY_PPMENU = PPMENU_JP
            RKEY_DIRMENU = DIRMENU_JP
            RKEY_PDFMENU = PDFMENU_JP
        Else
            RKEY_WORDMENU = WORDMENU_EN
            RKEY_EXCELMENU = EXCELMENU_EN
            RKEY_PPMENU = PPMENU_EN
            RKEY_DIRMENU = DIRMENU_EN
            RKEY_PDFMENU = PDFMENU_EN
        End If

        ' DeleteMenu works only from the saved XML, so it removes exactly the keys that Install
        ' recorded, whatever caption was chosen.
        DeleteMenu()

        Environment.Exit(0)

    End Sub

    ''' <summary>
    ''' Finds the ProgID for ext, then creates shell\&lt;menukey&gt;\command under
    ''' HKCR\&lt;ProgID&gt; with com as its default value. Returns 1 when the extension, ProgID or
    ''' shell key is missing or the menu or command key cannot be created, and 0 otherwise.
    ''' </summary>
    Public Function AddMenu(ByVal ext As String, ByVal key As String, ByVal menukey As String, ByVal com As String)
        ' In this overload, retryFlg marks that a step failed, and every later step that depends
        ' on it is then skipped.
        Dim retryFlg As Boolean = False
        Dim rkw As RegistryKey = Nothing
        Dim rkw0 As RegistryKey = Nothing
        Dim rkw1 As RegistryKey = Nothing
        Dim rkw2 As RegistryKey = Nothing
        Dim key_path As RegistryKey = Nothing
        Dim upath As Boolean = False

        Try
            ' The user's Explorer choice for the extension takes priority: its ProgId value names
            ' the class, and otherwise the default value of HKCR\<ext> does. For example, a ProgId
            ' of "X" leads to HKCR\X\shell\<caption>\command.
            rkw = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\FileExts\" + ext + "\UserChoice")
            If rkw Is Nothing Then
                rkw = Registry.ClassesRoot.OpenSubKey(ext, True)
                If rkw Is Nothing Then
                    ' The extension has no association, so nothing is created.
                    Return 1
                End If
            Else
                upath = True
            End If
        Catch ex As System.UnauthorizedAccessException
            Console.WriteLine("Error1 : " + ex.Message)
            Return 1
        End Try

        If Not retryFlg = True Then
            Dim sPath As String = ""
            If (upath) Then
                sPath = CType(rkw.GetValue("ProgId"), String)
            Else
                sPath = CType(rkw.GetValue(""), String)
            End If

            ' VB string comparison treats Nothing as equal to "", so a missing ProgID also skips
            ' key creation, and the function still returns 0.
            If sPath <> "" Then
                Try
                    rkw0 = Registry.ClassesRoot.OpenSubKey(sPath, True)
                    If rkw0 Is Nothing Then
                        Return 1
                    End If
                Catch ex As System.UnauthorizedAccessException
                    Console.WriteLine("Error2 : " + ex.Message)
                    ' After access is denied, the method waits, marks the retry flag so the key
                    ' creation below is skipped, and falls through to return 0.
                    System.Threading.Thread.Sleep(WAITTIME)
                    retryFlg = True
                Catch ex As System.NullReferenceException
                    Console.WriteLine("Error2 : " + ex.Message)
                    System.Threading.Thread.Sleep(WAITTIME)
                    retryFlg = True
                End Try

                If Not retryFlg = True Then
                    Try
                        rkw1 = rkw0.OpenSubKey("shell", True)
                        If rkw1 Is Nothing Then
                            Return 1
                        End If
                    Catch ex As System.UnauthorizedAccessException
                        Console.WriteLine("Error3 : " + ex.Message)
                        System.Threading.Thread.Sleep(WAITTIME)
                        retryFlg = True
                    Catch ex As System.NullReferenceException
                        Console.WriteLine("Error3 : " + ex.Message)
                        System.Threading.Thread.Sleep(WAITTIME)
                        retryFlg = False
                    End Try

                    ' CreateSubKey also opens the key if it already exists, so this is a second
                    ' attempt at getting "shell" writable after the plain open was denied.
                    If retryFlg Then
                        rkw1 = rkw0.CreateSubKey("shell", RegistryKeyPermissionCheck.ReadWriteSubTree)
                        If rkw1 Is Nothing Then
                            Return 1
                        End If
                    End If

                    Try
                        rkw2 = rkw1.CreateSubKey(menukey, RegistryKeyPermissionCheck.ReadWriteSubTree)
                        If rkw2 Is Nothing Then
                            Return 1
                        Else
                            'レジリト情報をxmlファイルに保存
                            instMenuPath.Add(ext, rkw2.Name)
                        End If

                        key_path = rkw2.CreateSubKey("command", RegistryKeyPermissionCheck.ReadWriteSubTree)
                        If key_path Is Nothing Then
                            Return 1
                        End If
                    Catch ex As System.UnauthorizedAccessException
                        Console.WriteLine("Error4 : " + ex.Message)
                        retryFlg = True
                        System.Threading.Thread.Sleep(WAITTIME)
                    Catch ex As System.NullReferenceException
                        Console.WriteLine("Error4 : " + ex.Message)
                        retryFlg = True
                        System.Threading.Thread.Sleep(WAITTIME)
                    End Try
                    ' After any caught exception above, key_path is still Nothing, so the method
                    ' returns 1 here.
                    If key_path Is Nothing Then
                        Return 1
                    End If

                    ' Explorer runs the command key's default value when the menu item is clicked.
                    key_path.SetValue("", com)

                    key_path.Close()
                    rkw2.Close()
                    rkw1.Close()
                    rkw0.Close()

                End If
            End If

            rkw.Close()
        End If

        Return 0
    End Function

    Public Function AddMenu(ByVal key As String, ByVal menukey As String, ByVal com As String)
        Dim retryFlg As Boolean = False
        Dim rkw0 As RegistryKey = Nothing
        Dim rkw1 As RegistryKey = Nothing
        Dim rkw2 As RegistryKey = Nothing
        Dim key_path As RegistryKey = Nothing

        Try
            ' The key opened here is HKCR\<key>, for example HKCR\Directory, which holds the
            ' context menu for folders.
            rkw0 = Registry.ClassesRoot.OpenSubKey(key, True)
        Catch ex As System.UnauthorizedAccessException
            Console.WriteLine("Error2 : " + ex.Message)
            System.Threading.Thread.Sleep(WAITTIME)
            retryFlg = True
        Catch ex As System.NullReferenceException
            Console.WriteLine("Error2 : " + ex.Message)
            System.Threading.Thread.Sleep(WAITTIME)
            retryFlg = True
        End Try

        If Not retryFlg Then
            Try
                rkw1 = rkw0.OpenSubKey("shell", True)
            Catch ex As System.UnauthorizedAccessException
                Console.WriteLine("Error3 : " + ex.Message)
                System.Threading.Thread.Sleep(WAITTIME)
                retryFlg = True
            End Try

            ' This runs only after opening "shell" was denied; it tries to create or open the key
            ' with write access instead.
            If retryFlg Then
                rkw1 = rkw0.CreateSubKey("shell", RegistryKeyPermissionCheck.ReadWriteSubTree)
            End If

            Try
                ' The subkey name is always RKEY_DIRTITLE, and the visible caption goes into its
                ' default value, so the key path does not depend on the language.
                rkw2 = rkw1.CreateSubKey(RKEY_DIRTITLE, RegistryKeyPermissionCheck.ReadWriteSubTree)
                rkw2.SetValue("", menukey)
                ' The folder entry is stored under the fixed key "directory", so a second call in
                ' the same run would make Hashtable.Add throw.
                instMenuPath.Add("directory", rkw2.Name)
                key_path = rkw2.CreateSubKey("command", RegistryKeyPermissionCheck.ReadWriteSubTree)
            Catch ex As System.UnauthorizedAccessException
                Console.WriteLine("Error4 : " + ex.Message)
                retryFlg = True
                System.Threading.Thread.Sleep(WAITTIME)
            Catch ex As System.NullReferenceException
                Console.WriteLine("Error4 : " + ex.Message)
                retryFlg = True
                System.Threading.Thread.Sleep(WAITTIME)
            End Try
            ' If any step above threw, key_path stays Nothing and the method returns 1.
            If key_path Is Nothing Then
                Return 1
            End If

            key_path.SetValue("", com)

            key_path.Close()
            rkw2.Close()
            rkw1.Close()
            rkw0.Close()
        End If

        Return 0
    End Function

    Public Function DeleteMenu()

        ' With no recorded file there is nothing to remove, so the method returns 0 at once.
        If Not System.IO.File.Exists(xmlPath) Then
            Return 0
        End If

        For Each d As DictionaryEntry In XmlDeserialize(xmlPath)
            Dim val As String = CType(d.Value, String)

            Try
                If val.StartsWith("HKEY_CLASSES_ROOT") Then
                    ' The regex pattern "\\" matches one backslash, so
                    ' "HKEY_CLASSES_ROOT\Directory\shell\OfficePw" becomes the relative path
                    ' "Directory\shell\OfficePw" that DeleteSubKeyTree expects.
                    Registry.ClassesRoot.DeleteSubKeyTree(System.Text.RegularExpressions.Regex.Replace(val, "HKEY_CLASSES_ROOT\\", "", System.Text.RegularExpressions.RegexOptions.Singleline))
                Else
                    Registry.CurrentUser.DeleteSubKeyTree(System.Text.RegularExpressions.Regex.Replace(val, "HKEY_CURRENT_USER\\", "", System.Text.RegularExpressions.RegexOptions.Singleline))
                End If
            Catch ex As ArgumentException
                'すでに削除されている場合の例外を抑止する
            End Try
        Next

        ' The file is deleted only after the loop, so running Uninstall again finds no file and
        ' returns early.
        System.IO.File.Delete(xmlPath)

        Return 0
    End Function

    ''' <summary>
    ''' This writes a one-line regini script to %TEMP% with cmd echo, runs regini on it, and retries
    ''' with the WOW6432Node path when the first run exits with a nonzero code. If both runs fail,
    ''' it deletes the script and throws an InstallException, which stops the install.
    ''' </summary>
    Public Sub UpdateReg()
        'UACが有効な場合、管理者権限のないユーザーでは、
        'HKEY_LOCAL_MACHINE\SOFTWARE\DorteDor\OfficePwに対する書き込みに失敗する。
        'そのため、アクセス権限を書き換える。

        '現在のディレクトリを設定
        Directory.SetCurrentDirectory(pInsDir)

        'ProcessStartInfoオブジェクトを作成する
        Dim startInfo As New ProcessStartInfo()

        startInfo.RedirectStandardInput = False
        startInfo.RedirectStandardOutput = False

        'シェルを使わない
        startInfo.UseShellExecute = False
        '全員にフルコントロールを与える
        '管理者権限で起動する
        startInfo.CreateNoWindow = True
        startInfo.Verb = "RunAs"

        startInfo.FileName = "cmd.exe"
        ' cmd expands %TEMP%, and the > redirection overwrites any earlier copy of the script
        ' file.
        startInfo.Arguments = "/c echo HKEY_LOCAL_MACHINE\SOFTWARE\DorteDor\OfficePw [1 5 7 17] > ""%TEMP%\opw_regini.txt"""
        System.Diagnostics.Process.Start(startInfo).WaitForExit()

        'レジストリ更新実行
        startInfo.Arguments = "/c regini ""%TEMP%\opw_regini.txt"""
        Dim proc As System.Diagnostics.Process = System.Diagnostics.Process.Start(startInfo)
        proc.WaitForExit()
        ' A nonzero exit code from regini makes the method try the 32-bit registry view path
        ' instead.
        If Not proc.ExitCode = 0 Then
            'WOW6432
            startInfo.Arguments = "/c echo HKEY_LOCAL_MACHINE\SOFTWARE\WOW6432Node\DorteDor\OfficePw [1 5 7 17] > ""%TEMP%\opw_regini.txt"""
            System.Diagnostics.Process.Start(startInfo).WaitForExit()

            'レジストリ更新実行
            startInfo.Arguments = "/c regini ""%TEMP%\opw_regini.txt"""
            Dim proc2 As System.Diagnostics.Process = System.Diagnostics.Process.Start(startInfo)
            proc2.WaitForExit()
            If Not proc2.ExitCode = 0 Then
                '作成したファイルを削除
                startInfo.Arguments = "/c del ""%TEMP%\opw_regini.txt"""
                System.Diagnostics.Process.Start(startInfo).WaitForExit()
                ' Throwing InstallException from Install makes the installer treat the
                ' installation as failed.
                Throw New System.Configuration.Install.InstallException("レジストリアクセス権限の設定に失敗しました。")
            End If
        End If

        '作成したファイルを削除
        startInfo.Arguments = "/c del ""%TEMP%\opw_regini.txt"""
        Dim proc3 As System.Diagnostics.Process = System.Diagnostics.Process.Start(startInfo)
        proc3.WaitForExit()
        proc3.Close()
    End Sub

    ''' <summary>
    ''' The current date is stored as a 10-character "MM-dd-yyyy" string with each character XORed
    ''' against a fixed mask, but only when the Date value is missing or empty, so reinstalling
    ''' keeps the first stamp.
    ''' </summary>
    Public Sub InitDate()

        Dim dt As DateTime = DateTime.Now
        Dim res As String
        ' The CType below replaces this array, so the declared length does not limit the result.
        Dim sts(10) As Char
        ' This mask has 11 characters, and only the first 10 are used in the XOR loop.
        Dim dec() As Char = {"T"c, "r"c, "u"c, "s"c, "t"c, "n"c, "o"c, "o"c, "n"c, "e"c, Chr(0)}
        Dim i As Integer

        Dim key_path As RegistryKey = Nothing

        ' The method exits without writing anything if neither the native key nor the WOW6432Node
        ' key exists.
        key_path = Registry.LocalMachine.OpenSubKey(KEY_SET, True) 'キーに移動
        If key_path Is Nothing Then
            'WOW6432
            key_path = Registry.LocalMachine.OpenSubKey(KEY_SET_WOW, True) 'キーに移動
            If key_path Is Nothing Then
                Exit Sub
            End If
        End If
        res = CType(key_path.GetValue(NAME_DATE), String)

        If res Is Nothing Then
            '値がない場合は、初期化する

            sts = CType(Right("0" & dt.Month.ToString(), 2) & "-" & _
                            Right("0" & dt.Day.ToString(), 2) & "-" & _
                            dt.Year.ToString(), Char())

            ' Each of the 10 characters is XORed with the mask character at the same position, so
            ' applying the same mask again restores the original text.
            For i = 0 To 9
                sts(i) = Chr(Asc(sts(i)) Xor Asc(dec(i))) 'XOR演算
            Next

            ' The XOR result can contain control characters; it is stored as a string value.
            key_path.SetValue(NAME_DATE, Convert.ToString(New String(sts))) '値を設定


        ElseIf res = "" Then
            '値の内容がない場合は、初期化する

            sts = CType(Right("0" & dt.Month.ToString(), 2) & "-" & _
                            Right("0" & dt.Day.ToString(), 2) & "-" & _
                            dt.Year.ToString(), Char())

            For i = 0 To 9
                sts(i) = Chr(Asc(sts(i)) Xor Asc(dec(i))) 'XOR演算
            Next

            key_path.SetValue(NAME_DATE, Convert.ToString(New String(sts))) '値を設定

        End If

        key_path.Close() 'キーを閉じる

    End Sub

    ''' <summary>
    ''' XmlSerializer cannot serialize a Hashtable, so the entries are copied into a DictionaryEntry
    ''' array in the table's enumeration order; an empty table gives an empty array.
    ''' </summary>
    Function ConvertHashtableToArray(ByVal ht As Hashtable) As DictionaryEntry()
        Dim ary(ht.Count - 1) As DictionaryEntry
        Dim i As Integer = 0
        For Each item As DictionaryEntry In ht
            ary(i) = item
            i = i + 1
        Next

        Return ary
    End Function

    ''' <summary>
    ''' Hashtable.Add throws on a repeated key; the file is written from a Hashtable, so its keys
    ''' are unique.
    ''' </summary>
    Function ConvertArrayToHashtable(ByVal ary() As DictionaryEntry) As Hashtable
        Dim ht As New Hashtable(ary.Length)
        For Each item As DictionaryEntry In ary
            ht.Add(item.Key, item.Value)
        Next

        Return ht
    End Function

    Public Sub XmlSerialize(ByVal fileName As String, ByVal ht As Hashtable)
        Dim ary() As DictionaryEntry = Me.ConvertHashtableToArray(ht)
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(DictionaryEntry()))

        ' The file is overwritten rather than appended to, and it is written as UTF-8 without a
        ' byte-order mark, matching the encoding that XmlDeserialize reads with.
        Dim sw As New System.IO.StreamWriter(fileName, False, New System.Text.UTF8Encoding(False))
        serializer.Serialize(sw, ary)
        sw.Close()
    End Sub

    Public Function XmlDeserialize(ByVal fileName As String) As Hashtable
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(DictionaryEntry()))

        Dim sr As New System.IO.StreamReader(fileName, New System.Text.UTF8Encoding(False))
        ' The XML has to contain a DictionaryEntry array in the form XmlSerialize writes, or
        ' Deserialize throws.
        Dim ary() As DictionaryEntry = CType(serializer.Deserialize(sr), DictionaryEntry())
        sr.Close()
        Return ConvertArrayToHashtable(ary)
    End Function

End Class
