''' <summary>
''' Dialog for setting up the black-and-white conversion, which edits a test-image path and an X/Y
''' size held in Settings. Load copies the stored values into the controls, and a change to either
''' size box redraws a preview of the test file through GetMagickImage. Shown draws the first
''' preview. OK writes the values back and returns DialogResult.OK, while Abbruch closes without
''' saving.
''' </summary>
Public Class FRM_PrintserverPCXEinrichten


    ''' <summary>
    ''' Stays False during Load, so the ValueChanged events raised by filling the size boxes do not
    ''' render a preview with only half the values set.
    ''' </summary>
    Private _loaded As Boolean

    Private Sub FRM_PrintserverPCXEinrichten_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Applylanguage()

        Me.TB_LastFile.Text = Settings.DruckerNetLastTestFile
        Me.NUD_X.Value = Settings.DruckerNetSizeX
        Me.NUD_Y.Value = Settings.DruckerNetSizeY
        _loaded = True
 
    End Sub


    Public Sub Applylanguage()
        Me.Text = Texte("Einrichten der Schwarz-Weiß-Konvertierung")
        Me.LB_Dateiname.Text = Texte("Dateiname desd Testbildes")
        Me.LB_X.Text = Texte("Size-X")
        Me.LB_Y.Text = Texte("Size-Y")
        Me.BTN_OK.Text = Texte("OK")
        Me.BTN_Abbruch.Text = Texte("Abbruch")

    End Sub


    Private Sub BTN_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_OK.Click
        Settings.DruckerNetSizeX = Convert.ToInt32(Me.NUD_X.Value)
        Settings.DruckerNetSizeY = Convert.ToInt32(Me.NUD_Y.Value)
        settings.DruckerNetLastTestFile = Me.TB_LastFile.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub BTN_Abbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Abbruch.Click
        Close()
    End Sub

    Private Sub NUD_X_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NUD_X.ValueChanged, NUD_Y.ValueChanged
        ' Detach the old bitmap before disposing it so the PictureBox never holds a disposed
        ' image, even if the new render fails.
        Dim oldImage As System.Drawing.Image = PictureBox1.Image
        PictureBox1.Image = Nothing
        If oldImage IsNot Nothing Then oldImage.Dispose()


        ' Any failure, such as a bad path or a conversion error, is swallowed and leaves the
        ' preview empty.
        Try
            Dim t As New IO.FileInfo(Me.TB_LastFile.Text)
            If _loaded AndAlso t.Exists Then
                Dim magickImage As MagickNet.Image = MOD_GetMagickImage.GetMagickImage(t.FullName, New Size(CInt(Me.NUD_X.Value), CInt(Me.NUD_Y.Value)))
                Try
                    Me.PictureBox1.Image = MagickNet.Image.ToBitmap(magickImage)
                Finally
                    ' The Magick image is released in every case once its bitmap has been
                    ' produced.
                    Dim disposable As IDisposable = TryCast(CObj(magickImage), IDisposable)
                    If disposable IsNot Nothing Then disposable.Dispose()
                End Try
            End If
        Catch ex As Exception

        End Try
 
    End Sub

    Private Sub FRM_PrintserverPCXEinrichten_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Draws the first preview, because every redraw during Load was skipped by _loaded.
        NUD_X_ValueChanged(Nothing, Nothing)
    End Sub
End Class
