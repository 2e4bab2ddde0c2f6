' Loads and saves objects as XML files through XmlSerializer with a given default namespace. Both
' show failures in a message box and return False instead of throwing.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
<HideModuleName()> _
Public Module Mod_XMLFunktionen

    Public Function LoadXML(ByRef LoadTarget As Object, ByVal MyNamespace As String, ByVal Filename As String, ByVal NoErrorIsNotExist As Boolean) As Boolean
        Dim FS As FileStream = Nothing

        Try
            ' A missing file is skipped quietly only when NoErrorIsNotExist is True; otherwise
            ' opening it fails and the error box appears.
            If (CType(New FileInfo(Filename).Exists, Boolean) Or CType(Not NoErrorIsNotExist, Boolean)) Then
                FS = New FileStream(Filename, FileMode.Open)
                Dim st As New StreamReader(FS)
                Dim Content As String
                Content = st.ReadToEnd
                ' The file is deserialized only if the namespace appears in it inside double
                ' quotes; otherwise the function returns False and LoadTarget is left as it was.
                If Content.IndexOf("""" & MyNamespace & """") > -1 Then
                    ' ReadToEnd has moved the stream to its end, so it is rewound before the
                    ' serializer reads the same FileStream.
                    FS.Seek(0, SeekOrigin.Begin)
                    Dim xml As New XmlSerializer(LoadTarget.GetType, MyNamespace)
                    ' The caller's ByRef variable is replaced, and its existing type only selects
                    ' what to deserialize.
                    LoadTarget = xml.Deserialize(FS)
                    FS.Close()
                    Return True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Mod_Main.Texte("Fehler LoadXML: {0}", ex.Message), ex.TargetSite.ToString, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Finally
            If Not FS Is Nothing Then FS.Close()
        End Try
    End Function

    Public Function SaveXml(ByRef SaveSource As Object, ByVal MyNamespace As String, ByVal Filename As String) As Boolean
        Dim FS As FileStream = Nothing
        Try

            ' FileMode.Create overwrites an existing file, and the text is written as UTF-16.
            FS = New FileStream(Filename, FileMode.Create)
            Dim sr As New StreamWriter(FS, System.Text.Encoding.Unicode)
            Dim xml As New XmlSerializer(SaveSource.GetType, MyNamespace)
            xml.Serialize(sr, SaveSource)
            FS.Close()
            Return True
        Catch ex As Exception
            MessageBox.Show(Mod_Main.Texte("Fehler SaveXML: {0}", ex.Message), ex.TargetSite.ToString, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Finally
            If Not FS Is Nothing Then FS.Close()
        End Try
    End Function

End Module
