Namespace My.Resources

    ''' <summary>
    ''' Strongly typed access to the images in My Project/Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ATarget.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property magnify() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("magnify", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Annotate_Error() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Annotate_Error", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property timeserver() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("timeserver", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property timeclient() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("timeclient", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property led_red_sm() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led_red_sm", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property led_green_sm() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led_green_sm", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property led_grey() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led_grey", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sound_test() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sound_test", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module

End Namespace
