Imports System.IO
Imports ProjNetMain

''' <summary>
''' The recipe editor as a program opens it: created by its ProgId from a user function
''' "Shell~ShowCOMObject~projNetRezept.clsNetRezept" (ProjNetMain calls show()). Settings "Rezept":
''' the recipe folder below appPath, the PLC symbol a recipe file is the XML of (PLCRezept), the
''' symbol of the values in production (PLCAktuell) and the refresh of the live values in ms.
''' </summary>
<System.Runtime.InteropServices.ProgId("projNetRezept.clsNetRezept")>
Public Class clsNetRezept
    Public cAds As clsADS
    Public plcRezept As String
    Public plcAktuell As String
    Public refreshZyklus As Integer

    Private settings As clsMySettings

    Public Sub New()
        Try
            app = New clsAppData("Rezept")
            cRezept = Me
            settings = New clsMySettings("Rezept")
            rezPath = settings.add("RezeptPfad", app.appPath & "\Rezepte")
            plcRezept = settings.add("PLCRezept", ".Rezept")
            plcAktuell = settings.add("PLCAktuell", ".RezeptAktuell")
            refreshZyklus = CInt(settings.add("RefreshZyklus", "1000"))
            minMaxSettings = New clsMySettings("RezeptMinMax")
            cAds = New clsADS("", 0, "Rezept", False)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the recipe list; the same list is shown again on each call.
    ''' </summary>
    Public Sub show()
        Try
            If fRezeptList Is Nothing Then
                fRezeptList = New frmRezeptList
                fRezeptList.initFrm()
            End If
            If fRezept Is Nothing Then fRezept = New frmRezept
            fRezeptList.Show()
            fRezeptList.BringToFront()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the recipe file in the recipe form, with the live values of plcAktuell beside it.
    ''' </summary>
    Public Sub editRezept(ByVal name As String)
        Try
            If fRezept Is Nothing Then fRezept = New frmRezept
            fRezept.loadRezept(name)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the recipe file to the PLC's recipe symbol.
    ''' </summary>
    Public Sub Download(ByVal name As String)
        writeRezept(plcRezept, name)
    End Sub

    ''' <summary>
    ''' Loads the recipe file into the values in production.
    ''' </summary>
    Public Sub loadProd(ByVal name As String)
        writeRezept(plcAktuell, name)
    End Sub

    ''' <summary>
    ''' A recipe file holds plcRezept in its place below dataentry, as clsADS.writeSymbolToFile
    ''' writes it: ".Rezept" at /dataentry/Global./Rezept, "MAIN.stRezept" at /dataentry/MAIN/stRezept.
    ''' That element alone is written into sym (in TwinCAT 3 051's XML data server wrapper renames the file's
    ''' "Global." to the GVL, which a path through it would no longer find).
    ''' </summary>
    Private Sub writeRezept(ByVal sym As String, ByVal name As String)
        Try
            Dim xPath As String = plcRezept
            If xPath.StartsWith(".") Then xPath = "Global#" & xPath
            xPath = ("/dataentry." & xPath).Replace(".", "/").Replace("#", ".")
            Dim doc As New Xml.XmlDocument
            doc.Load(name)
            cAds.writeXmlToSymbol(sym, doc.SelectSingleNode(xPath).OuterXml, "")
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub
End Class
