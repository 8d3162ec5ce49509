Namespace My.Resources

    ''' <summary>
    ''' The sounds of My Project\Resources.resx (short silent placeholders in Resources\).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("valviTro.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Splat() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Splat")
            End Get
        End Property

        Friend ReadOnly Property camera_focus() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("camera_focus")
            End Get
        End Property

        Friend ReadOnly Property Store() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Store")
            End Get
        End Property

    End Module

End Namespace
