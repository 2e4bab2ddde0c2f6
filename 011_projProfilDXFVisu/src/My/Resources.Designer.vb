Namespace My.Resources

    ''' <summary>
    ''' The part's own resources (My\Resources.resx): Cross_16, a small cross picture whose property
    ''' items serve modDxf as templates for the reference data written into converted pictures.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("projProfilDXFVisu.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Cross_16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Cross_16"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
