Imports ProjNetMain.clsHelper

''' <summary>
''' Profil Optimierung
''' </summary>
Public Class clsNetOpti
    ''' <summary>
    ''' Config Structure
    ''' </summary>
    Public Structure struct_config
        Public serverPath As String    ' Path to serveOpti files
        Public profilPath As String    ' Path to Profile.mdb (profile data)
        Public xmlPath As String       ' Path to xmlMaterial.xml (material data)
        Public flagTeileInfoAuto As Boolean   ' Flag > Teile Informations direct on/off
        Public flagStabInfoAuto As Boolean  ' Flag > Profil Informations direct on/off
        Public flagSchweiss As Boolean    ' Flag > Use Schweissdoc
        Public flagBeschlag As Boolean    ' Flag > Use Beschlägliste
        Public flagToolCheck As Boolean    ' Flag > Tool check on/off !!
        Public flagStahl As Boolean      ' Flag > Use Stahllänig from Bestellliste
        Public flagOptiOnOff As Boolean    ' Flag > Optimierung On/Off
        Public flagOptiFarbe As Boolean   ' Flag > Optimierung Farbe On/Off
        Public flagOptiLaufbahn As Boolean ' Flag > Optimierung Laufbahn On/Off
        Public flagNewMat As Short    ' Flag > neue material findung !!!
        Public flagVerschn As Boolean       ' Flag > Lamellen settings
        Public flagVerschnKorr As Boolean  ' Flag > Lamellen settings
        Public optiVerschnitt As Double
        Public regOk As Boolean            ' Flag > Konfiguration geladen
        Public optiAnschnitt As Integer
        Public maxLenLastTeil As Double    ' max length - last part
        Public maxOptiRun As Integer       ' max Optimierung runtime
        Public app As ProjNetMain.clsAppData
        Public allTeileVerschnitt As Double
        ' neu 
        Public flagNoMsg As Boolean
    End Structure

    ''' <summary>
    ''' Being a Structure, assigning a record or passing it ByVal copies all its fields, so edits
    ''' made to the copy never reach the original.
    ''' </summary>
    Public Structure struct_prodDat
        Public stabNr As Integer       ' vorher >> Artikelnummer
        Public teileNr As Integer      ' vorher >> Teilenummer
        ''' <summary>
        ''' Any code reading this must know whether optimisation has already run, because the same
        ''' field holds a different length before and after.
        ''' </summary>
        Public rohLaenge As Double     ' nach Optimierung: TEILELÄNGE | davor: Restlänge oder Stahlänge
        Public losName As String       ' Losname
        Public profilName As String    ' Profilname
        Public stahlName As String     ' Stahlname
        Public resteTeileNr As Integer ' Reste TeileNr
        Public resteKennung As Short   ' Reste Kennung
        Public restelaenge As Double   ' Rest
        Public farbe As String         ' Material_Code  oder Farbe
        Public laufbahn As Short       ' Laufbahn
        Public barcode As String    ' Barcode-Nr ! strBarcodeNr;1;OPT;LenInteger
        Public profilLage As Short     ' Profilllage
        Public profilHoehe As Double   ' Profilhöhe
        Public profilBreite As Double   ' Profilbreite
        Public Schlechtstellen As String
    End Structure

End Class
