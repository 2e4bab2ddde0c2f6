''' <summary>
''' listview with double buffering to avoid flickering
''' </summary>
Public Class MyListView
   Inherits ListView

   Public Sub New()
      ' Style and property together turn on buffered painting, so redraws do not flicker.
      Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
      Me.DoubleBuffered = True
   End Sub
End Class
