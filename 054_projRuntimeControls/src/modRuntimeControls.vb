' Builds dynamic HMI forms from .xcon construction files at runtime and opens them on request,
' either from '#'-separated button function strings or from PLC variables. getForms is the central
' setup call. It first runs generateResources to create the application objects, paths, folders
' and button settings. It then scans the FormConstruction folder, puts one frmMainConstruction per
' file into colForm, and registers one ADS notification per form; a Boolean True on that
' notification opens the form through showForm. addForm and deleteForm change the set of forms and
' then call getForms(True), so colForm and the PLC connections match the folder again, while the
' remaining helpers read and write single database values, scale images and pick contrast colours.
Imports ProjNetMain            ' Netzwerk und Konfigurationsdaten
Imports C1.Win.C1TouchToolKit  ' Touch und Grafikstuff 
Imports System.Data.OleDb
Imports System.IO
Imports System.Drawing.Drawing2D

''' <summary>
''' All members are Friend or Public at module level, so every form of the project reads and changes
''' this shared state directly, without an instance.
''' </summary>
Module modRuntimeControls

    ' ----------------------------------------------------------------------------
    '           Konstanten
    ' ----------------------------------------------------------------------------
    Friend Const PLCShowFormBaseName As String = ".HMIShowForm."
    ' ----------------------------------------------------------------------------
    '           Variable
    ' ----------------------------------------------------------------------------
    Friend appPath As String
    ''' <summary>
    ''' Set in generateResources to appPath\LangRes\Form\FormConstruction\Bilder and filled with a
    ''' copy of appPath\Bilder on the start that first creates that folder.
    ''' </summary>
    Friend appPathPicture As String
    ''' <summary>
    ''' appPath with its last path segment removed, e.g. D:\Hmi\App becomes D:\Hmi; it replaces
    ''' ~MENUPATH~ in the database paths of readMDBVal and writeMDBVal.
    ''' </summary>
    Friend menuPath As String
    Friend flagAppEnde As Boolean = False   ' App wird beendet 
    ''' <summary>
    ''' Set True after the first full folder scan in getForms; while it is True, getForms skips the
    ''' scan unless it is called with reLoad True.
    ''' </summary>
    Friend flagColFormLoad As Boolean   ' ColForm's erstellet - wird einmalig beim Start erstellt , andern jederzeit moglich 
    ''' <summary>
    ''' Keyed by form name, the part after 'FormConstruction-' in the file name; a VB Collection
    ''' compares keys without case, so names that differ only in case count as the same form.
    ''' </summary>
    Friend colForm As New Collection    ' Auflistung alle Forms
    Friend colPanelConstr As New Collection    ' Auflistung alle Panel Box-Konstruktion


    ''' <summary>
    ''' Declared WithEvents so the Handles clauses at the end of the module receive its language,
    ''' login and resource events; assigning it in generateResources hooks those handlers to the new
    ''' object.
    ''' </summary>
    Friend WithEvents cBuild As clsConnBuilder  ' Globale Hilfsfunktionen 

    ''' <summary>
    ''' Created once in generateResources; whether it is still Nothing decides if the one-time
    ''' initialisation runs.
    ''' </summary>
    Friend cApp As clsAppData                  ' AppEbene Listen etc....
    ''' <summary>
    ''' Created on the first getForms call; its cAds member carries all PLC connections of the group
    ''' HMIShowForm registered in this module.
    ''' </summary>
    Friend cAdsCtrl As clsAdsCtrl              ' Klasse für Kapselung von ADS 
    Friend flagAdmin As Boolean         ' flag gibt an ob User AdminRechte hat
    ''' <summary>
    ''' Used here only for its msgBoxComm message boxes; nothing in this module assigns it.
    ''' </summary>
    Friend cForm As clsFormConstruction          ' Functions and Infos for Forms 
    ''' <summary>
    ''' Created on the first getForms call if it is still Nothing.
    ''' </summary>
    Friend fRefresh As frmRefresh

    ''' <summary>
    ''' Copied from cBuild.regCodeAppl on each getForms call; when it is False, addForm appends a
    ''' demo notice to the title of the new form.
    ''' </summary>
    Friend regOk As Boolean

    ''' <summary>
    ''' These button and label values are read from ProjectSettings in generateResources; each keeps
    ''' its last value (0 at start) when the settings or its key cannot be read.
    ''' </summary>
    Friend fktLabelBackColor As Integer
    Friend fktButtonBackColor As Integer
    Friend fktButtonHeight As Integer
    Friend fktButtonBorderColor As Integer
    ''' <summary>
    ''' Values above 0 select the new button style, which changes the fallback height used for
    ''' fktButtonHeight.
    ''' </summary>
    Friend fktButtonStyle As Integer


    ' ----------------------------------------------------------------------------
    '           Sub 
    ' ----------------------------------------------------------------------------
    ' -----------------------------------------------------------------------------
    ' Function     : cBuild_refreshResourceAfterEdit
    ' Descrpiption : changes have done after language edit 
    '                resource change refreshed 
    ' -----------------------------------------------------------------------------
    Friend aktResourceRefresh As Integer = 0
    ''' <summary>
    ''' Increments aktResourceRefresh each time cBuild raises refreshResourceAfterEdit, so the
    ''' counter grows by one per language edit; a changed value means at least one refresh happened
    ''' since it was last read.
    ''' </summary>
    Private Sub cBuild_refreshResourceAfterEdit() Handles cBuild.refreshResourceAfterEdit
        Try
            aktResourceRefresh = aktResourceRefresh + 1
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Opens a form from colForm by name. It restores the form if minimised, shows it, passes it to
    ''' cBuild.showFrm, calls the frmMainConstruction focus handling and brings it to the front.
    ''' Each of these steps has its own Try, so a failure in one still lets the next run.
    ''' </summary>
    Public Sub showForm(formName As String)
        ' Beschreibung : show DynamicForms 
        Try
            ' A missing name only shows a message; the lookup below then throws, and the outer
            ' Catch ends the sub with no further output.
            If colForm.Contains(formName) = False Then
                cForm.msgBoxComm("Form: " + formName + " not found!")
            End If
            Dim frm As Form = Nothing
            frm = colForm(formName)
            If Not (frm Is Nothing) Then
                ' Restoring first lets the later BringToFront put a form that was minimised back
                ' on screen.
                If frm.WindowState = FormWindowState.Minimized Then
                    frm.WindowState = FormWindowState.Normal
                End If
                Try
                    frm.Show()
                Catch ex As Exception
                    cBuild.msgBoxComm(ex, "Error show DynForm:" + formName)
                End Try
                Try
                    cBuild.showFrm(frm, "")
                Catch ex As Exception
                End Try
                Try
                    ' DirectCast throws for any form that is not a frmMainConstruction; the empty
                    ' Catch lets such forms continue to BringToFront.
                    DirectCast(frm, frmMainConstruction).setFocus()
                Catch ex As Exception
                End Try
                frm.BringToFront()


            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Removes a form after a system-modal OK/Cancel prompt: it drops the form from colForm, moves
    ''' its .xcon file into the Bak subfolder and rescans with getForms(True). Nothing happens when
    ''' the file does not exist, even if the name is in colForm.
    ''' </summary>
    Public Sub deleteForm(formName As String)
        ' Beschreibung : removed Form File , copy to ..\Bak
        Dim flName As String
        Dim flNameBak As String
        flName = appPath + "\LangRes\Form\FormConstruction\FormConstruction-" + formName + ".xcon"
        flNameBak = appPath + "\LangRes\Form\FormConstruction\Bak"
        Try
            If System.IO.File.Exists(flName) = True Then
                Dim result As MsgBoxResult = MsgBox("Delete Form:" + formName, MsgBoxStyle.SystemModal + MsgBoxStyle.OkCancel)
                If result = MsgBoxResult.Ok Then
                    Try
                        If colForm.Contains(formName) = True Then
                            colForm.Remove(formName)
                        End If
                    Catch ex As Exception

                    End Try
                    If System.IO.Directory.Exists(flNameBak) = False Then
                        System.IO.Directory.CreateDirectory(flNameBak)
                    End If
                    ' The backup keeps the original file name, so deleting form Pump moves
                    ' FormConstruction-Pump.xcon to Bak\FormConstruction-Pump.xcon.
                    flNameBak = flNameBak + "\FormConstruction-" + formName + ".xcon"
                    ' File.Move does not overwrite, so an earlier backup of the same form is
                    ' deleted first; only the most recently deleted version is kept.
                    If System.IO.File.Exists(flNameBak) = True Then
                        System.IO.File.Delete(flNameBak)
                    End If
                    System.IO.File.Move(flName, flNameBak)
                    Try
                        ' The rescan closes and re-registers all HMIShowForm PLC connections, so
                        ' the trigger for the moved file is no longer connected.
                        getForms(True)
                    Catch ex As Exception

                    End Try

                End If
            End If
        Catch ex As Exception
            ' flName is assigned before the Try, so the message always names the file the delete
            ' was aimed at.
            cBuild.msgBoxComm(ex, "Error delete File:" + flName)
        End Try


    End Sub
    ''' <summary>
    ''' Splits a function string at '#': the first part picks the action and the second part is its
    ''' argument. Strings with fewer than two parts are ignored, which guarantees that sArr(1)
    ''' exists in every branch below. For example, 'ShowForm#Pump' opens the form Pump, and
    ''' 'ShowMachine#' opens the machine view with frmMain as its parent.
    ''' </summary>
    Friend Sub doClickEvent(s As String, frmMain As Form, cHdlRCtrl As clsHandleRuntimeControls)
        ' Beschreibung : Verarbeiten von Func String WriteState 
        '                Format: DynForm#<FormName>#Ende
        '                Format: DynForm#<FormName>#CloseForm
        '                Format: ShowForm#<FormName>
        Try
            Dim sArr() As String = s.Split("#")
            Dim sVal As String
            If sArr.GetUpperBound(0) < 1 Then
                Exit Sub
            End If
            Select Case sArr(0)
                Case "DynForm"
                    sVal = sArr(1)
                    Select Case sVal
                        Case "Ende"
                            Try
                                ' DynForm#Ende asks the runtime-control handler of the calling
                                ' form to end that form; without a handler nothing happens.
                                If Not (cHdlRCtrl Is Nothing) Then
                                    cHdlRCtrl.frmEnde()
                                End If
                            Catch ex As Exception

                            End Try
                        Case Else

                    End Select
                Case "ShowForm"
                    showForm(sArr(1))
                Case "SetPLCBit"
                Case "Query"
                Case "ShowHelp"
                    ' The argument is a file name under appPath\Help, opened with the program
                    ' associated with its file type.
                    System.Diagnostics.Process.Start(appPath & "\Help\" & sArr(1))
                Case "ShowMachine"
                    ' setParent is called before each dialog that needs an owner, so the dialog
                    ' opens over the calling form.
                    cBuild.setParent(frmMain)
                    cBuild.showMachine()


                Case "ShowPlcErrList"
                    cBuild.setParent(frmMain)
                    cBuild.showPlcErrList()

                Case "ShowTeileverfolgung"
                    cBuild.setParent(frmMain)
                    ' An empty argument, as in 'ShowTeileverfolgung#', falls back to 1.
                    If sArr(1) = "" Then
                        cBuild.showTeileverfolgung(1)
                    Else
                        cBuild.showTeileverfolgung(sArr(1))
                    End If

                Case "ShowWatchlist"
                    cBuild.setParent(frmMain)
                    cBuild.showWatchList("")


                Case "ShowLogdatei"
                    cBuild.setParent(frmMain)
                    cBuild.showLogdatei()


                Case "ShowLanguage"
                    cBuild.showLanguage()

                Case "ShowLogin"
                    cBuild.showLogin()


                Case "ShowAnlagenstatus"
                    cBuild.setParent(frmMain)
                    cBuild.showAnlagenstatus()

                Case "ShowAchshand"
                    cBuild.setParent(frmMain)
                    cBuild.showAchshand()

                Case Else
                    ' Other actions run only when prefixed 'System-'. The prefix is stripped and
                    ' the rest is matched without regard to case, but it is passed on in its
                    ' original case.
                    If sArr(0).StartsWith("System-") Then
                        sArr(0) = sArr(0).Replace("System-", "")
                        ' Systemfunktion 
                        Select Case sArr(0).ToUpper
                            Case "EXTERN"
                                ' Externe Klasse aufrufen 
                                ' Format:
                                ' System-EXTERN#ClassName:Prarameter1,Parameter2 : PLC+1 , PLC-1 , PLC-1#PLC> 
                                ' System-EXTERN#frmBMZoomer:Parameter1,Parameter2 : PLC+1 , PLC-1 , PLC-1#PLC> 
                                cApp.handleFkt(sArr(0) + "~" + sArr(1))
                            Case Else
                                ' Neue Funktionen für Systemverarbeitung aufrufen : Neue Funktion hier anhängen!!!
                                sArr(1) = sArr(1).Replace("~", "#")
                                cApp.handleFkt(sArr(0) + "~" + sArr(1))
                        End Select
                    End If

            End Select
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs a one-time setup guarded by cApp Is Nothing, then reloads the function-button settings
    ''' on every call. The setup creates cApp, takes cBuild from it, derives appPath and menuPath,
    ''' reads the current language and makes sure the form folders exist. Because getForms calls
    ''' this first, the paths and cBuild are ready before any form file is scanned.
    ''' </summary>
    Friend Sub generateResources()
        Try
            If cApp Is Nothing Then
                ' Erzeuge globale Ebene Klassen , Listen etc...
                cApp = New clsAppData("RuntimeControls")
                cBuild = cApp.ConnBuilder
                ' If cApp offers no builder, a standalone clsConnBuilder is created after the
                ' warning, so later cBuild calls still have an object.
                If cBuild Is Nothing Then
                    ' Fehler das clsConnBuilder noch nicht erzeugt 
                    MsgBox("clsConnBuilder not found! Please initialize clsConnBuilder first !", MsgBoxStyle.SystemModal)
                    Try
                        cBuild = New clsConnBuilder(cApp.appPath, "UnitView")
                    Catch ex As Exception
                    End Try
                End If

                Try
                    appPath = cApp.appPath        ' appPath  Klassen.. 
                    menuPath = appPath
                    ' After this first read, aktLanguageId is kept current by the changeLanguage
                    ' and userLogin handlers.
                    aktLanguageId = cApp.getCurrendLangId()
                Catch ex As Exception

                End Try
                Try
                    ' MenuPath um 1 zuruck
                    Dim sPath() As String
                    Dim sPath1 As String
                    sPath1 = appPath
                    sPath = sPath1.Split("\"c, "/"c)
                    ' Dropping the last segment moves one folder up; splitting accepts both '\'
                    ' and '/', but the result is always joined with '\'.
                    ReDim Preserve sPath(sPath.Count() - 2)
                    menuPath = Join(sPath, "\")
                Catch ex As Exception

                End Try
                Try
                    If System.IO.Directory.Exists(appPath + "\LangRes\Form\FormConstruction") = False Then
                        ' Pruefe ob Verzeichniss existiert 
                        System.IO.Directory.CreateDirectory(appPath + "\LangRes\Form\FormConstruction")
                    End If
                    appPathPicture = appPath + "\LangRes\Form\FormConstruction\Bilder"
                    ' Pictures are copied only in the run that creates the Bilder folder, so later
                    ' starts do not overwrite pictures that were already copied.
                    If System.IO.Directory.Exists(appPathPicture) = False Then
                        ' Pruefe ob Verzeichniss existiert 
                        System.IO.Directory.CreateDirectory(appPathPicture)
                        ' Copy Bilder 
                        Try
                            Dim files As String() = IO.Directory.GetFiles(appPath + "\Bilder", "*.*", _
                                                                          IO.SearchOption.AllDirectories)
                            Dim srcFl As String
                            For Each srcFl In files
                                Try
                                    Dim srcPath As String = System.IO.Path.GetDirectoryName(srcFl)
                                    ' Cuts the source root from the directory, ignoring case, to
                                    ' keep only the subfolder; e.g. appPath\Bilder\Icons gives
                                    ' \Icons and the target appPathPicture\Icons.
                                    Dim tPath As String = Replace(srcPath, appPath + "\Bilder", "", 1, -1, CompareMethod.Text)
                                    tPath = appPathPicture + tPath
                                    If tPath.StartsWith("\") = True Then
                                        tPath = tPath.Substring(1)
                                    End If
                                    If System.IO.Directory.Exists(tPath) = False Then
                                        ' Pruefe ob Verzeichniss existiert 
                                        System.IO.Directory.CreateDirectory(tPath)
                                    End If
                                    tPath = tPath + "\" + System.IO.Path.GetFileName(srcFl)
                                    ' File.Copy does not overwrite here; a failure for one file is
                                    ' reported and the loop continues with the next file.
                                    System.IO.File.Copy(srcFl, tPath)
                                Catch ex As Exception
                                    cForm.msgBoxComm(ex, "Error Create DynForms Dir's!")
                                End Try
                            Next   ' alle Verzeichnisse
                        Catch ex As Exception
                            cForm.msgBoxComm(ex, "Error Create DynForms Dir's!")
                        End Try
                    End If
                    If System.IO.Directory.Exists(appPath + "\LangRes\Form\ManualConstruction") = False Then
                        ' Pruefe ob Verzeichniss existiert 
                        System.IO.Directory.CreateDirectory(appPath + "\LangRes\Form\ManualConstruction")
                    End If
                    If System.IO.Directory.Exists(appPath + "\LangRes\Form\MaschdatConstruction") = False Then
                        ' Pruefe ob Verzeichniss existiert 
                        System.IO.Directory.CreateDirectory(appPath + "\LangRes\Form\MaschdatConstruction")
                    End If
                    If System.IO.Directory.Exists(appPath + "\LangRes\Form\MaschkonstConstruction") = False Then
                        ' Pruefe ob Verzeichniss existiert 
                        System.IO.Directory.CreateDirectory(appPath + "\LangRes\Form\MaschkonstConstruction")
                    End If
                Catch ex As Exception
                    cForm.msgBoxComm(ex, "Error Create DynForms Dir's!")
                End Try
            End If
        Catch ex As Exception
        End Try

        ' HMI Settings System 
        Try
            Dim ps As clsMySettings = Nothing
            Try
                ' If the settings cannot be read, ps stays Nothing and all fkt values keep their
                ' previous values.
                ps = cBuild.getSettings("ProjectSettings")
            Catch ex As Exception

            End Try
            Try
                If (Not (ps Is Nothing)) Then
                    Try
                        ' Each key is read in its own Try, so one missing or non-numeric entry
                        ' does not block the others.
                        fktLabelBackColor = ps("FunctionLabelBackColor")
                    Catch ex As Exception

                    End Try
                    Try
                        fktButtonBackColor = ps("FunctionButtonBackColor")
                    Catch ex As Exception

                    End Try
                    Try
                        fktButtonBorderColor = ps("FunctionButtonBorderColor")
                    Catch ex As Exception

                    End Try
                    Try
                        fktButtonStyle = ps("FunctionButtonStyle")
                    Catch ex As Exception

                    End Try
                    Try
                        fktButtonHeight = ps("FunctionButtonHeight")
                        ' Heights outside 30 to 100 fall back to a style default: 84 for the new
                        ' style (fktButtonStyle > 0) and 78 for the old one. E.g. style 1 with 120
                        ' gives 84, style 0 with 20 gives 78, and 60 stays 60 in both styles.
                        If (fktButtonStyle > 0) Then
                            ' new Style 
                            If (fktButtonHeight < 30) Then
                                fktButtonHeight = 84
                            End If
                            If (fktButtonHeight > 100) Then
                                fktButtonHeight = 84
                            End If
                        Else
                            ' old default 152/84
                            If (fktButtonHeight < 30) Then
                                fktButtonHeight = 78
                            End If
                            If (fktButtonHeight > 100) Then
                                fktButtonHeight = 78
                            End If


                        End If
                    Catch ex As Exception
                        ' A missing or unreadable height key uses the new-style default of 84
                        ' whatever fktButtonStyle is.
                        fktButtonHeight = 84
                    End Try

                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Prepares the shared objects in order: resources, refresh form, registration state and ADS
    ''' wrapper. On the first call, or when reLoad is True, it then rebuilds the form list and PLC
    ''' triggers from the .xcon files. Later calls without reLoad only repeat the preparation, in
    ''' which the refresh form, cApp and cAdsCtrl are created only while still Nothing.
    ''' </summary>
    Friend Sub getForms(Optional reLoad As Boolean = False)
        ' Beschreibung: Funktion erzeugt eine Liste  des aktuellen Runtime-Controls
        ' Haupt- Einstellungen 
        Try
            generateResources()
        Catch ex As Exception

        End Try
        ' Create Form 
        Try
            If (fRefresh Is Nothing) Then
                fRefresh = New frmRefresh
            End If
        Catch ex As Exception

        End Try
        Try
            regOk = cBuild.regCodeAppl
        Catch ex As Exception
        End Try
        Try
            If (cAdsCtrl Is Nothing) Then
                cAdsCtrl = New clsAdsCtrl
            End If
        Catch ex As Exception
        End Try


        Try
            If flagColFormLoad = False Or reLoad = True Then
                ' Menu Auflistung
                ' ----------------
                '
                ' Deklaration der Variablen
                '
                Dim ts As String
                Dim st() As String
                Dim f As Form
                Dim fln As String
                ' Reset des Kanals
                Try
                    ' All connections of the HMIShowForm group are closed first, so a reload does
                    ' not register the same PLC variable twice.
                    cAdsCtrl.cAds.close("HMIShowForm")    ' close all 
                Catch ex As Exception
                End Try
                ' Create Object 
                Try
                    ' The background-object trigger is registered with the user handle
                    ' 'CreateObject', which adsUpdateCreateObject checks before acting.
                    cAdsCtrl.cAds.addConnect(PLCShowFormBaseName + "CreateObject.Create", "CreateObject", "CreateObject", "HMIShowForm", AddressOf adsUpdateCreateObject, 0, False)
                Catch ex As Exception
                End Try

                Dim Basedirectory As String = appPath + "\LangRes\Form\FormConstruction"
                Dim myFiles As [String]() = Directory.GetFiles(Basedirectory, "*.xcon")
                For Each filePath As String In myFiles
                    ' Only files named FormConstruction-<name>.xcon count. Splitting at '-' must
                    ' give exactly two parts, so a name containing '-' is skipped, as is an empty
                    ' name.
                    If filePath.Contains("FormConstruction-") Then
                        fln = filePath
                        filePath = Path.GetFileNameWithoutExtension(filePath)
                        st = filePath.Split("-")
                        If st.GetUpperBound(0) = 1 Then

                            If st(1).Length > 0 Then    ' possibility of wrong input
                                ' Forms that already exist keep their object on reload, and only
                                ' new names get a frmMainConstruction. The PLC connection below is
                                ' still registered for every valid file, because the close above
                                ' removed all of them.
                                If Not colForm.Contains(st(1)) Then         ' check colForm if name in collection exist!
                                    ' neue Form anlegen 
                                    f = New frmMainConstruction(st(1))
                                    f.Name = st(1)
                                    ts = ""
                                    colForm.Add(f, st(1))       ' add new form to collection
                                End If                      ' names in collection
                                    'Prüfe ob Control Daten vorhanden 
                                    ' 05.08.2009   lesen des PLCFormRequest Base Name
                                    Try
                                        Dim ds1 As New DataSet
                                        ds1.ReadXml(fln)
                                        ' A PLCFormRequest entry in the first CtrlSettingBase row
                                        ' names the PLC variable that opens this form; a file that
                                        ' cannot be read or lacks the entry leaves ts empty.
                                        If ds1.Tables("CtrlSettingBase").Columns.Contains("PLCFormRequest") = True Then
                                            ts = ds1.Tables("CtrlSettingBase").Rows(0).Item("PLCFormRequest").ToString
                                        Else
                                            ts = ""
                                        End If
                                    Catch ex As Exception
                                        ts = ""
                                    End Try
                                    Try
                                        ' Tests ob vorhamdene Object Settingsdaten, true : exist 
                                        If ts <> "" Then
                                            ' The form name serves as both connection name and
                                            ' user handle, so adsUpdateShowForm receives it as
                                            ' UserUpdateHandle.
                                            cAdsCtrl.cAds.addConnect(ts, st(1), st(1), "HMIShowForm", AddressOf adsUpdateShowForm, 0, False)
                                        Else
                                            ' This is the default variable; e.g. form Pump listens
                                            ' to .HMIShowForm.Pump.Show.
                                            cAdsCtrl.cAds.addConnect(PLCShowFormBaseName & st(1) & ".Show", st(1), st(1), "HMIShowForm", AddressOf adsUpdateShowForm, 0, False)
                                        End If
                                    Catch ex As Exception
                                    End Try


                            End If                              ' Name !=""
                        End If
                    End If                                  ' Is(formname)
                Next filePath                               ' alle Dateien 
                ' Set only after the loop; if Directory.GetFiles throws, the flag stays False and
                ' the next call scans again.
                flagColFormLoad = True
            End If                                      '(Flag)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Creates, shows and registers a new empty frmMainConstruction under a name not yet in
    ''' colForm, then rescans with getForms(True). Adding the form to colForm before the rescan
    ''' keeps the scan from creating a second form if a file with that name is already on disk.
    ''' </summary>
    Friend Sub addForm(formName As String)

        ' Beschreibung : Neue Form anlegen 
        Try
            If colForm.Contains(formName) = True Then
                ' Beende Sub wenn Form bereits vorhanden 
                cBuild.msgBoxComm("Name: " + formName + " allready existing!")
                Exit Sub
            End If
            Dim frm As Form
            ' neue Form anlegen 
            frm = New frmMainConstruction(formName)
            frm.Name = formName
            If regOk = False Then
                ' This demo notice appears only when the registration check in getForms returned
                ' False.
                frm.Text = formName + "   Demo Version Northwind Controls ! Registration not found !"
            End If
            Try
                frm.Show()
            Catch ex As Exception
                cBuild.msgBoxComm(ex, "Error show DynForm:" + formName)
            End Try
            Try
                cBuild.showFrm(frm, "")
            Catch ex As Exception
            End Try
            Try
                DirectCast(frm, frmMainConstruction).setFocus()
            Catch ex As Exception
            End Try

            ' The form is added after it is shown; if Show throws, its own Catch reports the error
            ' and the form is still added.
            colForm.Add(frm, formName)       ' add new form to collection
            Try
                getForms(True)
            Catch ex As Exception

            End Try

        Catch ex As Exception
            cBuild.msgBoxComm(ex, "Error add DynForm:" + formName)
        End Try

    End Sub
    ''' <summary>
    ''' Called by the ADS layer with the value of a form's show variable. Only a Boolean True opens
    ''' the form whose name arrived as UserUpdateHandle; any other value or type is ignored, and the
    ''' result is always 0.
    ''' </summary>
    Private Function adsUpdateShowForm(ByVal UserUpdateHandle As Object, ByVal data As Object) As Integer
        ' Beschreibung : Show form 
        Dim res As Integer = 0
        Dim formName As String
        Try
            '
            'NOTE: you must not create objects from win forms in this function
            '      because the data can be sent from a different thread
            '      Make a NOTE where you send the event or handle it

            'NOTE: you must make sure that you pass the right variable (data)
            '      if you create mulitple connects with one callback function
            If data.GetType.Name = "Boolean" Then
                If CBool(data) Then
                    formName = UserUpdateHandle
                    showForm(formName)
                End If
            End If


        Catch ex As Exception

        End Try
        Return res
    End Function
    ''' <summary>
    ''' When .HMIShowForm.CreateObject.Create reports True, this resets the trigger in the PLC and
    ''' reads an object name and a method name from the PLC. It then creates the object late-bound
    ''' and calls that method without arguments. A missing name, or an object that cannot be
    ''' created, stops the sequence with a message box; the result is always 0.
    ''' </summary>
    Private Function adsUpdateCreateObject(ByVal UserUpdateHandle As Object, ByVal data As Object) As Integer
        ' Beschreibung : Create Object in Background 
        '                .HMIShowForm.CreateObject.Create   Trigger
        '                .HMIShowForm.CreateObject.ObjectName
        '                .HMIShowForm.CreateObject.MethodName
        Dim res As Integer = 0
        Dim tName As String
        Dim Obj As Object
        Try
            '
            'NOTE: you must not create objects from win forms in this function
            '      because the data can be sent from a different thread
            '      Make a NOTE where you send the event or handle it

            'NOTE: you must make sure that you pass the right variable (data)
            '      if you create mulitple connects with one callback function

            If data.GetType.Name = "Boolean" Then
                If CBool(data) Then
                    tName = UserUpdateHandle
                    If tName = "CreateObject" Then
                        Try
                            tName = ""
                            Try
                                ' Writing False first re-arms the trigger, so the PLC can request
                                ' the next creation by setting it True again.
                                cAdsCtrl.cAds.WriteToPLC(PLCShowFormBaseName + "CreateObject.Create", False, False)
                            Catch ex As Exception

                            End Try
                            cAdsCtrl.cAds.ReadFromPLC(PLCShowFormBaseName + "CreateObject.ObjectName", tName, False)
                            If tName = "" Then
                                cForm.msgBoxComm("Create Object Objektname missing!")
                                Exit Try
                            Else
                                ' CreateObject with an empty server name creates the object on the
                                ' local machine from its registered ProgID.
                                Obj = CreateObject(tName, "")
                                If (Obj Is Nothing) Then
                                    cForm.msgBoxComm("Create Object Objekt not created!")
                                Else
                                    tName = ""
                                    cAdsCtrl.cAds.ReadFromPLC(PLCShowFormBaseName + "CreateObject.MethodName", tName, False)
                                    If tName = "" Then
                                        cForm.msgBoxComm("Create Object Method-Name missing!")
                                        Exit Try
                                    Else
                                        ' CallByName invokes the method by its name at run time; a
                                        ' missing method throws and is reported by the Catch
                                        ' below.
                                        CallByName(Obj, tName, CallType.Method)
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            cForm.msgBoxComm(ex, "Error Create Object:")
                        End Try
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
        Return res
    End Function
    ' ----------------------------------------------------------------------------
    '           Funktionen 
    ' ----------------------------------------------------------------------------
    Friend Function ContrastColor(ByVal Col As System.Drawing.Color) As System.Drawing.Color
        ' Picks black or white text for a given background: d is one minus the weighted
        ' brightness, using weights 0.299, 0.587 and 0.114. E.g. white gives d = 0 and black; pure
        ' red gives d ≈ 0.70 and white; a mid grey of 128 gives d ≈ 0.498 and black. FromArgb with
        ' three values keeps alpha at 255.
        Try
            Dim NewColorVal As Short = 0
            Dim d As Double = 1.0 - (0.299 * Col.R + 0.587 * Col.G + 0.114 * Col.B) / 255
            If d < 0.5 Then
                NewColorVal = 0
            Else
                NewColorVal = 255
            End If
            Return Color.FromArgb(NewColorVal, NewColorVal, NewColorVal)
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Writes val into one cell described by s = 'file#table#keyColumn#keyValue#column'; strings
    ''' with fewer than five parts do nothing. ~APPPATH~ and ~MENUPATH~ in the file part are
    ''' replaced first. E.g. '~APPPATH~\data.mdb#Device#Id#3#Speed' with val '12' runs Update Device
    ''' Set Speed=? Where Id=3 on appPath\data.mdb.
    ''' </summary>
    Friend Sub writeMDBVal(ByVal s As String, ByVal val As String)
        Static sglMDBconnString As OleDbConnection
        Dim tName As String
        Dim stDevice As String      ' Device to Accu-Data 
        ' Beschreibung : Daten in DB schreiben 
        Try
            If s <> "" Then
                Dim daten() As String
                daten = s.Split("#")           ' Anwahl Object , Event , Methode
                If daten.GetUpperBound(0) < 4 Then
                    Exit Try
                End If

                tName = daten(0)
                tName = tName.Replace("~APPPATH~", appPath)
                tName = tName.Replace("~MENUPATH~", menuPath)
                ' The Static connection is replaced on every call and disposed after use, so no
                ' connection state carries over between calls.
                sglMDBconnString = Nothing
                sglMDBconnString = New OleDbConnection(getConString(tName))
                stDevice = daten(1)

                If (Not (sglMDBconnString Is Nothing)) Then
                    updateAccess(sglMDBconnString, stDevice, daten(2) + "=" + daten(3), daten(4), val)
                    sglMDBconnString.Dispose()
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Uses the same string format and path substitution as writeMDBVal. It returns the column
    ''' value of the first matching row, or an empty string when s is empty, has fewer than five
    ''' parts, matches no row or fails.
    ''' </summary>
    Friend Function readMDBVal(ByVal s As String) As String
        Static sglMDBconnString As OleDbConnection
        Dim res As String = ""
        Dim tName As String
        Dim stDevice As String      ' Device to Accu-Data 
        ' Beschreibung : Daten aus DB lesen 
        Try
            If s <> "" Then
                Dim daten() As String
                daten = s.Split("#")           ' Anwahl Object , Event , Methode
                If daten.GetUpperBound(0) < 4 Then
                    Exit Try
                End If

                tName = daten(0)
                tName = tName.Replace("~APPPATH~", appPath)
                tName = tName.Replace("~MENUPATH~", menuPath)
                sglMDBconnString = Nothing
                sglMDBconnString = New OleDbConnection(getConString(tName))
                stDevice = daten(1)

                If (Not (sglMDBconnString Is Nothing)) Then
                    res = readAccess(sglMDBconnString, stDevice, daten(2) + "=" + daten(3), daten(4))
                    sglMDBconnString.Dispose()
                End If
            End If
        Catch ex As Exception

        End Try
        Return res
    End Function

    ''' <summary>
    ''' Builds an OLE DB connection string for a database file; fileName is passed ByRef but is not
    ''' changed.
    ''' </summary>
    Friend Function getConString(ByRef fileName As String) As String
        ' Beschreibung: consction string für Mdb 's erzeugen
        Return "Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & fileName & ";" & "Persist Security Info=False"
    End Function
    ''' <summary>
    ''' Table, column and WHERE text go into the SQL as given, and only the new value goes in as a
    ''' parameter. The first attempt passes val as text. If the command throws, e.g. on a numeric
    ''' column, it is retried with val parsed as a Double in invariant culture, so '1.5' is written
    ''' but '1,5' is not. The connection is opened if needed and left open for the caller to
    ''' dispose.
    ''' </summary>
    Friend Sub updateAccess(ByVal conn As OleDb.OleDbConnection, ByVal table As String, ByVal where As String, ByVal Column As String, ByVal val As String)
        ' Vorbelegung der Variablen fuer den Code
        Dim SQL As String
        Dim rowsAffected As Int32
        Dim sglDBcommand As OleDbCommand
        Try
            SQL = "Update " & table & " Set " & Column & "=? Where " & where

            If conn.State <> ConnectionState.Open Then conn.Open()
            sglDBcommand = New OleDbCommand(SQL, conn)
            sglDBcommand.Parameters.AddWithValue("?", val)

            rowsAffected = sglDBcommand.ExecuteNonQuery()
        Catch ex As Exception
            Try
                ' a number column: the value as a number
                If conn.State <> ConnectionState.Open Then conn.Open()
                sglDBcommand = New OleDbCommand(SQL, conn)
                sglDBcommand.Parameters.AddWithValue("?", Double.Parse(val, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture))

                rowsAffected = sglDBcommand.ExecuteNonQuery()
            Catch ex1 As Exception

            End Try

        End Try
    End Sub
    ''' <summary>
    ''' Reads Column from the first row that matches where, opening the connection if needed and
    ''' leaving it open for the caller to dispose. Returns an empty string when no row matches or
    ''' any step throws.
    ''' </summary>
    Friend Function readAccess(ByVal conn As OleDb.OleDbConnection, ByVal table As String, ByVal where As String, ByVal Column As String) As String
        Dim res As String = ""

        ' Vorbelegung der Variablen fuer den Code
        Dim SQL As String
        Dim sglDBcommand As OleDbCommand
        Dim reader As OleDbDataReader
        Try
            SQL = "Select " & Column & " from " _
                & table & " Where " & where

            If conn.State <> ConnectionState.Open Then conn.Open()
            sglDBcommand = New OleDbCommand(SQL, conn)

            reader = sglDBcommand.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                res = reader(Column).ToString

            End If
            reader.Close()

        Catch ex As Exception

        End Try

        Return res
    End Function

    ' ----------------------------------------------------------------------------
    '           Resize Images 
    ' ----------------------------------------------------------------------------
    Public Function AutoSizeImage(ByVal fileName As String, _
 ByRef picBox As System.Windows.Forms.Control, ByRef img As Image, _
 Optional ByVal bStretch As Boolean = False) As Image
        ' Loads fileName and fits it into the client area of picBox, keeping the aspect ratio;
        ' images that already fit are returned unscaled unless bStretch is True. The result is
        ' both returned and stored in img, and an unreadable file returns Nothing and leaves img
        ' unchanged.
        Dim bmpOrig As Bitmap = Nothing
        Dim s As System.IO.FileStream = Nothing

        ' ===== Retrieve the image.
        Try
            s = New System.IO.FileStream(fileName, System.IO.FileMode.Open)
            bmpOrig = New Bitmap(s)
            s.Close()
        Catch Exception As Exception
            Try
                s.Close()
            Catch Exception1 As Exception
            End Try
        End Try

        ' ===== Fill control with the image.
        Dim nClientX As Integer = picBox.ClientRectangle.Width
        Dim nClientY As Integer = picBox.ClientRectangle.Height

        If bmpOrig Is Nothing Then
            Return Nothing
        End If


        ' Scales by the limiting side: if the image is relatively narrower than the client area
        ' its height is fitted, otherwise its width. E.g. a client area of 200x100 (2.0) and an
        ' image of 400x100 (4.0) give 200x50, while an image of 100x200 (0.5) gives 50x100.
        Dim fImageAspect As Single = CSng(nClientX / nClientY)
        Dim nImageX As Integer = bmpOrig.Width
        Dim nImageY As Integer = bmpOrig.Height
        Dim fNewAspect As Single = CSng(nImageX / nImageY)

        If nImageX > nClientX Or nImageY > nClientY Or bStretch = True Then
            If fNewAspect <= fImageAspect Then 'If New width is narrower Then

                nImageX = CInt(nImageX / (nImageY / nClientY))
                nImageY = nClientY
            Else
                nImageY = CInt(nImageY / (nImageX / nClientX))
                nImageX = nClientX
            End If

            'Create bitmap and prepare to render to it: 
            Dim bmpThumb As New Bitmap(nImageX, nImageY)
            Try
                Using g As Graphics = Graphics.FromImage(bmpThumb)
                    g.InterpolationMode = _
                      InterpolationMode.HighQualityBicubic
                    'Fill newly created bitmap with: 
                    g.DrawImage(bmpOrig, New Rectangle(0, 0, _
                                    nImageX, nImageY))
                    ' The original is disposed once drawn, so only the scaled bitmap stays in use.
                    bmpOrig.Dispose()
                End Using 'g, handle disposing. 
            Catch ex As Exception
                Try
                    ' If drawing fails, the original bitmap is handed back in place of the scaled
                    ' one.
                    img = bmpOrig
                    bmpThumb.Dispose()
                    Return (img)
                Catch Exception1 As Exception
                End Try
            End Try
            ' Return it as the Image 
            img = bmpThumb
            Return (bmpThumb)
        Else
            img = bmpOrig
            Return (img)
        End If
    End Function
    ''' <summary>
    ''' Scales fileName into maxWidth x maxHeight keeping the aspect ratio, saves the result to
    ''' newFileName in the source's image format and returns it. With the default bStretch True
    ''' every image is scaled, so smaller ones are enlarged; with False, an image that already fits
    ''' is neither saved nor returned. Returns Nothing if the file cannot be loaded or if drawing or
    ''' saving fails.
    ''' </summary>
    Public Function ReSizeImage(ByVal fileName As String,
                     ByVal newFileName As String, _
                     ByVal maxWidth As Integer, _
                     ByVal maxHeight As Integer, _
 Optional ByVal bStretch As Boolean = True) As Image
        Dim bmpOrig As Bitmap = Nothing
        ReSizeImage = Nothing
        Dim s As System.IO.FileStream = Nothing

        ' ===== Retrieve the image.
        Try
            s = New System.IO.FileStream(fileName, System.IO.FileMode.Open)
            bmpOrig = New Bitmap(s)
            s.Close()
        Catch Exception As Exception
            Try
                s.Close()
            Catch Exception1 As Exception
            End Try
        End Try

        If bmpOrig Is Nothing Then
            Exit Function
        End If


        Dim fImageAspect As Single = CSng(maxWidth / maxHeight)
        Dim nImageX As Integer = bmpOrig.Width
        Dim nImageY As Integer = bmpOrig.Height
        Dim fNewAspect As Single = CSng(nImageX / nImageY)

        If nImageX > maxWidth Or nImageY > maxHeight Or bStretch = True Then

            ' Same side choice as AutoSizeImage: e.g. 1600x800 into 800x600 gives 800x400, and
            ' 600x1200 gives 300x600.
            If fNewAspect <= fImageAspect Then 'If New width is narrower Then

                nImageX = CInt(nImageX / (nImageY / maxHeight))
                nImageY = maxHeight
            Else
                nImageY = CInt(nImageY / (nImageX / maxWidth))
                nImageX = maxWidth
            End If

            'Create bitmap and prepare to render to it: 
            Dim bmpThumb As New Bitmap(nImageX, nImageY)
            Try
                Using g As Graphics = Graphics.FromImage(bmpThumb)
                    g.InterpolationMode = _
                      InterpolationMode.HighQualityBicubic

                    'Fill newly created bitmap with: 
                    g.DrawImage(bmpOrig, New Rectangle(0, 0, _
                                    nImageX, nImageY))
                    ' Saved inside the Using block, before the original is disposed, because
                    ' RawFormat is read from bmpOrig.
                    bmpThumb.Save(newFileName, bmpOrig.RawFormat)
                    bmpOrig.Dispose()
                End Using 'g, handle disposing. 
            Catch ex As Exception
                Try
                    bmpOrig.Dispose()
                    Exit Function
                Catch Exception1 As Exception
                End Try
            End Try

            ' Return it as the Image 
            ReSizeImage = bmpThumb
        End If
    End Function

    ''' <summary>
    ''' Paints a filled ellipse in col over the whole control from its Paint event, with a 4 pixel
    ''' black outline. The outline rectangle is inset by half the pen width, so on e.g. a 40x40
    ''' control it is drawn at 2,2 with size 36x36 and stays inside the bounds of the control.
    ''' </summary>
    Public Sub DrawPie(ByVal c As Windows.Forms.Control, ByVal e As Windows.Forms.PaintEventArgs, ByVal col As Color)
        Try
            Dim g As Graphics = e.Graphics
            ' Draw pie chart.
            Dim outlineWidth As Integer = 4
            Dim outlinePen As New Pen(Color.Black, outlineWidth)
            Dim fontSize As Integer = 10

            Dim f As New Font("Arial", fontSize)

            Dim solidBrush As New SolidBrush(col)
            g.FillEllipse(solidBrush, _
                                      0, 0, c.Width, c.Height)

            Dim brushBlack As New SolidBrush(Color.Black)

            ' Draw outline.
            g.DrawEllipse(outlinePen, _
                                      CInt(outlineWidth / 2),
                                      CInt(outlineWidth / 2), c.Width - outlineWidth, c.Height - outlineWidth)
            outlinePen.Dispose()
            f.Dispose()
            solidBrush.Dispose()
            brushBlack.Dispose()
        Catch ex As Exception

        End Try

    End Sub

#Region "EventHandler"
    ' ----------------------------------------------------------------------------
    '               Extern Event Handler 
    ' ----------------------------------------------------------------------------
    ' -----------------------------------------------------------------------------
    ' Function     : cBuild_changeLanguage
    ' Descrpiption : read current language id after language change 
    ' -----------------------------------------------------------------------------
    Friend aktLanguageId As clsConnBuilder.enumLanguageID
    ''' <summary>
    ''' Ignores the langId argument and asks cApp for the current language, so aktLanguageId always
    ''' matches what cApp reports.
    ''' </summary>
    Private Sub cBuild_changeLanguage(langId As clsConnBuilder.enumLanguageID, langString As String) Handles cBuild.changeLanguage
        Try
            aktLanguageId = cApp.getCurrendLangId
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A login also passes a language, so the current id is read from cApp again here as well.
    ''' </summary>
    Private Sub cBuild_userLogin(userName As String, UserRights As clsConnBuilder.enumUserRights, language As clsConnBuilder.enumLanguageID, hideSystem As Integer) Handles cBuild.userLogin
        Try
            aktLanguageId = cApp.getCurrendLangId
        Catch ex As Exception

        End Try

    End Sub
#End Region
End Module
