Namespace My.Resources

    ''' <summary>
    ''' The project's images, read from My Project\Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("GalbeDex.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Accounts_icon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Accounts_icon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Advanced_icon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Advanced_icon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Geog_icon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Geog_icon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Shield_Icon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Shield_Icon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property bullet_green() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("bullet_green", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property bullet_red() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("bullet_red", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property comp_icon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("comp_icon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property delete() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("delete", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property devices_icon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("devices_icon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property down_arrow() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("down_arrow", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property edit() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("edit", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property globe_icon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("globe_icon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property green_shield() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("green_shield", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property home_icon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("home_icon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property loader() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("loader", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property logo_velraren_business_rgb_negative() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("logo_velraren_business_rgb_negative", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property outdated_defs() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("outdated_defs", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property red_shield() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("red_shield", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property save() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("save", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property shield() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("shield", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tool_icon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tool_icon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property up_arrow() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("up_arrow", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
