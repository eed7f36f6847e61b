Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Paychex_Preview.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The form's banner, 458 x 80.
        ''' </summary>
        Friend ReadOnly Property header__paychex_preview_201() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("header__paychex_preview_201"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
