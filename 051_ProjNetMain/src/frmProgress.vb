''' <summary>
''' Declares a progress form class that defines no members or event handlers.
''' </summary>
Friend Class frmProgress


End Class
