Namespace My.Resources

    ''' <summary>
    ''' The project's resources, from Resources.resx: the digital font's bytes and the logo.
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Meters.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property DS_DIGIB() As Byte()
            Get
                Return CType(ResourceManager.GetObject("DS_DIGIB"), Byte())
            End Get
        End Property

        Friend ReadOnly Property log() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("log"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
