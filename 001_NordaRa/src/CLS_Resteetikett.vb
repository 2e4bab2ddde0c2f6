''' <summary>
''' Caches label templates read from files in the DATA folder below the startup directory, and
''' rereads a file whenever its last-write time differs from the cached one. Intermec templates
''' become printer text: lines starting with ";" are dropped, the rest are joined and used as a
''' String.Format pattern. Zebra templates describe text lines that are drawn onto a bitmap, which
''' is saved as a PNG in the print server folder. WriteToXML and ReadXMLNode round-trip three of the
''' templates through XML, using the shared Mod_Main.Etiketten instance rather than this object.
''' </summary>
<Serializable()> _
Public Class CLS_ResteEtikett
  Private _DruckerEtikettIntermec As String
  Private _DruckerEtikettZebra As String
  Private _EinfahrEtikettIntermec As String
  Private _EinfahrEtikettZebra As String
  Private _SelbstdruckEtikettIntermec As String

  Private _FileDateIntermec As DateTime
  Private _FileDateZebra As DateTime
  Private _FileDateEinfahrIntermec As DateTime
  Private _FileDateEinfahrZebra As DateTime
  Private _SelbstdruckFileDateIntermec As DateTime

  Public ReadOnly Property DruckerEtikettIntermec As String
    Get
      Dim file As New IO.FileInfo(Application.StartupPath & "\DATA\" & Settings.Drucker_ResteEtikettIntermec)
      ' The file is reread only when its date changed; if the file is missing, the last cached
      ' text is kept, or Nothing if it was never read.
      If file.LastWriteTime <> _FileDateIntermec Then
        If file.Exists Then
          _FileDateIntermec = file.LastWriteTime
          Dim r As New IO.StreamReader(file.FullName, System.Text.Encoding.Default)
          _DruckerEtikettIntermec = r.ReadToEnd
          r.Close()
        End If
      End If
      Return _DruckerEtikettIntermec
    End Get
  End Property
  Public ReadOnly Property DruckerEtikettZebra As String
    Get
      Dim file As New IO.FileInfo(Application.StartupPath & "\DATA\" & Settings.Drucker_ResteEtikettZebra)
      If file.LastWriteTime <> _FileDateZebra Then
        If file.Exists Then
          _FileDateZebra = file.LastWriteTime
          Dim r As New IO.StreamReader(file.FullName, System.Text.Encoding.Default)
          _DruckerEtikettZebra = r.ReadToEnd
          r.Close()
        End If
      End If
      Return _DruckerEtikettZebra
    End Get
  End Property
  Public ReadOnly Property EinfahrEtikettIntermec As String
    Get
      Dim file As New IO.FileInfo(Application.StartupPath & "\DATA\" & Settings.Drucker_EinfahrEtikettIntermec)
      If file.LastWriteTime <> _FileDateEinfahrIntermec Then
        If file.Exists Then
          _FileDateEinfahrIntermec = file.LastWriteTime
          Dim r As New IO.StreamReader(file.FullName, System.Text.Encoding.Default)
          _EinfahrEtikettIntermec = r.ReadToEnd
          r.Close()
        End If
      End If
      Return _EinfahrEtikettIntermec
    End Get
  End Property
  Public ReadOnly Property SelbstdruckEtikettIntermec As String
    Get
      Dim file As New IO.FileInfo(Application.StartupPath & "\DATA\" & Settings.Drucker_SelbstdruckEtikettIntermec)
      If file.LastWriteTime <> _SelbstdruckFileDateIntermec Then
        If file.Exists Then
          _SelbstdruckFileDateIntermec = file.LastWriteTime
          Dim r As New IO.StreamReader(file.FullName, System.Text.Encoding.Default)
          _SelbstdruckEtikettIntermec = r.ReadToEnd
          r.Close()
        End If
      End If
      Return _SelbstdruckEtikettIntermec
    End Get
  End Property
  Public ReadOnly Property EinfahrEtikettZebra As String
    Get
      Dim file As New IO.FileInfo(Application.StartupPath & "\DATA\" & Settings.Drucker_EinfahrEtikettZebra)
      If file.LastWriteTime <> _FileDateEinfahrZebra Then
        If file.Exists Then
          _FileDateEinfahrZebra = file.LastWriteTime
          Dim r As New IO.StreamReader(file.FullName, System.Text.Encoding.Default)
          _EinfahrEtikettZebra = r.ReadToEnd
          r.Close()
        End If
      End If
      Return _EinfahrEtikettZebra
    End Get
  End Property

  Public Function GetEtikettImtermec(ByVal Profilname As String, ByVal ProfilFarbe As String, ByVal Laenge As Double, ByVal ResteID As Integer) As String
    ' Reading the property refreshes the cache first; a Nothing template compares equal to "" in
    ' Visual Basic, so this returns "".
    If DruckerEtikettIntermec <> "" Then
      Dim codetext As String = ""
      ' Lines are joined without separators, so line breaks must come from the {3} placeholder;
      ' e.g. "A{0}", ";note", "B{2}{3}" gives "A{0}B{2}{3}", which for profile "P1" and length
      ' 1200.5 yields "AP1B1200.5" plus CRLF.
      Dim txtarr() As String = _DruckerEtikettIntermec.Replace(vbCr, "").Split(CChar(vbLf))
      For i As Integer = 0 To txtarr.Length - 1
        If txtarr(i).StartsWith(";") = False Then codetext &= txtarr(i)
      Next
      Dim strID As String = ""
      ' {5} gets the ID text only when the setting is on and ResteID is positive; {4} always
      ' receives the raw ResteID.
      If Settings.ResteVerwaltenUndOptimieren And ResteID > 0 Then strID = Texte("ID: {0}", ResteID)
      Return String.Format(codetext, Profilname, ProfilFarbe, Laenge, vbCrLf, ResteID, strID)
    End If
    Return ""
  End Function

  Public Function GetEtikettZebra(ByVal Losname As String, ByVal Teilenummer As Integer, ByVal Profilname As String, ByVal ProfilFarbe As String, ByVal Laenge As Double) As String
    If DruckerEtikettZebra <> "" Then
      ' Bitmap size is the difference of the configured corners; e.g. X1 100 and X2 500 give a
      ' width of 400 pixels.
      Dim bmp As New Drawing.Bitmap(Settings.PC_Printverser_X2 - Settings.PC_Printverser_X1, Settings.PC_Printverser_Y2 - Settings.PC_Printverser_Y1, Drawing.Imaging.PixelFormat.Format32bppArgb)
      ' Characters not allowed in Windows file names become "_"; e.g. lot "L:1/2" with part 7
      ' gives "L_1_2_7.png".
      Losname = Text.RegularExpressions.Regex.Replace(Losname, "[\\/:*?""<>|]", "_")
      Dim Filename As String = String.Format("{0}_{1}.png", Losname, Teilenummer)
      Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
      g.Clear(Color.White)
      Dim arr() As String = _DruckerEtikettZebra.Replace(vbCr, "").Split(CChar(vbLf))
      For i As Integer = 0 To arr.Length - 1
        If arr(i).StartsWith(";") = False Then
          Dim s() As String = arr(i).Split(CChar("|"))
          ' Only lines with exactly six "|" fields are drawn: font name, size in pixels, style, x,
          ' y and format text; other lines are skipped silently, and the format text cannot
          ' contain "|".
          If s.Length = 6 Then
            s(2) = s(2).ToUpper
            Dim f As Drawing.Font
            ' Style text is uppercased first: BOLD alone gives bold, ITALIC alone gives italic,
            ' and both or neither give regular, so "bold italic" is drawn regular.
            If s(2).Contains("BOLD") And (s(2).Contains("ITALIC") = False) Then
              ' Val reads a leading number and yields 0 for non-numeric text; e.g. "12px" gives
              ' 12.
              f = New Drawing.Font(s(0), CSng(Val(s(1))), Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Pixel)
            ElseIf (s(2).Contains("BOLD") = False) And s(2).Contains("ITALIC") Then
              f = New Drawing.Font(s(0), CSng(Val(s(1))), Drawing.FontStyle.Italic, Drawing.GraphicsUnit.Pixel)
            Else
              f = New Drawing.Font(s(0), CSng(Val(s(1))), Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Pixel)
            End If
            ' Placeholders here are {0} profile, {1} colour, {2} length and {3} CRLF.
            Dim [String] As String = String.Format(s(5), Profilname, ProfilFarbe, Laenge, vbCrLf)
            g.DrawString([String], f, Drawing.Brushes.Black, CSng(Val(s(3))), CSng(Val(s(4))))
            f.Dispose()
          End If
        End If

      Next
      g.Dispose()
      bmp.Save(IO.Path.Combine(Settings.PC_Printserver_Pfad, Filename), Drawing.Imaging.ImageFormat.Png)
      bmp.Dispose()

      ' Only the file name is returned; the file itself lies in the print server folder.
      Return Filename
    End If
    Return ""
  End Function

  Public Function GetEinfahrEtikettIntermec(ByVal Losname As String, ByVal Teilenummer As String, ByVal TeileLaenge As Double, ByVal Barcode As String) As String
    If EinfahrEtikettIntermec <> "" Then
      Dim codetext As String = ""
      Dim txtarr() As String = _EinfahrEtikettIntermec.Replace(vbCr, "").Split(CChar(vbLf))
      For i As Integer = 0 To txtarr.Length - 1
        If txtarr(i).StartsWith(";") = False Then codetext &= txtarr(i)
      Next
      ' Placeholders are {0} lot, {1} part number, {2} part length, {3} barcode and {4} CRLF.
      Return String.Format(codetext, Losname, Teilenummer, TeileLaenge, Barcode, vbCrLf)
    End If
    Return ""
  End Function
  Public Function GetSelbstdruckEtikettIntermec(ByVal Losname As String, ByVal Teilenummer As String) As String
    If SelbstdruckEtikettIntermec <> "" Then
      Dim codetext As String = ""
      Dim txtarr() As String = SelbstdruckEtikettIntermec.Replace(vbCr, "").Split(CChar(vbLf))
      For i As Integer = 0 To txtarr.Length - 1
        If txtarr(i).StartsWith(";") = False Then codetext &= txtarr(i)
      Next
      Dim teiledaten As New CLS_Teiledaten
      Dim Breite As String = ""
      Dim Lage As String = ""
      ' Part data come from the program database for the BRALANOR machine; Teilenummer must hold
      ' integer text or CInt throws.
      teiledaten.GetTeilFromProgMDB(Settings.Path_Prog, Mod_Main.E_MachineID.BRALANOR, Losname, CInt(Teilenummer), Breite, Lage)
      ' Placeholders run {0} lot to {4} CRLF as in the entry label, then {5} to {18} for the part
      ' fields in the order listed, {19} Breite and {20} Lage.
      Return String.Format(codetext, Losname, Teilenummer, teiledaten.Laenge, teiledaten.Barcode, vbCrLf, _
                           teiledaten.StabNr, teiledaten.FensterNr, teiledaten.WagenNr, teiledaten.FachNr, teiledaten.Bezeichnung, _
                           teiledaten.Kommentar, teiledaten.Kommission, teiledaten.Position, _
                           teiledaten.TeileTyp, teiledaten.AnGehrung, teiledaten.AbGehrung, _
                           teiledaten.Stahlanwahl.ToString, teiledaten.StahlName, teiledaten.Stahllaenge, Breite, Lage)
    End If
    Return ""
  End Function

  Public Function GetEinfahrEtikettZebra(ByVal Losname As String, ByVal Teilenummer As String, ByVal TeileLaenge As Double, ByVal Barcode As String) As String
    If EinfahrEtikettZebra <> "" Then
      Dim bmp As New Drawing.Bitmap(Settings.PC_Printverser_X2 - Settings.PC_Printverser_X1, Settings.PC_Printverser_Y2 - Settings.PC_Printverser_Y1, Drawing.Imaging.PixelFormat.Format32bppArgb)
      Losname = Text.RegularExpressions.Regex.Replace(Losname, "[\\/:*?""<>|]", "_")
      Dim Filename As String = String.Format("{0}_{1}.png", Losname, Teilenummer)
      Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
      g.Clear(Color.White)

      Dim arr() As String = _EinfahrEtikettZebra.Replace(vbCr, "").Split(CChar(vbLf))
      For i As Integer = 0 To arr.Length - 1
        If arr(i).StartsWith(";") = False Then
          Dim s() As String = arr(i).Split(CChar("|"))
          If s.Length = 6 Then
            s(2) = s(2).ToUpper
            Dim f As Drawing.Font
            If s(2).Contains("BOLD") And (s(2).Contains("ITALIC") = False) Then
              f = New Drawing.Font(s(0), CSng(Val(s(1))), Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Pixel)
            ElseIf (s(2).Contains("BOLD") = False) And s(2).Contains("ITALIC") Then
              f = New Drawing.Font(s(0), CSng(Val(s(1))), Drawing.FontStyle.Italic, Drawing.GraphicsUnit.Pixel)
            Else
              f = New Drawing.Font(s(0), CSng(Val(s(1))), Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Pixel)
            End If
            ' Unlike the Intermec entry label, the barcode is uppercased here.
            Dim [String] As String = String.Format(s(5), Losname, Teilenummer, TeileLaenge, Barcode.ToUpper, vbCrLf)
            g.DrawString([String], f, Drawing.Brushes.Black, CSng(Val(s(3))), CSng(Val(s(4))))
            f.Dispose()
          End If
        End If

      Next
      g.Dispose()
      bmp.Save(IO.Path.Combine(Settings.PC_Printserver_Pfad, Filename), Drawing.Imaging.ImageFormat.Png)
      bmp.Dispose()

      Return Filename
    End If
    Return ""
  End Function

  ''' <summary>
  ''' Reading the properties refreshes the templates, so the tree shows current file contents.
  ''' </summary>
  Public Sub ToTreeview(ByVal TV As TreeView, ByVal Rootname As String)
    Dim tn As New TreeNode(Rootname)
    tn.Nodes.Add(Texte("ResteEtikett: {0}", DruckerEtikettIntermec))
    tn.Nodes.Add(Texte("EinfahrEtikett: {0}", EinfahrEtikettIntermec))
    tn.Nodes.Add(Texte("TintenEtikett: {0}", DruckerEtikettZebra))
    TV.Nodes.Add(tn)
  End Sub

  Public Sub WriteToXML(ByVal Writer As Xml.XmlWriter)
    Writer.WriteStartElement("Etiketten")
    ' Only non-empty templates are written, and the Zebra template is stored as "TintenEtikett".
    If String.IsNullOrEmpty(Mod_Main.Etiketten.DruckerEtikettIntermec) = False Then Writer.WriteElementString("DruckerEtikett", Mod_Main.Etiketten.DruckerEtikettIntermec)
    If String.IsNullOrEmpty(Mod_Main.Etiketten.EinfahrEtikettIntermec) = False Then Writer.WriteElementString("EinfahrEtikett", Mod_Main.Etiketten.EinfahrEtikettIntermec)
    If String.IsNullOrEmpty(Mod_Main.Etiketten.DruckerEtikettZebra) = False Then Writer.WriteElementString("TintenEtikett", Mod_Main.Etiketten.DruckerEtikettZebra)
    Writer.WriteEndElement()
  End Sub

  ''' <summary>
  ''' IDs 1 to 3 map to the rest label, entry label and Zebra label; other IDs are ignored. File
  ''' dates are left untouched, so a getter still replaces the text on its next call when the file
  ''' date differs from the cached date.
  ''' </summary>
  Public Sub SetEtikettWithoutWrite(ByVal ID As Integer, ByVal Text As String)
    Select Case ID
      Case 1
        _DruckerEtikettIntermec = Text
      Case 2
        _EinfahrEtikettIntermec = Text
      Case 3
        _DruckerEtikettZebra = Text
    End Select
  End Sub

  ''' <summary>
  ''' Any unknown child element throws, and children read before it stay applied.
  ''' </summary>
  Public Shared Sub ReadXMLNode(ByVal XML As Xml.XmlNode)
    For Each n As Xml.XmlNode In XML.ChildNodes
      Select Case n.Name
        Case "DruckerEtikett"
          Mod_Main.Etiketten.SetEtikettWithoutWrite(1, n.InnerText)
        Case "EinfahrEtikett"
          Mod_Main.Etiketten.SetEtikettWithoutWrite(2, n.InnerText)
        Case "TintenEtikett"
          Mod_Main.Etiketten.SetEtikettWithoutWrite(3, n.InnerText)
        Case Else
          Throw Texte.AsException("[104]Unbekannter Node '{0}' auf XML-Ebene 'Etiketten'", n.Name)
      End Select
    Next
  End Sub
End Class
