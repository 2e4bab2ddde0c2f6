' Holds app-wide date and time formats, shared language-resource lookup and a database-name
' shortener. MyResource_SetText builds the module's single LanguageFiles object and points it at
' directories beside the executing assembly. MyResource_GetText then reads through that same
' object, so SetText must run first or LanguageFiles is Nothing. Each SetText call replaces the
' object for every caller.
Imports System.Reflection
Imports projFIp.FiBAPInfo_new
Imports projFIp.clsFiBAP_PasswordHandling
Imports System.IO
Imports Microsoft.VisualBasic.Devices
Imports projStyleIcons
Imports ProjNetMain.clsTraceFault

Module modABTools

#Region "public Global parameters like version, time, date, etc. "
    'Datum und Zeitformat für gesamtes Regelwerk festlegen
    Public Const BASE_FORMATDATUMZEITDB As String = "yyyy-MM-dd HH:mm:ss"
    Public Const BASE_FORMATDATUMZEITRESULT As String = "yyyy-MM-dd HH:mm:ss"
    Public Const BASE_FORMATDATUMZEITTEXT As String = "dd.MM.yyyy HH:mm:ss"

    Public Const DATEPICKER_DATEFORMAT As String = "ddMMyyyy"
    Public Const DATEPICKER_DATETIMEFORMAT As String = "ddMMyyyy HH:mm:ss"

    ''' <summary>
    ''' New Date(1, 1, 1) is midnight on 1 January of year 1, the same value as Date.MinValue.
    ''' </summary>
    Public EMPTYDATE As DateTime = New Date(1, 1, 1)

#End Region

#Region "Allgemeine Funktionen"

#Region "Language Handling"
    Private LanguageFiles As clsAppLanguageResourceFiles

    Public Sub MyResource_SetText(ByRef cBase As clsAppData, ByVal defaultResourceTexts As String())
        Dim assemblyPath As String
        LanguageFiles = New clsAppLanguageResourceFiles

        '--- testweise Texter laden, wenn keine deulschen Bezeichnungen aufgrund Sprache vorhanden
        assemblyPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase)
        Call LanguageFiles.setLanguageDirectorys(assemblyPath, projFIp.clsAppLanguageResourceFiles.LanguageResourceType.NONE)

        '--- Set Resourcedir, wenn Filename vorhanden ist
        '    if null dann pfad für default Defaultressourcedir,sofern Langadress und seprator nicht übergeben wird, denn kein default-path mehr möglich
        Call LanguageFiles.setSeparatedDirectory(assemblyPath, cBase.UserLanguageStr(), RessourcePathSepartor.COMMON_DIR)

    End Sub

    Public Function MyResource_GetText(ByRef cBase As clsAppData, ByVal defaultResourceTexts As String(), ByVal resTextID As Integer,
                                        Optional ByVal killPlural As String = Nothing, Optional ByVal frmName As String = "") As String
        ' defaultResourceTexts(resTextID) is the fallback text, so an ID outside the array throws
        ' here before any lookup.
        MyResource_GetText = LanguageFiles.GetManagerResourceString(cBase.getManResString, defaultResourceTexts(resTextID), killPlural, {frmName})

    End Function
#End Region

    ''' <summary>
    ''' A name longer than 8 characters is cut to 8, so "PRODUCTION" gives "PRODUCTI". Nothing, or a
    ''' name of 8 or fewer characters, returns an empty string, not the name.
    ''' </summary>
    Public Function abtoolsDBName(ByVal aktLongDBname As String) As String
        If Not aktLongDBname Is Nothing AndAlso aktLongDBname.Length > 8 Then
            Return aktLongDBname.Substring(0, 8)
        End If

        Return ""
    End Function

#End Region

End Module
