Namespace My.Resources

    'Strongly typed access to the images in Resources.resx (blank placeholders).
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("WindowsApplication1.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property dam() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("dam", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _2ngam() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_2ngam", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _2goi() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_2goi", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1ngam() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_1ngam", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property logo_2_() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("logo_2_", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property bang_tra_dien_tich_cot_thep_co_ban_min() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("bang_tra_dien_tich_cot_thep_co_ban_min", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
