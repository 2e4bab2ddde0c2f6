''' <summary>
''' Steel reinforcement of a part. The results go to Variablen (VarStahlanwahl, VarStahlNr,
''' VarStahllaenge, VarStahleinschubtiefe), which the callers write into the Stahldaten rows.
''' </summary>
Public Class clsCalcStahl

    ''' <summary>
    ''' Stahlanwahl is the index of lstStahl: 0 no steel, 1 manual, 2 automatic, 3 external. The
    ''' steel number is the one chosen in cmbStahlNr. With automatic calculation the steel stops
    ''' short of each part end by the insertion depth, which is the profile height less the
    ''' overlap plus the correction depth: part 1000, height 70, overlap 10, correction 5 give a
    ''' depth of 65 and a steel length of 870. Otherwise the entered length and depth are taken.
    ''' Without steel both are 0.
    ''' </summary>
    Public Sub Stahlberechnung(ByVal Stahlanwahl As Integer, ByVal Teillaenge As Double, ByVal Stahllaenge As Double,
                               ByVal Einschubtiefe As Double, ByVal KorrTiefe As Double, ByVal Profilhoehe As Double,
                               ByVal Ueberschlag As Double, ByVal AutoCalc As Boolean)
        VarStahlanwahl = Stahlanwahl
        VarStahlNr = Form1.cmbStahlNr.Text

        If Stahlanwahl = 0 Then
            VarStahllaenge = 0
            VarStahleinschubtiefe = 0
        ElseIf AutoCalc Then
            VarStahleinschubtiefe = Profilhoehe - Ueberschlag + KorrTiefe
            VarStahllaenge = Teillaenge - 2 * VarStahleinschubtiefe
        Else
            VarStahllaenge = Stahllaenge
            VarStahleinschubtiefe = Einschubtiefe
        End If
    End Sub

End Class
