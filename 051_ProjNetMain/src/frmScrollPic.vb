''' <summary>
''' Shows one image in a picture box inside a scrolling panel. The view toggles between actual size
''' with scrollbars and zoom-to-fit, and the image can be panned with the mouse. The shared instance
''' holds the viewer last opened by showIt, and constructing a new viewer closes it, so a fresh
''' viewer replaces the old one. showPic is the core step: it applies the display mode, sizes the
''' window to the image within the screen bounds, and then sets the scroll position. Image must be
''' set before showIt, because showPic reads its size. Closing, including by minimizing, clears the
''' instance.
''' </summary>
Public Class frmScrollPic 'Making of a Windows Form with Smooth Scrolling Images support-
    Dim currentShowType As ShowType
    ''' <summary>
    ''' Mouse position in picture-box coordinates where the last press happened; used as the anchor
    ''' for left-button panning.
    ''' </summary>
    Dim m_PanStartPoint As New Point
    Private Enum ShowType
        Zoom
        AutoSize
    End Enum
    Private m_Image As Image = Nothing
    ''' <summary>
    ''' Set only by showIt and cleared on Closed, so a viewer that was constructed but never shown
    ''' is not tracked.
    ''' </summary>
    Private Shared instance As frmScrollPic = Nothing
    ' =====================================================================================================================
    Public Sub New()
        InitializeComponent()
        If Not instance Is Nothing Then
            Try
                instance.Close()
                instance = Nothing
            Catch ex As Exception

            End Try
        End If
    End Sub
    Public Property Image() As Image
        Get
            Return m_Image
        End Get
        Set(ByVal value As Image)
            m_Image = value
            pic.Image = m_Image
        End Set
    End Property
    Public Property windowText As String
        Get
            Return Me.Text
        End Get
        Set(value As String)
            Me.Text = value
        End Set
    End Property

    Public Sub showIt(ByVal owner As System.Windows.Forms.Form)
        Try
            If owner Is Nothing Then
                Me.Show()
            Else
                Me.Show(owner)
            End If
            ' Show raises Load, which has already run showPic once, so it runs twice here and the
            ' second call re-applies the scroll offset on the visible window.
            showPic(ShowType.AutoSize)
            instance = Me
        Catch ex As Exception

        End Try
    End Sub
    ' =====================================================================================================================
    Private Sub frmScrollPic_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' =================================================================================================================
        Try
            currentShowType = ShowType.AutoSize
            showPic(currentShowType)
        Catch ex As Exception

        End Try
    End Sub
    ' =====================================================================================================================
    Private Sub pic_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pic.MouseDown
        Try
            m_PanStartPoint = New Point(e.X, e.Y)
        Catch ex As Exception

        End Try
    End Sub
    ' =====================================================================================================================
    Private Sub pic_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pic.MouseMove
        ' =================================================================================================================
        Try
            If e.Button = MouseButtons.Left Then
                ' AutoScrollPosition reads back negative but is set with positive values, so the
                ' current offset is subtracted. Example: scrolled to 100 (reads -100), pressed at
                ' x=50 and now at x=40, DeltaX=10, new X=10+100=110.
                Dim DeltaX As Integer = (m_PanStartPoint.X - e.X)
                Dim DeltaY As Integer = (m_PanStartPoint.Y - e.Y)
                panPic.AutoScrollPosition = New Point((DeltaX - panPic.AutoScrollPosition.X), (DeltaY - panPic.AutoScrollPosition.Y))
            End If
        Catch ex As Exception

        End Try
    End Sub
    ' =====================================================================================================================
    Private Sub pic_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles pic.DoubleClick
        ' =================================================================================================================
        Try
            Dim vShowTypes As Array = System.Enum.GetValues(GetType(ShowType))
            ' Cycles between the two modes: AutoSize (1)+1=2 is undefined and falls back to Zoom
            ' (0), while Zoom (0)+1=1 gives AutoSize.
            Dim vvalue As Int32 = currentShowType + 1
            If System.Enum.IsDefined(GetType(ShowType), vvalue) Then
                currentShowType = CType(vvalue, ShowType)
            Else
                currentShowType = ShowType.Zoom
            End If
            showPic(currentShowType)
        Catch ex As Exception

        End Try
    End Sub
    ' =====================================================================================================================
    Private Sub showPic(ByVal vShowType As ShowType)
        ' =================================================================================================================
        Try
            Select Case vShowType
                Case ShowType.AutoSize
                    panPic.AutoScroll = True
                    pic.Location = New Point(0, 0)
                    pic.SizeMode = PictureBoxSizeMode.AutoSize
                Case ShowType.Zoom
                    ' With Zoom the picture is fitted to the panel, so scrollbars are turned off.
                    panPic.AutoScroll = False
                    pic.Location = New Point(0, 0)
                    pic.SizeMode = PictureBoxSizeMode.Zoom
            End Select
        Catch ex As Exception

        End Try
        Try
            Dim bounds = Screen.GetBounds(Me)
            ' Non-client width and height (frame, borders, caption), added so that the client
            ' area, not the outer window, fits the image.
            Dim vBorder As Integer = Me.Width - Me.ClientSize.Width
            Dim vBorderHeight As Integer = Me.Height - Me.ClientSize.Height
            ' Example: a 1920-wide screen, an 800-wide image and a border of 16 give a width of
            ' 818. An image at least as wide as the screen takes the full width and moves to the
            ' left edge.
            If bounds.Width > Image.Width + vBorder Then
                Me.Width = Image.Width + vBorder + 2
            Else
                Me.Width = bounds.Width
                Me.Left = 0
            End If
            If bounds.Height > Image.Height + vBorderHeight Then
                Me.Height = Image.Height + vBorderHeight + 2
            Else
                Me.Height = bounds.Height
                Me.Top = 0
            End If
            ' When the height has been clamped to the screen but width remains, the window is
            ' widened by another border plus 2. The next block does the same for height, using the
            ' horizontal border value.
            If Me.Height = bounds.Height Then
                If bounds.Width > Me.Width + vBorder Then
                    Me.Width = Me.Width + (vBorder + 2)
                End If
            End If
            If Me.Width = bounds.Width Then
                If bounds.Height > Me.Height + vBorder Then
                    Me.Height = Me.Height + (vBorder + 2)
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            Select Case vShowType
                Case ShowType.AutoSize
                    Try
                        Dim vOffset As System.Drawing.Point = New Point(0, 0)
                        ' Centres the scroll view: a 2000-pixel-tall image in a 1000-pixel panel
                        ' gives a Y offset of 500. The division yields a Double that is rounded
                        ' into the Integer field.
                        If pic.Image.Height > panPic.Height Then
                            vOffset.Y = (pic.Image.Height - panPic.Height) / 2
                        End If
                        If pic.Image.Width > panPic.Width Then
                            vOffset.X = (pic.Image.Width - panPic.Width) / 2
                        End If
                        panPic.AutoScrollPosition = vOffset
                    Catch ex As Exception

                    End Try
                Case ShowType.Zoom
                    Try
                        ' In Zoom mode the picture box takes the panel's size, and SizeMode scales
                        ' the image to fit inside it.
                        pic.Size = panPic.Size
                        panPic.AutoScrollPosition = New Point(0, 0)
                    Catch ex As Exception

                    End Try
            End Select
        Catch ex As Exception

        End Try
        Try
            cBuild.resizeToScreen(Me)
        Catch ex As Exception

        End Try
    End Sub
    ' =====================================================================================================================
    Private Sub fScrollPic_Closed(sender As Object, e As System.EventArgs) Handles Me.Closed
        Try
            instance = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ' =====================================================================================================================
    Private Sub fScrollPic_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
        Try
            ' Minimizing closes the viewer instead of leaving it in the taskbar.
            If Me.WindowState = FormWindowState.Minimized Then
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpZoom.Click
        Try
            ' currentShowType is not updated here, so the next double-click toggles from the mode
            ' set by Load or the last double-click.
            showPic(ShowType.Zoom)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpAutosize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpAutosize.Click
        Try
            showPic(ShowType.AutoSize)
        Catch ex As Exception

        End Try
    End Sub
End Class 'Form_ScrollPic
