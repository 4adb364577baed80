Imports System.Drawing
Imports System.Text.RegularExpressions

''' <summary>
''' Finds and uses the programs' windows on the X display (Xvfb) as a person would: xwininfo lists
''' every window with its caption and place, xdotool moves the mouse, clicks and types, and a
''' message box's text is read as Ctrl+C copies it (xclip).
''' </summary>
Public Module Screen
    Private Function Command(ByVal name As String, ByVal args As String) As String
        Dim info As New ProcessStartInfo(name, args)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.StandardOutputEncoding = System.Text.Encoding.UTF8
        info.EnvironmentVariables("LANG") = "C.UTF-8"
        Using p As Process = Process.Start(info)
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>Each window as (its top-level window's caption, its caption, its place on the screen), topmost first.</summary>
    Private Function Windows() As List(Of Tuple(Of String, String, Rectangle))
        Dim list As New List(Of Tuple(Of String, String, Rectangle))
        Dim top As String = ""
        For Each m As Match In Regex.Matches(Command("xwininfo", "-root -tree"), "^( +)0x\w+ (?:""(.*)""|\(has no name\)): .* (\d+)x(\d+)[-+]\d+[-+]\d+ +\+(-?\d+)\+(-?\d+)$", RegexOptions.Multiline)
            If m.Groups(1).Length = 5 Then top = m.Groups(2).Value
            list.Add(Tuple.Create(top, m.Groups(2).Value, New Rectangle(CInt(m.Groups(5).Value), CInt(m.Groups(6).Value), CInt(m.Groups(3).Value), CInt(m.Groups(4).Value))))
        Next
        Return list
    End Function

    Public Function FindWindow(ByVal caption As String, Optional ByVal form As String = Nothing) As Rectangle?
        For Each w In Windows()
            If w.Item2 = caption AndAlso (form Is Nothing OrElse w.Item1 = form) Then Return w.Item3
        Next
        Return Nothing
    End Function

    ''' <summary>Waits for a form whose caption starts (and ends) with the texts and returns its whole caption.</summary>
    Public Function WaitForm(ByVal captionStart As String, Optional ByVal captionEnd As String = "") As String
        Dim until As Date = Now.AddSeconds(30)
        Do
            For Each w In Windows()
                If w.Item2.StartsWith(captionStart) AndAlso w.Item2.EndsWith(captionEnd) AndAlso w.Item1 = w.Item2 Then Return w.Item2
            Next
            Threading.Thread.Sleep(300)
        Loop While Now < until
        Throw New Xunit.Sdk.XunitException("No window " & captionStart & " among: " & String.Join(" | ", Windows().Where(Function(w) w.Item1 = w.Item2).Select(Function(w) w.Item1)))
    End Function

    Public Sub Click(ByVal caption As String, Optional ByVal form As String = Nothing)
        Dim r As Rectangle? = Nothing
        Dim until As Date = Now.AddSeconds(30)
        Do Until (r.HasValue AndAlso IsShown(caption)) OrElse Now > until
            r = FindWindow(caption, form)
        Loop
        Assert.True(r.HasValue, "No window " & caption)
        Command("xdotool", String.Format("mousemove {0} {1} sleep 0.3 click 1 sleep 0.3", r.Value.X + r.Value.Width \ 2, r.Value.Y + r.Value.Height \ 2))
    End Sub

    Public Sub TypeText(ByVal text As String)
        Command("xdotool", "type --delay 50 """ & text & """")
    End Sub

    ''' <summary>Waits for the message box with this caption and returns its text, as Ctrl+C copies it.</summary>
    Public Function MessageText(ByVal caption As String) As String
        Dim button As Rectangle? = Nothing
        Dim parts() As String = {}
        Dim until As Date = Now.AddSeconds(30)
        Do Until parts.Length >= 3 OrElse Now > until
            Threading.Thread.Sleep(300)
            button = If(FindWindow("OK", caption), FindWindow("Yes", caption))
            ' A click above the buttons gives the message box the keyboard. A new box can still be
            ' on its way to the middle of the screen, so it is found again until the copy works.
            If button.HasValue Then
                Command("xdotool", String.Format("mousemove {0} {1} sleep 0.3 click 1 sleep 0.3 key ctrl+c sleep 0.3", button.Value.X + 2, button.Value.Y - 20))
                parts = Regex.Split(Command("xclip", "-o -selection clipboard"), "^-+\r?\n", RegexOptions.Multiline)
            End If
        Loop
        Assert.True(parts.Length >= 3, "No message box " & caption)
        Return parts(2).Replace(vbCr, "").Trim()
    End Function

    Public Function IsShown(ByVal caption As String) As Boolean
        Return Command("xdotool", "search --onlyvisible --name ""^" & Regex.Escape(caption) & "$""").Trim() <> ""
    End Function

    ''' <summary>Waits until a window with this caption is on the screen.</summary>
    Public Function WaitShown(ByVal caption As String) As Boolean
        Dim until As Date = Now.AddSeconds(30)
        Do Until IsShown(caption) OrElse Now > until
            Threading.Thread.Sleep(300)
        Loop
        Return IsShown(caption)
    End Function
End Module
