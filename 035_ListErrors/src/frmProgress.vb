''' <summary>
''' Controls and window styling come entirely from the designer part.
''' </summary>
Friend Class frmProgress
End Class
