Namespace My.Resources

    ''' <summary>
    ''' The part's own resources (My\Resources.resx): the pictures of the about box.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ProjNetMain.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Beckhoff_Logo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Beckhoff_Logo"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TC3() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TC3"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
