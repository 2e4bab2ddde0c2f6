' Builds controls at runtime from rows of a control table. Each control class takes an existing
' DataRow, or, when given Nothing, has addControlRow append a row with a fresh ID. It then sets
' its own defaults and hands itself to initControl. initControl copies position, size, colors and
' visibility from the row onto the control, writes defaults back where a value cannot be read,
' adds the control to its container, and routes its mouse events to the shared
' clsHandleRuntimeControls object. Each class keeps the row in crow and has a BorderColor frame of
' width bWidth, which verschiebung and selectIt swap for a thin black or red frame. The combo box
' and grid read a "#"-separated Text value to fill themselves from a list or an Access file.
Imports System.Data.OleDb

Module modControls
    ''' <summary>
    ''' These carry the same bit values as the Keys.Shift, Keys.Control and Keys.Alt modifier flags,
    ''' so they can be combined with Or and tested against a key code with And.
    ''' </summary>
    Friend Const ControlModifierShift As Integer = 65536
    Friend Const ControlModifierCtrl As Integer = 131072
    Friend Const ControlModifierAlt As Integer = 262144

    ''' <summary>Add new control row to the control table.</summary>
    ''' <param name="ctrlC">Object in the MDI which includes all objects.</param>
    ''' <param name="typ">Control type.</param>
    ''' <returns>The new row.</returns>
    Private Function addControlRow(ByRef ctrlC As clsHandleRuntimeControls, _
                                   ByVal typ As String) As DataRow

        Dim r As DataRow = Nothing
        Dim i As Integer

        Dim cTable As DataTable
        Dim sID As String

        Try
            cTable = ctrlC.tCtrl
            ' Searches for the lowest free ID, counting up from 1. IDs are stored as strings and
            ' looked up with Rows.Find, which needs a primary key on tCtrl. Example: with IDs "1",
            ' "2" and "4" present, Find succeeds for "1" and "2" and fails for "3", so the new row
            ' gets "3".
            i = 1
            sID = CStr(i)

            r = cTable.Rows.Find(sID)

            While (Not r Is Nothing)
                i = i + 1
                sID = CStr(i)
                r = cTable.Rows.Find(sID)
            End While

            ' NewRow only shapes the row after the table schema; it joins the table at Rows.Add,
            ' once all fields are set.
            r = cTable.NewRow

            r.Item("CtrlTypName") = typ
            r.Item("Visible") = 1

            ' A new control starts at nSystemPos with a size of 70 by 30, the same defaults
            ' initControl falls back to when a row value cannot be read.
            r.Item("Xpos") = ctrlC.nSystemPos.X
            r.Item("Ypos") = ctrlC.nSystemPos.Y
            r.Item("Width") = 70L
            r.Item("Height") = 30L
            r.Item("ID") = sID

            ' The return value is only assigned after this Add succeeds, so any exception up to
            ' here makes the function return Nothing after the error is passed to
            ' cForm.msgBoxComm.
            cTable.Rows.Add(r)

            addControlRow = r
        Catch ex As Exception
            cForm.msgBoxComm(ex, "AddControlRow")

        End Try

    End Function


    ''' <summary>
    ''' Applies a control-table row to a freshly built control and registers the control with ctrlC.
    ''' l is typed Object and bound late, so one routine serves every class here, and members such
    ''' as crow are resolved by name at run time. Callers set their own defaults before calling,
    ''' because several fallbacks below copy the control's current value back into the row.
    ''' </summary>
    Private Sub initControl(ByVal typ As String, _
                            ByRef l As Object, _
                            ByRef ctrlC As clsHandleRuntimeControls, _
                            ByRef r As DataRow, _
                            ByVal cont As Control)

        'Set events
        Dim ctrl As Control = Nothing

        ' If l is not a Control, the cast fails silently and ctrl stays Nothing. The AddHandler
        ' calls at the end then throw, and the outer catch reports it after the control has
        ' already been added to cont.
        Try
            ctrl = l
        Catch ex As Exception
        End Try


        Try
            ' Size is reset to 70 by 30 before the row is read, so a stored value that fails to
            ' apply leaves this default in place.
            l.Text = ""
            l.Height = 30L
            l.Width = 70L

            ' Each row value is applied in its own Try. A DBNull or non-numeric value makes the
            ' assignment throw, and the catch sets the control to the default and also writes that
            ' default into the row, so the row is complete after the first load. Example: XPos is
            ' DBNull, so Left becomes 0 and XPos is stored as 0.
            Try
                l.Left = r.Item("XPos")
            Catch exl As Exception
                l.Left = 0
                r.Item("XPos") = 0
            End Try

            Try
                l.Top = r.Item("YPos")
            Catch ext As Exception
                l.Top = 0
                r.Item("YPos") = 0
            End Try

            Try
                l.Width = r.Item("Width")
            Catch exw As Exception
                l.Width = 70L
                r.Item("Width") = 70L
            End Try

            Try
                l.Height = r.Item("Height")
            Catch exh As Exception
                l.Height = 30L
                r.Item("Height") = 30L
            End Try

            ' Colors are stored as ARGB integers. FromArgb returns an unnamed Color, which never
            ' equals the named Color.Transparent even with the same ARGB value, so the named
            ' constant is put back for later comparisons.
            Try
                l.BackColor = Color.FromArgb(r.Item("BackColor"))

                If Color.FromArgb(r.Item("BackColor")).ToArgb = Color.Transparent.ToArgb Then
                    l.backcolor = Color.Transparent
                End If

            Catch exback As Exception
                ' With no readable color in the row, whatever the control's BackColor getter
                ' returns is stored instead. That is the default the constructor set, except where
                ' a class overrides the getter.
                r.Item("BackColor") = l.BackColor.ToArgb
            End Try

            Try
                ' The same fallback applies to the text color: a missing ForeColor takes the value
                ' the constructor assigned.
                l.ForeColor = Color.FromArgb(r.Item("ForeColor"))
            Catch exfore As Exception
                r.Item("ForeColor") = l.ForeColor.ToArgb
            End Try

            Try
                ' Tag is set first, so the row can still be reached through Tag if the late-bound
                ' crow call fails on an object without that property.
                l.Tag = r
                l.crow = r
            Catch ext1 As Exception

            End Try

            ' The row ID becomes the control name, so names stay unique as long as IDs do. The
            ' tooltip below joins type and name, for example "Label:3".
            l.Name = r.Item("ID")

            ' The stored value is used directly; addControlRow writes 1, which converts to True.
            l.Visible = r.Item("Visible")
            l.ContextMenuStrip = ctrlC.mnuCtrlContext

            ' The control is parented before the tooltip, registration and event wiring, so a
            ' failure in those later steps still leaves it on cont.
            cont.Controls.Add(l)

            'set tooltip
            ctrlC.tooltips.SetToolTip(l, typ & ":" & l.Name)

            Try
                ' A failure to register in colControlConnect is ignored so that the event handlers
                ' below are still attached.
                ctrlC.colControlConnect.Add(l)
            Catch ex As Exception
            End Try

            ' All six mouse and click events of every control built here go to the same handlers
            ' on ctrlC, which get the control as sender.
            AddHandler ctrl.MouseDown, AddressOf ctrlC.ValueMouseDown
            AddHandler ctrl.MouseMove, AddressOf ctrlC.ValueMouseMove
            AddHandler ctrl.Click, AddressOf ctrlC.ValueClick
            AddHandler ctrl.MouseUp, AddressOf ctrlC.ValueMouseUp
            AddHandler ctrl.MouseLeave, AddressOf ctrlC.ValueMouseLeave
            AddHandler ctrl.MouseHover, AddressOf ctrlC.ValueMouseHover

        Catch exInit As Exception
            ' Any exception not caught by an inner Try skips the remaining steps and is passed to
            ' cForm.msgBoxComm with the tag "InitControl".
            cForm.msgBoxComm(exInit, "InitControl")
        End Try

    End Sub

    ''' <summary>
    ''' Adds nothing to ToolStripMenuItem; as its own type it can be told apart with TypeOf.
    ''' </summary>
    Public Class myToolStripMenuItem
        Inherits ToolStripMenuItem
    End Class

    ''' <summary>
    ''' Adds nothing to Button; as its own type it can be told apart with TypeOf.
    ''' </summary>
    Public Class myEndeButton
        Inherits Button
    End Class

    ''' <summary>
    ''' A Label that paints itself as a filled ellipse. The fill color lives in EllipseBackColor and
    ''' the text in CtrlText; the BackColor and Text overrides write to these fields, and OnPaint
    ''' draws both without calling the base Label painting. aktEllipseBackColor and aktCtrlText hold
    ''' the values last painted, so the setters repaint only when something changed.
    ''' </summary>
    Public Class myEllipse
        Inherits Label

        Dim dRow As DataRow
        ''' <summary>
        ''' Frame width in pixels, used by OnPaint only when verschiebung is off and BorderColor is
        ''' not transparent.
        ''' </summary>
        Public bWidth As Short
        Dim m_BorderColor As Color
        ''' <summary>
        ''' While True, OnPaint draws a 1-pixel black or red frame instead of the BorderColor frame.
        ''' </summary>
        Dim m_verschiebung As Boolean
        Dim m_selectIt As Boolean = False
        Dim EllipseBackColor As Color
        Dim aktEllipseBackColor As Color
        Dim aktCtrlText As String
        Dim CtrlText As String

        ''' <summary>
        ''' r is ByRef: when it is Nothing, a new "Ellipse" row is added and the caller's variable
        ''' receives it.
        ''' </summary>
        Public Sub New(ByRef ctrlC As clsHandleRuntimeControls, _
                       ByRef r As DataRow, _
                       ByVal cont As Control)


            Try
                If r Is Nothing Then
                    r = addControlRow(ctrlC, "Ellipse")
                End If
            Catch ex As Exception
            End Try

            Try
                ' This goes through the BackColor override below, so it sets EllipseBackColor to
                ' white, not the Label's own background.
                Me.BackColor = System.Drawing.Color.White
                Me.AutoSize = False
                Me.BorderStyle = Windows.Forms.BorderStyle.None
                Me.ForeColor = Color.Black
                ' Keeps the current font family and changes only the size, to 10, and the style,
                ' to bold.
                Me.Font = New Font(Me.Font.FontFamily.ToString, 10, FontStyle.Bold)

                Me.m_BorderColor = Color.Transparent
                Me.bWidth = 3

                'reason: moving changed property when happen
                Me.ResizeRedraw = False
                ' UserPaint hands all drawing to the OnPaint override.
                ' SupportsTransparentBackColor permits the transparent value the BackColor getter
                ' returns.
                Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)

            Catch ex As Exception
            End Try

            ' A row without a back color gets the fill color set above.
            Try
                ' Needed because initControl's fallback would otherwise store the BackColor
                ' getter's value, which is always Color.Transparent, in place of the white fill
                ' set above.
                If IsDBNull(r.Item("BackColor")) Then r.Item("BackColor") = EllipseBackColor.ToArgb
            Catch ex As Exception
            End Try

            Try
                ' initControl then assigns BackColor from the row, and that value again lands in
                ' EllipseBackColor.
                initControl("Ellipse", Me, ctrlC, r, cont)
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Setting the color repaints at once. Color.Transparent, the constructor's value, means no
        ''' frame is drawn.
        ''' </summary>
        Public Property BorderColor() As Color
            Get
                Return Me.m_BorderColor
            End Get
            Set(ByVal Value As Color)
                Me.m_BorderColor = Value
                Me.Refresh()
            End Set
        End Property

        ''' <summary>
        ''' Typed as Object so initControl can assign it late bound; it holds the same row as Tag.
        ''' </summary>
        Public Property crow() As Object
            Get
                Return dRow
            End Get
            Set(ByVal v As Object)
                dRow = v
            End Set
        End Property

        Public Property verschiebung() As Boolean
            Get
                Return True
            End Get
            Set(ByVal b As Boolean)
                ' Switching on gives a flat single-line look. Switching off restores the plain
                ' style and clears the selection, so selectIt can only stay True while this mode
                ' is on.
                Me.m_verschiebung = b

                If b = True Then
                    Me.BorderStyle = BorderStyle.FixedSingle
                    Me.FlatStyle = FlatStyle.Flat

                Else
                    Me.BorderStyle = BorderStyle.None
                    Me.FlatStyle = FlatStyle.Standard

                    Me.m_selectIt = False

                End If
                Me.Refresh()
            End Set
        End Property

        Public Property selectIt() As Boolean
            Get
                Return Me.m_selectIt
            End Get
            Set(ByVal b As Boolean)
                ' Reapplies the current verschiebung value to repaint. Example: with verschiebung
                ' off, setting selectIt to True stores True, then verschiebung = False resets it
                ' to False. With verschiebung on, it stays True and OnPaint draws a red frame.
                Me.m_selectIt = b
                Me.verschiebung = Me.m_verschiebung

            End Set
        End Property

        ''' <summary>
        ''' The getter always reports transparent, so the background painted behind the ellipse lets
        ''' the parent show through at the corners. The assigned color is kept only as the fill, and
        ''' a repaint happens only if it differs from the color last painted.
        ''' </summary>
        Public Overrides Property BackColor As Color
            Get
                Return Color.Transparent
            End Get
            Set(value As Color)
                EllipseBackColor = value
                If aktEllipseBackColor <> EllipseBackColor Then
                    Me.Refresh()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Text is kept in CtrlText and drawn by OnPaint, not by Label. In VB an empty string
        ''' equals Nothing, so assigning "" before the first paint triggers no repaint.
        ''' </summary>
        Public Overrides Property Text() As String
            Get
                Return CtrlText

            End Get
            Set(ByVal value As String)
                CtrlText = value
                If aktCtrlText <> CtrlText Then
                    Me.Refresh()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Order matters: fill, image and text come first, then the Paint event, then the frame last
        ''' so nothing covers it.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            ' The ellipse, the image and the text all use the full client size as bounds, so an
            ' image is stretched to the control's size.
            Dim rect As System.Drawing.RectangleF = New RectangleF(0, 0, Me.Width, Me.Height)

            Try

                Using myBrush As SolidBrush = New SolidBrush(EllipseBackColor)
                    ' Recorded at paint time so the BackColor setter can skip a Refresh when the
                    ' same color is set again.
                    aktEllipseBackColor = EllipseBackColor
                    e.Graphics.FillEllipse(myBrush, rect)
                End Using

                'Image
                If Not Image Is Nothing Then
                    e.Graphics.DrawImage(Image, rect)
                End If

            Catch ex As Exception

            End Try


            'and here the text
            Try
                Using myTextBrush As SolidBrush = New SolidBrush(ForeColor), sf As StringFormat = New StringFormat

                    ' Recorded at paint time so the Text setter can skip a Refresh when the same
                    ' text is set again.
                    aktCtrlText = CtrlText
                    sf.LineAlignment = StringAlignment.Center
                    sf.Alignment = StringAlignment.Center

                    e.Graphics.DrawString(aktCtrlText, Font, myTextBrush, rect, sf)
                End Using
            Catch ex As Exception

            End Try

            Try
                ' The base Label OnPaint is never called here, so this call is what runs any Paint
                ' handlers attached to the control.
                RaisePaintEvent(Me, e)
            Catch ex As Exception
            End Try

            Try

                ' With verschiebung off, a frame of width bWidth in BorderColor is drawn only when
                ' BorderColor is not transparent. With it on, a 1-pixel frame is red when selected
                ' and black otherwise.
                If Me.m_verschiebung = False Then
                    If Me.BorderColor <> Color.Transparent Then
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid)
                    End If
                Else
                    If Me.m_selectIt = True Then
                        Dim myColor As System.Drawing.Color = Color.Red
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)
                    Else
                        Dim myColor As System.Drawing.Color = Color.Black
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)
                    End If

                End If
            Catch ex As Exception
            End Try

        End Sub

    End Class


    ''' <summary>
    ''' A Button that keeps its background in its own field and draws a frame on top of the normal
    ''' button painting. The frame follows BorderColor and bWidth, or the verschiebung and selectIt
    ''' state, as in the other classes here.
    ''' </summary>
    Friend Class myButton
        Inherits Button

        Dim dRow As DataRow
        Public BorderStyle As BorderStyle
        Public bWidth As Short
        Dim m_BorderColor As System.Drawing.Color
        Dim m_BackColor As System.Drawing.Color
        Dim m_verschiebung As Boolean
        Dim m_selectIt As Boolean = False

        ''' <summary>
        ''' A Nothing row is replaced by a new "Button" row, returned through the ByRef r.
        ''' </summary>
        Public Sub New(ByRef ctrlC As clsHandleRuntimeControls, _
                       ByRef r As DataRow, _
                       ByVal cont As Control)


            Try
                If r Is Nothing Then
                    r = addControlRow(ctrlC, "Button")
                End If
            Catch ex As Exception
            End Try

            Try
                ' Light gray default. initControl replaces it with the row's BackColor when one is
                ' stored, and otherwise writes this gray into the row.
                Me.BackColor = Color.FromArgb(255, 244, 244, 244)
                Me.AutoSize = False

                Me.ForeColor = Color.Black
                Me.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
                Me.Font = New Font(Me.Font.FontFamily.ToString, 10, FontStyle.Bold)

                ' Assigned through the property, which also calls Refresh even though the control
                ' has no parent yet.
                Me.BorderColor = Color.Transparent
                Me.bWidth = 3

                'reason: moving changed property when happen
                Me.ResizeRedraw = False
                ' UserPaint makes the OnPaint override run, so the frame is drawn after the base
                ' paint.
                Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)

            Catch ex As Exception
            End Try

            Try
                initControl("Button", Me, ctrlC, r, cont)

            Catch ex As Exception
            End Try

        End Sub


        Public Property BorderColor() As System.Drawing.Color
            Get
                Return Me.m_BorderColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                Me.m_BorderColor = Value
                Me.Refresh()
            End Set
        End Property

        ''' <summary>
        ''' The value is kept in m_BackColor for the getter. Example: a row holding the ARGB of
        ''' Color.Transparent gives an unnamed color through FromArgb, whose ToArgb matches but
        ''' which is not equal to Color.Transparent, so the named constant is stored instead. If
        ''' anything throws, transparent is stored.
        ''' </summary>
        Public Overrides Property BackColor() As System.Drawing.Color
            Get
                Return Me.m_BackColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                Try

                    Me.m_BackColor = Value

                    If Me.m_BackColor.ToArgb = Color.Transparent.ToArgb Then
                        If Me.m_BackColor <> Color.Transparent Then
                            Me.m_BackColor = Color.Transparent
                        End If
                    End If

                    Me.Refresh()
                Catch ex As Exception
                    Me.m_BackColor = Color.Transparent
                End Try

            End Set
        End Property

        ''' <summary>
        ''' Typed as Object so initControl can assign it late bound; it holds the same row as Tag.
        ''' </summary>
        Public Property crow() As Object
            Get
                Return dRow
            End Get
            Set(ByVal v As Object)
                dRow = v
            End Set
        End Property

        Public Property verschiebung() As Boolean
            Get
                Return True
            End Get
            Set(ByVal b As Boolean)
                ' Switching off also clears the selection, so a red frame can only show while this
                ' mode is on.
                Me.m_verschiebung = b

                If b = True Then
                    Me.BorderStyle = BorderStyle.FixedSingle
                    Me.FlatStyle = FlatStyle.Flat

                Else
                    Me.BorderStyle = BorderStyle.None
                    Me.FlatStyle = FlatStyle.Standard

                    Me.m_selectIt = False

                End If

                Me.Refresh()
            End Set
        End Property

        Public Property selectIt() As Boolean
            Get
                Return Me.m_selectIt
            End Get
            Set(ByVal b As Boolean)
                ' Reapplies the current verschiebung value to force the repaint; with verschiebung
                ' off, this resets the selection to False at once.
                Me.m_selectIt = b
                Me.verschiebung = Me.m_verschiebung

            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            Try
                ' The base drawing comes first, then the frame, so the frame stays on top.
                MyBase.OnPaint(e)
            Catch ex As Exception
            End Try

            Try
                If Me.m_verschiebung = False Then
                    ' Compares ARGB values, so any color with the same ARGB as Color.Transparent,
                    ' named or not, counts as no frame.
                    If Me.BorderColor.ToArgb <> Color.Transparent.ToArgb Then
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid)
                    End If
                Else
                    If Me.m_selectIt = True Then
                        Dim myColor As System.Drawing.Color = Color.Red
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)
                    Else
                        Dim myColor As System.Drawing.Color = Color.Black
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)
                    End If

                End If
            Catch ex As Exception
            End Try

        End Sub

    End Class

    ''' <summary>
    ''' A CheckBox with the shared frame handling and an integer Value mapped onto CheckState, where
    ''' -1 counts as checked.
    ''' </summary>
    Friend Class myCheckBox
        Inherits CheckBox

        Dim dRow As DataRow
        Public BorderStyle As BorderStyle
        Public bWidth As Short
        Dim m_BorderColor As System.Drawing.Color
        Dim m_Value As Integer
        Dim m_verschiebung As Boolean
        Dim m_selectIt As Boolean = False

        Public Sub New(ByRef ctrlC As clsHandleRuntimeControls, _
                       ByRef r As DataRow, _
                       ByVal cont As Control)


            Try
                If r Is Nothing Then
                    r = addControlRow(ctrlC, "CheckBox")
                End If
            Catch ex As Exception
            End Try

            Try
                Me.BackColor = Color.Transparent
                Me.AutoSize = False
                Me.ForeColor = Color.Black
                ' ImageBeforeText with the box at MiddleLeft keeps an image between the check box
                ' and the text.
                Me.TextImageRelation = Windows.Forms.TextImageRelation.ImageBeforeText

                Me.BorderStyle = BorderStyle.Fixed3D
                Me.AutoEllipsis = True
                Me.CheckAlign = ContentAlignment.MiddleLeft
                Me.FlatStyle = FlatStyle.Standard
                ' CheckedChanged goes to ctrlC, including the extra raise done by the Value
                ' setter.
                AddHandler Me.CheckedChanged, AddressOf ctrlC.CheckedChanged
                Me.Font = New Font(Me.Font.FontFamily.ToString, 10, FontStyle.Regular)
                Me.BorderColor = Color.Transparent
                Me.bWidth = 3

                'reason: moving changed property when happen
                Me.ResizeRedraw = False
                ' UserPaint makes the OnPaint override run on top of the base CheckBox drawing.
                Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)

            Catch ex As Exception
            End Try

            Try
                initControl("CheckBox", Me, ctrlC, r, cont)
            Catch ex As Exception
            End Try

        End Sub

        Public Property BorderColor() As System.Drawing.Color
            Get
                Return Me.m_BorderColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                Me.m_BorderColor = Value
                Me.Refresh()
            End Set
        End Property

        Public Property Value() As Integer
            Get
                Return m_Value
            End Get
            Set(ByVal v As Integer)
                Try
                    ' m_Value keeps the raw value, so Value can read -1 while CheckState is
                    ' Checked.
                    Me.m_Value = v

                    'always check when is the same value
                    Try
                        ' Assigning CheckState its current value raises no CheckedChanged, so in
                        ' that case the event is raised here. Example: box checked and Value = -1
                        ' gives a target of 1, which equals CheckState, so the event is raised,
                        ' and the assignment below changes nothing.
                        If CheckState = If(v = -1, 1, v) Then
                            OnCheckedChanged(New EventArgs())
                        End If
                    Catch ex As Exception

                    End Try

                    If v = -1 Then v = 1

                    ' Values other than 0, 1 and 2 make this assignment throw. The catch leaves
                    ' CheckState unchanged while m_Value already holds the new value.
                    Me.CheckState = v

                Catch ex As Exception

                End Try

            End Set
        End Property

        ''' <summary>
        ''' Typed as Object so initControl can assign it late bound; it holds the same row as Tag.
        ''' </summary>
        Public Property crow() As Object
            Get
                Return dRow
            End Get
            Set(ByVal v As Object)
                dRow = v
            End Set
        End Property

        ''' <summary>
        ''' Unlike the other classes, this one has no getter. Switching off clears the selection.
        ''' </summary>
        Public WriteOnly Property verschiebung() As Boolean
            Set(ByVal b As Boolean)
                Me.m_verschiebung = b

                If b = True Then
                    Me.BorderStyle = BorderStyle.FixedSingle
                    Me.FlatStyle = FlatStyle.Flat

                Else
                    Me.BorderStyle = BorderStyle.None
                    Me.FlatStyle = FlatStyle.Standard

                    Me.m_selectIt = False


                End If

                Me.Refresh()
            End Set
        End Property

        Public Property selectIt() As Boolean
            Get
                Return Me.m_selectIt
            End Get
            Set(ByVal b As Boolean)
                Me.m_selectIt = b
                ' Reapplies the current verschiebung value to force the repaint; with verschiebung
                ' off, this resets the selection to False.
                verschiebung = Me.m_verschiebung

            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            Try
                MyBase.OnPaint(e)
            Catch ex As Exception
            End Try


            Try
                ' With verschiebung off, a 1-pixel frame in m_BorderColor is always drawn first,
                ' then the wide bWidth frame when the color is not transparent.
                If Me.m_verschiebung = False Then

                    Dim myColor As System.Drawing.Color = Me.m_BorderColor
                    ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)

                    If Me.BorderColor <> Color.Transparent Then
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid)
                    End If
                Else
                    If Me.m_selectIt = True Then
                        Dim myColor As System.Drawing.Color = Color.Red
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)
                    Else
                        Dim myColor As System.Drawing.Color = Color.Black
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)
                    End If

                End If
            Catch ex As Exception
            End Try

        End Sub

    End Class

    ''' <summary>
    ''' A PictureBox that stretches its image to the control size and adds the shared frame
    ''' handling. FlatStyle is an ordinary property here, since PictureBox has none of its own, and
    ''' verschiebung sets it.
    ''' </summary>
    Friend Class myPictureBox
        Inherits PictureBox

        Dim dRow As DataRow
        Public Property FlatStyle As System.Windows.Forms.FlatStyle
        Public bWidth As Short
        Private m_BorderColor As Color
        Dim m_BackColor As System.Drawing.Color
        Dim m_verschiebung As Boolean
        Dim m_selectIt As Boolean = False

        Public Sub New(ByRef ctrlC As clsHandleRuntimeControls, _
                       ByRef r As DataRow, _
                       ByVal cont As Control)


            Try
                If r Is Nothing Then
                    r = addControlRow(ctrlC, "PictureBox")
                End If
            Catch ex As Exception
            End Try

            Try
                Me.BackColor = Color.Transparent
                Me.AutoSize = False
                Me.BorderStyle = BorderStyle.None
                Me.ForeColor = Color.Red
                ' StretchImage scales the image to the width and height that initControl takes
                ' from the row.
                Me.SizeMode = PictureBoxSizeMode.StretchImage

                Me.bWidth = 3
                ' Written to the field directly, so no Refresh happens before the control is
                ' parented.
                Me.m_BorderColor = Color.Transparent

                Me.Font = New Font(Me.Font.FontFamily.ToString, 10, FontStyle.Bold)


                'reason: moving changed property when happen
                Me.ResizeRedraw = False
                ' UserPaint makes the OnPaint override run, so the frame is added after the image
                ' is drawn.
                Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)

            Catch ex As Exception
            End Try

            Try
                initControl("PictureBox", Me, ctrlC, r, cont)
            Catch ex As Exception
            End Try

        End Sub

        Public Property BorderColor() As System.Drawing.Color
            Get
                Return Me.m_BorderColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                Me.m_BorderColor = Value
                Me.Refresh()
            End Set
        End Property


        ''' <summary>
        ''' Same normalisation as in myButton: an unnamed color with the ARGB of Color.Transparent
        ''' is replaced by the named constant.
        ''' </summary>
        Public Overrides Property BackColor() As System.Drawing.Color
            Get
                Return Me.m_BackColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                Try

                    Me.m_BackColor = Value

                    If Me.m_BackColor.ToArgb = Color.Transparent.ToArgb Then
                        If Me.m_BackColor <> Color.Transparent Then
                            Me.m_BackColor = Color.Transparent
                        End If
                    End If


                    Me.Refresh()
                Catch ex As Exception
                    Me.m_BackColor = Color.Transparent
                End Try

            End Set
        End Property

        ''' <summary>
        ''' Typed as Object so initControl can assign it late bound; it holds the same row as Tag.
        ''' </summary>
        Public Property crow() As Object
            Get
                Return dRow
            End Get
            Set(ByVal v As Object)
                dRow = v
            End Set
        End Property
        Public Property verschiebung() As Boolean
            Get
                Return True
            End Get
            Set(ByVal b As Boolean)
                ' Switching off also clears the selection, so a red frame only shows while this
                ' mode is on.
                Me.m_verschiebung = b

                If b = True Then
                    Me.BorderStyle = BorderStyle.FixedSingle
                    Me.FlatStyle = FlatStyle.Flat

                Else
                    Me.BorderStyle = BorderStyle.None
                    Me.FlatStyle = FlatStyle.Standard

                    Me.m_selectIt = False

                End If

                Me.Refresh()
            End Set
        End Property

        Public Property selectIt() As Boolean
            Get
                Return Me.m_selectIt
            End Get
            Set(ByVal b As Boolean)
                ' Reapplies the current verschiebung value to force the repaint.
                Me.m_selectIt = b
                Me.verschiebung = Me.m_verschiebung

            End Set
        End Property
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            Try
                MyBase.OnPaint(e)
            Catch ex As Exception
            End Try

            Try
                If Me.m_verschiebung = False Then
                    ' A plain <> comparison that relies on the named Color.Transparent the
                    ' constructor stores; a frame color is drawn only when it differs from that.
                    If Me.m_BorderColor <> Color.Transparent Then
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, Me.m_BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.m_BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.m_BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.m_BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid)
                    End If
                Else
                    If Me.m_selectIt = True Then
                        Dim myColor As System.Drawing.Color = Color.Red
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)
                    Else
                        Dim myColor As System.Drawing.Color = Color.Black
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)
                    End If

                End If
            Catch ex As Exception
            End Try

        End Sub

    End Class

    ''' <summary>
    ''' A Label with the transparent background normalisation and the shared frame logic. Unlike
    ''' myEllipse, the base Label draws the text.
    ''' </summary>
    Friend Class myLabel
        Inherits Label

        Dim dRow As DataRow
        Public bWidth As Short
        Dim m_BorderColor As System.Drawing.Color
        Dim m_BackColor As System.Drawing.Color
        Dim m_verschiebung As Boolean
        Dim m_selectIt As Boolean = False

        Public Sub New(ByRef ctrlC As clsHandleRuntimeControls, _
                       ByRef r As DataRow, _
                       ByVal cont As Control)


            Try
                If r Is Nothing Then
                    r = addControlRow(ctrlC, "Label")
                End If
            Catch ex As Exception
            End Try

            Try
                ' Goes through the override below, so the transparent value is kept in
                ' m_BackColor.
                Me.BackColor = Color.Transparent
                Me.AutoSize = False
                Me.BorderStyle = BorderStyle.None
                Me.ForeColor = Color.Black

                Me.Font = New Font(Me.Font.FontFamily.ToString, 10, FontStyle.Bold)

                Me.m_BorderColor = Color.Transparent
                Me.bWidth = 3
                'reason: moving changed property when happen
                Me.ResizeRedraw = False
                ' UserPaint makes the OnPaint override run so the frame is drawn over the label
                ' text.
                Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
            Catch ex As Exception
            End Try

            Try
                initControl("Label", Me, ctrlC, r, cont)
            Catch ex As Exception
            End Try

        End Sub

        Public Property BorderColor() As System.Drawing.Color
            Get
                Return Me.m_BorderColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                Me.m_BorderColor = Value
                Me.Refresh()
            End Set
        End Property


        ''' <summary>
        ''' Same normalisation as in myButton: an unnamed color with the ARGB of Color.Transparent
        ''' is replaced by the named constant.
        ''' </summary>
        Public Overrides Property BackColor() As System.Drawing.Color
            Get
                Return Me.m_BackColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                Try

                    Me.m_BackColor = Value

                    If Me.m_BackColor.ToArgb = Color.Transparent.ToArgb Then
                        If Me.m_BackColor <> Color.Transparent Then
                            Me.m_BackColor = Color.Transparent
                        End If
                    End If


                    Me.Refresh()
                Catch ex As Exception
                    Me.m_BackColor = Color.Transparent
                End Try

            End Set
        End Property

        ''' <summary>
        ''' Typed as Object so initControl can assign it late bound; it holds the same row as Tag.
        ''' </summary>
        Public Property crow() As Object
            Get
                Return dRow
            End Get
            Set(ByVal v As Object)
                dRow = v
            End Set
        End Property

        Public Property verschiebung() As Boolean
            Get
                Return True
            End Get
            Set(ByVal b As Boolean)
                ' Switching off also clears the selection.
                Me.m_verschiebung = b

                If b = True Then
                    Me.BorderStyle = BorderStyle.FixedSingle
                    Me.FlatStyle = FlatStyle.Flat

                Else
                    Me.BorderStyle = BorderStyle.None
                    Me.FlatStyle = FlatStyle.Standard

                    Me.m_selectIt = False

                End If

                Me.Refresh()
            End Set
        End Property

        Public Property selectIt() As Boolean
            Get
                Return Me.m_selectIt
            End Get
            Set(ByVal b As Boolean)
                ' Reapplies the current verschiebung value to force the repaint.
                Me.m_selectIt = b
                Me.verschiebung = Me.m_verschiebung

            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

            Try
                MyBase.OnPaint(e)
            Catch ex As Exception
            End Try

            Try
                If Me.m_verschiebung = False Then
                    If Me.BorderColor <> Color.Transparent Then
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid)
                    End If
                Else
                    If Me.m_selectIt = True Then
                        Dim myColor As System.Drawing.Color = Color.Red
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)
                    Else
                        Dim myColor As System.Drawing.Color = Color.Black
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)
                    End If

                End If
            Catch ex As Exception
            End Try

        End Sub

    End Class

    ''' <summary>
    ''' A TextBox whose frame shows only while verschiebung is on: TextBox calls OnPaint only with
    ''' UserPaint set, the constructor clears that style, and verschiebung toggles it. Text changes
    ''' go to ctrlC.ValueTextChanged and clicks to cBuild.textBoxInput.
    ''' </summary>
    Friend Class myTextBox
        Inherits TextBox

        Dim dRow As DataRow
        Public image As Image
        Public FlatStyle As System.Windows.Forms.FlatStyle
        Public bWidth As Short
        Dim m_BorderColor As System.Drawing.Color
        Dim m_BackColor As System.Drawing.Color
        Dim m_verschiebung As Boolean
        Dim m_selectIt As Boolean = False

        Public Sub New(ByRef ctrlC As clsHandleRuntimeControls, _
                       ByRef r As DataRow, _
                       ByVal cont As Control)


            Try
                If r Is Nothing Then
                    r = addControlRow(ctrlC, "TextBox")
                End If
            Catch ex As Exception
            End Try

            Try

                ' With AutoSize on, a single-line TextBox takes its height from the font, so the
                ' Height read from the row may not hold.
                Me.AutoSize = True

                Me.BorderStyle = BorderStyle.Fixed3D

                Me.TextAlign = HorizontalAlignment.Center
                Me.ForeColor = Color.Black


                Me.Font = New Font(Me.Font.FontFamily.ToString, 12, FontStyle.Bold)
                ' Every change of the text, including the "" that initControl assigns, reaches
                ' ctrlC.ValueTextChanged.
                AddHandler Me.TextChanged, AddressOf ctrlC.ValueTextChanged

                Me.m_BorderColor = Color.Transparent
                Me.bWidth = 3

                'reason: moving changed property when happen
                Me.ResizeRedraw = False

                ' Passing False turns UserPaint off, so normal editing uses the native TextBox
                ' drawing.
                Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, False)

            Catch ex As Exception
            End Try

            Try
                initControl("TextBox", Me, ctrlC, r, cont)
            Catch ex As Exception
            End Try

        End Sub

        Public Property BorderColor() As System.Drawing.Color
            Get
                Return Me.m_BorderColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                Me.m_BorderColor = Value
                Me.Refresh()
            End Set
        End Property


        ''' <summary>
        ''' Same normalisation as in myButton: an unnamed color with the ARGB of Color.Transparent
        ''' is replaced by the named constant.
        ''' </summary>
        Public Overrides Property BackColor() As System.Drawing.Color
            Get
                Return Me.m_BackColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                Try

                    Me.m_BackColor = Value

                    If Me.m_BackColor.ToArgb = Color.Transparent.ToArgb Then
                        If Me.m_BackColor <> Color.Transparent Then
                            Me.m_BackColor = Color.Transparent
                        End If
                    End If

                    Me.Refresh()
                Catch ex As Exception
                    Me.m_BackColor = Color.Transparent
                End Try

            End Set
        End Property

        ''' <summary>
        ''' Typed as Object so initControl can assign it late bound; it holds the same row as Tag.
        ''' </summary>
        Public Property crow() As Object
            Get
                Return dRow
            End Get
            Set(ByVal v As Object)
                dRow = v
            End Set
        End Property

        Public Property verschiebung() As Boolean
            Get
                Return True
            End Get
            Set(ByVal b As Boolean)
                Me.m_verschiebung = b

                If b = True Then
                    Me.BorderStyle = BorderStyle.FixedSingle
                    Me.FlatStyle = FlatStyle.Flat

                    ' Turning UserPaint on lets OnPaint run so the black or red frame appears. The
                    ' else branch turns it off again and restores the 3D border.
                    Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)

                Else
                    Me.BorderStyle = BorderStyle.Fixed3D
                    Me.FlatStyle = FlatStyle.Standard
                    Me.m_selectIt = False
                    Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, False)

                End If
                Me.Refresh()
            End Set
        End Property

        Public Property selectIt() As Boolean
            Get
                Return Me.m_selectIt
            End Get
            Set(ByVal b As Boolean)
                ' Reapplies the current verschiebung value; with it off, the selection is reset to
                ' False and UserPaint is switched off again.
                Me.m_selectIt = b
                Me.verschiebung = Me.m_verschiebung

            End Set
        End Property

        Private Sub myTextBox_Click(sender As Object, e As EventArgs) Handles Me.Click
            Try
                ' Any exception from textBoxInput is swallowed here.
                cBuild.textBoxInput(sender)
            Catch ex As Exception
            End Try
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

            Try
                MyBase.OnPaint(e)
            Catch ex As Exception
            End Try

            Try
                If Me.m_verschiebung = False Then
                    If Me.BorderColor <> Color.Transparent Then
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid)
                    End If
                Else
                    If Me.m_selectIt = True Then
                        Dim myColor As System.Drawing.Color = Color.Red
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)
                    Else
                        Dim myColor As System.Drawing.Color = Color.Black
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)
                    End If

                End If
            Catch ex As Exception
            End Try

        End Sub


    End Class

    ''' <summary>
    ''' A ComboBox whose Text setter takes "#"-separated values. These are either a list of items or
    ''' an Access file, table and field to load distinct values from. Text without "#" goes to the
    ''' base Text.
    ''' </summary>
    Friend Class myComboBox
        Inherits ComboBox

        Public image As Image
        Public BorderStyle As BorderStyle
        Dim dRow As DataRow
        Dim aktText As String
        Public bWidth As Short
        Dim m_BorderColor As System.Drawing.Color
        Dim m_verschiebung As Boolean
        Dim m_selectIt As Boolean = False

        Public Sub New(ByRef ctrlC As clsHandleRuntimeControls, _
                       ByRef r As DataRow, _
                       ByVal cont As Control)


            Try
                If r Is Nothing Then
                    r = addControlRow(ctrlC, "ComboBox")
                End If
            Catch ex As Exception
            End Try

            Try

                'should not be flat
                Me.BorderStyle = BorderStyle.Fixed3D
                Me.ForeColor = Color.Black

                Me.Font = New Font(Me.Font.FontFamily.ToString, 10, FontStyle.Bold)
                ' Both typing and picking an item reach ctrlC.ValueTextChanged.
                AddHandler Me.TextChanged, AddressOf ctrlC.ValueTextChanged
                AddHandler Me.SelectedIndexChanged, AddressOf ctrlC.ValueTextChanged

                Me.m_BorderColor = Color.Transparent
                ' The default frame here is 1 pixel wide; the other classes use 3.
                Me.bWidth = 1


                'reason: moving changed property when happen
                Me.ResizeRedraw = False

                ' Passing False keeps the native ComboBox drawing until verschiebung turns
                ' UserPaint on.
                Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, False)

            Catch ex As Exception
            End Try

            Try
                initControl("ComboBox", Me, ctrlC, r, cont)
            Catch ex As Exception
            End Try

        End Sub

        Public Property BorderColor() As System.Drawing.Color
            Get
                Return Me.m_BorderColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                Me.m_BorderColor = Value
                Me.Refresh()
            End Set
        End Property

        ''' <summary>
        ''' Typed as Object so initControl can assign it late bound; it holds the same row as Tag.
        ''' </summary>
        Public Property crow() As Object
            Get
                Return dRow
            End Get
            Set(ByVal v As Object)
                dRow = v
            End Set
        End Property
        Public Property verschiebung() As Boolean
            Get
                Return True
            End Get
            Set(ByVal b As Boolean)
                Me.m_verschiebung = b

                If b = True Then
                    Me.BorderStyle = BorderStyle.FixedSingle
                    ' FlatStyle stays Standard in both modes; only the border field and the
                    ' UserPaint style change.
                    Me.FlatStyle = FlatStyle.Standard
                    Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)

                Else
                    Me.BorderStyle = BorderStyle.Fixed3D
                    Me.FlatStyle = FlatStyle.Standard
                    Me.m_selectIt = False

                    Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, False)

                End If


                Me.Refresh()
            End Set
        End Property

        Public Property selectIt() As Boolean
            Get
                Return Me.m_selectIt
            End Get
            Set(ByVal b As Boolean)
                ' Reapplies the current verschiebung value; with it off, the selection is reset
                ' and UserPaint is switched off again.
                Me.m_selectIt = b
                Me.verschiebung = Me.m_verschiebung

            End Set
        End Property

        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)

                ' aktText holds the last value given, so repeating it does nothing, not even a
                ' reload of the list. In VB "" equals Nothing, so the "" that initControl assigns
                ' first also returns here.
                If value = aktText Then
                    Exit Property
                End If

                Me.aktText = value

                ' A "#" value only fills the list and never sets MyBase.Text.
                If value.Contains("#") = True Then
                    Dim params() As String = value.Split("#")

                    'file#id -> Param always is the first

                    Try
                        '1./ lokale datei MSAccess
                        If params(0).ToUpper.EndsWith(".MDB") = True Then

                            Try
                                Me.Items.Clear()

                                ' Needs at least three parts: file, table and field. With only
                                ' two, the list is cleared and left empty. Example:
                                ' "data.mdb#Orders#Customer" opens data.mdb under appPath, opens
                                ' Orders, and adds each distinct non-empty Customer value.
                                If params.GetUpperBound(0) > 1 Then
                                    Dim db As DAO.Database
                                    Dim rs As DAO.Recordset
                                    Dim dbEng As DAO.DBEngine = New DAO.DBEngineClass
                                    db = Nothing

                                    ' The file name is joined to appPath with a backslash.
                                    db = dbEng.OpenDatabase(appPath & "\" & params(0))
                                    If db Is Nothing Then
                                        Exit Property
                                    End If

                                    rs = db.OpenRecordset(params(1))
                                    If rs Is Nothing Then db.Close() : Exit Property

                                    Try
                                        ' On an empty recordset MoveFirst throws. The Finally
                                        ' closes recordset and database, and the outer catch
                                        ' leaves the list empty.
                                        rs.MoveFirst()
                                        Do While (Not rs.EOF)

                                            Try
                                                Dim dummy As String = ""
                                                ' A DBNull field makes CStr throw; the inner catch
                                                ' skips that record and the loop still moves on.
                                                dummy = CStr(rs.Fields(params(2)).Value)

                                                If dummy <> "" Then
                                                    If Me.Items.Contains(dummy) = False Then
                                                        Me.Items.Add(dummy)
                                                    End If
                                                End If

                                            Catch ex2 As Exception
                                            End Try

                                            rs.MoveNext()
                                        Loop
                                    Finally
                                        rs.Close()
                                        db.Close()
                                    End Try

                                End If
                            Catch exMe As Exception
                            End Try


                        Else
                            '2./ keine lokale datei -> teil der strings direkt einfuegen

                            Try
                                Me.Items.Clear()

                                ' Each non-empty part becomes an item, and duplicates are added
                                ' once. Example: "A#B##A" splits into A, B, "", A and gives the
                                ' items A and B. Here the first part is an item too.
                                For Each part As String In params
                                    If part <> "" Then
                                        If Me.Items.Contains(part) = False Then
                                            Me.Items.Add(part)
                                        End If
                                    End If
                                Next

                            Catch exNot As Exception
                            End Try

                        End If

                    Catch ex As Exception
                    End Try


                Else
                    MyBase.Text = value
                End If
            End Set
        End Property


        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

            Try
                ' The base drawing runs first so the frame below is painted over it.
                MyBase.OnPaint(e)
            Catch ex As Exception
            End Try

            'hier wird ein eckiger rahmen um das aktive control gemalt

            Try
                If Me.m_verschiebung = False Then
                    If Me.BorderColor <> Color.Transparent Then
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid)
                    End If
                Else
                    If Me.m_selectIt = True Then
                        Dim myColor As System.Drawing.Color = Color.Red
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)
                    Else
                        Dim myColor As System.Drawing.Color = Color.Black
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)
                    End If

                End If
            Catch ex As Exception
            End Try

        End Sub

    End Class

    ''' <summary>
    ''' A GroupBox with the shared frame handling. Leaving verschiebung sets the border field back
    ''' to Fixed3D.
    ''' </summary>
    Friend Class myGroupBox
        Inherits GroupBox

        Public BorderStyle As BorderStyle
        Dim dRow As DataRow
        Public image As Image
        Public bWidth As Short
        Dim m_BorderColor As System.Drawing.Color
        Dim m_verschiebung As Boolean
        Dim m_selectIt As Boolean = False

        Public Sub New(ByRef ctrlC As clsHandleRuntimeControls, _
                       ByRef r As DataRow, _
                       ByVal cont As Control)


            Try
                If r Is Nothing Then
                    r = addControlRow(ctrlC, "GroupBox")
                End If
            Catch ex As Exception
            End Try

            Try

                Me.ForeColor = Color.Black

                Me.Font = New Font(Me.Font.FontFamily.ToString, 10, FontStyle.Bold)

                Me.m_BorderColor = Color.Transparent
                Me.bWidth = 3


                'reason: moving changed property when happen
                Me.ResizeRedraw = False
                ' UserPaint makes the OnPaint override run so the frame is drawn after the group
                ' box itself.
                Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)

            Catch ex As Exception
            End Try

            Try
                initControl("GroupBox", Me, ctrlC, r, cont)
            Catch ex As Exception
            End Try

        End Sub

        Public Property BorderColor() As System.Drawing.Color
            Get
                Return Me.m_BorderColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                Me.m_BorderColor = Value
                Me.Refresh()
            End Set
        End Property

        ''' <summary>
        ''' Typed as Object so initControl can assign it late bound; it holds the same row as Tag.
        ''' </summary>
        Public Property crow() As Object
            Get
                Return dRow
            End Get
            Set(ByVal v As Object)
                dRow = v
            End Set
        End Property
        Public Property verschiebung() As Boolean
            Get
                Return True
            End Get
            Set(ByVal b As Boolean)
                Me.m_verschiebung = b

                If b = True Then
                    Me.BorderStyle = BorderStyle.FixedSingle
                    Me.FlatStyle = FlatStyle.Flat
                Else
                    Me.BorderStyle = BorderStyle.Fixed3D
                    Me.FlatStyle = FlatStyle.Standard
                    ' Switching off also clears the selection.
                    Me.m_selectIt = False

                End If

                Me.Refresh()
            End Set
        End Property

        Public Property selectIt() As Boolean
            Get
                Return Me.m_selectIt
            End Get
            Set(ByVal b As Boolean)
                Me.m_selectIt = b
                ' Reapplies the current verschiebung value to force the repaint.
                Me.verschiebung = Me.m_verschiebung

            End Set
        End Property
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

            Try
                MyBase.OnPaint(e)
            Catch ex As Exception
            End Try

            'hier wird ein eckiger rahmen um das aktive control gemalt

            Try
                If Me.m_verschiebung = False Then
                    If Me.BorderColor <> Color.Transparent Then
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid)
                    End If
                Else
                    If Me.m_selectIt = True Then
                        Dim myColor As System.Drawing.Color = Color.Red
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)
                    Else
                        Dim myColor As System.Drawing.Color = Color.Black
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)
                    End If

                End If
            Catch ex As Exception
            End Try

        End Sub

    End Class

    ''' <summary>
    ''' A data grid that, given a "#" value as Text, loads a table or query from an Access file. It
    ''' builds an OleDb connection, fills a new DataSet through an OleDbDataAdapter and binds the
    ''' grid to it. conn, adapProd and dsProdListe are replaced on each load, so earlier data is
    ''' dropped.
    ''' </summary>
    Friend Class myGrid
        Inherits C1.Win.C1TrueDBGrid.C1TrueDBGrid

        Dim dRow As DataRow
        Public image As Image

        Dim conn As OleDbConnection

        Dim qProdListe As String = "Produktionsdaten"
        Dim dsProdListe As DataSet
        Dim dsProdListView As DataView

        Dim adapProd As OleDbDataAdapter
        Dim cmdbuildProd As OleDbCommandBuilder
        Dim prodFile As String


        Dim sql As String
        Dim tab As String

        Dim aktText As String

        Public bWidth As Short
        Dim m_BorderColor As System.Drawing.Color

        Dim m_verschiebung As Boolean
        Dim m_selectIt As Boolean = False

        Public Sub New(ByRef ctrlC As clsHandleRuntimeControls, _
                       ByRef r As DataRow, _
                       ByVal cont As Control)


            Try
                If r Is Nothing Then
                    r = addControlRow(ctrlC, "Grid")
                End If
            Catch ex As Exception
            End Try

            Try
                Me.Font = New Font(Me.Font.FontFamily.ToString, 10, FontStyle.Bold)

                Me.m_BorderColor = Color.Transparent
                Me.bWidth = 3

                'reason: moving changed property when happen
                Me.ResizeRedraw = False
                ' UserPaint makes the OnPaint override run so the frame is drawn over the grid.
                Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)

            Catch ex As Exception
            End Try

            Try
                initControl("Grid", Me, ctrlC, r, cont)
            Catch ex As Exception
            End Try

        End Sub

        Public Property BorderColor() As System.Drawing.Color
            Get
                Return Me.m_BorderColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                Me.m_BorderColor = Value
                Me.Refresh()
            End Set
        End Property

        ''' <summary>
        ''' Typed as Object so initControl can assign it late bound; it holds the same row as Tag.
        ''' </summary>
        Public Property crow() As Object
            Get
                Return dRow
            End Get
            Set(ByVal v As Object)
                dRow = v
            End Set
        End Property

        Public Property verschiebung() As Boolean
            Get
                Return True
            End Get
            Set(ByVal b As Boolean)
                Me.m_verschiebung = b

                If b = True Then
                    Me.BorderStyle = BorderStyle.FixedSingle
                    ' The grid uses its own FlatModeEnum: Popup while verschiebung is on, Standard
                    ' otherwise.
                    Me.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Popup

                Else
                    Me.BorderStyle = BorderStyle.Fixed3D
                    Me.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Standard
                    Me.m_selectIt = False

                End If
                Me.Refresh()
            End Set
        End Property

        Public Property selectIt() As Boolean
            Get
                Return Me.m_selectIt
            End Get
            Set(ByVal b As Boolean)
                ' Reapplies the current verschiebung value to force the repaint.
                Me.m_selectIt = b
                Me.verschiebung = Me.m_verschiebung

            End Set
        End Property

        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)

                ' aktText holds the last value given, so the same value never reloads the grid. ""
                ' equals Nothing in VB, so the first "" from initControl also returns here.
                If value = aktText Then
                    Exit Property
                End If

                Me.aktText = value

                If value.Contains("#") = True Then
                    Dim params() As String = value.Split("#")

                    'file#id -> Param always is the first

                    Try
                        '1./ lokale datei MSAccess
                        If params.GetUpperBound(0) > 0 Then
                            If params(0).ToUpper.EndsWith(".MDB") = True Then

                                'Init
                                Try

                                    prodFile = appPath & "\" & params(0)
                                    ' create new object to access db
                                    conn = New OleDbConnection

                                    ' The connection string comes from getConString. A failure is
                                    ' reported, yet the code below still runs with the connection
                                    ' as it stands.
                                    conn.ConnectionString = modRuntimeControls.getConString(prodFile)

                                Catch ex As Exception
                                    cForm.msgBoxComm(ex)
                                End Try

                                'neues dataset -> ohne vorhandenen lesezeiger
                                dsProdListe = New DataSet()

                                tab = params(1)
                                ' The check ignores case. A second part without SELECT is a table
                                ' name: "Orders" gives "SELECT * from [Orders]" and a DataTable
                                ' named Orders. A part with SELECT is used as the whole query, and
                                ' its DataTable is named "1".
                                If Not tab.ToUpper.Contains("SELECT") Then
                                    sql = "SELECT * from [" & tab & "]"
                                Else
                                    sql = tab
                                    tab = "1"
                                End If

                                'open db
                                adapProd = New OleDbDataAdapter(sql, conn)

                                adapProd.AcceptChangesDuringUpdate = True
                                ' With AcceptChangesDuringFill, the loaded rows start out
                                ' Unchanged.
                                adapProd.AcceptChangesDuringFill = True

                                Try
                                    ' FillSchema first adds the columns and keys to the table,
                                    ' then Fill loads the rows; the adapter opens and closes the
                                    ' connection itself. Each step reports its own error, and the
                                    ' next step still runs.
                                    adapProd.FillSchema(dsProdListe, SchemaType.Mapped, tab)
                                Catch exSchema As Exception
                                    cForm.msgBoxComm(exSchema, "Error Schema mapping !")
                                End Try

                                Try
                                    adapProd.Fill(dsProdListe, tab)
                                Catch exD As Exception
                                    cForm.msgBoxComm(exD, "Error fill dataset!")
                                End Try

                                'bind dataset to grid
                                Me.DataSource = dsProdListe
                                ' DataMember names the table filled above, which is why tab holds
                                ' "1" when a query was given.
                                Me.DataMember = tab
                                Me.Rebind(False)

                            End If
                        End If

                    Catch ex As Exception
                    End Try


                Else
                    MyBase.Text = value
                End If
            End Set
        End Property


        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

            Try
                ' The base grid drawing runs first so the frame below stays on top.
                MyBase.OnPaint(e)
            Catch ex As Exception
            End Try

            'hier wird ein eckiger rahmen um das aktive control gemalt

            Try
                If Me.m_verschiebung = False Then
                    If Me.BorderColor <> Color.Transparent Then
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid, Me.BorderColor, CInt(Me.bWidth), ButtonBorderStyle.Solid)
                    End If
                Else
                    If Me.m_selectIt = True Then
                        Dim myColor As System.Drawing.Color = Color.Red
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)
                    Else
                        Dim myColor As System.Drawing.Color = Color.Black
                        ControlPaint.DrawBorder(e.Graphics, Me.DisplayRectangle, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid, myColor, 1, ButtonBorderStyle.Solid)
                    End If

                End If
            Catch ex As Exception
            End Try

        End Sub

    End Class


End Module
