''' <summary>
''' genRestImage creates one only to borrow its device context for building the metafile, then
''' disposes it.
''' </summary>
Public Class frmRefresh

End Class
