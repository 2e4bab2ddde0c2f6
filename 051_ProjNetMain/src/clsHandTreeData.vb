' Holds the settings of one tree entry as plain fields, and clone copies each of them into a new
' instance.
Option Explicit On
Public Class clsHandTreeData
    Friend Bereich As String = ""
    Friend DisplBereich As clsBereichAnzeige = Nothing
    Friend plcVar As String = ""
    Friend visibleRights As String = ""
    Friend visibleVar As String = ""
    Friend lockedRights As String = ""
    Friend Caption As String = ""
    Friend rastend As Boolean = False
    Friend plcStatus As String = ""
    Friend plcOffset As Short = -1
    Friend inp1 As String = ""
    Friend inp2 As String = ""
    Friend outp1 As String = ""
    Friend outp2 As String = ""
    Friend [Type] As enHandTreeTypen = enHandTreeTypen.hft
    Friend icon As String = ""
    Friend tab As String = ""
    ''' <summary>
    ''' Copies all seventeen fields by assignment, so the DisplBereich value is assigned rather than
    ''' cloned. If anything throws, Nothing is returned instead of a partial copy.
    ''' </summary>
    Public Function clone() As clsHandTreeData
        Try
            Dim k As New clsHandTreeData
            k.Bereich = Bereich
            k.DisplBereich = DisplBereich
            k.plcVar = plcVar
            k.Caption = Caption
            k.visibleRights = visibleRights
            k.visibleVar = visibleVar
            k.lockedRights = lockedRights
            k.rastend = rastend
            k.plcStatus = plcStatus
            k.plcOffset = plcOffset
            k.inp1 = inp1
            k.inp2 = inp2
            k.outp1 = outp1
            k.outp2 = outp2
            k.Type = [Type]
            k.icon = icon
            k.tab = tab
            Return k
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Sub New()

    End Sub
    ''' <summary>
    ''' hft is 0, which is also the Type a new instance starts with.
    ''' </summary>
    Friend Enum enHandTreeTypen
        hft = 0
        inputText = 1
        inputVal = 2
    End Enum
End Class
