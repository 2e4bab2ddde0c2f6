Imports projProfilDXFVisu

''' <summary>
''' The DXF reader behind the profile drawing, on the sample profile of the machine folder.
''' </summary>
Public Class CtrlProfilDXFVisuTests
    <Fact>
    Public Sub ProfileDxfIsReadWithItsEntities()
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not Directory.Exists(Path.Combine(d.FullName, "machine"))
            d = d.Parent
        End While
        Dim data As New modDxf.dxfData
        Assert.True(modDxf.ImportDXF(Path.Combine(d.FullName, "machine", "Bilder", "Profile", "P70.dxf"), data, True))
        ' The sample profile: four lines of the outline, the dashed axis, a circle and an arc.
        Assert.Equal(7, data.Entities.Length)
    End Sub
End Class
