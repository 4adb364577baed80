''' <summary>J1 start gate and J7 language, run as the right-click menu starts the program.</summary>
Public Class StartTests
    Private Const KEY As String = "software\dortedor\officepw"

    <Fact>
    Public Sub RefusesToStartWithoutTheSettingsKey()
        Using box As New Sandbox()
            Dim p As Process = box.StartProgram(box.Document("a.docx"))
            Assert.Equal("The software is not installed correctly." & vbLf & "Please install it again.", MessageText("Start check"))
            Click("OK", "Start check")
            Assert.Equal(1, Sandbox.ExitCode(p))
        End Using
    End Sub
End Class
