' Fills a panel with a given number of blank buttons stacked top to bottom, each as wide as the
' panel and an equal share of its height. The constructor clears the panel, adds the buttons and
' keeps them in FKey, then lays them out; each Resize of the panel lays them out again. close
' disposes the buttons and empties FKey.
Imports System.Windows.Forms
Imports System.Drawing

Public Class clsSideButton
    Public Event evUserFkt(ByRef e As clsFormRes.evUserFktArgs)
    ''' <summary>
    ''' Buttons in creation order; the Collection is 1-based, so FKey(1) is the top button, while
    ''' the keys are the 0-based index as text.
    ''' </summary>
    Private FKey As Collection
    Private WithEvents btn As Button
    Private WithEvents pan As Panel
    Private resName As String
    Private anzahl As Integer
    ''' <summary>
    ''' Last shift applied by showFktButton, starting at 0.
    ''' </summary>
    Private ar As Integer
    Sub New(btnName As String, container As Panel, btnAnzahl As Integer)
        Try
            resName = btnName
            anzahl = btnAnzahl
            pan = container
            addFktButton(pan)
            resizeFktButton()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub close()
        Try
            Dim vFKey As Button
            If Not FKey Is Nothing Then
                For Each vFKey In FKey
                    ' Disposing a button also removes it from the panel.
                    vFKey.Dispose()
                Next
                FKey.Clear()
            End If
        Catch ex As Exception

        End Try
    End Sub
    '**********************************************************************************************************
    Private Function addFktButton(cont As Panel) As Long
        Dim ctrl As Control
        Dim f As Integer
        Dim i As Short
        Dim bx As Button
        Dim y As Integer
        Dim txt As String
        Dim bt As Integer

        Dim vFKey As Button
        Try
            y = 14

            FKey = New Collection

            ' Iterates a copy of the list, since removing from Controls while walking it directly
            ' would disturb the loop; removed controls are not disposed.
            For Each ctrl In cont.Controls.OfType(Of Control)().ToList()
                cont.Controls.Remove(ctrl)
            Next
            cont.AutoSize = False

            For i = 0 To anzahl - 1
                bx = New Button
                ' Names run btn<resName>F01, F02 and so on, e.g. resName "Main" with three buttons
                ' gives btnMainF01 to btnMainF03; position and height here are replaced by
                ' resizeFktButton.
                bx.Name = "btn" & resName & "F" & Format(i + 1, "00")
                bx.Text = ""
                bx.Visible = True
                bx.Top = y
                bx.Height = cont.Height - y
                bx.BackColor = Color.Beige
                bx.AutoSize = False
                bx.TextAlign = ContentAlignment.MiddleCenter
                bx.ImageAlign = ContentAlignment.MiddleCenter
                bx.TextImageRelation = TextImageRelation.ImageAboveText
                bx.UseVisualStyleBackColor = True
                bx.UseCompatibleTextRendering = True
                bx.TabStop = False
                bx.TabIndex = 0
                cont.Controls.Add(bx)
                FKey.Add(bx, CStr(i))
            Next
        Catch ex As Exception

        End Try
        Return 0
    End Function
    '**********************************************************************
    Private Function resizeFktButton() As Long
        Dim b As Integer
        Dim bt As Integer
        Dim xp As Integer
        Dim yp As Integer
        Dim bx As Button
        Try
            If FKey Is Nothing Then
                addFktButton(pan)
            End If
            pan.AutoSize = False
            ' Each button gets the whole-number share, e.g. a panel 305 high with 3 buttons gives
            ' 101 each at 0, 101 and 202, leaving 2 pixels unused. With no buttons the division
            ' fails and the layout is skipped.
            bt = Fix(pan.Height / FKey.Count)
            xp = 0
            yp = 0
            For b = 1 To FKey.Count

                bx = FKey(b)
                bx.Left = xp
                bx.Width = pan.Width
                bx.Height = bt
                bx.Top = yp
                yp = yp + bt

            Next
        Catch ex As Exception

        End Try
        showFktButton(0)

        Return 0
    End Function
    Private Function showFktButton(shift As Integer) As Long
        Dim fkbx As Integer
        Dim bx As Button

        ' Does nothing when shift equals the last applied value.
        If ar = shift Then Return 0
        Try
            For fkbx = 1 To FKey.Count
                bx = FKey(fkbx)
                ' Shift 1 or 2 hides every button; any other value shows them.
                Select Case shift
                    Case 1
                        bx.Visible = False
                    Case 2
                        bx.Visible = False
                    Case Else
                        bx.Visible = True
                End Select
            Next
            ar = shift
        Catch ex As Exception

        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Keeps the button layout in step with the panel size.
    ''' </summary>
    Private Sub pan_Resize(sender As Object, e As EventArgs) Handles pan.Resize
        Try
            resizeFktButton()
        Catch ex As Exception

        End Try
    End Sub

End Class
