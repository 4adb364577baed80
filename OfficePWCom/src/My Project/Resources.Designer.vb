Namespace My.Resources
    ' The Japanese messages (Resources.resx), the program's default set.
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("OfficePWCom.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property IsInstallNormal() As String
            Get
                Return ResourceManager.GetString("IsInstallNormal", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Check() As String
            Get
                Return ResourceManager.GetString("Check", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeLimit1() As String
            Get
                Return ResourceManager.GetString("TimeLimit1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeLimit2() As String
            Get
                Return ResourceManager.GetString("TimeLimit2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeOver1() As String
            Get
                Return ResourceManager.GetString("TimeOver1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeOver2() As String
            Get
                Return ResourceManager.GetString("TimeOver2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeOver3() As String
            Get
                Return ResourceManager.GetString("TimeOver3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Message() As String
            Get
                Return ResourceManager.GetString("Message", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RTITLE() As String
            Get
                Return ResourceManager.GetString("RTITLE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Error1() As String
            Get
                Return ResourceManager.GetString("Error1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Error2() As String
            Get
                Return ResourceManager.GetString("Error2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Error3() As String
            Get
                Return ResourceManager.GetString("Error3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Error4() As String
            Get
                Return ResourceManager.GetString("Error4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Error5() As String
            Get
                Return ResourceManager.GetString("Error5", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Error6() As String
            Get
                Return ResourceManager.GetString("Error6", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MultipleSelection() As String
            Get
                Return ResourceManager.GetString("MultipleSelection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotMatchPassword() As String
            Get
                Return ResourceManager.GetString("NotMatchPassword", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IsError() As String
            Get
                Return ResourceManager.GetString("IsError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IsComplete() As String
            Get
                Return ResourceManager.GetString("IsComplete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IsComplete2() As String
            Get
                Return ResourceManager.GetString("IsComplete2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotWordInstalled() As String
            Get
                Return ResourceManager.GetString("NotWordInstalled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotExcelInstalled() As String
            Get
                Return ResourceManager.GetString("NotExcelInstalled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotPPInstalled() As String
            Get
                Return ResourceManager.GetString("NotPPInstalled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotPDFtkInstalled() As String
            Get
                Return ResourceManager.GetString("NotPDFtkInstalled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StopMsg() As String
            Get
                Return ResourceManager.GetString("StopMsg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotFoundPDFtk1() As String
            Get
                Return ResourceManager.GetString("NotFoundPDFtk1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotFoundPDFtk2() As String
            Get
                Return ResourceManager.GetString("NotFoundPDFtk2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileNotFound() As String
            Get
                Return ResourceManager.GetString("FileNotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PDFtkURL() As String
            Get
                Return ResourceManager.GetString("PDFtkURL", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
