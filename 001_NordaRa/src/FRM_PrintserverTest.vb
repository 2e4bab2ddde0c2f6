' The form tests label printing: the user picks a lot name and a part number from a local
' database, the matching print data lands in TB_Druckdaten, and BTN_Drucken hands it to
' PrintServer.EttikettNachdrucken. Selection cascades: ShowForm calls LoadData, which fills
' ComboBox1; selecting an entry there fills ComboBox2, and selecting an entry there fills
' TB_Druckdaten. Printer-type settings decide the layout. In image mode a file from
' PC_Printserver_Pfad is previewed through a PrintDocument at a rectangle stored in Settings and
' edited with the four NUD fields. In network self-print mode, printer responses and a
' timer-driven status bar are shown instead.
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.IO

Public Class FRM_PrintserverTest
    ''' <summary>
    ''' Set only at the very end of Load, so the ValueChanged handler ignores the NUD values written
    ''' during Load and does not copy them back into Settings.
    ''' </summary>
    Private _initOK As Boolean 'Beschreibt, ob alle Objekte initialisiert sind und die Eingabefelder beschrieben
    Private Delegate Sub UpdateResponseDelegate(ByVal text As String)
    Private _IsDirty As Boolean
    ''' <summary>
    ''' Declared WithEvents so Printer_PrintPage handles its pages; it is the Document shown by the
    ''' preview dialog in BTN_Vorschau_Click.
    ''' </summary>
    Private WithEvents Printer As New PrintDocument
    ''' <summary>
    ''' Set by BTN_Vorschau_Click just before the preview opens; PrintPage draws nothing while it is
    ''' Nothing or the file is missing.
    ''' </summary>
    Private EttikettFi As FileInfo

    ''' <summary>
    ''' Starts from Settings.Path_Prog; a caller must change the property before LoadData or the
    ''' selection handlers run for it to take effect.
    ''' </summary>
    Private _ProgMdbPath As String = Settings.Path_Prog
    Public Property ProgMdbPath As String
        Get
            Return _ProgMdbPath
        End Get
        Set(value As String)
            _ProgMdbPath = value
        End Set
    End Property

    ''' <summary>
    ''' The Rectangle constructor takes x, y, width and height, so X2 and Y2 are sizes, not a second
    ''' corner: with X1=10, Y1=20, X2=100 and Y2=50 the image is stretched to cover (10,20) to
    ''' (110,70).
    ''' </summary>
    Private Sub Printer_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles Printer.PrintPage
        If EttikettFi IsNot Nothing AndAlso EttikettFi.Exists Then
            Dim image As Image = Global.System.Drawing.Image.FromFile(EttikettFi.FullName)
            Dim G As Graphics = e.Graphics

            G.SmoothingMode = Settings.PC_Printserver_Smoothingmode
            G.DrawImage(image, New Rectangle(Settings.PC_Printverser_X1, Settings.PC_Printverser_Y1, Settings.PC_Printverser_X2, Settings.PC_Printverser_Y2))
            ' The frame uses the same rectangle as the image, so its outline shows exactly where
            ' the label lands.
            If CB_Frame.Checked Then
                G.DrawRectangle(Pens.Black, Settings.PC_Printverser_X1, Settings.PC_Printverser_Y1, Settings.PC_Printverser_X2, Settings.PC_Printverser_Y2)
            End If
            G.Dispose()
            image.Dispose()

            ' Only one page is ever produced per print job.
            e.HasMorePages = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Drucken.Click

        TB_Response.Clear()
        ' Val yields 0 for empty or non-numeric part text. The last argument is True only when the
        ' Zebra type flag and the frame checkbox are both set.
        PrintServer.EttikettNachdrucken(ComboBox1.Text, Val(ComboBox2.Text), TB_Druckdaten.Text, Settings.DruckerTypZebra And CB_Frame.Checked)
    End Sub

    Private Sub FRM_DruckerTest_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Sprachauswahl-----------------------------------------------------------------------------------------------------------------------
        Me.Text = Texte("Drucker testen")
        Label1.Text = Texte("Losname")
        Label2.Text = Texte("Teilenummer")
        Label3.Text = Texte("Startposition Label")
        Label4.Text = Texte("Dimensionen Label")
        CB_Frame.Text = Texte("Drucke Rahmen um Label zwecks Ausrichtung")
        BTN_Drucken.Text = Texte("Drucker testen")
        BTN_Close.Text = Texte("Fenster Schließen")

        TB_Response.Visible = False

        If Settings.DruckerTypIntermec Then
            ' The box is enlarged to fill the space freed by the image-positioning controls hidden
            ' below.
            TB_Druckdaten.Height = 218
            TB_Druckdaten.Width = 428
            BTN_SucheDatei.Visible = False
            BTN_Vorschau.Visible = False
            Label3.Visible = False
            Label4.Visible = False
            NUD_X1.Visible = False
            NUD_Y1.Visible = False
            NUD_X2.Visible = False
            NUD_Y2.Visible = False
            CB_Frame.Visible = False
            ' Label3 is reused as the caption of the response box; the form grows by 200 pixels to
            ' make room for the box under TB_Druckdaten.
            If Settings.DruckerTypIntermecSelbstDruckenNetzwerk Then
                Label3.Text = Texte("Rückgabewert des Druckers")
                Label3.Visible = True
                Label3.Top = TB_Druckdaten.Bottom + 3
                Me.Height = Me.Height + 200
                TB_Response.Left = TB_Druckdaten.Left
                TB_Response.Top = TB_Druckdaten.Bottom + 16
                TB_Response.Width = TB_Druckdaten.Width
                TB_Response.Visible = True

                ' The setup button is shown only under an attached debugger. The response box ends
                ' 19 pixels above whichever button sits beneath it.
                If System.Diagnostics.Debugger.IsAttached Then
                    BTN_Vorschau.Visible = True
                    BTN_Vorschau.Text = "Einrichten der Schwarz-Weiß-Konvertierung"
                    TB_Response.Height = BTN_Vorschau.Top - TB_Druckdaten.Bottom - 19
                Else
                    TB_Response.Height = BTN_Drucken.Top - TB_Druckdaten.Bottom - 19
                End If

                Timer1.Enabled = True

                ' Unsubscribed again in FormClosed so a closed form does not keep receiving
                ' responses.
                AddHandler PrintServer.PrintServer.PrinterResponse, AddressOf Response
            Else
                SL_LTS.Visible = False
                SL_Count.Visible = False
            End If
        End If

        'Werte eintragen---------------------------------------------------------------------------------------------------------------------
        NUD_X1.Value = Settings.PC_Printverser_X1
        NUD_Y1.Value = Settings.PC_Printverser_Y1
        NUD_X2.Value = Settings.PC_Printverser_X2
        NUD_Y2.Value = Settings.PC_Printverser_Y2

        _initOK = True
    End Sub

    ''' <summary>
    ''' The event may be raised off the UI thread. In that case Invoke marshals the text to
    ''' UpdateResponsesub and waits for it; otherwise the line is appended directly.
    ''' </summary>
    Private Sub Response(e As String)
        If TB_Response.InvokeRequired Then
            Dim d As New UpdateResponseDelegate(AddressOf UpdateResponsesub)
            TB_Response.Invoke(d, e)
        Else
            TB_Response.Text &= e & vbNewLine
        End If
    End Sub

    Private Sub UpdateResponsesub(ByVal text As String)
        'autoupdate
        TB_Response.Text &= text & vbNewLine
    End Sub

    ''' <summary>
    ''' Lot names come back in database order with no sorting or de-duplication. Selecting index 0
    ''' at the end triggers ComboBox1_SelectedIndexChanged and so refreshes the part list and the
    ''' print data.
    ''' </summary>
    Public Shadows Sub LoadData()
        ComboBox1.Items.Clear()

        'Verbindung zur Datenbank aufbauen--------------------------------------------------------------------------------------------------------
        Dim conStringMDB As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", _ProgMdbPath)
        Using conMDB As OleDb.OleDbConnection = New OleDb.OleDbConnection(conStringMDB)
        conMDB.Open()

        Dim sqlString As String
        sqlString = "SELECT LosNamen.LosName FROM LosNamen;"

        Dim comMDB As OleDb.OleDbCommand = New OleDb.OleDbCommand(sqlString, conMDB)
        Dim rs As OleDb.OleDbDataReader

        Dim _LosName As String = ""

        rs = comMDB.ExecuteReader
        While rs.Read
            'LosName lesen
            FormatedDataReader(rs, "LosName", _LosName)

            ComboBox1.Items.Add(_LosName)
        End While

        rs.Close()
        conMDB.Close()
        End Using

        ' With an empty table nothing is selected, so ComboBox2 and TB_Druckdaten keep their old
        ' contents.
        If ComboBox1.Items.Count > 0 Then ComboBox1.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Fills ComboBox2 with the part numbers of the chosen lot, ascending. OleDb binds the lot name
    ''' to "?" by position, so the parameter name is not used for matching.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim _TeileNr As Integer
        ComboBox2.Items.Clear()


        'Verbindung zur Datenbank aufbauen--------------------------------------------------------------------------------------------------------
        Dim conStringMDB As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", _ProgMdbPath)
        Using conMDB As OleDb.OleDbConnection = New OleDb.OleDbConnection(conStringMDB)
        conMDB.Open()

        Dim sqlString As String
        sqlString = "SELECT Druckdaten.TeileNr, Druckdaten.LosName"
        sqlString &= " FROM Druckdaten"
        sqlString &= " WHERE (((Druckdaten.LosName)=?))"
        sqlString &= " ORDER BY Druckdaten.TeileNr;"

        Dim comMDB As OleDb.OleDbCommand = New OleDb.OleDbCommand(sqlString, conMDB)
        comMDB.Parameters.AddWithValue("@LosName", ComboBox1.Text)
        Dim rs As OleDb.OleDbDataReader

        rs = comMDB.ExecuteReader

        While rs.Read
            'TeileNr lesen
            FormatedDataReader(rs, "TeileNr", _TeileNr)

            ComboBox2.Items.Add(_TeileNr)
        End While

        rs.Close()
        conMDB.Close()
        End Using

        ' Selecting the first part triggers ComboBox2_SelectedIndexChanged, which loads that
        ' part's print data.
        If ComboBox2.Items.Count > 0 Then ComboBox2.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' While visible and minimized the form leaves the taskbar; any other size change puts it back.
    ''' </summary>
    Private Sub FRM_PrintserverDebugger_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
        If Me.Visible AndAlso Me.WindowState = FormWindowState.Minimized Then
            Me.ShowInTaskbar = False
        Else
            Me.ShowInTaskbar = True
        End If
    End Sub

    ''' <summary>
    ''' Each call reloads the lot list from the database before restoring the window.
    ''' </summary>
    Public Shadows Sub ShowForm()
        LoadData()
        Me.WindowState = FormWindowState.Normal
    End Sub

    Private Sub BTN_Close_Click(sender As System.Object, e As System.EventArgs) Handles BTN_Close.Click
        Me.Close()
    End Sub

    Private Sub FRM_PrintserverTest_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler PrintServer.PrintServer.PrinterResponse, AddressOf Response
    End Sub

    ''' <summary>
    ''' NoV is True when TeileDaten has no row for the lot and part. When self-print is enabled, the
    ''' type is Intermec and rows exist, the label text is generated by
    ''' Etiketten.GetSelbstdruckEtikettIntermec; in every other case it is read from Druckdaten. The
    ''' ElseIf is only reached when all three conditions hold, so its own test is always True there.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        Try
            'Verbindung zur Datenbank aufbauen--------------------------------------------------------------------------------------------------------
            Dim conStringMDB As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", _ProgMdbPath)
            Using conMDB As New OleDb.OleDbConnection(conStringMDB)
            conMDB.Open()

            Dim sqlString As String
            Dim comMDB As OleDb.OleDbCommand

            sqlString = "SELECT COUNT (*)"
            sqlString &= " FROM TeileDaten"
            ' The part number goes into the SQL text through CInt while the lot name is a
            ' parameter; empty part text makes CInt throw, and the Catch below handles it.
            sqlString &= String.Format(" WHERE (((TeileDaten.LosName)=?) AND ((TeileDaten.TeileNr)={0}));", CInt(ComboBox2.Text))

            comMDB = New OleDb.OleDbCommand(sqlString, conMDB)
            comMDB.Parameters.AddWithValue("@LosName", ComboBox1.Text)
            Dim NoV As Boolean = CInt(comMDB.ExecuteScalar) = 0

            If Not (Settings.Drucker_SelbstdruckIntermecEnable AndAlso Settings.DruckerTypIntermec AndAlso Not NoV) Then
                sqlString = "SELECT Druckdaten.LosName, Druckdaten.TeileNr, Druckdaten.Etikettendaten, Druckdaten.Tintendruckdaten"
                sqlString &= " FROM Druckdaten"
                sqlString &= String.Format(" WHERE (((Druckdaten.LosName)=?) AND ((Druckdaten.TeileNr)={0}));", CInt(ComboBox2.Text))

                comMDB = New OleDb.OleDbCommand(sqlString, conMDB)
                comMDB.Parameters.AddWithValue("@LosName", ComboBox1.Text)
                Using rs As OleDb.OleDbDataReader = comMDB.ExecuteReader
                Dim etikettendaten As String = ""

                If rs.Read Then
                    ' The Zebra type reads the Tintendruckdaten column; every other type reads
                    ' Etikettendaten.
                    If Not Settings.DruckerTypZebra Then
                        FormatedDataReader(rs, "Etikettendaten", etikettendaten)
                    Else
                        FormatedDataReader(rs, "Tintendruckdaten", etikettendaten)
                    End If
                End If

                ' With no matching row the box is cleared to an empty string.
                TB_Druckdaten.Text = etikettendaten
                rs.Close()
                End Using
                comMDB.Dispose()
            ElseIf Settings.Drucker_SelbstdruckIntermecEnable Then
                TB_Druckdaten.Text = Etiketten.GetSelbstdruckEtikettIntermec(ComboBox1.Text, CInt(ComboBox2.Text))
            End If

            conMDB.Close()
            End Using
        Catch ex As Exception
            ' Errors only go to the log; the text box keeps whatever it held before.
            Log.Add(ex.Message, E_MachineID.BRALANOR, CLS_Log.E_LogType.Error)
        End Try

    End Sub

    Private Sub BTN_SucheDatei_Click(sender As System.Object, e As System.EventArgs) Handles BTN_SucheDatei.Click
        ' Only the file name is kept, so the image must live in PC_Printserver_Pfad;
        ' BTN_Vorschau_Click combines the name with that folder again.
        Dim ImgDia As New OpenFileDialog With {.Title = Texte("Image wählen"), .Filter = Texte("Images ({0})|{0}", "*.jpg;*.bmp;*.png")}

        ImgDia.InitialDirectory = Settings.PC_Printserver_Pfad

        If ImgDia.ShowDialog = Windows.Forms.DialogResult.OK Then
            TB_Druckdaten.Text = Path.GetFileName(ImgDia.FileName)
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all four fields and always writes all four values to Settings, which
    ''' PrintPage reads on the next preview.
    ''' </summary>
    Private Sub NUD_X1_ValueChanged(sender As Object, e As System.EventArgs) Handles NUD_X1.ValueChanged, NUD_Y1.ValueChanged, NUD_X2.ValueChanged, NUD_Y2.ValueChanged
        If _initOK Then
            Settings.PC_Printverser_X1 = NUD_X1.Value
            Settings.PC_Printverser_Y1 = NUD_Y1.Value
            Settings.PC_Printverser_X2 = NUD_X2.Value
            Settings.PC_Printverser_Y2 = NUD_Y2.Value

            _IsDirty = True
        End If
    End Sub

    ''' <summary>
    ''' In network self-print mode this button opens the setup dialog instead of a preview, and the
    ''' dialog result is ignored.
    ''' </summary>
    Private Sub BTN_Vorschau_Click(sender As System.Object, e As System.EventArgs) Handles BTN_Vorschau.Click
        If Settings.DruckerTypIntermecSelbstDruckenNetzwerk Then
            Dim SetupDlg = New FRM_PrintserverPCXEinrichten
            If SetupDlg.ShowDialog = DialogResult.OK Then

            End If
            SetupDlg.Dispose()
            Return
        End If

        EttikettFi = New FileInfo(Path.Combine(Settings.PC_Printserver_Pfad, TB_Druckdaten.Text))
        If EttikettFi IsNot Nothing AndAlso EttikettFi.Exists Then
            Dim PrintPreview As New PrintPreviewDialog With {.ShowIcon = False,
                                                             .MinimumSize = New Size(375, 250),
                                                             .Document = Printer}
            ' The preview renders through Printer, which calls Printer_PrintPage; the dialog
            ' result is not used.
            If PrintPreview.ShowDialog = DialogResult.OK Then

            End If
            PrintPreview.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' LTS shows red when set and light green otherwise. Each working flag shows light green when
    ''' set and dark green when not. The IP label turns red while the print server is disconnected.
    ''' </summary>
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick

        If PrintServer.PrintServer.LTS Then
            SL_LTS.BackColor = Color.Red
        Else
            SL_LTS.BackColor = Color.LightGreen
        End If
        If PrintServer.PrintServer.LTS_Working1 Then
            SL_LTS1.BackColor = Color.LightGreen
        Else
            SL_LTS1.BackColor = Color.Green
        End If
        If PrintServer.PrintServer.LTS_Working2 Then
            SL_LTS2.BackColor = Color.LightGreen
        Else
            SL_LTS2.BackColor = Color.Green
        End If
        SL_LTS.Text = "LTS"
        SL_Count.Text = Texte("Buffer={0}", PrintServer.PrintServer.PrintJobsInBuffer)
        SL_IP.Text = Settings.DruckerNetIP
        If PrintServer.PrintServer.Connected Then
            SL_IP.BackColor = Color.LightGreen
        Else
            SL_IP.BackColor = Color.Red
        End If
    End Sub
End Class
