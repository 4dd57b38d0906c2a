'------------------------------------------------------------------------------
' The program's strongly typed resources: the icons and images in Resources.resx.
'------------------------------------------------------------------------------

Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("HardMon.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property favicon() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("favicon", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property i_save() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("i_save", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property i_font() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("i_font", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property i_grid() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("i_grid", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property i_refresh() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("i_refresh", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property i_info() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("i_info", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icons8_start_16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icons8_start_16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icons8_stop_16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icons8_stop_16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icons8_close_16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icons8_close_16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icons8_globe_16__1_() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icons8_globe_16__1_", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icomputer() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icomputer", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MotherboardIcon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MotherboardIcon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CpuIcon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CpuIcon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GpuIcon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GpuIcon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property iram() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("iram", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HddIcon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HddIcon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ibattery() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ibattery", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property inetwork() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("inetwork", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sclock() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sclock", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sload() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sload", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property stemp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("stemp", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property spower() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("spower", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sfan() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sfan", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property svoltage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("svoltage", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property susage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("susage", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property iother() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("iother", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property spercent() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("spercent", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sdischargerate() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sdischargerate", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property schargerate() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("schargerate", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property schemistry() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("schemistry", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property smanufacturer() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("smanufacturer", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sdesigncapacity() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sdesigncapacity", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property shealth() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("shealth", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sdownload() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sdownload", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property supload() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("supload", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
