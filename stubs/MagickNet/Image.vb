' Stand-in for the outside MagickNet library (an ImageMagick wrapper): an image read from a file,
' resized, and handed out as a Bitmap. Reads the formats System.Drawing reads.
Imports System.Drawing

Public Class Image
    Private _Bitmap As Bitmap

    Public Sub New(ByVal Filename As String)
        Using Src As New Bitmap(Filename)
            _Bitmap = New Bitmap(Src)
        End Using
    End Sub

    Public Sub Resize(ByVal Size As Size)
        Dim Neu As New Bitmap(_Bitmap, Size)
        _Bitmap.Dispose()
        _Bitmap = Neu
    End Sub

    Public Shared Function ToBitmap(ByVal Img As Image) As Bitmap
        Return New Bitmap(Img._Bitmap)
    End Function
End Class
