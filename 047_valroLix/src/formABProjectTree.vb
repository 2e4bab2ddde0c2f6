Partial Public Class formABProjectTree
    'ABProject
    Inherits ProjNetMain.clsFormManager

#Region "Local Imports constants variables structure enums declaration"
    Const PROP_NONE As Integer = 0
    Const PROP_NAME_PATHFILE As Integer = 1
    Const PROP_IMAGE_ICON As Integer = 2

#End Region

#Region "Local Const"
    Const FORMOPT_LISTSELWIDTH As Integer = 30

    Const DEFVIEWWIDTH As Integer = 500
    Const DEFVIEWHEIGHT As Integer = 500

    'Resource-properties für diese Komponente
    Private Const FRMRES_NAME As String = "formABProjectTree"


    'predefined dialog_values for Ressource
    Const ABSTUDIO_NAME As String = "S7-Code"
#End Region

#Region "Local enums and types"

    '------- Inifile (Projektinformationen)
    Public Enum GridTYPCOLUMNSBASE
        ''' <summary>
        ''' MAX gives the column count, 2.
        ''' </summary>
        PROPERTY1_FILEPATHNAME = 0
        PROPERTY2_IMAGEICON
        MAX
    End Enum


    ''' <summary>
    ''' Art der Darstellung im Layout - 
    ''' Apply: Sofortiges Anwenden bei Selektion bzw. KEy-Down als auch vollständige Auflistung
    ''' Ref: nur als Anzeige, nicht als Anwendung bei Selektion bzw. KEy-Down;  nur Aktionen Return bzw. Key-Up finden statt
    '''       d.h. dass keine sichtbare veränderung bei Positionierungsaktionen statt
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SELKeyMode
        ''' <summary>
        ''' Apply acts on selection and key-down. Ref only reacts to Return or key-up, so moving
        ''' through the list changes nothing visible.
        ''' </summary>
        Apply
        Ref
    End Enum

    ''' <summary>
    ''' Status des Change des Layoutss
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ChangeLayoutStatus
        ''' <summary>
        ''' unchanged
        ''' </summary>
        ''' <remarks></remarks>
        unchanged
        ''' <summary>
        ''' set changed with Auto-Preview (no Increment of Layoutnumber)
        ''' </summary>
        ''' <remarks></remarks>
        changed
    End Enum
#End Region


#Region "privat Variale, Init, Load, refresh, Resize-form bzw. content"
    ''' <summary>
    ''' Allgemeine Initialisierungen des Formulars als Konstruktor
    ''' </summary>
    ''' <remarks>IMPORTANT: muss aus dem Konstruktor heraus aufgerufen werden</remarks>
    Private Sub InitForm()

        ' The base setup must come first, because content and tree properties are applied to the
        ' tree it registers. Errors are swallowed and leave the form partly set up.
        Try
            '-- initialization params 

            Call MyBase.initForm(cBase, cFS, cPS, formRes,
                                 Me.treeView,
                                 False,
                                 Me.treeView._CTVFIND0(0)(c1Tree.CT0_NAME2),
                                 True, Me.treeView.treeContent)


            '-- Daten in Tree darstellen
            Call initContentInTree()

            'Eigenschaften des Trees initialisieren
            'Alle ausklappen, Trees in True verknüpfen
            Call setTreeCommonProperties()

            loadedLayoutNr = -1


            '-goForm- von Exe gestartet setzen->Darstellung als globales Form
            Call setMeRunningAsGoForm(treeView, cBase)

        Catch ex As Exception
            '--
        End Try
    End Sub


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

    ''' <summary>
    ''' Events werden nach Click des OK_Buttons in OptionForm getriggert
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub projSettings_SettingsSaved() Handles cPS.SettingsSaved
        '--- Refresh form data

        Try

            '-oForm-
            refreshForm()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Verarbeitung FAux
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub formRes_evUserFkt(ByRef e As ProjNetMain.clsFormRes.evUserFktArgs) _
        Handles formRes.evUserFkt

        Try
            ' Every call addressed to this form is marked handled, but no subfunction runs; the
            ' Case Else ignores them all.
            If e.fktName = FRMRES_NAME Then
                ' diese Abfrage nur, wenn nur eigene Formular-fnc zugelassen
                e.handled = True

                '--- Abfrage der Prozessaufrufe der Ressource mit Return
                Select Case e.subFktName
                    Case Else
                        'alle anderen Funktionsaufrufe werden ignoriert - 
                        ' Abfrage auf Button down & up sollte verdoppelung der Ausführung verhindern
                End Select

            End If
        Catch
            'do nothing 

        End Try

    End Sub


    ''' <summary>
    ''' Fehler aus Layoutcompiler
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub formRes_errLine(ByVal e As ProjNetMain.clsFormRes.evErrLineArgs) _
        Handles formRes.errLine

        Try
            ' Error lines are only shown while the form is visible.
            If Me.Visible Then
                Call ShowErrorInLine(e, Me.lblErrLine, Me.BackColor)

            End If
        Catch
            'do nothing
        End Try
    End Sub

#End Region


#Region "Methods for others Items in this Form"
    ''' <summary>
    ''' FillinGridIsoData - zeile auft Base-Daten in Grid eintragen
    ''' </summary>
    ''' <remarks>Eintragen Projektdaten aktuell </remarks>
    Private Sub initContentInTree()

        '--- IMPORTANT: called from setCustomerData

    End Sub

    ''' <summary>
    ''' Eigenschaften des Trees initialisieren für Tree1 und Tree2 immmer gleich
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setTreeCommonProperties()

        'Treestruktur muss immer synchron sein
        treeView.Tree.NoLevelNamesInCollection = True


    End Sub

    ''' <summary>
    ''' Treeview-Items mit Node-Level, Layoutnr und Aktion ButtonDown-Typ
    ''' </summary>
    ''' <param name="nodes">einzufügende Knoten</param>
    ''' <param name="parTagAction">1=Node-Tag Datastruct für alle Treeviews festlegen
    '''                                0=einzugeben</param>
    ''' <remarks></remarks>
    Public Sub insNodes(ByVal nodes As c1.Win.C1Tree.C1TreeNodeCollection,
                        ByVal parTagAction As Integer)

    End Sub

#End Region

#Region "Others supported functions"
#End Region


End Class
