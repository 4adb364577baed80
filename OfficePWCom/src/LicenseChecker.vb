''' <summary>
''' Keeps licence and trial state in HKEY_LOCAL_MACHINE; each method that opens a key tries the
''' plain path first and the WOW6432Node path second. The install date and the last-use date are
''' stored as ten-character month-day-year strings, XORed character by character with a fixed
''' ten-character key. init_date and last_date write them, and getinstime and getlastdate decode
''' them for check_time and check_lastdate. check_ok drives get_sw, which reads the user and four
''' serial parts and checks each one's character pattern. get_sw then compares the fourth part with
''' a hash of the first three, built by check_md5. check_boot and exist_boot report first-run
''' markers.
''' </summary>
Public Class LicenseChecker
    ''' <summary>
    ''' get_sw compares the first four characters of the Swno2 value with this.
    ''' </summary>
    Public Const SWNUMBER As String = "0720"
    Public Const KEY_SET As String = "Software\DorteDor\OfficePw"
    Public Const KEY_SET_WOW As String = "Software\WOW6432Node\DorteDor\OfficePw"
    Public Const KEY_SET1 As String = "Software\DorteDor\OfficePw\Setting"
    Public Const KEY_SET1_WOW As String = "Software\WOW6432Node\DorteDor\OfficePw\Setting"
    Public Const NAME_ACT As String = "ComboActive"
    Public Const NAME_DATE As String = "Date"
    Public Const NAME_LASTDATE As String = "LastDate"
    Public Const NAME_USER As String = "User"
    Public Const NAME_SW1 As String = "Swno1"
    Public Const NAME_SW2 As String = "Swno2"
    Public Const NAME_SW3 As String = "Swno3"
    Public Const NAME_SW4 As String = "Swno4"
    Public Const TGT_BOOT As String = "FirstExecuted"
    ''' <summary>
    ''' check_ok assigns the User value read by get_sw here, even when validation does not return 0.
    ''' </summary>
    Public Shared sw_license As String
    ''' <summary>
    ''' These four are filled through get_sw's ByRef parameters when check_ok runs, in the order
    ''' they are read.
    ''' </summary>
    Public Shared SwNo1 As String
    Public Shared SwNo2 As String
    Public Shared SwNo3 As String
    Public Shared SwNo4 As String
    ''' <summary>
    ''' Records the first-run date once. It writes the encoded current date to Date only when that
    ''' value is missing or empty, so an existing install date is never replaced.
    ''' </summary>
    Sub init_date()
        Dim TODAY As DateTime = DateTime.Now
        Dim REGSTR_VALUE As String
        ' carray is replaced by ToCharArray below, so its declared size does not matter. Only
        ' indices 0 to 9 of the key array Carray2 are read.
        Dim carray(10) As Char
        Dim Carray2(10) As Char
        Carray2(0) = "T"c
        Carray2(1) = "r"c
        Carray2(2) = "u"c
        Carray2(3) = "s"c
        Carray2(4) = "t"c
        Carray2(5) = "n"c
        Carray2(6) = "o"c
        Carray2(7) = "o"c
        Carray2(8) = "n"c
        Carray2(9) = "e"c
        Carray2(10) = vbNullChar
        Dim i As Integer
        Dim RKEY As Microsoft.Win32.RegistryKey
        ' The key is opened writable because SetValue follows. If the key is missing under both
        ' paths, nothing is written.
        RKEY = Microsoft.Win32.Registry.LocalMachine.
        OpenSubKey(KEY_SET, True)
        If RKEY Is Nothing Then
            RKEY = Microsoft.Win32.Registry.LocalMachine.
            OpenSubKey(KEY_SET_WOW, True)
            If RKEY Is Nothing Then
                Exit Sub
            End If
        End If
        REGSTR_VALUE = RKEY.GetValue(NAME_DATE)
        If REGSTR_VALUE Is Nothing Then
            ' Zero padding makes month 7, day 3 become "07-03-" followed by four year digits. That
            ' is ten characters, which the 0-to-9 loop and the length check in getinstime depend
            ' on.
            carray = (Right("0" & TODAY.Month.ToString(), 2) & "-" & Right("0" & TODAY.Day.ToString, 2) & "-" & TODAY.Year.ToString).ToCharArray()
            For i = 0 To 9 Step 1
                ' XOR with the same key character is its own inverse, so getinstime and
                ' getlastdate decode by running the identical loop.
                carray(i) = Chr(Asc(carray(i)) Xor Asc(Carray2(i)))
            Next
            RKEY.SetValue(NAME_DATE, Convert.ToString(New String(carray)))
        ElseIf REGSTR_VALUE = "" Then
            carray = (Right("0" & TODAY.Month.ToString(), 2) & "-" & Right("0" & TODAY.Day.ToString, 2) & "-" & TODAY.Year.ToString).ToCharArray()
            For i = 0 To 9 Step 1
                carray(i) = Chr(Asc(carray(i)) Xor Asc(Carray2(i)))
            Next
            RKEY.SetValue(NAME_DATE, Convert.ToString(New String(carray)))
        End If
        RKEY.Close()
    End Sub

    ''' <summary>
    ''' Reports only whether the settings key exists under either path. The key is opened read-only
    ''' because nothing is written.
    ''' </summary>
    Function check_inst() As Boolean
        Dim RKEY As Microsoft.Win32.RegistryKey
        RKEY = Microsoft.Win32.Registry.LocalMachine.
        OpenSubKey(KEY_SET)
        If RKEY Is Nothing Then
            RKEY = Microsoft.Win32.Registry.LocalMachine.
            OpenSubKey(KEY_SET_WOW)
            If RKEY Is Nothing Then
                Return False
            End If
        End If
        RKEY.Close()
        Return True
    End Function
    ''' <summary>
    ''' Returns True only when get_sw returns 0. Any other result gives False after sw_license has
    ''' been set.
    ''' </summary>
    Function check_ok() As Boolean
        Dim user As String = ""
        Dim rtn As Integer
        rtn = get_sw(user, SwNo1, SwNo2, SwNo3, SwNo4)
        If rtn = 2 Then
            System.Windows.Forms.MessageBox.Show(
                "ソフトウェアの環境が正しく設定されていません。" & vbCrLf _
                & "もう一度インストールしてください。", "起動チェック", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
        End If
        sw_license = user
        If rtn = 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns 0 when User and all four serial values are present, match their patterns, and Swno4
    ''' matches the hash of the others. Otherwise it returns 1. The ByRef outputs are filled as each
    ''' value is read, so earlier ones keep their values after a later check fails.
    ''' </summary>
    Function get_sw(ByRef user As String, ByRef sw1 As String, ByRef sw2 As String, ByRef sw3 As String, ByRef sw4 As String) As Integer
        Dim RKEY As Microsoft.Win32.RegistryKey
        RKEY = Microsoft.Win32.Registry.LocalMachine.
        OpenSubKey(KEY_SET, True)
        If RKEY Is Nothing Then
            RKEY = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(KEY_SET_WOW, True)
            If RKEY Is Nothing Then
                Return 1 'error
            End If
        End If

        'User
        user = RKEY.GetValue(NAME_USER)
        If user Is Nothing Then
            RKEY.Close()
            Return 1
        End If

        'SW1
        sw1 = RKEY.GetValue(NAME_SW1)
        If sw1 Is Nothing Then
            RKEY.Close()
            Return 1
        End If
        ' Swno1 must begin with a digit, a digit, 0 or 1, then a digit. For example, "1207"
        ' passes, and "1227" fails on its third character.
        If sw1(0) < "0" Or sw1(0) > "9" Or sw1(1) < "0" Or sw1(1) > "9" Or sw1(2) < "0" Or sw1(2) > "1" Or sw1(3) < "0" Or sw1(3) > "9" Then
            Return 1
        End If

        'SW2
        sw2 = RKEY.GetValue(NAME_SW2)
        If sw2 Is Nothing Then
            RKEY.Close()
            Return 1
        End If
        Dim fixedvalue As String
        fixedvalue = SWNUMBER
        If Left(sw2, 4) <> Left(fixedvalue, 4) Then
            get_sw = 1
        End If

        'SW3
        sw3 = RKEY.GetValue(NAME_SW3)
        If sw3 Is Nothing Then
            RKEY.Close()
            Return 1
        End If
        ' Swno3 must begin with an uppercase letter followed by three digits, as in "A123".
        If sw3(0) < "A" Or sw3(0) > "Z" Or sw3(1) < "0" Or sw3(1) > "9" Or sw3(2) < "0" Or sw3(2) > "9" Or sw3(3) < "0" Or sw3(3) > "9" Then
            Return 1
        End If

        'SW4
        sw4 = RKEY.GetValue(NAME_SW4)
        If sw4 Is Nothing Then
            RKEY.Close()
            get_sw = 1
        End If
        ' SW4value starts as the stored Swno4, but check_md5 overwrites it through ByRef with the
        ' computed hash text. sw4 keeps the registry value for the comparison below.
        Dim SW4value As String
        SW4value = sw4
        check_md5(sw1, sw2, sw3, SW4value)
        ' Only the first eight hex characters are compared, ignoring case. These are the hex of
        ' hash bytes 0, 2, 4 and 6.
        If Left(sw4, 8).ToUpper() <> Left(SW4value, 8).ToUpper() Then
            Return 1
        End If

        RKEY.Close()
        Return 0
    End Function

    ''' <summary>
    ''' Joins the parts as "sw1-sw2-sw3", for example "1207-0720-A123", and hashes its ASCII bytes
    ''' with MD5. It writes into sw4 the lowercase hex of every second byte (indices 0, 2, … 14),
    ''' which gives 16 characters. It always returns 0.
    ''' </summary>
    Shared Function check_md5(ByRef sw1 As String, ByRef sw2 As String, ByRef sw3 As String, ByRef sw4 As String) As Integer
        Dim decrypto As String
        decrypto = sw1 & "-" & sw2 & "-" & sw3
        Dim md5New As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim hashByte() As Byte = md5New.ComputeHash(System.Text.Encoding.ASCII.GetBytes(decrypto))
        Dim bt As Byte
        Dim t1 As New System.Text.StringBuilder()
        For i As Integer = 0 To hashByte.Length - 1 Step 2
            bt = hashByte(i)
            t1.Append(bt.ToString("x2"))
        Next
        sw4 = t1.ToString()
        check_md5 = 0
    End Function
    ''' <summary>
    ''' Returns 0 and sets rday to the trial days left while fewer than 14 whole days have passed
    ''' since the stored install date. Otherwise it returns 1 and leaves rday at 100.
    ''' </summary>
    Function check_time(ByRef rday As Integer)
        Dim rtn As Integer
        Dim diffticks As Long
        Dim instticks As Long
        rday = 100
        'インストールされている日付を取得
        rtn = getinstime(instticks)
        If rtn = 1 Then
            '日付のエラー(取得出来ない)
            Return 1
        End If
        ' The stored date decodes to midnight ticks. A negative difference means the clock is
        ' earlier than the install date.
        diffticks = DateTime.Now.Ticks - instticks
        If diffticks < 0 Then
            '時間が戻っています
            Return 1
        Else
            ' "/" divides as floating point and the result is rounded back into the Long. The
            ' following "\" then truncates to whole days. For example, 3 days 12 hours is 302400
            ' seconds, which gives 3 days and rday 11. On day 13, rday is 1. From day 14, the
            ' method returns 1.
            diffticks /= 10000000 '秒
            diffticks \= (60 * 60 * 24) '日数に
            If diffticks < 14 Then
                diffticks = 14 - diffticks
                rday = diffticks
                'OK
                Return 0
            Else
                'NG
                Return 1
            End If
        End If
    End Function
    ''' <summary>
    ''' Decodes the Date value into st as midnight ticks of that day. It returns 1 when the key or
    ''' value is missing or the text is not exactly ten characters long.
    ''' </summary>
    Function getinstime(ByRef st As Long) As Integer
        Dim rtn As String
        Dim carray(10) As Char
        Dim Carray2(10) As Char
        Dim i As Integer
        Dim RKEY As Microsoft.Win32.RegistryKey
        Dim dt As DateTime
        Dim ar(3) As String
        Carray2(0) = "T"c
        Carray2(1) = "r"c
        Carray2(2) = "u"c
        Carray2(3) = "s"c
        Carray2(4) = "t"c
        Carray2(5) = "n"c
        Carray2(6) = "o"c
        Carray2(7) = "o"c
        Carray2(8) = "n"c
        Carray2(9) = "e"c
        Carray2(10) = vbNullChar
        RKEY = Microsoft.Win32.Registry.LocalMachine.
        OpenSubKey(KEY_SET, True)
        If RKEY Is Nothing Then
            RKEY = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(KEY_SET_WOW, True)
            If RKEY Is Nothing Then
                Return 1
            End If
        End If

        rtn = RKEY.GetValue(NAME_DATE)
        If rtn Is Nothing Then
            RKEY.Close()
            Return 1
        End If

        If Len(rtn) <> 10 Then
            RKEY.Close()
            Return 1
        End If

        carray = CType(rtn.ToCharArray(), Char())
        For i = 0 To 9 Step 1
            carray(i) = Chr(Asc(carray(i)) Xor Asc(Carray2(i)))
        Next
        rtn = New String(carray)

        ' The parts come out in write order: ar(0) is the month, ar(1) the day, and ar(2) the
        ' year. Text that does not split into three numeric parts makes CInt or the DateTime
        ' constructor throw instead of returning 1.
        ar = Split(rtn, "-")
        dt = New DateTime(CInt(ar(2)), CInt(ar(0)), CInt(ar(1)))
        st = dt.Ticks
        RKEY.Close()
        Return 0
    End Function
    ''' <summary>
    ''' Returns 0 only when the current time is earlier than the stored LastDate. Because LastDate
    ''' decodes to midnight, any moment on that same day or later returns 1. An unreadable LastDate
    ''' also returns 1.
    ''' </summary>
    Function check_lastdate() As Integer
        Dim rtn As Integer
        Dim diffticks As Long
        Dim instticks As Long
        Dim [cdate] As DateTime = DateTime.Now
        rtn = getlastdate(instticks)
        If rtn = 1 Then
            '日付のエラー(取得出来ない)
            Return 1
        End If
        diffticks = [cdate].Ticks - instticks
        If diffticks < 0 Then
            '時間が戻っています
            Return 0
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Works the same way as getinstime, but reads LastDate.
    ''' </summary>
    Function getlastdate(ByRef st As Long) As Integer
        Dim rtn As String
        Dim carray(10) As Char
        Dim Carray2(10) As Char
        Dim i As Integer
        Dim RKEY As Microsoft.Win32.RegistryKey
        Dim dt As DateTime
        Dim ar(3) As String
        Carray2(0) = "T"c
        Carray2(1) = "r"c
        Carray2(2) = "u"c
        Carray2(3) = "s"c
        Carray2(4) = "t"c
        Carray2(5) = "n"c
        Carray2(6) = "o"c
        Carray2(7) = "o"c
        Carray2(8) = "n"c
        Carray2(9) = "e"c
        Carray2(10) = vbNullChar
        RKEY = Microsoft.Win32.Registry.LocalMachine.
        OpenSubKey(KEY_SET, True)
        If RKEY Is Nothing Then
            RKEY = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(KEY_SET_WOW, True)
            If RKEY Is Nothing Then
                Return 1
            End If
        End If

        rtn = RKEY.GetValue(NAME_LASTDATE)
        If rtn Is Nothing Then
            RKEY.Close()
            Return 1
        End If

        If Len(rtn) <> 10 Then
            RKEY.Close()
            Return 1
        End If

        carray = CType(rtn.ToCharArray(), Char())
        For i = 0 To 9 Step 1
            carray(i) = Chr(Asc(carray(i)) Xor Asc(Carray2(i)))
        Next
        rtn = New String(carray)

        ar = Split(rtn, "-")
        dt = New DateTime(CInt(ar(2)), CInt(ar(0)), CInt(ar(1)))
        st = dt.Ticks
        RKEY.Close()
        Return 0
    End Function
    ''' <summary>
    ''' Writes the current date to LastDate, encoded like Date, whenever check_lastdate is nonzero.
    ''' That covers a value that is missing or unreadable, or one not later than now. A stored
    ''' LastDate later than the clock is left unchanged.
    ''' </summary>
    Sub last_date()
        Dim carray(10) As Char
        Dim Carray2(10) As Char

        Carray2(0) = "T"c
        Carray2(1) = "r"c
        Carray2(2) = "u"c
        Carray2(3) = "s"c
        Carray2(4) = "t"c
        Carray2(5) = "n"c
        Carray2(6) = "o"c
        Carray2(7) = "o"c
        Carray2(8) = "n"c
        Carray2(9) = "e"c
        Carray2(10) = vbNullChar
        Dim i As Integer

        '日付の更新を行う
        If check_lastdate() <> 0 Then
            Dim RKEY As Microsoft.Win32.RegistryKey
            RKEY = Microsoft.Win32.Registry.LocalMachine.
            OpenSubKey(KEY_SET, True)
            If RKEY Is Nothing Then
                RKEY = Microsoft.Win32.Registry.LocalMachine.
                OpenSubKey(KEY_SET_WOW, True)
                If RKEY Is Nothing Then
                    Exit Sub
                End If
            End If
            Dim TODAY As DateTime = DateTime.Now
            ' Uses the same ten-character format and key as init_date, so getlastdate can decode
            ' it.
            carray = (Right("0" & TODAY.Month.ToString(), 2) & "-" & Right("0" & TODAY.Day.ToString, 2) & "-" & TODAY.Year.ToString).ToCharArray()
            For i = 0 To 9 Step 1
                carray(i) = Chr(Asc(carray(i)) Xor Asc(Carray2(i)))
            Next
            RKEY.SetValue(NAME_LASTDATE, Convert.ToString(New String(carray)))
            RKEY.Close()
        End If
    End Sub
    ''' <summary>
    ''' Returns 1 the first time and creates an empty FirstExecuted value, so later calls return 0.
    ''' Only the presence of the value matters, not its content. If the key is missing under both
    ''' paths, nothing is written and every call returns 1.
    ''' </summary>
    Function check_boot() As Integer
        Dim REGSTR_VALUE As String
        Dim RKEY As Microsoft.Win32.RegistryKey
        RKEY = Microsoft.Win32.Registry.LocalMachine.
        OpenSubKey(KEY_SET, True)
        If RKEY Is Nothing Then
            RKEY = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(KEY_SET_WOW, True)
            If RKEY Is Nothing Then
                Return 1 '初回起動
            End If
        End If
        REGSTR_VALUE = RKEY.GetValue(TGT_BOOT)
        If REGSTR_VALUE Is Nothing Then
            RKEY.SetValue(TGT_BOOT, "")
            RKEY.Close()
            Return 1 '初回起動
        Else
            RKEY.Close()
            Return 0 '2回目以降の起動
        End If
    End Function
    ''' <summary>
    ''' The Yes/No prompt appears only when exist_boot returns 0, meaning ComboActive exists under
    ''' the Setting subkey.
    ''' </summary>
    Sub init_boot()
        If exist_boot() = 0 Then
            System.Windows.Forms.MessageBox.Show("以前使用していた設定内容が見つかりました。" & vbCrLf _
                        & "設定を引き継ぎますか？", "メッセージ", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Reads the Setting subkey rather than the main key. It returns 0 when ComboActive exists with
    ''' any value, and 1 when the key or the value is missing.
    ''' </summary>
    Function exist_boot() As Integer
        Dim REGSTR_VALUE As String
        Dim RKEY As Microsoft.Win32.RegistryKey
        RKEY = Microsoft.Win32.Registry.LocalMachine.
        OpenSubKey(KEY_SET1, True)
        If RKEY Is Nothing Then
            RKEY = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(KEY_SET1_WOW, True)
            If RKEY Is Nothing Then
                Return 1 '初回起動
            End If
        End If
        REGSTR_VALUE = RKEY.GetValue(NAME_ACT)
        If REGSTR_VALUE Is Nothing Then
            RKEY.Close()
            Return 1 '初回起動
        Else
            RKEY.Close()
            Return 0 '2回目以降の起動
        End If
    End Function

End Class
