Namespace My.Resources

    'Images of the program (blank placeholders in Resources.resx).
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Reinforced_Concrete_Beam.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property copy__2_() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("copy__2_", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sSettings30() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sSettings30", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Settings30() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Settings30", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1delete() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_1delete", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1edit() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_1edit", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1new_add1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_1new_add1", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property add80() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("add80", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1save_as() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_1save_as", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1save() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_1save", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1Open() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_1Open", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property new80() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("new80", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Bar_Capacity() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Bar_Capacity", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Apply35() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Apply35", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property close() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("close", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _default() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_default", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SLAB_T1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SLAB_T1", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SLAB_T2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SLAB_T2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SLAB_T3() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SLAB_T3", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SLAB_T4() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SLAB_T4", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
