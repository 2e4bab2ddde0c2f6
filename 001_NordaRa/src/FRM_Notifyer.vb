' Queues notifications and shows them one at a time in a topmost popup at the bottom right of the
' primary screen, faded in and out by Timer1. AddNotify appends to NotifyPuffer and enables the
' timer. On each tick the form is prepared for the head entry when needed, _Counter advances and
' is mapped to Opacity. Once a fade-out finishes, the head entry is removed and the next tick
' starts the following one. OnPaint only ever draws the head entry, and entries that do not fade
' on their own stay until clicked.
Imports System.Windows.Forms.Control
Public Class FRM_Notifyer
    ''' <summary>
    ''' Normal entries fade out by themselves; Err and LeaveOpen both stay until clicked, because
    ''' PrepareNotifyerForm gives any non-Normal mode a fade-out start of 0.
    ''' </summary>
    Enum E_Mode
        Normal = 0
        Err = 1
        LeaveOpen = 2
    End Enum

    Private Structure S_Notifyers
        Dim Title As String
        Dim Text As String
        Dim ModeError As E_Mode

        Public Sub New(ByVal title As String, ByVal text As String, ByVal modeerror As E_Mode)
            Me.ModeError = modeerror
            Me.Title = title
            Me.Text = text
        End Sub
    End Structure

    ''' <summary>
    ''' Offscreen buffer that OnPaint draws into before copying it to the screen; it is recreated at
    ''' client size for each prepared entry.
    ''' </summary>
    Dim _antiFlickerBild As Image
    ''' <summary>
    ''' Ticks since the current entry was shown: 1 to 10 fade in, and 0 means the head entry still
    ''' needs preparing.
    ''' </summary>
    Dim _Counter As Integer
    ''' <summary>
    ''' Tick at which fading out begins; 0 means never, so the entry stays until a click sets it.
    ''' </summary>
    Dim _startFadeOut As Integer
    ''' <summary>
    ''' Set by a direct add so the next tick prepares the form again and jumps straight to full
    ''' opacity.
    ''' </summary>
    Dim _prepare As Boolean
    ''' <summary>
    ''' Queue in arrival order; index 0 is the entry on screen.
    ''' </summary>
    Dim NotifyPuffer As New List(Of S_Notifyers)

    Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        TopMost = True
        _Counter = 0
        Opacity = 0.0
        Label1.Visible = False
        Label2.Visible = False
    End Sub

    Public Sub AddNotify(ByVal Title As String, ByVal Text As String, ByVal Errormode As Boolean, ByVal Direct As Boolean)
        ' A direct add discards everything queued, including the entry on screen, and replaces it
        ' at once.
        If Direct Then
            NotifyPuffer.Clear()
            _prepare = True
        End If
        Title = Title.Trim
        Text = Text.Trim
        NotifyPuffer.Add(New S_Notifyers(Title.Replace(Chr(0), "_"), Text.Replace(Chr(0), "_"), If(Errormode, E_Mode.Err, E_Mode.Normal)))
        Timer1.Enabled = True
    End Sub

    Private Sub PrepareNotifyerForm()
        Try
            _Counter = 0
            Show()
            Opacity = 0.0
            If NotifyPuffer(0).ModeError <> E_Mode.Normal Then
                _startFadeOut = 0
                PictureBox1.Visible = True
            Else
                _startFadeOut = 50
                PictureBox1.Visible = False
            End If
            Dim grafphictool As Graphics = CreateGraphics()
            Dim formater As New StringFormat
            formater.LineAlignment = StringAlignment.Center
            formater.Alignment = StringAlignment.Center
            Dim message As String = NotifyPuffer(0).Text
            Dim area As SizeF = grafphictool.MeasureString(message, Label2.Font, Label2.Width, formater)
            grafphictool.Dispose()
            formater.Dispose()
            ' Shrinks the form by the unused label height, e.g. Label2 80 high with text measuring
            ' 32 makes the form 48 shorter.
            Height = CInt(Height - (Label2.Height - area.Height))
            Left = Screen.PrimaryScreen.WorkingArea.Width - Width
            Top = Screen.PrimaryScreen.WorkingArea.Height - Height
            ' The new buffer is assigned before the old one is disposed, so _antiFlickerBild never
            ' refers to a disposed image.
            Dim oldBild As Image = _antiFlickerBild
            _antiFlickerBild = New Bitmap(ClientRectangle.Width, ClientRectangle.Height, Imaging.PixelFormat.Format32bppArgb)
            If oldBild IsNot Nothing Then oldBild.Dispose()
            Timer1.Enabled = True
        Catch ex As Exception
            Stop
        End Try
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' The labels stay hidden; their fonts and bounds only lay out text drawn into the buffer,
        ' which is then copied in one step.
        If NotifyPuffer.Count > 0 AndAlso Not _antiFlickerBild Is Nothing Then
            Dim g As Graphics = Graphics.FromImage(_antiFlickerBild)
            Dim pth As Drawing2D.GraphicsPath = Mod_RoundRect.RoundRectPath(0, 0, (Width - 1), (Height - 1), 10)
            g.FillPath(Brushes.LightYellow, pth)
            g.DrawPath(Pens.DarkGray, pth)
            Dim formater As New StringFormat
            formater.LineAlignment = StringAlignment.Center
            formater.Alignment = StringAlignment.Center
            g.DrawString(NotifyPuffer(0).Title, Label1.Font, Brushes.Black, Label1.Bounds, formater)
            g.DrawString(NotifyPuffer(0).Text, Label2.Font, Brushes.Black, Label2.Bounds, formater)
            ' LeaveOpen also gets the information icon.
            If NotifyPuffer(0).ModeError = E_Mode.Err Then
                Using iconBild As Bitmap = SystemIcons.Warning.ToBitmap
                    g.DrawImageUnscaled(iconBild, 3, 3)
                End Using
            Else
                Using iconBild As Bitmap = SystemIcons.Information.ToBitmap
                    g.DrawImageUnscaled(iconBild, 3, 4)
                End Using
            End If
            g.Dispose()
            pth.Dispose()
            formater.Dispose()
            e.Graphics.DrawImageUnscaled(_antiFlickerBild, 0, 0)
        Else
            MyBase.OnPaint(e)
        End If
    End Sub

    ''' <summary>
    ''' Normal entry with fade-out at 50: ticks 1 to 10 raise opacity by 0.1, 11 to 49 hold, 50 to
    ''' 60 lower it (55 gives 0.5), and at 60 the form hides and the entry is dropped.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        If NotifyPuffer.Count > 0 Then
            If _Counter = 0 Or _prepare Then
                PrepareNotifyerForm()
            End If
            _Counter += 1
        End If
        ' Forcing 10 after a direct add makes the next branch set full opacity at once.
        If _prepare Then
            _Counter = 10
        End If
        _prepare = False
        ' With an empty queue _Counter stays 0, so each tick keeps opacity at 0.
        If _Counter <= 10 Then
            Opacity = _Counter * 0.1
            Refresh()
        ElseIf _Counter >= _startFadeOut AndAlso _startFadeOut > 0 Then
            Opacity = (1.0 - ((_Counter - _startFadeOut) * 0.1))
            Refresh()
        End If
        If _Counter >= _startFadeOut + 10 AndAlso _startFadeOut > 0 Then
            Hide()
            _Counter = 0
            _startFadeOut = 0
            NotifyPuffer.RemoveAt(0)
        End If
    End Sub

    ''' <summary>
    ''' A click starts the fade-out from the current tick, e.g. at tick 30 it fades over ticks 31 to
    ''' 40 and closes; this is the only way Err entries leave.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click, Me.Click, Label1.Click, Label2.Click
        _startFadeOut = _Counter
    End Sub

End Class
