' Checks clsColorSchema against a ColorSchema.xml written into a fresh temporary folder: entry
' lookup, an area's override, fallback for an unknown schema and a missing entry, and brightness
' scaling.
Imports System.Drawing
Imports System.IO
Imports Xunit
Imports valroLix
Imports valroLix.clsColorSchema

Public Class ColorSchemaTests
    ''' <summary>
    ''' A schema comes from System\ColorSchema.xml; a form area overrides its entries, an unknown
    ''' schema takes Base, a missing entry the caller's default; sizes are numbers and the
    ''' brightness argument lightens or darkens.
    ''' </summary>
    <Fact>
    Public Sub SchemaAreaFallbackAndBrightness()
        ' A new GUID per run keeps each run's schema file apart from any earlier one.
        Dim p As String = Path.Combine(Path.GetTempPath(), "valroLixSchema", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(p, "System"))
        File.WriteAllText(Path.Combine(p, "System", "ColorSchema.xml"),
            "<ColorSchemas><Schema Name=""Base""><Entry Id=""CAPTIONCOLOR"" Value=""#808080""/><Entry Id=""START_ROWHEIGHT"" Value=""22""/>" &
            "<Area Name=""BackupConfig""><Entry Id=""CAPTIONCOLOR"" Value=""#FF0000""/></Area></Schema></ColorSchemas>")

        Dim baseSchema As New clsColorSchema(p, "", "Base")
        Assert.Equal(Color.FromArgb(128, 128, 128).ToArgb, CType(baseSchema.getDataFromSchema(SCHEMADATA_ID.CAPTIONCOLOR), Color).ToArgb)
        Assert.Equal(22, CInt(baseSchema.getDataFromSchema(SCHEMADATA_ID.START_ROWHEIGHT)))
        ' The BackupConfig area's #FF0000 replaces the Base schema's #808080 for CAPTIONCOLOR.
        Assert.Equal(Color.Red.ToArgb, CType(New clsColorSchema(p, "BackupConfig", "Base").getDataFromSchema(SCHEMADATA_ID.CAPTIONCOLOR), Color).ToArgb)

        Dim unknown As New clsColorSchema(p, "", "Nowhere")
        Assert.Equal("Base", unknown.Name)
        ' ROWSELECTCOLOR has no entry in the file, so the fourth argument, Color.Blue, is what
        ' comes back.
        Assert.Equal(Color.Blue, unknown.getDataFromSchema(SCHEMADATA_ID.ROWSELECTCOLOR, False, 0, Color.Blue))

        ' From #808080 (128 per channel), lightening by 50 expects 192, halfway from 128 to 255
        ' rounded up, and darkening (True) expects 64, half of 128.
        Assert.Equal(Color.FromArgb(192, 192, 192).ToArgb, CType(baseSchema.getDataFromSchema(SCHEMADATA_ID.CAPTIONCOLOR, False, 50.0F), Color).ToArgb)
        Assert.Equal(Color.FromArgb(64, 64, 64).ToArgb, CType(baseSchema.getDataFromSchema(SCHEMADATA_ID.CAPTIONCOLOR, True, 50.0F), Color).ToArgb)
    End Sub
End Class
