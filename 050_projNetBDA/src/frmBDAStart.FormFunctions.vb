' Queues an export of a past day by setting the date picker and the refresh and export flags, and
' reports whether a refresh may run from that same flag.
Imports System.Data.SqlClient
Imports projNetMain.MyClasses

Partial Friend Class frmBDAStart
    Inherits System.Windows.Forms.Form

#Region " Form Functions"

#Region " Export to Excel Day up to date"
    Friend Sub exportDayToExcel(ByVal sDate As String)
        Try
            ' Only a day other than today sets the flags; an unparsable sDate throws and is
            ' swallowed, leaving all state unchanged.
            If Now.ToShortDateString <> DateTime.Parse(sDate).ToShortDateString Then
                dtDate.Value = sDate
                flagRefresh = 1
                doExport = 1
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region " Check Can Refresh "
    ''' <summary>
    ''' True only while flagRefresh is 0, so a queued export blocks refresh.
    ''' </summary>
    Friend Function canRefresh() As Boolean
        canRefresh = False
        If flagRefresh = 0 Then canRefresh = True
    End Function
#End Region

#End Region

#Region " Properties "

#End Region

End Class
