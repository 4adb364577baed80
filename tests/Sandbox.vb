''' <summary>
''' A folder of the test's own: HOME (My Documents, local application data), the registry
''' (MONO_REGISTRY_PATH) and the documents to work on. It runs the built programs in it under Mono,
''' with the Windows tool stand-ins on PATH, as the README's commands do.
''' </summary>
Public Class Sandbox
    Implements IDisposable

    Public Shared ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/"
    Public Shared ReadOnly Tools As String = Path.GetFullPath(Path.Combine(Bin, "..", "..", "..", "..", "stubs", "wintools"))
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "opw-test-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Home As String = Path.Combine(Root, "home")
    Public ReadOnly Docs As String = Path.Combine(Root, "docs")
    Public PathVariable As String = Tools & ":" & Environment.GetEnvironmentVariable("PATH")
    Public Lang As String = "en_US.UTF-8"
    Public TempFolder As String = Root
    Public ReadOnly Output As New Text.StringBuilder()
    Private ReadOnly started As New List(Of Process)

    Public Sub New()
        Directory.CreateDirectory(Home)
        Directory.CreateDirectory(Docs)
    End Sub

    Public Function Start(ByVal exe As String, ByVal ParamArray args() As String) As Process
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Bin, exe) & """ " & String.Join(" ", args.Select(Function(a) """" & a & """")))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        info.EnvironmentVariables("HOME") = Home
        info.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(Root, "reg")
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("PATH") = PathVariable
        info.EnvironmentVariables("LANG") = Lang
        info.EnvironmentVariables("LC_ALL") = Lang
        info.EnvironmentVariables("TEMP") = TempFolder
        Dim p As Process = Process.Start(info)
        AddHandler p.ErrorDataReceived, Sub(s, e) Output.AppendLine(e.Data)
        p.BeginOutputReadLine()
        p.BeginErrorReadLine()
        started.Add(p)
        Return p
    End Function

    Public Shared Function ExitCode(ByVal p As Process) As Integer
        Assert.True(p.WaitForExit(60000), "the program did not end")
        Return p.ExitCode
    End Function

    ''' <summary>Installs as Windows Installer would, with OfficePWCom.exe in the test's output folder.</summary>
    Public Function Install(Optional ByVal langID As String = "1033") As Integer
        Return ExitCode(Start("InstallerHost.exe", "install", "/dir=" & Bin, "/langID=" & langID))
    End Function

    Public Function StartProgram(ByVal ParamArray args() As String) As Process
        Return Start("OfficePWCom.exe", args)
    End Function

    Public Function Document(ByVal name As String, Optional ByVal content As String = "content of ") As String
        Dim file As String = Path.Combine(Docs, name)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        If name.EndsWith(".pdf") Then
            Assert.Equal(0, Tool("qpdf", "--empty", file))
        Else
            IO.File.WriteAllText(file, content & name)
        End If
        Return file
    End Function

    Public Shared Function Tool(ByVal name As String, ByVal ParamArray args() As String) As Integer
        Dim info As New ProcessStartInfo(name, String.Join(" ", args.Select(Function(a) """" & a & """")))
        info.UseShellExecute = False
        info.RedirectStandardError = True
        Dim p As Process = Process.Start(info)
        p.BeginErrorReadLine()
        p.WaitForExit()
        Return p.ExitCode
    End Function

    ' Mono keeps each registry key as a folder, named in lower case, with its values in values.xml.
    Private Function RegFile(ByVal hive As String, ByVal key As String) As String
        Return Path.Combine(Root, "reg", hive, key.ToLower().Replace("\", "/"), "values.xml")
    End Function

    Public Function RegValue(ByVal hive As String, ByVal key As String, ByVal name As String) As String
        If Not IO.File.Exists(RegFile(hive, key)) Then Return Nothing
        Dim value = XElement.Load(RegFile(hive, key)).Elements("value").FirstOrDefault(Function(v) v.@name = name)
        Return If(value Is Nothing, Nothing, value.Value)
    End Function

    Public Sub SetRegValue(ByVal hive As String, ByVal key As String, ByVal name As String, ByVal value As String)
        Dim values As XElement = XElement.Load(RegFile(hive, key))
        values.Elements("value").Where(Function(v) v.@name = name).Remove()
        values.Add(<value name=<%= name %> type="string"><%= value %></value>)
        IO.File.WriteAllText(RegFile(hive, key), values.ToString())
    End Sub

    ''' <summary>A date as the settings key holds it: "MM-dd-yyyy", each character XORed with the licence's table.</summary>
    Public Shared Function StoredDate(ByVal d As Date) As String
        Return New String(d.ToString("MM-dd-yyyy").Select(Function(c, i) ChrW(AscW(c) Xor AscW("Trustnoone"(i)))).ToArray())
    End Function

    ''' <summary>Starts the program, reads the message box it stops with, answers OK and returns the text.</summary>
    Public Function Refusal(ByVal caption As String, ByVal ParamArray args() As String) As String
        Dim p As Process = StartProgram(args)
        Dim text As String = MessageText(caption)
        Click("OK", caption)
        Assert.Equal(1, ExitCode(p))
        Return text
    End Function

    ''' <summary>Ends every program still running, so that its windows are gone.</summary>
    Public Sub Quit()
        For Each p As Process In started
            If Not p.HasExited Then p.Kill()
            p.WaitForExit()
        Next
        Threading.Thread.Sleep(500)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Quit()
        Directory.Delete(Root, True)
    End Sub
End Class
