Imports projFIp.FiBAPInfo_ModAllg
Imports projStyleIcons

Public Partial Class formParameterGrid
    Inherits ProjNetMain.clsFormManager

#Region "Local Imports constants variables structure enums declaration"
    ''' <summary>
    ''' Property ids, where PROP_NONE means no property. formABProjectTree uses the same values in
    ''' its own copy.
    ''' </summary>
    Const PROP_NONE As Integer = 0
    Const PROP_NAME_PATHFILE As Integer = 1
    Const PROP_IMAGE_ICON As Integer = 2

#End Region

#Region "Local Const"
    Const FORMOPT_LISTSELWIDTH As Integer = 30

    ''' <summary>
    ''' Default view size in pixels, 500 x 500, as in formABProjectTree.
    ''' </summary>
    Const DEFVIEWWIDTH As Integer = 500
    Const DEFVIEWHEIGHT As Integer = 500


#End Region

#Region "privat Variale, Init, Load, refresh, Resize-form bzw. content"

    ''' <summary>
    ''' Aktualisierungsroutine des Formulars
    ''' wird bei Erzeugen des Formulars oder bei einer Veränderung des Sprachselectes genutzt
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub refreshForm()
        'Sprache laden mit Textvorbelegung
        'Text in allen Controls refreshen

        '--- IMPORTANT: Betrifft nur die spezifischen Aktionen für die Form der Componente, die aber ebenfalls beim FrmNew nötig sind!!
        '-----------------------------------------------------------------
        '-1- BaseinitFnc
        '--- hier nur die representativen Widgets, die nicht der standardroutine entsprechen (üblicherweise alle Widgets)
        Call MyBase.refreshForm()

        '-4- lokale Controls
        Call formRes.refresh()
    End Sub

#End Region

End Class
