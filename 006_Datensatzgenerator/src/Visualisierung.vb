''' <summary>
''' Draws the part selected in Form1's Teiledaten binding source onto panZeichen, exiting after the
''' clear if its length is 0. Cut IDs 3, 4 and 5 pick their own end shape; otherwise an end angle of
''' 90 or ID 2 draws shape 2 and anything else shape 1. Below length 4201 the gap endx is
''' 0.22857142857142856 × (Laenge − 262.5), so 4200 gives 900. Each undeleted Bearbeitungen row of
''' the same TeilID gets a red mark at 5 plus its XPos times that factor, labelled by its QuamevexNr
''' turned −90°, and a set _XMark adds a green line at _XMarkPos.
''' </summary>
Module Visualisierung

    Public Sub ZeichneTeil()
        Dim g As Graphics = Form1.panZeichen.CreateGraphics
        g.Clear(Form1.BackColor)
        Dim stiftschwarz As New Pen(System.Drawing.Color.Black, 2)
        Dim stiftrot As New Pen(System.Drawing.Color.Red, 1)
        Dim stiftgrün As New Pen(System.Drawing.Color.Green, 1)
        Dim fontArail As New Font("Arial", 8)
        Dim myBrush As Brush = New SolidBrush(Color.Red)
        Try
            Dim drDatavievw As DataSet1.TeiledatenRow
            drDatavievw = CType(CType(Form1.TeiledatenBindingSource.Current(), DataRowView).Row, DataSet1.TeiledatenRow)
            If drDatavievw.Laenge = 0 Then Exit Sub

            Dim Winkel_AN_ID As Integer
            Dim Winkel_AB_ID As Integer
            Dim yverschiebe As Single = 20
            Dim startx As Double
            Dim endx As Single

            Select Case drDatavievw.OnCutID
                Case 3, 4, 5
                    Winkel_AN_ID = drDatavievw.OnCutID
                Case Else
                    If drDatavievw.AnGehrung = 90 Or drDatavievw.OnCutID = 2 Then
                        Winkel_AN_ID = 2
                    Else
                        Winkel_AN_ID = 1
                    End If
            End Select

            Select Case drDatavievw.OffCutID
                Case 3, 4, 5
                    Winkel_AB_ID = drDatavievw.OffCutID
                Case Else
                    If drDatavievw.AbGehrung = 90 Or drDatavievw.OffCutID = 2 Then
                        Winkel_AB_ID = 2
                    Else
                        Winkel_AB_ID = 1
                    End If
            End Select


            Select Case drDatavievw.Laenge
                Case Is < 4201
                    startx = 262.5
                    endx = 0.22857142857142856 * (drDatavievw.Laenge - startx)
                Case Is > 3

            End Select

            'Anschnitt
            If Winkel_AN_ID = 1 Then
                g.DrawLine(stiftschwarz, 5, 20 + yverschiebe, 35, 50 + yverschiebe)
                g.DrawLine(stiftschwarz, 5, 20 + yverschiebe, 35, 20 + yverschiebe)
            ElseIf Winkel_AN_ID = 2 Then
                g.DrawLine(stiftschwarz, 5, 20 + yverschiebe, 5, 50 + yverschiebe)
                g.DrawLine(stiftschwarz, 5, 20 + yverschiebe, 35, 20 + yverschiebe)
                g.DrawLine(stiftschwarz, 5, 50 + yverschiebe, 35, 50 + yverschiebe)
            ElseIf Winkel_AN_ID = 3 Then
                g.DrawLine(stiftschwarz, 5, 35 + yverschiebe, 20, 50 + yverschiebe)
                g.DrawLine(stiftschwarz, 5, 35 + yverschiebe, 20, 20 + yverschiebe)
                g.DrawLine(stiftschwarz, 20, 50 + yverschiebe, 35, 50 + yverschiebe)
                g.DrawLine(stiftschwarz, 20, 20 + yverschiebe, 35, 20 + yverschiebe)
            ElseIf Winkel_AN_ID = 4 Then
                g.DrawLine(stiftschwarz, 5, 35 + yverschiebe, 20, 50 + yverschiebe)
                g.DrawLine(stiftschwarz, 5, 35 + yverschiebe, 5, 20 + yverschiebe)
                g.DrawLine(stiftschwarz, 20, 50 + yverschiebe, 35, 50 + yverschiebe)
                g.DrawLine(stiftschwarz, 5, 20 + yverschiebe, 35, 20 + yverschiebe)
            ElseIf Winkel_AN_ID = 5 Then
                g.DrawLine(stiftschwarz, 5, 35 + yverschiebe, 5, 50 + yverschiebe)
                g.DrawLine(stiftschwarz, 5, 35 + yverschiebe, 20, 20 + yverschiebe)
                g.DrawLine(stiftschwarz, 5, 50 + yverschiebe, 35, 50 + yverschiebe)
                g.DrawLine(stiftschwarz, 20, 20 + yverschiebe, 35, 20 + yverschiebe)
            ElseIf Winkel_AN_ID = 0 Then
                g.DrawLine(stiftschwarz, 5, 20 + yverschiebe, 35, 50 + yverschiebe)
                g.DrawLine(stiftschwarz, 5, 20 + yverschiebe, 35, 20 + yverschiebe)
            End If

            'Abschnitt
            If Winkel_AB_ID = 1 Then
                g.DrawLine(stiftschwarz, 35 + endx, 50 + yverschiebe, 65 + endx, 20 + yverschiebe)
                g.DrawLine(stiftschwarz, 35 + endx, 20 + yverschiebe, 65 + endx, 20 + yverschiebe)
            ElseIf Winkel_AB_ID = 2 Then
                g.DrawLine(stiftschwarz, 65 + endx, 20 + yverschiebe, 65 + endx, 50 + yverschiebe)
                g.DrawLine(stiftschwarz, 35 + endx, 20 + yverschiebe, 65 + endx, 20 + yverschiebe)
                g.DrawLine(stiftschwarz, 35 + endx, 50 + yverschiebe, 65 + endx, 50 + yverschiebe)
            ElseIf Winkel_AB_ID = 3 Then
                g.DrawLine(stiftschwarz, 65 + endx, 35 + yverschiebe, 50 + endx, 50 + yverschiebe)
                g.DrawLine(stiftschwarz, 65 + endx, 35 + yverschiebe, 50 + endx, 20 + yverschiebe)
                g.DrawLine(stiftschwarz, 50 + endx, 50 + yverschiebe, 35 + endx, 50 + yverschiebe)
                g.DrawLine(stiftschwarz, 50 + endx, 20 + yverschiebe, 35 + endx, 20 + yverschiebe)
            ElseIf Winkel_AB_ID = 4 Then
                g.DrawLine(stiftschwarz, 65 + endx, 35 + yverschiebe, 50 + endx, 50 + yverschiebe)
                g.DrawLine(stiftschwarz, 65 + endx, 35 + yverschiebe, 65 + endx, 20 + yverschiebe)
                g.DrawLine(stiftschwarz, 50 + endx, 50 + yverschiebe, 35 + endx, 50 + yverschiebe)
                g.DrawLine(stiftschwarz, 65 + endx, 20 + yverschiebe, 35 + endx, 20 + yverschiebe)
            ElseIf Winkel_AB_ID = 5 Then
                g.DrawLine(stiftschwarz, 65 + endx, 35 + yverschiebe, 65 + endx, 50 + yverschiebe)
                g.DrawLine(stiftschwarz, 65 + endx, 35 + yverschiebe, 50 + endx, 20 + yverschiebe)
                g.DrawLine(stiftschwarz, 65 + endx, 50 + yverschiebe, 35 + endx, 50 + yverschiebe)
                g.DrawLine(stiftschwarz, 50 + endx, 20 + yverschiebe, 35 + endx, 20 + yverschiebe)
            ElseIf Winkel_AB_ID = 0 Then
                g.DrawLine(stiftschwarz, 35 + endx, 50 + yverschiebe, 65 + endx, 20 + yverschiebe)
                g.DrawLine(stiftschwarz, 35 + endx, 20 + yverschiebe, 65 + endx, 20 + yverschiebe)
            End If

            'Verbindung
            g.DrawLine(stiftschwarz, 35, 20 + yverschiebe, 35 + endx, 20 + yverschiebe)
            g.DrawLine(stiftschwarz, 35, 50 + yverschiebe, 35 + endx, 50 + yverschiebe)

            'Bearbeitungswerkzeuge eintragen'
            Dim j As Integer
            Dim tempposition As Single
            For j = 0 To Form1.DataSet1.Bearbeitungen.Count - 1
                If Form1.DataSet1.Bearbeitungen(j).RowState = DataRowState.Deleted Then
                    Continue For
                End If
                Dim drBearbeitung As DataSet1.BearbeitungenRow
                drBearbeitung = Form1.DataSet1.Bearbeitungen(j)
                If drBearbeitung.TeilID = drDatavievw.TeilID Then
                    tempposition = 0.22857142857142856 * drBearbeitung.XPos
                    g.DrawLine(stiftrot, 5 + tempposition, 15 + yverschiebe, 5 + tempposition, 55 + yverschiebe)
                    Using gText As Graphics = Form1.panZeichen.CreateGraphics
                        With gText
                            .TranslateTransform(tempposition, 15 + yverschiebe)
                            .RotateTransform(-90)
                            .DrawString(drBearbeitung.QuamevexNr, fontArail, myBrush, 0, 0)
                            .ResetTransform()
                        End With
                    End Using
                End If
            Next

            If _XMark = True Then
                Dim xstep As Double
                xstep = _XMarkPos / 0.22857142857142856
                g.DrawLine(stiftgrün, CSng(_XMarkPos), 10 + yverschiebe, CSng(_XMarkPos), 60 + yverschiebe)
            End If

        Catch ex As Exception
        Finally
            stiftschwarz.Dispose()
            stiftrot.Dispose()
            stiftgrün.Dispose()
            fontArail.Dispose()
            myBrush.Dispose()
            g.Dispose()
        End Try
    End Sub

End Module
