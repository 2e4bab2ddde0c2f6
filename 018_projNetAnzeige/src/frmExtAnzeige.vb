' Shows a scrollable grid of rows read from a PLC list variable. Each visible row has a picture
' control (a slide control or a web browser, chosen by the UseBrowser setting), a row-number label
' and one read-only rich text box for each remaining column. initUserSettings loads the variable
' names and flags. readBauteile reads the list, sizes the shared control arrays and calls
' refreshPic, which lays out and fills the controls for rows firstRow to firstRow + displRows - 1.
' Keys, the mouse wheel and PLC notifications change firstRow and repaint; a refresh notification
' only sets refreshBauteile, and the next refreshPic turns that into a full reload.
Option Explicit On   

<System.Runtime.InteropServices.ProgId("projNetAnzeige.frmExtAnzeige")>
Public Class frmExtAnzeige
   Private fRes As ProjNetMain.clsFormRes


   ''' <summary>
   ''' Controller connection: reads the list and row variables, writes the refresh variable back,
   ''' and raises update for subscribed variables, with user handle 1 used for the refresh variable.
   ''' </summary>
   Private WithEvents cAds As ProjNetMain.clsADS
   ''' <summary>
   ''' Source of all settings; its SettingsSaved event reapplies them and lays the view out again.
   ''' </summary>
   Private WithEvents projSettings As ProjNetMain.clsMySettings
   ''' <summary>
   ''' 0-based index of the table row shown in the top slot; the scroll paths keep firstRow +
   ''' displRows at or below maxRow when the list is long enough.
   ''' </summary>
   Private firstRow As Integer
   ''' <summary>
   ''' Number of list rows from the last read, which is the upper bound of the read array, so the
   ''' header element is not counted.
   ''' </summary>
   Private maxRow As Integer
   ''' <summary>
   ''' Number of row slots on screen, from the header's first field; pic and ID are sized to this
   ''' many controls.
   ''' </summary>
   Private displRows As Integer
   ''' <summary>
   ''' Data columns per row including the picture column, so each slot has maxCol - 1 text cells and
   ''' cell holds displRows * (maxCol - 1) boxes.
   ''' </summary>
   Private maxCol As Integer
   ''' <summary>
   ''' 0-based current row reported by the controller, or -1 for none; its slot gets the border and
   ''' the rows above it are filled with the history argument set.
   ''' </summary>
   Private currRow As Integer
   ''' <summary>
   ''' Snapshot built in readBauteile: column 0 is the row ID, column 1 the picture file, columns 2
   ''' and up the cell texts, and the captions of columns 1 and up hold their width in percent.
   ''' </summary>
   Private displDs As DataSet
   ''' <summary>
   ''' Typed Object so that FileName (slide control) and navigate/visible (browser) are resolved at
   ''' run time for whichever control type the slot holds.
   ''' </summary>
   Private pic(0) As Object
   Private ID(0) As Label
   Private cell(0) As RichTextBox
   ''' <summary>
   ''' Set by the refresh notification; refreshPic clears it and runs readBauteile instead of a
   ''' plain layout.
   ''' </summary>
   Private refreshBauteile As Boolean
   ''' <summary>
   ''' True until the first refresh notification, so that first notification reloads even when the
   ''' variable reads False.
   ''' </summary>
   Private firstBauteile As Boolean
   Private firstRefreshZeile As Boolean
   Private sb As String
   ''' <summary>
   ''' Row last written to the controller from a cell click, or -1 while none has been written.
   ''' </summary>
   Private selectLine As Integer = -1

   Private Sub frmExtAnzeige_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
      Try
         ' A user close only hides the form and cancels, so the instance and its PLC connection
         ' stay alive to be shown again; other close reasons go on to close fRes.
         If (e.CloseReason = CloseReason.UserClosing) Then
            Me.Hide()
            e.Cancel = True
            Exit Sub
         End If
      Catch ex As Exception

      End Try
      Try
         fRes.close()
      Catch ex As Exception

      End Try
   End Sub

   Private Sub frmExtAnzeige_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
      Try

         ' Each key moves firstRow only within 0 to maxRow - displRows and repaints only when it
         ' actually moved.
         If e.KeyCode = Keys.Down Then
            If firstRow + displRows < maxRow Then
               firstRow = firstRow + 1
               RaisePaintEvent(Me, Nothing)
            End If
         End If
         If e.KeyCode = Keys.PageDown Then
            ' With maxRow 40, displRows 3 and firstRow 35, a full page down would pass the end (35
            ' + 6 = 41), so firstRow goes to 37 and the last page stays full.
            If firstRow + displRows + displRows < maxRow Then
               firstRow = firstRow + displRows
               RaisePaintEvent(Me, Nothing)
            Else
               If firstRow + displRows < maxRow Then
                  firstRow = maxRow - displRows
                  RaisePaintEvent(Me, Nothing)
               End If
            End If
         End If
         If e.KeyCode = Keys.Up Then
            If firstRow > 0 Then
               firstRow = firstRow - 1
               RaisePaintEvent(Me, Nothing)
            End If
         End If
         If e.KeyCode = Keys.PageUp Then
            If firstRow > 0 Then
               ' From firstRow 2 with displRows 3 a full page up would go negative, so it stops at
               ' 0.
               If firstRow >= displRows Then
                  firstRow = firstRow - displRows
               Else
                  firstRow = 0
               End If
               RaisePaintEvent(Me, Nothing)
            End If
         End If
      Catch ex As Exception

      End Try

   End Sub

   Private Sub frmExtAnzeige_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      firstBauteile = True
      firstRefreshZeile = True
      Try
         initUserSettings()
      Catch ex As Exception

      End Try
      Try

         ' flagUrl was set by initUserSettings just before. The control created here is not yet
         ' added to Panel1; readBauteile adds it on its first run because controlsReady is still
         ' False.
         If flagUrl = 0 Then
            pic(0) = New ProjNetSlide.ctrlNetSlide
         Else
            pic(0) = New WebBrowser
            With CType(pic(0), WebBrowser)
               .ScrollBarsEnabled = False
               .TabStop = False
               .Visible = False
            End With
         End If
         ID(0) = New Label
         cell(0) = New RichTextBox
         currRow = -1
      Catch ex As Exception

      End Try
      Try
         cAds = New ProjNetMain.clsADS("", 0, "Ext-Anzeige", False)
         fRes = New ProjNetMain.clsFormRes(Me, Me.ToString, "ExtAnzeige", Nothing, Nothing, False, Nothing, "", True, 0)
      Catch ex As Exception
         cBuild.msgBoxComm(ex)
      End Try
      Try
         ' readBauteile needs both cAds and the variable names loaded by initUserSettings, so it
         ' runs after both.
         readBauteile()
      Catch ex As Exception
         cBuild.msgBoxComm(ex)
      End Try
      Try
         ' Subscribes to the refresh variable under user handle 1, which cAds_update checks before
         ' it starts a reload.
         cAds.addConnect(varRefListe, varRefListe, 1, "ExtAnzeige")
      Catch ex As Exception

      End Try
   End Sub
   ''' <summary>
   ''' Each setting follows one pattern: a missing key is added with its default and the returned
   ''' value is used, otherwise the stored value is read; an empty value falls back to the default.
   ''' </summary>
   Public Sub initUserSettings()
      Dim s As String
      Dim cnt As Integer
      Dim sw As Short
      Try
         If projSettings Is Nothing Then
            projSettings = New ProjNetMain.clsMySettings("ExtAnzeige")
         End If
         zoomFaktor = 1.0
         s = "1"
         If Not projSettings.Exist("ZoomFaktor") Then
            s = projSettings.add("ZoomFaktor", s)
         Else
            s = projSettings.item("ZoomFaktor")
         End If
         ' Val reads only a leading number with a period as the decimal point, so "1.5" gives 1.5
         ' and plain text gives 0; 0 is replaced by 1 and anything above 10 is capped at 10.
         zoomFaktor = Val(s)
         If zoomFaktor = 0 Then zoomFaktor = 1
         If zoomFaktor > 10 Then zoomFaktor = 10

         ' The list, current-row, refresh and scroll-position variable names all default to member
         ' names starting with a period.
         s = ".BauteilListe"
         If Not projSettings.Exist("VarNameAnzeigeText") Then
            s = projSettings.add("VarNameAnzeigeText", s)
         Else
            s = projSettings.item("VarNameAnzeigeText")
         End If
         If s = "" Then
            varListe = ".BauteilListe"
         Else
            varListe = s
         End If
         s = ".zeileBauteilListe"
         If Not projSettings.Exist("VarNameAnzeigeZeile") Then
            s = projSettings.add("VarNameAnzeigeZeile", s)
         Else
            s = projSettings.item("VarNameAnzeigeZeile")
         End If
         If s = "" Then
            varZeileListe = ".zeileBauteilListe"
         Else
            varZeileListe = s
         End If
         s = ".refreshBauteilListe"
         If Not projSettings.Exist("VarNameRefreshAnzeige") Then
            s = projSettings.add("VarNameRefreshAnzeige", s)
         Else
            s = projSettings.item("VarNameRefreshAnzeige")
         End If
         If s = "" Then
            varRefListe = ".refreshBauteilListe"
         Else
            varRefListe = s
         End If
         s = ".firstZeileBauteilListe"
         If Not projSettings.Exist("VarNameAnzeigeErsteZeile") Then
            s = projSettings.add("VarNameAnzeigeErsteZeile", s)
         Else
            s = projSettings.item("VarNameAnzeigeErsteZeile")
         End If
         If s = "" Then
            varFirstZeileListe = ".firstZeileBauteilListe"
         Else
            varFirstZeileListe = s
         End If
         s = ".historyFarbeBauteilListe"
         If Not projSettings.Exist("HistoryFarbeBauteilListe") Then
            ' The text assigned to s just before is replaced in both branches; the default written
            ' is the number 78, and a stored value that CInt cannot convert also gives 78.
            s = projSettings.add("HistoryFarbeBauteilListe", 78)
         Else
            s = projSettings.item("HistoryFarbeBauteilListe")
         End If

         Try
            If s = "" Then
               colorHistory = 78
            Else
               colorHistory = CInt(s)
            End If
         Catch ex As Exception
            colorHistory = 78
         End Try
         Try
            s = "0"
            If Not projSettings.Exist("AnzeigeOhneZeilenNummern") Then
               s = projSettings.add("AnzeigeOhneZeilenNummern", s)
            Else
               s = projSettings.item("AnzeigeOhneZeilenNummern")
            End If
            If s = "" Then
               flagOhneZeilenNr = 0
            Else
               flagOhneZeilenNr = Val(s)
            End If
         Catch ex As Exception

         End Try
         Try
            s = "0"
            ' UseBrowser 0 selects the slide control and any other number selects the web browser
            ' for the picture slots.
            If Not projSettings.Exist("UseBrowser") Then
               s = projSettings.add("UseBrowser", s)
            Else
               s = projSettings.item("UseBrowser")
            End If
            If s = "" Then
               flagUrl = 0
            Else
               flagUrl = Val(s)
            End If
            sw = False
            ' Picture controls are compared by their type. If any does not match the
            ' configured type, all slots get new controls of that type.
            For Each c As Control In pic
               If Not c Is Nothing Then
                  If flagUrl = 0 Then
                     If TypeOf c Is WebBrowser Then
                        sw = True
                        Try
                           Panel1.Controls.Remove(c)
                           c.Dispose()
                        Catch ex As Exception

                        End Try
                     End If
                  Else
                     If Not TypeOf c Is WebBrowser Then
                        sw = True
                        Try
                           Panel1.Controls.Remove(c)
                           c.Dispose()
                        Catch ex As Exception

                        End Try
                     End If
                  End If
               End If
            Next
            ' sw is set only when some existing control had the wrong type; every slot, including
            ' matching ones, then gets a new control with 6 x 6 placeholder geometry until
            ' refreshPic sizes it.
            If sw Then
               For cnt = 0 To pic.Count - 1

                  If flagUrl = 0 Then
                     pic(cnt) = New ProjNetSlide.ctrlNetSlide
                  Else
                     pic(cnt) = New WebBrowser
                     With CType(pic(cnt), WebBrowser)
                        .ScrollBarsEnabled = False
                        .TabStop = False
                     End With
                  End If
                  pic(cnt).Visible = True
                  pic(cnt).Left = 6
                  pic(cnt).Top = 6
                  pic(cnt).Height = 6
                  pic(cnt).Width = 6
                  If Not Panel1.Controls.Contains(pic(cnt)) Then
                     Panel1.Controls.Add(pic(cnt))
                  End If
               Next
            End If

         Catch ex As Exception

         End Try

         Try
            s = "0"
            If Not projSettings.Exist("UTF8Decode") Then
               s = projSettings.add("UTF8Decode", s)
            Else
               s = projSettings.item("UTF8Decode")
            End If
            If s = "" Then
               flagUTF8 = 0
            Else
               flagUTF8 = Val(s)
            End If
         Catch ex As Exception

         End Try

         Try
            s = ""
            ' An empty VarNameSelect turns cell clicks off: readBauteile then disables the text
            ' boxes and attaches no handlers.
            If Not projSettings.Exist("VarNameSelect") Then
               s = projSettings.add("VarNameSelect", s)
            Else
               s = projSettings.item("VarNameSelect")
            End If
            If s = "" Then
               varSelect = ""
            Else
               varSelect = s
            End If
         Catch ex As Exception

         End Try


      Catch ex As Exception

      End Try
   End Sub
   Public Sub readBauteile()
      ' Keeps its value across calls and is False only until the first control setup completes,
      ' which forces all three control arrays to be built and added to Panel1 once.
      Static controlsReady As Boolean
      Dim bt As DataRow
      Dim adsDs As DataSet
      Dim adsTbl As DataTable
      Dim adsCoul As DataColumn
      Dim s() As String = New String(0) {}
      Dim splits() As String
      Dim i As Integer
      Dim maxR As Integer
      Dim maxC As Integer
      Dim dispRws As Integer
      Dim prrFehler As Long
      Dim fehler As Integer

      Dim ad As Long
      Dim rstr As String
      Dim prozent As Integer
      Dim j As Integer

      adsDs = New DataSet("ExtAnzeige")
      adsTbl = New DataTable("ExtAnzeige")
      adsDs.Tables.Add(adsTbl)
      adsCoul = New DataColumn("ID")
      adsTbl.Columns.Add(adsCoul)
      Try
         ' Defaults used when the read fails or the header cannot be parsed: 40 rows, 2 columns
         ' (picture plus one text cell) and 3 slots.
         maxR = 40
         maxC = 2
         dispRws = 3
         s(0) = ""
         ' Spaltenanzahl und Spltenbreite ermitteln 
         vZoomFaktor = zoomFaktor
         ' s gets 10 elements before the read; afterwards its upper bound is taken as the row
         ' count, with element 0 as the header and elements 1 to maxR as the rows.
         ReDim Preserve s(9)


         ad = cAds.ReadFromPLC(varListe, s, False)
         ' A non-zero result skips to Bauteil with the defaults and a table holding only the ID
         ' column; refreshPic then finds no rows and draws the error layout.
         If ad <> 0 Then GoTo Bauteil
         maxR = s.GetUpperBound(0)
         If maxR > 0 Then
            rstr = s(0)
            ' The header is '#'-separated: slots, columns, one width percent per column, then an
            ' optional zoom percent. "3#4#20#30#30#20#80" gives dispRws 3, maxC 4, widths
            ' 20/30/30/20 and vZoomFaktor 0.8.
            splits = rstr.Split("#"c)
            If splits.GetUpperBound(0) >= 1 Then
               Try

                  dispRws = Convert.ToInt32(splits(0))
                  maxC = Convert.ToInt32(splits(1))
               Catch ex As Exception
                  maxC = 2
                  dispRws = 3
               End Try
            End If


            ' Equal share per column, stored as an Integer, so maxC 4 gives 25 and maxC 3 gives
            ' 33; it is used as the caption for any width the header does not list.
            prozent = 100 / maxC
            fehler = 0
            For i = 1 To maxC
               adsCoul = New DataColumn
               adsCoul.Caption = prozent
               If splits.GetUpperBound(0) >= 1 + i Then
                  adsCoul.Caption = splits(1 + i)
                  ' fehler sums the widths in use; listed widths are converted from their text.
                  fehler = fehler + splits(1 + i)
               Else
                  fehler = fehler + prozent
               End If
               adsTbl.Columns.Add(adsCoul)
            Next
            If splits.GetUpperBound(0) > 1 + maxC Then
               Try
                  vZoomFaktor = CDbl(splits(2 + maxC)) / 100
               Catch ex As Exception
                  vZoomFaktor = zoomFaktor
               End Try

            End If
            ' A sum other than 100 (or 0) shows a message and gives every column, the ID column
            ' included, the equal share instead.
            If (fehler <> 0) And (fehler <> 100) Then
               cBuild.msgBoxComm("Fehler in der prozentualen Spaltenverteilung ! " & Chr(13) & Chr(10) & "(Soll:100% nicht " & fehler & "%)")
               For Each adsCoul In adsTbl.Columns
                  adsCoul.Caption = prozent
               Next
            End If
            ' Array element i becomes table row i - 1 with ID i + 1; its first maxC fields fill
            ' columns 1 to maxC, missing fields stay empty and extra fields are ignored.
            For i = 1 To maxR
               bt = adsTbl.NewRow
               adsTbl.Rows.Add(bt)
               rstr = s(i)
               splits = rstr.Split("#"c)
               bt(0) = i + 1
               For j = 0 To maxC - 1
                  If j <= splits.GetUpperBound(0) Then
                     bt(j + 1) = splits(j)
                  End If
               Next
            Next
         Else
            GoTo Bauteil
         End If
      Catch ex As Exception
         cBuild.msgBoxComm(ex, "Read Bauteile ")
      End Try
      Try
         firstRow = 0
         currRow = -1
         ' The current-row variable is 1-based, so a value of 5 gives index 4. With maxR 40 and
         ' dispRws 3, a value of 40 gives currRow 39 and firstRow 37, keeping the last page full.
         ' Zero or less leaves firstRow 0 and currRow -1.
         prrFehler = cAds.ReadFromPLC(varZeileListe, i, False)
         If prrFehler = 0 Then
            If i > 0 Then
               i = i - 1
               If i + dispRws <= maxR Then
                  firstRow = i
               Else
                  firstRow = maxR - dispRws
               End If
               If i < maxR Then
                  currRow = i
               Else
                  currRow = maxR - 1
               End If
            End If
         End If
      Catch ex As Exception
         firstRow = 0
         currRow = -1
         cBuild.msgBoxComm(ex, "Read Bauteile Current Row ")
      End Try

      Try
         ' The scroll-position variable is read after the current row and overrides firstRow;
         ' Math.Max keeps firstRow at 0 when the list has fewer rows than slots.
         prrFehler = cAds.ReadFromPLC(varFirstZeileListe, i, False)
         If prrFehler = 0 Then
            If i > 0 Then i = i - 1
            If i + dispRws <= maxR Then
               firstRow = i
            Else
               firstRow = Math.Max(0, maxR - dispRws)
            End If
         End If
      Catch ex As Exception
         cBuild.msgBoxComm(ex, "Read Bauteile Scrollposition")
      End Try

