''' <summary>
''' The input maintenance as 019 starts it (German culture, as on the machine): clsABInpMaintenance over the
''' shared Env (023/tests/Env.vb, linked), and the part's window, table and settings.
''' </summary>
Partial Friend Module Env
    Friend cInp As fenbeFen.clsABInpMaintenance

    Private Sub Vorbereiten()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
    End Sub

    Private Sub Gestartet()
        cInp = New fenbeFen.clsABInpMaintenance
        cInp.ShowDataMenu(True)
    End Sub

    ''' <summary>The part's window, as 019's menu shows it.</summary>
    Friend Function Frm() As Form
        Return Application.OpenForms.Cast(Of Form)().First(Function(f) f.GetType().Name = "frmInpMaintenance")
    End Function

    Friend Function Feld(Of T)(f As Object, name As String) As T
        Dim fld = f.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return CType(fld.GetValue(f), T)
    End Function

    Friend Function Tabelle() As DataTable
        Return Feld(Of DataTable)(Frm(), "dtInpMaintenance")
    End Function

    Friend Function Zeile(eingang As String) As DataRow
        Return Tabelle().Select("Eingang = '" & eingang & "'").FirstOrDefault()
    End Function

    ''' <summary>Rewrites one value of the part's settings file and reloads it as the settings editor does.</summary>
    Friend Sub SetSetting(name As String, value As String)
        Dim xse As String = Path.Combine(appPath, "System", "InpMaintenance.xse")
        Dim doc As New Xml.XmlDocument
        doc.Load(xse)
        For Each n As Xml.XmlNode In doc.SelectNodes("//InpMaintenance")
            If n("Setting").InnerText = name Then n("Value").InnerText = value
        Next
        doc.Save(xse)
        cBuild.reloadSettings("InpMaintenance")
    End Sub
End Module
