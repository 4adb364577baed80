' Stand-in for Microsoft Office automation (Microsoft.Office.Core and Microsoft.Office.Interop.Word,
' Excel and PowerPoint), which cannot be had on this machine. It holds only the members that
' FmExecuting calls. A document is any file; a protected one starts with the line
' "OpenPassword=<password>". Opening it needs that password, and SaveAs writes the content again
' with the given password, or unprotected for "".

Namespace Microsoft.Office.Core
    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
    End Enum

    Friend Class StubDocument
        Private Const MARKER As String = "OpenPassword="
        Private ReadOnly content() As Byte
        Friend ReadOnly Password As String = ""

        ''' <summary>
        ''' Reads the file. A protected file opened with another password, or with none, throws
        ''' COMException as Office does.
        ''' </summary>
        Friend Sub New(ByVal path As String, ByVal openPassword As String)
            content = IO.File.ReadAllBytes(path)
            Dim head As String = Text.Encoding.UTF8.GetString(content, 0, Math.Min(content.Length, 1024))
            If head.StartsWith(MARKER) AndAlso head.Contains(vbLf) Then
                Dim line As String = head.Substring(0, head.IndexOf(vbLf))
                Password = line.Substring(MARKER.Length)
                content = content.Skip(Text.Encoding.UTF8.GetByteCount(line) + 1).ToArray()
                If openPassword <> Password Then Throw New System.Runtime.InteropServices.COMException("The password is incorrect: " & path)
            End If
        End Sub

        Friend Sub Save(ByVal path As String, ByVal newPassword As String)
            Using f As IO.FileStream = IO.File.Create(path)
                If newPassword <> "" Then
                    Dim line() As Byte = Text.Encoding.UTF8.GetBytes(MARKER & newPassword & vbLf)
                    f.Write(line, 0, line.Length)
                End If
                f.Write(content, 0, content.Length)
            End Using
        End Sub
    End Class
End Namespace