Bauteil:
      Try

         ' displDs, maxRow, maxCol and displRows are replaced here together, so paints between
         ' reloads reuse one snapshot.
         displDs = adsDs.Copy
         maxRow = maxR
         maxCol = maxC
         ' When the slot count changes, every control in Panel1 is hidden first; controls of
         ' dropped slots stay in Panel1 hidden, and the ones kept are shown again below.
         If (displRows <> dispRws) Or Not controlsReady Then
            For Each c As Control In Panel1.Controls
               c.Visible = False
            Next
         End If
         displRows = dispRws
         If (pic.Count <> displRows) Or Not controlsReady Then

            ' ReDim Preserve keeps existing controls and adds Nothing entries, which are created
            ' according to flagUrl; Tag holds the slot index.
            ReDim Preserve pic(displRows - 1)
            i = 0
            For Each c As Control In pic
               If c Is Nothing Then
                  If flagUrl = 0 Then
                     c = New ProjNetSlide.ctrlNetSlide
                  Else
                     c = New WebBrowser
                     With CType(c, WebBrowser)
                        .ScrollBarsEnabled = False
                        .TabStop = False
                     End With
                  End If
                  pic(i) = c
               End If
               c.Visible = True
               c.Left = 6
               c.Top = 6
               c.Height = 6
               c.Width = 6
               c.Tag = i
               If Not Panel1.Controls.Contains(c) Then
                  Panel1.Controls.Add(c)
               End If

               i = i + 1
            Next
         End If
         If (ID.Count <> displRows) Or Not controlsReady Then
            ReDim Preserve ID(displRows - 1)
            i = 0
            For Each c As Control In ID
               If c Is Nothing Then
                  c = New Label
                  ID(i) = c
               End If
               c.Visible = True
               c.Left = 6
               c.Top = 6
               c.Height = 6
               c.Width = 6
               c.Font = New Font(c.Font.FontFamily, 16, FontStyle.Bold)
               c.BackColor = System.Drawing.Color.FromArgb(255, 244, 244, 244)
               If Not Panel1.Controls.Contains(c) Then
                  Panel1.Controls.Add(c)
               End If
               i = i + 1
            Next
         End If
         ' Cells are stored row by row, maxCol - 1 per slot; boxes past the new count are hidden
         ' before the array is cut.
         If (cell.Count <> displRows * (maxCol - 1)) Or Not controlsReady Then
            For i = displRows * (maxCol - 1) To cell.Count - 1
               If Not cell(i) Is Nothing Then cell(i).Visible = False
            Next
            ReDim Preserve cell(displRows * (maxCol - 1) - 1)
            i = 0
            Dim ct As RichTextBox
            For Each ct In cell
               If ct Is Nothing Then
                  ct = New RichTextBox
                  cell(i) = ct
               End If
               ct.Visible = True
               ct.BackColor = System.Drawing.Color.FromArgb(255, 244, 244, 244)
               ct.ReadOnly = True
               ct.WordWrap = False
               ct.AcceptsTab = False
               ct.ScrollBars = RichTextBoxScrollBars.None
               ct.BorderStyle = BorderStyle.None
               ct.TabStop = False

               ct.Left = 6
               ct.Top = 6
               ct.Height = 6
               ct.Width = 6
               ct.Tag = i
               ' Handlers are removed before they are added, so repeated runs don't stack
               ' duplicate subscriptions; removing a handler that was never attached does nothing.
               RemoveHandler ct.Click, AddressOf ct_Click
               RemoveHandler ct.MouseWheel, AddressOf ct_MouseWheel
               RemoveHandler ct.SelectionChanged, AddressOf ct_SelectionChanged
               ' Click, wheel and selection handling are wired only when VarNameSelect is set,
               ' otherwise the box is disabled. This wiring changes only when this block runs: on
               ' the first run or when the cell count changes.
               If varSelect <> "" Then
                  AddHandler ct.Click, AddressOf ct_Click
                  AddHandler ct.MouseWheel, AddressOf ct_MouseWheel
                  AddHandler ct.SelectionChanged, AddressOf ct_SelectionChanged
                  ct.Enabled = True
                  ct.ReadOnly = True
               Else
                  ct.ReadOnly = True
                  ct.Enabled = False
               End If

               If Not Panel1.Controls.Contains(ct) Then
                  Panel1.Controls.Add(ct)
               End If
               i = i + 1
            Next
         End If

         controlsReady = True

      Catch ex As Exception
         cBuild.msgBoxComm(ex, "Read Bauteile Paint Control's")
      End Try
      Try
         ' refreshBauteile is already False at this point, so this call lays out the new data
         ' instead of reloading again.
         refreshPic()
      Catch ex As Exception

      End Try
      Try
         ' Writes False back to the refresh variable, so the controller can request the next
         ' reload by setting it again.
         cAds.WriteToPLC(varRefListe, False, False)
      Catch ex As Exception
         cBuild.msgBoxComm(ex, "Read Bauteile Write to PLC ")
      End Try

   End Sub

   Public Sub refreshPic()
      Dim breite As Integer
      Dim j As Integer
      Dim hoehe As Integer
      Dim prcWidth As Double
      Dim i As Integer
      Dim ix As Integer
      Dim r As DataRow
      Dim t As DataTable
      Dim c As DataColumnCollection
      Dim picFile As String
      Dim divpos As Integer
      Dim border As Rectangle
      Dim bx As Boolean
      Dim links As Integer
      Dim rowTop As Integer
      Dim s As String = ""
      Try
         ' A pending reload takes over. The flag is cleared first so the refreshPic call at the
         ' end of readBauteile lays out instead of recursing into another reload.
         If refreshBauteile Then
            refreshBauteile = False
            readBauteile()
            Exit Sub
         End If

      Catch ex As Exception
         cBuild.msgBoxComm(ex, "Read Bauteile ")
      End Try
      bx = False
      Try
         ' prcWidth is pixels per percent of panel width and hoehe is the height of one slot; an
         ' 800 x 600 panel with 3 slots gives 8 and 200.
         prcWidth = Panel1.Width / 100
         If displRows = 0 Then
            hoehe = Panel1.Height / 3
            displRows = 3
         Else
            hoehe = Panel1.Height / displRows
         End If
         rowTop = 0
      Catch ex As Exception
         cBuild.msgBoxComm(ex, " Panel Width :" & Panel1.Width & " Height:" & Panel1.Height & "  DisplRows:" & displRows & vbCrLf & ex.StackTrace & vbCrLf & ex.Message)
         prcWidth = 200
         hoehe = 200
         rowTop = 0
         ' If the sizes cannot be computed, the error layout runs with fixed 200-pixel sizes.
         GoTo left
      End Try

      Try
         t = Nothing

         s = 0
         If Not displDs Is Nothing Then
            If displDs.Tables.Contains("ExtAnzeige") Then
               t = displDs.Tables("ExtAnzeige")
               c = t.Columns
               If Not t Is Nothing Then
                  For i = 0 To displRows - 1
                     r = Nothing
                     ' When the table has fewer rows than firstRow + i, painting stops and the
                     ' error layout replaces the whole view, including rows already drawn.
                     If t.Rows.Count > firstRow + i Then
                        r = t.Rows(firstRow + i)
                     Else
                        GoTo left
                     End If

                     If Not r Is Nothing Then
                        ' ListNr im TextDatenFeld 0 , FileName im 1ten Feld 

                        If Not pic Is Nothing Then
                           If pic.Count - 1 >= i Then
                              If Not pic(i) Is Nothing Then
                                 pic(i).Left = 6
                                 Try
                                    ' Width comes from column 1's caption: 20 percent of an
                                    ' 800-pixel panel gives 160, drawn 154 wide from left 6; the
                                    ' 6-pixel top offset and 12-pixel height cut leave a margin
                                    ' above and below.
                                    breite = prcWidth * CDbl(c(1).Caption)
                                 Catch ex As Exception
                                    breite = 100
                                 End Try
                                 pic(i).Width = breite - 6
                                 pic(i).Top = rowTop + 6
                                 pic(i).Height = hoehe - 12

                                 picFile = ""
                                 Try
                                    picFile = r(1).ToString
                                    If picFile <> "" Then
                                       ' A drive-letter path such as C:\x.jpg has its first colon
                                       ' at position 2 and is kept as it is; a bare name, or a
                                       ' string whose first colon comes later, is looked up in the
                                       ' Bilder folder under appPath.
                                       divpos = InStr(picFile, ":")
                                       If divpos = 0 Or divpos > 2 Then
                                          picFile = appPath & "\Bilder\" & picFile
                                       End If
                                       If i = 0 Then s = picFile
                                    End If
                                    ' The slide control gets the path as FileName; the browser
                                    ' navigates to it and is hidden when the path is empty.
                                    If flagUrl = 0 Then
                                       pic(i).FileName = picFile
                                       If i = 0 Then
                                          sb = "<" & picFile & ">"
                                       End If

                                    Else
                                       If i = 0 Then
                                          sb = "<" & picFile & ">"
                                       End If
                                       pic(i).navigate(picFile, False)
                                       If picFile = "" Then
                                          pic(i).visible = False
                                       Else

                                          pic(i).visible = True
                                       End If
                                    End If

                                 Catch ex As Exception
                                    ' A failing load blanks the slot: the slide control gets an
                                    ' empty file name, and the browser shows about:blank and is
                                    ' hidden.
                                    Try
                                       If flagUrl = 0 Then
                                          pic(i).FileName = ""
                                       Else
                                          pic(i).navigate("about:blank", False)
                                          pic(i).visible = False
                                       End If

                                    Catch ex1 As Exception

                                    End Try

                                 End Try
                              End If
                           End If
                        End If

                        If Not ID Is Nothing Then
                           If ID.Count - 1 >= i Then
                              If Not ID(i) Is Nothing Then
                                 ID(i).Left = 6
                                 ID(i).Top = rowTop + 6

                                 ID(i).AutoSize = True
                                 If firstRow + i <> selectLine Then
                                    ' The label shows the 1-based row number, firstRow + i + 1.
                                    ID(i).Text = firstRow + i + 1
                                 Else
                                    ID(i).Text = firstRow + i + 1
                                 End If
                                 ' AnzeigeOhneZeilenNr other than 0 hides the row-number labels,
                                 ' though they are still positioned.
                                 If flagOhneZeilenNr = 0 Then
                                    ID(i).Visible = True
                                 Else
                                    ID(i).Visible = False
                                 End If
                                 ' The slot showing currRow sets bx and records a rectangle
                                 ' spanning the form width at this slot's top; the border control
                                 ' is placed from it after the loop.
                                 If currRow = firstRow + i Then
                                    ID(i).ForeColor = Color.Black
                                    bx = True
                                    border.Location = New Point(0, rowTop)
                                    border.Size = New Size(Me.Width, hoehe)
                                 Else
                                    ID(i).ForeColor = Color.Black ' Black
                                 End If
                                 ID(i).BringToFront()
                              End If
                           End If
                        End If
                        ' CellInhalt in Textfeld 
                        If maxCol >= 2 Then
                           ' Text cells start where the picture column ends, and each takes its
                           ' column's percent of the width; the last cell in the row is 6 pixels
                           ' narrower to keep a right margin.
                           links = breite
                           For j = 0 To maxCol - 2
                              Try
                                 breite = CDbl(c(2 + j).Caption) * prcWidth
                              Catch ex As Exception
                                 breite = 100
                              End Try
                              ' Matches the row-by-row order built in readBauteile: with maxCol 4,
                              ' slot 1, cell 2 is box 1 * 3 + 2 = 5.
                              ix = i * (maxCol - 1) + j
                              If Not cell Is Nothing Then
                                 If cell.Count - 1 >= ix Then
                                    If Not cell(ix) Is Nothing Then
                                       cell(ix).Left = links
                                       cell(ix).Top = rowTop + 6
                                       cell(ix).Height = hoehe - 12
                                       If j + 2 = maxCol Then
                                          cell(ix).Width = breite - 6
                                       Else
                                          cell(ix).Width = breite
                                       End If
                                       Try
                                          ' Rows above currRow are filled with the third argument
                                          ' True, the current row and later ones with False; a
                                          ' value that fails to render clears the box.
                                          If firstRow + i < currRow Then
                                             fillRTF(r(j + 2).ToString, cell(ix), True)
                                          Else
                                             fillRTF(r(j + 2).ToString, cell(ix), False)
                                          End If
                                       Catch ex As Exception
                                          cell(ix).Clear()
                                       End Try
                                    End If
                                 End If
                              End If
                              links = links + breite
                           Next
                        End If
                        rowTop = hoehe * (i + 1)
                     End If

                  Next
               Else
                  GoTo left
               End If
            End If
         End If
      Catch ex As Exception
         cBuild.msgBoxComm(ex, "Paint Row ")
      End Try

      Try
         If bx Then
            ' Sent to the back so the slot's picture, label and cells stay drawn over the border.
            Me.border.Visible = True
            Me.border.Left = border.X
            Me.border.Top = border.Y
            Me.border.Width = border.Width
            Me.border.Height = border.Height
            Me.border.SendToBack()
         Else
            Me.border.Visible = False
         End If
      Catch ex As Exception
         cBuild.msgBoxComm(ex, " Border Error ")
      End Try
      Try
         ' Title shows currRow, firstRow, whether a border was placed, and the first slot's
         ' picture path.
         Me.Text = "Externe Anzeige Aktuelle Zeile:" & currRow & "  Anzeigezeile:" & firstRow & "  (" & bx & ")   " & s
      Catch ex As Exception

      End Try
      Exit Sub
