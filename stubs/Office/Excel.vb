' Stand-in for Microsoft.Office.Interop.Excel (see Core.vb).
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Excel
    Public Enum XlSaveAsAccessMode
        xlNoChange = 1
    End Enum

    Public Class Application
        Public ReadOnly Workbooks As New Workbooks()

        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Public Function Open(ByVal Filename As String, Optional ByVal UpdateLinks As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing,
                             Optional ByVal Format As Object = Nothing, Optional ByVal Password As Object = Nothing) As Workbook
            Return New Workbook(New StubDocument(Filename, CStr(Password)))
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly file As StubDocument

        Friend Sub New(ByVal file As StubDocument)
            Me.file = file
        End Sub

        ''' <summary>
        ''' Only Filename and Password count in this stub; Excel also applies FileFormat,
        ''' WriteResPassword and the other options.
        ''' </summary>
        Public Sub SaveAs(ByVal Filename As Object, Optional ByVal FileFormat As Object = Nothing, Optional ByVal Password As Object = Nothing,
                          Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal ReadOnlyRecommended As Object = Nothing,
                          Optional ByVal CreateBackup As Object = Nothing, Optional ByVal AccessMode As XlSaveAsAccessMode = XlSaveAsAccessMode.xlNoChange)
            file.Save(CStr(Filename), CStr(Password))
        End Sub

        Public Sub Close()
        End Sub
    End Class
End Namespace
