' Turns a comma-separated list of tab widths into cumulative text tab positions, and checks the
' text typed into the grid's cell editor before it leaves the cell. The tab-stop class keeps the
' scaled widths and recalculates the positions whenever it is built or its widths are set. The
' Validating handler takes one of two paths, chosen by cRes.calcValue. With None it normalises the
' text for the active column's data type, writes it into the grid cell and asks cRes to update.
' Otherwise it evaluates the text as an expression and only rewrites the editor text. Both paths
' clear escape on every way out.
Option Explicit On
Imports ProjNetMain.modSerialize
Imports C1.Win.C1TrueDBGrid
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data.OleDb
Imports System.Globalization
Imports ProjNetMain.modConst
Imports ProjNetMain.modTextGlobals
Imports F_IP


Partial Public Class clsGridRes


#Region "Events"

    Private Class clsTabStop
        Private myTabStops() As Single = {100}
        ''' <summary>
        ''' Keeps its single default of 50 only if calcTabStops fails before it resizes this array.
        ''' </summary>
        Private bTabStops() As Integer = {50}
        ''' <summary>
        ''' Each entry of the list is read with Val and multiplied by 10, so "5,3" gives {50, 30}.
        ''' An entry that reads as zero becomes 100, whether it is empty or non-numeric, so an empty
        ''' string still yields one stop.
        ''' </summary>
        Public Sub New(ByVal sTabStop As String)
            Try
                Dim stops() As String = sTabStop.Split(New Char() {","})
                ReDim myTabStops(stops.GetUpperBound(0))
                For i As Short = 0 To stops.GetUpperBound(0)
                    myTabStops(i) = CSng(Val(stops(i))) * 10
                    If myTabStops(i) = 0 Then myTabStops(i) = 100
                Next i
            Catch ex As Exception
                ' If parsing fails, the widths fall back to a single width of 100, the same result
                ' as an empty entry.
                Try
                    ReDim myTabStops(0)
                    myTabStops(0) = 100
                Catch

                End Try
            End Try
            Try
                calcTabStops(myTabStops)
            Catch

            End Try
        End Sub
        Public Property tabstops() As Single()
            Get
                Return myTabStops
            End Get
            Set(ByVal Value As Single())
                ' The clone keeps the caller's array apart from the stored one, so the widths only
                ' change here, where the positions are recomputed.
                myTabStops = Value.Clone
                Try
                    calcTabStops(myTabStops)
                Catch

                End Try
            End Set
        End Property
        ''' <summary>
        ''' The positions are derived values and change only through the constructor or the tabstops
        ''' setter.
        ''' </summary>
        Public ReadOnly Property textTabstops() As Integer()
            Get
                Return bTabStops
            End Get
        End Property
        ''' <summary>
        ''' Each width over 10 becomes width/10*4, and every position after the first adds its
        ''' distance to the previous position. A width of 10 or less counts as 16 for the first stop
        ''' and 20 for later ones. For {50, 30} the first position is 20 and the second is 20+12 =
        ''' 32. The ByRef array is only read, never changed.
        ''' </summary>
        Private Sub calcTabStops(ByRef tabstops() As Single)
            Try
                Dim i As Int16 = 0
                Dim pos As Integer = 0
                Dim dist As Integer = 0
                If tabstops.Count > 0 Then
                    ReDim bTabStops(tabstops.Count - 1)
                    If tabstops(0) > 10 Then
                        dist = CInt((tabstops(0) / 10) * 4)
                    Else
                        dist = 16
                    End If
                    bTabStops(0) = dist
                    pos = dist
                    i = 1
                    For j As Int16 = i To tabstops.Length - 1
                        If tabstops(j) > 10 Then
                            dist = CInt((tabstops(j) / 10) * 4)
                        Else
                            dist = 20
                        End If
                        pos += dist
                        bTabStops(j) = pos
                        i += 1
                    Next j
                Else
                    ' Only an empty array set through the tabstops property reaches this branch,
                    ' because the constructor always yields at least one width.
                    ReDim bTabStops(0)
                    bTabStops(0) = 50
                End If
            Catch

            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Read from cRes.calcValue. None takes the direct write path of the Validating handler, and
    ''' any other value takes the expression path, where calcEnglish keeps dots as decimal marks.
    ''' </summary>
    Public Enum calcValueType
        None = 0
        calcRegionalSettings = 1
        calcEnglish = 2
    End Enum

