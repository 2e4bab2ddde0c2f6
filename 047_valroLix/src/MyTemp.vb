''' <summary>
''' Bare subclasses of Button, Panel and Label that add no members.
''' </summary>
Public Class MyTempButton
    Inherits System.Windows.Forms.Button
End Class
Public Class MyTempPanel
    Inherits System.Windows.Forms.Panel
End Class
Public Class MyTempLabel
    Inherits System.Windows.Forms.Label
End Class
