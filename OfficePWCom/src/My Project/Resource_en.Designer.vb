Namespace My.Resources
    ' The English messages (Resource_en.resx), used for every culture but "ja-JP".
    Friend Class Resource_en
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("OfficePWCom.Resource_en", GetType(Resource_en).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property IsInstallNormal() As String
            Get
                Return ResourceManager.GetString("IsInstallNormal", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Check() As String
            Get
                Return ResourceManager.GetString("Check", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TimeLimit1() As String
            Get
                Return ResourceManager.GetString("TimeLimit1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TimeLimit2A() As String
            Get
                Return ResourceManager.GetString("TimeLimit2A", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TimeLimit2B() As String
            Get
                Return ResourceManager.GetString("TimeLimit2B", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TimeOver1() As String
            Get
                Return ResourceManager.GetString("TimeOver1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TimeOver2() As String
            Get
                Return ResourceManager.GetString("TimeOver2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TimeOver3() As String
            Get
                Return ResourceManager.GetString("TimeOver3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Message() As String
            Get
                Return ResourceManager.GetString("Message", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RTITLE() As String
            Get
                Return ResourceManager.GetString("RTITLE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Error1() As String
            Get
                Return ResourceManager.GetString("Error1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Error2() As String
            Get
                Return ResourceManager.GetString("Error2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Error3() As String
            Get
                Return ResourceManager.GetString("Error3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Error4() As String
            Get
                Return ResourceManager.GetString("Error4", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Error5() As String
            Get
                Return ResourceManager.GetString("Error5", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Error6() As String
            Get
                Return ResourceManager.GetString("Error6", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MultipleSelection() As String
            Get
                Return ResourceManager.GetString("MultipleSelection", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotMatchPassword() As String
            Get
                Return ResourceManager.GetString("NotMatchPassword", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IsError() As String
            Get
                Return ResourceManager.GetString("IsError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IsComplete() As String
            Get
                Return ResourceManager.GetString("IsComplete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IsComplete2() As String
            Get
                Return ResourceManager.GetString("IsComplete2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotWordInstalled() As String
            Get
                Return ResourceManager.GetString("NotWordInstalled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotExcelInstalled() As String
            Get
                Return ResourceManager.GetString("NotExcelInstalled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotPPInstalled() As String
            Get
                Return ResourceManager.GetString("NotPPInstalled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotPDFtkInstalled() As String
            Get
                Return ResourceManager.GetString("NotPDFtkInstalled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StopMsg() As String
            Get
                Return ResourceManager.GetString("StopMsg", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotFoundPDFtk1() As String
            Get
                Return ResourceManager.GetString("NotFoundPDFtk1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotFoundPDFtk2() As String
            Get
                Return ResourceManager.GetString("NotFoundPDFtk2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileNotFound() As String
            Get
                Return ResourceManager.GetString("FileNotFound", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
