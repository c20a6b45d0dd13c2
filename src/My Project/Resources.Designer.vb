Namespace My.Resources
    ''' <summary>
    ''' The project's resources (My Project/Resources.resx). The images are kept as base64 PNG text,
    ''' which the SDK build embeds without a binary serializer.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Private Function GetImage(ByVal name As String) As Global.System.Drawing.Bitmap
            Dim bytes() As Byte = Global.System.Convert.FromBase64String(ResourceManager.GetString(name))
            Return New Global.System.Drawing.Bitmap(New Global.System.IO.MemoryStream(bytes))
        End Function

        Friend ReadOnly Property icon_logo_1() As Global.System.Drawing.Bitmap
            Get
                Return GetImage("icon_logo_1")
            End Get
        End Property

        Friend ReadOnly Property dynamiclogo() As Global.System.Drawing.Bitmap
            Get
                Return GetImage("dynamiclogo")
            End Get
        End Property

        Friend ReadOnly Property vehicle() As Global.System.Drawing.Bitmap
            Get
                Return GetImage("vehicle")
            End Get
        End Property

        Friend ReadOnly Property location() As Global.System.Drawing.Bitmap
            Get
                Return GetImage("location")
            End Get
        End Property
    End Module
End Namespace
