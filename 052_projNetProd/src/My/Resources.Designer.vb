Namespace My.Resources

    ''' <summary>
    ''' The part's own resources (My\Resources.resx): the menu pictures of the production forms.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("projNetProd.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property AddSelection() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AddSelection"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Ende() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Ende"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Filter() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Filter"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mnuDeleteFilter() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mnuDeleteFilter"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mnuRefresh() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mnuRefresh"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
