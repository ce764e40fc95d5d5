Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ActivationHandler.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property wall_of_binary_code_logo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("wall_of_binary_code_logo"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
