''' <summary>
''' Loads a label picture (PCX and other formats through MagickNet) scaled to the given size.
''' </summary>
Public Module MOD_GetMagickImage
    Public Function GetMagickImage(ByVal Filename As String, ByVal Size As Size) As MagickNet.Image
        Dim Img As New MagickNet.Image(Filename)
        Img.Resize(Size)
        Return Img
    End Function
End Module
