' Stand-in for Microsoft.Office.Interop.Word (see Core.vb).
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Word
    Public Class Application
        Public ReadOnly Documents As New Documents()

        Public Sub Quit()
        End Sub
    End Class

    Public Class Documents
        Public Function Open(ByVal FileName As Object, Optional ByVal ConfirmConversions As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing,
                             Optional ByVal AddToRecentFiles As Object = Nothing, Optional ByVal PasswordDocument As Object = Nothing) As Document
            Return New Document(New StubDocument(CStr(FileName), CStr(PasswordDocument)))
        End Function
    End Class

    Public Class Document
        Private ReadOnly file As StubDocument

        Friend Sub New(ByVal file As StubDocument)
            Me.file = file
        End Sub

        ''' <summary>
        ''' Only FileName and Password count in this stub; Word also applies FileFormat,
        ''' WritePassword, LockComments and the other options.
        ''' </summary>
        Public Sub SaveAs(ByVal FileName As Object, Optional ByVal FileFormat As Object = Nothing, Optional ByVal LockComments As Object = Nothing,
                          Optional ByVal Password As Object = Nothing, Optional ByVal AddToRecentFiles As Object = Nothing,
                          Optional ByVal WritePassword As Object = Nothing, Optional ByVal ReadOnlyRecommended As Object = Nothing)
            file.Save(CStr(FileName), CStr(Password))
        End Sub

        Public Sub Close()
        End Sub
    End Class
End Namespace
