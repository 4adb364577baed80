' Stand-in for Microsoft.Office.Interop.PowerPoint (see Core.vb). Presentations.Open takes the open
' password after "::" in the path, as FmExecuting passes it.
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint
    Public Enum PpSaveAsFileType
        ppSaveAsDefault = 11
    End Enum

    Public Class Application
        Public ReadOnly Presentations As New Presentations()

        Public Sub Quit()
        End Sub
    End Class

    Public Class Presentations
        Public Function Open(ByVal FileName As String, Optional ByVal [ReadOnly] As MsoTriState = MsoTriState.msoFalse,
                             Optional ByVal Untitled As MsoTriState = MsoTriState.msoFalse, Optional ByVal WithWindow As MsoTriState = MsoTriState.msoTrue) As Presentation
            Dim i As Integer = FileName.IndexOf("::")
            If i < 0 Then Return New Presentation(New StubDocument(FileName, ""))
            Return New Presentation(New StubDocument(FileName.Substring(0, i), FileName.Substring(i + 2)))
        End Function
    End Class

    Public Class Presentation
        Private ReadOnly file As StubDocument
        Public Password As String

        Friend Sub New(ByVal file As StubDocument)
            Me.file = file
            Password = file.Password
        End Sub

        ''' <summary>
        ''' FileFormat is ignored in this stub, which writes the content back as it was read;
        ''' PowerPoint saves in the format asked for.
        ''' </summary>
        Public Sub SaveAs(ByVal FileName As String, Optional ByVal FileFormat As PpSaveAsFileType = PpSaveAsFileType.ppSaveAsDefault)
            file.Save(FileName, Password)
        End Sub

        Public Sub Close()
        End Sub
    End Class
End Namespace
