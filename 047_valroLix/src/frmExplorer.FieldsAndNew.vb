Imports projFIp.clsFIp
Imports ProjNetMain
Imports ProjNetMain.clsAppData
Imports ProjNetMain.clsMySettings
Imports ProjNetMain.clsFormRes
Imports C1.Win.C1TrueDBGrid
Partial Class frmExplorer
    Inherits System.Windows.Forms.Form

    Friend WithEvents ImageListBkhf As System.Windows.Forms.ImageList


    'Diese Klasse dient als API-Zugriff, um Flackern bei verschiedenen Steuerelementen zu vermindern. Die einzige Möglichkeit das Systemsteuerelement zu veranlassen nicht zu 
    '        Zeichnen, nachdem die kleinsten Details verändert wurden.
    Public Sub Freeze()
        'Aufhören den Bildschirm neu zu schreiben > Veranlasst keine WM_PAINT Nachrichten, während die Bildschirm nicht gezeichnet wird.
        LockWindowUpdate(GetDesktopWindow)
    End Sub
    ''' <summary>
    ''' Passing 0 releases the lock that Freeze set. Freeze locks the whole desktop window, and only
    ''' one window can be locked at a time, so every Freeze must be followed by Defrost, also when
    ''' an error occurs. Otherwise no window on the desktop repaints.
    ''' </summary>
    Public Sub Defrost()
        'Beginnen die Eigenschaften eines Steuerelementes wieder neu zu zeichnen > nimmt die Hook-Nachrichtenfunktion weg. 
        LockWindowUpdate(0)
    End Sub

    ' MDI Aufrufe

    Dim aktFileProcess As String = "none"
    Dim aktInfoID As Integer = 10

    ''''Gridvariabeln
    Dim aktSelCol As New Microsoft.VisualBasic.Collection


    Dim columnCpyDate As New C1DataColumn
    Dim columnComment As New C1DataColumn
    Dim fileBgWorkerData As New fileBgWorkData

    ''' <summary>
    ''' There are seven captions for the file list, one for each column.
    ''' </summary>
    Dim FILELISTTABLE_COLNAME() As String = {"Datei", "Type", "Größe", "... erstellt am", "... letzte Änderung", "... letzter Zugriff", "... letzte Kopie"}

    ''' <summary>
    ''' Several message templates carry %s, %s1 and %s2 markers. Keep these markers unchanged when
    ''' editing or translating the text.
    ''' </summary>
    Dim Local_Text() As String = {"Produktionsdateien", "Dateiordner", "Ordner:", "Datei: ", "Basispfad:", "Löschfunktion", "Möchten Sie die folgende(n) Datei(en): %s wirklich löschen?", "Datei(en) gelöscht:", "Kopierfunktion", "Sie haben die folgende(n) Datei(en): %s kopiert", "Ausgewählt: %s von %s2 / Kopiert: %s1", "Ausgewählt: %s von %s2 / Gelöscht: %s1", "Setze Basispfad", "Setze Zielpfad", "Basispfad Produktionsdateien gesetzt:", "Zielpfad Produktionsdateien gesetzt:", "Pfad: %s nicht ansprechbar!", "Quellpfad und Zielpfad sind identisch!", "Keine Daten angewählt!", "Funktion: <%s> ausführen?", "Lade Dateilisting: %s1 von %s2", "Interner Fehler / Funktion nicht möglich! (siehe Details)", ""}

    ''' <summary>
    ''' InitializeComponent runs first so the designer controls exist for the setup calls that
    ''' follow it.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        ' This has to be created before initForm below, because initForm gets its argument from
        ' cBase.appPath().
        cBase = New ProjNetMain.clsAppData()
        'add any initialization after the InitializeComponent() call.

        ' Parameterinitialisierung (Pfad zur ini - Datei)


        Call initForm(cBase.appPath())


        Call initFileList()

    End Sub


End Class