#End Region

    Partial Private Class myCellEditor
        Inherits System.Windows.Forms.TextBox

        ''' <summary>
        ''' e.Cancel is never set, so this handler never keeps the focus in the editor; it only
        ''' adjusts the text and the grid.
        ''' </summary>
        Private Sub myCellEditor_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
            Dim bchanged As Boolean = False
            Try
                ' Without cRes there is no edit cell or mode to check against, so the handler only
                ' clears escape.
                If cRes Is Nothing Then
                    escape = False
                    Exit Sub
                End If
                If cRes.calcValue = calcValueType.None Then
                    Dim ctrl As System.Windows.Forms.Control = sender
                    Dim grd As C1.Win.C1TrueDBGrid.C1TrueDBGrid = ctrl.Parent
                    Dim zrow As Integer = grd.Row
                    Dim zcol As Integer = grd.Col

                    Dim bolalInt As Boolean = False
                    Dim bolIsDoublePrecision As Boolean = False
                    Dim vartype As String = ""

                    Try
                        ' Only the cell recorded in cRes.editRow and editCol is written. If the
                        ' grid's current cell differs, nothing is stored.
                        If zrow <> cRes.editRow Then
                            escape = False
                            Exit Sub
                        End If
                        If zcol <> cRes.editCol Then
                            escape = False
                            Exit Sub
                        End If
                        'geschrieben werden dürfen nur Zellen, die nicht locked sind.
                        If grd.Splits(0).DisplayColumns(zcol).Locked = True Then
                            escape = False
                            Exit Sub
                        End If


                        ' The type comes from the active column's DataType; if it can't be read,
                        ' the text stays as typed.
                        Try
                            vartype = grd.Columns(grd.Col).DataType.Name.ToString
                        Catch ex As Exception
                            vartype = ""
                        End Try

                        Try
                            ' Booleans go through the integer conversion as well. Strings, times
                            ' and any other type leave both flags False and get no conversion.
                            Select Case vartype.ToUpper
                                Case "BOOLEAN"
                                    bolalInt = True
                                Case "SINGLE", "DOUBLE"
                                    bolalInt = True
                                    bolIsDoublePrecision = True
                                Case "BYTE", "SBYTE", "INT16", "UINT16", "INT32", "UINT32", "INT64", "UINT64"
                                    bolalInt = True
                                Case "STRING"
                                Case "TIME"
                                Case Else
                            End Select
                        Catch ex As Exception

                        End Try


                        'eine der beiden umwandlungen sollte klappen, hoffentlich welche
                        If bolIsDoublePrecision = True Then
                            If cRes.calcValue = calcValueType.calcEnglish Then
                                If CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then
                                    If Me.Text.Contains(",") = True Then
                                        Me.Text = Me.Text.Replace(",", ".")
                                    End If
                                End If
                            Else
                                ' Under a comma culture a typed dot is taken as the decimal mark,
                                ' so "1.25" becomes "1,25" before it is stored.
                                If CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then
                                    If Me.Text.Contains(".") = True Then
                                        Me.Text = Me.Text.Replace(".", ",")
                                    End If
                                End If
                            End If
                        Else
                            If bolalInt Then
                                Try
                                    ' CType rounds a fractional number, so "7.6" gives "8" under a
                                    ' dot culture, and any text it cannot convert becomes "0".
                                    Me.Text = CType(Me.Text, Integer).ToString
                                Catch ex7 As Exception
                                    Me.Text = "0"
                                End Try
                            End If
                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        ' If the cell's text already matches, nothing is written and bchanged
                        ' stays False, which also suppresses the update call.
                        If grd.Item(zrow, zcol).ToString <> Me.Text Then
                            ' With escape set, the editor takes back the cell's text instead of
                            ' writing. bchanged is still set, so the update call below follows in
                            ' this case too.
                            If escape = True Then
                                Me.Text = grd.Item(zrow, zcol).ToString
                            Else
                                'zuweisung - hier können eigentlich auch fehler auftreten
                                grd.Item(zrow, zcol) = Me.Text
                            End If
                            bchanged = True
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' flagOnlyTouch blocks the update even after a write. The update receives
                        ' the row and column read at the start of the handler.
                        If flagOnlyTouch = False Then
                            If bchanged = True Then
                                cRes.callUpdateAfterTouchInput(zrow, zcol)
                            Else
                                'kein write, da nichts geändert wurde
                            End If
                        Else
                            'kein write, da der benutzer guggt
                        End If
                    Catch ex As Exception

                    End Try

                    ' Resetting escape on each exit means a set escape applies to one validation
                    ' only.
                    escape = False
                    Exit Sub
                End If
            Catch ex As Exception
                escape = False
                Exit Sub
            End Try


            ' Reached only when calcValue is not None. No row, column or lock check is made here
            ' and the grid cell is not written; only the editor text is replaced.
            Try

                Dim ctrl As System.Windows.Forms.Control = sender
                Dim grd As C1.Win.C1TrueDBGrid.C1TrueDBGrid = ctrl.Parent
                Dim zrow As Integer = grd.Row
                Dim zcol As Integer = grd.Col
                Dim bolalInt As Boolean = False
                Dim bolIsDoublePrecision As Boolean = False
                Dim vartype As String = ""


                ' The VarType column's value in the current row names the type first. The active
                ' column's DataType is the fallback.
                Try
                    vartype = grd.Columns("VarType").Value.ToString
                Catch ex As Exception
                    Try
                        vartype = grd.Columns(grd.Col).DataType.Name.ToString
                    Catch ex2 As Exception
                        vartype = ""
                    End Try
                End Try

                Try
                    Select Case vartype.ToUpper
                        Case "BOOLEAN"
                            bolalInt = True
                        Case "SINGLE", "DOUBLE"
                            bolalInt = True
                            bolIsDoublePrecision = True
                        Case "BYTE", "SBYTE", "INT16", "UINT16", "INT32", "UINT32", "INT64", "UINT64"
                            bolalInt = True
                        Case "STRING"
                        Case "TIME"
                        Case Else
                    End Select
                Catch ex2 As Exception

                End Try

                Try
                    ' String, time and unknown types skip the evaluation entirely and keep the
                    ' typed text.
                    If bolalInt Then
                        'eine der beiden umwandlungen sollte klappen, hoffentlich welche
                        If bolIsDoublePrecision = True Then
                            ' Commas become dots before evaluation whatever the culture, so
                            ' "1,5*2" is passed on as "1.5*2".
                            If Me.Text.Contains(",") = True Then
                                Me.Text = Me.Text.Replace(",", ".")
                            End If
                        Else
                            If bolalInt Then
                                Try
                                    Me.Text = CType(Me.Text, Integer).ToString
                                Catch ex5 As Exception
                                    Me.Text = "0"
                                End Try
                            End If
                        End If
                        ' The Context and Expression are created on first use and reused
                        ' afterwards. Errors from the previous evaluation are cleared before the
                        ' new text is set, so Errors.Count reflects only this text.
                        If cfC Is Nothing Then
                            cfC = New Context(Nothing)
                        End If
                        If cfE Is Nothing Then
                            cfE = New Expression(cfC)
                        End If
                        Dim ss As String
                        cfE.Errors.Clear()
                        cfE.ChangeExpression(Me.Text, Nothing)
                        ss = cfE.Eval()
                        If cfE.Errors.Count = 0 Then
                            If bolIsDoublePrecision Then
                                If cRes.calcValue = calcValueType.calcEnglish Then
                                    If ss.Contains(",") Then ss = ss.Replace(",", ".")
                                Else
                                    ' For example, a result of "2.5" becomes "2,5" under a
                                    ' comma culture unless calcEnglish is set.
                                    If CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then
                                        If ss.Contains(".") Then ss = ss.Replace(".", ",")
                                    End If
                                End If
                            Else
                                If bolalInt Then
                                    Try
                                        ss = CType(ss, Integer).ToString
                                    Catch ex5 As Exception
                                        ss = "0"
                                    End Try
                                End If
                            End If
                            Me.Text = ss
                        Else
                            ' When evaluation reports errors, Val keeps only the leading number
                            ' and reads a dot as the decimal mark. "1.5+" gives 1.5, which
                            ' ToString writes as "1,5" under a comma culture unless calcEnglish
                            ' turns it back into a dot.
                            ss = Me.Text
                            If bolIsDoublePrecision Then
                                Try
                                    ss = Val(ss).ToString
                                Catch ex As Exception
                                    ss = "0"
                                End Try
                                If cRes.calcValue = calcValueType.calcEnglish Then
                                    If ss.Contains(",") Then ss = ss.Replace(",", ".")
                                End If
                            Else
                                If bolalInt Then
                                    Try
                                        ss = CType(ss, Integer).ToString
                                    Catch ex5 As Exception
                                        ss = "0"
                                    End Try
                                End If
                            End If
                            Me.Text = ss
                        End If
                    End If
                Catch ex2 As Exception

                End Try
            Catch ex As Exception

            End Try
            escape = False
        End Sub

    End Class

End Class
