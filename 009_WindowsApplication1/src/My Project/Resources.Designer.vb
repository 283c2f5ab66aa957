Namespace My.Resources

    ''' <summary>
    ''' The project's images, from Resources.resx.
    ''' </summary>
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

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        ''' <summary>
        ''' Shown over the parameter list while the device is read.
        ''' </summary>
        Friend ReadOnly Property ActivityIndicator() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ActivityIndicator", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>
        ''' The picture on the help buttons.
        ''' </summary>
        Friend ReadOnly Property QuestionMark() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("QuestionMark", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module

End Namespace
