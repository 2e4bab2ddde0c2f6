Namespace My.Resources

    ''' <summary>
    ''' The part's own resources (My\Resources.resx): the button pictures of the construction forms.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("projRuntimeControls.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property exit1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("exit1"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property size_both_32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("size_both_32"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property layer_transparent() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("layer_transparent"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property edit_delete() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("edit_delete"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property folder_blue_windows() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("folder_blue_windows"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property color() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("color"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property paint() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("paint"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OK"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Rastend() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Rastend"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Tastend() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Tastend"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
