' Gives outside applications the shared application path and the watch list. Setting appPath
' creates cBuild only while it is still Nothing; later sets keep that builder.
Option Explicit Off

''' <summary>
''' Schnittstelle to Configuration or Debug from outside Applications.
''' </summary>
Public Class clsInterop
    Public Property appPath() As String
        Get
            Return ProjNetMain.appPath
        End Get
        Set(ByVal value As String)
            ProjNetMain.appPath = value
            If cBuild Is Nothing Then
                cBuild = New clsConnBuilder(value, "")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns 1 whether or not the call succeeded.
    ''' </summary>
    Public Function showWatchList() As Long
        Dim nRet As Long = 1
        Try
            cBuild.showWatchList("")

        Catch ex As Exception

        End Try
        Return nRet

    End Function

End Class
