Namespace My.Resources

    ''' <summary>
    ''' Typed access to the images in My Project/Resources.resx.
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("DvdCoverPrinter.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property eyedropper() As Bitmap
            Get
                Return CType(ResourceManager.GetObject("eyedropper"), Bitmap)
            End Get
        End Property
    End Module
End Namespace