left:

      ' Error layout: each slot gets its row number on a light blue label, a blanked picture
      ' control one percent wide and cleared cells of the same width, then the title reports the
      ' error.
      Try
         ' Guards the loop when no slot count has been set yet, so at least one slot is drawn.
         If displRows = 0 Then displRows = 1
         For i = 0 To displRows - 1
            If ID.Count - 1 >= i Then
               ID(i).Left = 0
               ID(i).Text = firstRow + i + 1
               ID(i).Top = rowTop
               ID(i).BackColor = Color.AliceBlue
               ID(i).BringToFront()
               ID(i).AutoSize = True
            End If
            If pic.Count - 1 >= i Then
               pic(i).Left = 0
               pic(i).Width = prcWidth
               pic(i).Top = rowTop
               pic(i).Height = hoehe
               Try
                  If flagUrl = 0 Then
                     pic(i).FileName = ""
                  Else
                     pic(i).navigate("about:blank", False)
                     pic(i).visible = False
                  End If
               Catch ex As Exception

               End Try

            End If
            links = prcWidth
            For j = 0 To maxCol - 2
               ix = i * (maxCol - 1) + j
               If cell.Count - 1 >= ix Then
                  cell(ix).Left = links
                  cell(ix).Top = rowTop
                  cell(ix).Clear()
                  cell(ix).Height = hoehe - 6
                  cell(ix).Width = prcWidth
                  fillRTF("", cell(ix), True)
               End If
               links = links + prcWidth
            Next
            rowTop = hoehe * (i + 1)
         Next
         Me.Text = "Externe Anzeige Error!"
      Catch ex As Exception
         MsgBox(ex.ToString)
      End Try

   End Sub

   Private Sub Panel1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.Resize

      Try

      Catch ex As Exception

      End Try

   End Sub

   Private Sub cAds_update(ByVal UserUpdateHandle As Integer, ByVal data As Object) Handles cAds.update
      Dim x As Integer
      Try
         ' Handle 1 is the refresh variable subscribed in Load.
         If UserUpdateHandle = 1 Then
            Try
               ' CBool(data) is True when the controller sets the refresh variable; the first
               ' notification reloads whatever its value, and data that cannot be read as Boolean
               ' also triggers a reload.
               If CBool(data) Or firstBauteile Then
                  refreshBauteile = True
                  ' The reload itself happens inside refreshPic through the flag, not here.
                  RaisePaintEvent(Me, Nothing)
                  firstBauteile = False
               End If
            Catch ex As Exception
               refreshBauteile = True
               RaisePaintEvent(Me, Nothing)
            End Try
         End If
         If UserUpdateHandle = 2 Then
            Try

               ' Handle 2 carries a 1-based row to scroll to. With maxRow 40 and displRows 3, the
               ' value 39 gives x 38, which would overrun, so firstRow becomes 37; an x of 40 or
               ' more changes nothing.
               x = Convert.ToInt32(data)
               If x > 0 Then x = x - 1
               If x + displRows <= maxRow Then
                  firstRow = x
                  RaisePaintEvent(Me, Nothing)
               Else
                  If x < maxRow Then
                     firstRow = maxRow - displRows
                     RaisePaintEvent(Me, Nothing)
                  End If
               End If
            Catch ex As Exception
               cBuild.msgBoxComm(ex)
            End Try
         End If
      Catch ex As Exception

      End Try

   End Sub

   Private Sub frmExtAnzeige_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
      Dim MouseWheelCharsScrolled As Integer
      Try
         ' A wheel notch is a Delta of 120. With 3 scroll lines this gives 3 and moves one row;
         ' with a setting of 1 line it gives 1, which passes neither test, so nothing scrolls.
         MouseWheelCharsScrolled = e.Delta * SystemInformation.MouseWheelScrollLines / 120
         If MouseWheelCharsScrolled < -1 Then
            If firstRow + displRows < maxRow Then
               firstRow = firstRow + 1
               RaisePaintEvent(Me, Nothing)
            End If
         End If
         If MouseWheelCharsScrolled > 1 Then
            If firstRow > 0 Then
               firstRow = firstRow - 1
               RaisePaintEvent(Me, Nothing)
            End If
         End If
         ' Invalidate queues another Paint, which calls refreshPic once more.
         Me.Invalidate()
      Catch ex As Exception

      End Try
   End Sub

   Private Sub frmExtAnzeige_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
      Try
         ' Paint, the direct RaisePaintEvent calls and panel resizes all lead to refreshPic, which
         ' is the only place layout and reloads happen.
         refreshPic()
      Catch ex As Exception

      End Try
   End Sub

   ' .NET Framework's RaisePaintEvent calls the form's Paint handler whatever the key; Mono looks one up under the key (Me) and calls none.
   Private Shadows Sub RaisePaintEvent(ByVal key As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
      frmExtAnzeige_Paint(key, e)
   End Sub

   Private Sub projSettings_SettingsSaved() Handles projSettings.SettingsSaved
      Try
         ' Settings are reapplied and the view laid out again. A changed UseBrowser swaps the
         ' picture controls inside initUserSettings, but slot count, columns and cell handler
         ' wiring change only on the next readBauteile.
         initUserSettings()
         refreshPic()
      Catch ex As Exception

      End Try
   End Sub

   Sub New()

      ' Dieser Aufruf ist für den Designer erforderlich.
      Try
         initException()
      Catch ex As Exception

      End Try
      InitializeComponent()
      ' The module's connection to the program: created by its ProgId when the project setting
      ' ExtAnzeigeOnOff is 1.
      Try
         ' Sets module-level globals used throughout: appPath prefixes picture files in
         ' refreshPic, and cBuild shows messages and writes the selected row.
         fExtAnzeige = Me
         app = New ProjNetMain.clsAppData("ExtAnzeige")
         appPath = app.appPath
         cBuild = app.ConnBuilder
      Catch ex As Exception

      End Try

      ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

   End Sub

   Private Sub Panel1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.SizeChanged
      Try
         ' Lays the controls out again for the new panel size, since slot height and column widths
         ' are derived from it.
         refreshPic()
      Catch ex As Exception

      End Try

   End Sub
   Private Sub ct_Click(ByVal sender As Object, ByVal e As System.EventArgs)
      Try
         Dim s As String = sender.tag.ToString
         If s <> "" Then
            Try
               Dim x As Integer
               Dim prrFehler As Integer
               ' Integer division binds before the addition, so the slot comes from the box's Tag.
               ' With maxCol 4, Tag 5 and firstRow 10: 5 \ 3 = 1, so x is 11 and the controller
               ' receives 12.
               x = firstRow + CInt(s) \ (maxCol - 1)
               ' wer mag kann hier hin ein wenig landschaft pflegen ;-)
               prrFehler = -1
               If varSelect <> "" Then
                  ' The controller receives the row plus one, in the same 1-based counting as the
                  ' row values read from it.
                  prrFehler = cBuild.WriteToPLC(varSelect, x + 1)
                  If prrFehler = 0 Then
                     ' selectLine changes only after a successful write.
                     selectLine = x
                  Else
                     cBuild.msgBoxComm("Fehler beim Schreiben der Auswahl (" & prrFehler & ")")
                  End If
               Else
                  selectLine = -1
               End If
            Catch ex As Exception
               cBuild.msgBoxComm(ex)
            End Try
         End If
      Catch ex As Exception

      End Try
   End Sub
   Private Sub ct_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
      Dim MouseWheelCharsScrolled As Integer
      Try
         ' The divisor 220 differs from the form's handler. With 3 scroll lines, 120 * 3 / 220 =
         ' 1.64 rounds to 2 and scrolls one row; with 1 line the result rounds to 1 and nothing
         ' scrolls.
         MouseWheelCharsScrolled = e.Delta * SystemInformation.MouseWheelScrollLines / 220
         If MouseWheelCharsScrolled < -1 Then
            If firstRow + displRows < maxRow Then
               firstRow = firstRow + 1
               RaisePaintEvent(Me, Nothing)
            End If
         End If
         If MouseWheelCharsScrolled > 1 Then
            If firstRow > 0 Then
               firstRow = firstRow - 1
               RaisePaintEvent(Me, Nothing)
            End If
         End If
         Me.Invalidate()
      Catch ex As Exception

      End Try
   End Sub
   Private Sub ct_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
      Try
         Dim ct As RichTextBox
         ct = sender
         ' Any selection made by clicking or dragging in a read-only cell is collapsed at once, so
         ' the text never shows as highlighted.
         If ct.SelectionLength > 0 Then
            ct.SelectionLength = 0
            ct.SelectedRtf = ""
            ct.SelectedText = ""
         End If
      Catch ex As Exception

      End Try
   End Sub
End Class
