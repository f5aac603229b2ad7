Namespace My.Resources

    ''' <summary>
    ''' The images of the project's own resource file, My Project\Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ValvaNia.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property av_7000_off() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("av_7000_off"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property header() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("header"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
