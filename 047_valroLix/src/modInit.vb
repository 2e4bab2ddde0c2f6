Imports System.Reflection
Imports ProjNetMain.clsTraceFault
#If Not HMI_Classic Then
Imports ProjNetMain.clsFormRes
#End If

''' <summary>
''' Start-up of the application: settings, environment and splash screen, in this order.
''' </summary>
Module modInit

#Region "Subs und Funktionsmodul bei Initialisierung"
#Region "Parameter"
    Private Sub setInitConfigParams()
        Call clsAppData.setInitAppConfigParams(cBase,
                                               "AB-Visual",
                                               vbCrLf + vbCrLf + "Basisfunktionalitäten (c) Musterfirma, Musterstadt" + vbCrLf)


        '--- Anlegen folgender nicht definierter Settingpargameter der globalen Basisumgebung beim Start vorher
        Call clsABSettings_Glob.addSettingsParams(cBase)
    End Sub

    Private Sub initSettingParams()

        ' Runs only when settings already exist. resetSettingParams has the opposite guard for the
        ' same grid and Khadas setup.
        If cBase.settingsNeedInitialization Then Exit Sub
        '------------------------------------------------------------------------------------------
        '----- globals
        '-g- Initialisierung GirdBasisFmt
        Call BaseGridDisplFormat.init(cBase, cBase.settingsGlob)
#If HMI_Classic Then
        '--- init ErrorLightVars 
        Call initErrorLightActions(cBase, cBase.settingsGlob)
#End If


        'Len user, who started Application
        Call logUserStart()

        '----- Khadas -------------------------------------------------------------------------------
        Call setKhadasInitParams()

#If Not HMI_Classic Then
        '----- Form FormOpt ------------------------------------------------------------------------
        '-2- initialization formOpt
        Call frmOpt.setInitParams()

        '----- Controls -------------------------------------------------------------------------------
        Call cUC_ImageCursor.setInitParams()

#End If
    End Sub

    ''' <summary>
    ''' Called after initProjectEnvironment, when the components can first be read for a fresh
    ''' settings store.
    ''' </summary>
    Private Sub resetSettingParams()
        '------------------------------------------------------------------------------------------
        'Sperren der überflüssigen Sachinitialisierungen  nach dem onStart
        If Not cBase.settingsNeedInitialization Then Exit Sub

        '----- globals
        '-g- Initialisierung GirdBasisFmt
        Call BaseGridDisplFormat.init(cBase, cBase.settingsGlob)

        '----- Khadas -------------------------------------------------------------------------------
        Call resetKhadasInitParams()

#If HMI_Classic = False Then
        '----- Form FormOpt ------------------------------------------------------------------------
        '-2- initialization formOpt
        Call frmOpt.resetInitParams()

        '----- Controls -------------------------------------------------------------------------------
        Call cUC_ImageCursor.resetInitParams()
#End If
    End Sub
#End Region

#End Region


#Region "feste Strukturparameter DataBind und Max"
    '--- Paramter der Formulare und Controls bzw. anderer Objekte der Ablaufumgebung
    Public BaseGridDisplFormat As clsGridDisplFormat

#End Region


#Region "haupt Programm Start und App-exit"
    ''' <summary>
    ''' Hauptprogrammstart
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Main()
        Dim sBuildMessage As String

        ' The style check only changes the log text here.
        sBuildMessage = If(VisuInBeckhoffstyle(cBase, -1), " - built in HMI Classic mode", "")

        Call My.Application.Log.WriteEntry("AB-Visual V" + buildVersionInfo() +
                                           sBuildMessage +
                                           ": Started in UseMode: " + [Enum].GetName(GetType(clsAppData.AppPersitenceMode), cBase.appPersMode),
                                           TraceEventType.Information)

        '----------------------- Inititialisierungen
        '-1- Initialisierung der globalen Settingparameter
        Call setInitConfigParams()

        '-2- Auslesen der Settingparameter - nur, wenn nicht Start aus AB-Manager 
        Call initSettingParams()

        '----------------------- Initialisierungen ACK - do not missing for efficiency reasons
        '-3- Beim Startaufruf gleich während Splash die dll ´s initialisieren

        Call initProjectEnvironment()

        '-4- Check des Falls, dass aufgrund Start aus ABMgr schon der Endof InitializeComponents vorliegt und nun die Komponenten beim Aufruf von ABMgr erstmalig auch gelesen werden können
        Call resetSettingParams()

        '------------------------------------------------------------------------------------------

        '----- SplashScreen, gleich hier zu Beginn anzeigen
        frmMainStartUp = New frmStartup
        ' The splash form is shown last, after the settings and the environment are set up.
        Call Application.Run(frmMainStartUp)
    End Sub

    ''' <summary>
    ''' finishing Applikation over next FrmClose
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub FinishApplikation()
        Dim formList As String

        ' Only sets the exit flag and logs the forms still open; those forms close afterwards.
        cBase.exitProgram = True
        formList = String.Join(", ", Application.OpenForms.Cast(Of Form)().Select(Function(openForm) openForm.Name))
        Call My.Application.Log.WriteEntry("Finishing Application after closing open Forms: " + formList, TraceEventType.Stop)
    End Sub

#Region "- Init der Systemumgebung -"
    ''' <summary>
    ''' Init-Start für die Umgebung, die jedes Prog und jede Komponente besitzen MUSS
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub initProjectEnvironment()

        Try
#If HMI_Classic = False Then
            '-- definieren der Ressourcefiles je Form
            Call frmOpt.setResFiles(cBase)

#End If
            'Initailisieren der Applikationsumgebung
            If Not cBase.settingsNeedInitialization Then
                '--- wenn Settings schon vorhanden sind, dann ist die Initialisierung schon ausgeführt
                Call cBase.initAppEnv(frmMainStartUp.my_appCompl_init)
            Else
                ' Without existing settings, the environment is set up with no completion step.
                Call cBase.initAppEnv(cBase.PROGCOMPLINIT_NEEDED.NONE)

            End If


            '--- IMPORTANT: definieren von Klassen, die die Info-Property nutzen: 
            '--- hiermit wird die Class Reference genullt und dann später evaluiert, ob die Classes Reference Info vorhanden ist

            '--- Versionsinitialisierung, gleich hier zu Beginn, weil im Programm benötigt muss abschließend und deshalb oben vorgezogen machen...
            '-9- Versionsinformation
            Call ProjNetMain.clsFormManager.initClass(cBase)

            ''------- Init der VB6/HMI-ClassicUmgebung
            Call initVB6Environment()


            '------- Allgemeine Funktional-Initialisierungen in .net aufgrund Vollzugriff auf Systmumgebung
            Call initNetEnvironment()

            '------- Init des Vorspanns zur Meldung von Versionen etc. beim Start
            Call projIntro.initIntro(cBase.appPath,
                                     buildVersionInfo,
                                     cBase.info_version,
                                     cBase.getResourceString(My.Resources.ResourceManager, "updaterName"))
#If HMI_Classic = False Then
            ' The updater module is only set up outside HMI_Classic builds.
            Call clsUpdaterExt.initModule(cBase, cBase.Proj_Funktionsname.ToString)
#End If


        Catch ex As Exception
            ' cBase may be Nothing here, so the error is only reported when it exists.
            If Not cBase Is Nothing Then
                cBase.msgBoxComm(ex, "Error at InitialEnvrionment")
            End If
        End Try
    End Sub


#End Region

#End Region

End Module
