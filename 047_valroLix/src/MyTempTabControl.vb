''' Eigener Komponent für ein TabControl, welches TabPages temporär aktiviert und auch deaktivieren kann
''' Speicherhaltung der Arrays arrTabPage (hält beim erstmaligen Aufruf gleich am Formular auf)
Public Class MyTempTabControl
    Inherits System.Windows.Forms.TabControl

    ''' <summary>
    ''' Snapshot of one page as first loaded; VisuIndex is its current position in TabPages, or -1
    ''' while it is hidden.
    ''' </summary>
    Private Structure structTabPageInfo
        Public Enabled As Boolean
        Public Name As String
        Public TabPage As TabPage
        Public VisuIndex As Integer
    End Structure


    ''' <summary>
    ''' Indexed by each page's original position (the internal index), which stays fixed while pages
    ''' are removed from and re-added to TabPages.
    ''' </summary>
    Private arrTabPage() As structTabPageInfo
    ''' <summary>
    ''' Bit n is set when internal page n is shown, so a whole visibility state can be compared in
    ''' one step to skip needless rebuilds.
    ''' </summary>
    Private arrTabVisu As ULong
    ''' <summary>
    ''' When True, SwitchTabPage changes nothing and every page stays as designed.
    ''' </summary>
    Private bAllwaysAllTabPages As Boolean

    Public Sub New()
        MyBase.New()
    End Sub

    'StartInitialisation: Tabpages vom Formular abholen
    Public Sub SetBasePages()
        ' Only the first call captures the pages, because initArray does nothing once arrTabPage
        ' is filled.
        Try
            Call Me.initArray()
        Catch
            Throw
        End Try
    End Sub

    Public Property AllwaysAllTabPages() As Boolean
        Get
            Return bAllwaysAllTabPages
        End Get
        Set(ByVal value As Boolean)
            bAllwaysAllTabPages = value
        End Set
    End Property

    ''' Aktivieren oder Deaktivieren einer TabPage
    Public Sub SwitchTabPage(Optional ByVal tabPageIndex As Integer = -1, Optional ByVal tabPageShow As Boolean = False, Optional ByVal translatedName As String = "")

        Try
            If bAllwaysAllTabPages = False Then
                Dim n As Integer = 0
                'Erst bei ersten Zuweisung Tabpages einladen
                If arrTabPage Is Nothing OrElse arrTabPage.Count = 0 Then
                    If Me.TabPages.Count > 0 Then
                        Call Me.initArray()
                    End If
                End If

                If Not arrTabPage Is Nothing AndAlso arrTabPage.Count > 0 Then
                    ' A negative index only triggers the capture and changes no visibility.
                    If tabPageIndex >= 0 Then  'Spezieller Aufrauf einer TabPage
                        Dim intNewTabVisu As ULong = 0

                        ' Example: with three pages all shown (mask 7), hiding index 1 gives 1 + 4
                        ' = 5, which differs and forces a rebuild.
                        For n = 0 To arrTabPage.GetUpperBound(0) Step 1
                            If n = tabPageIndex Then
                                arrTabPage(n).Enabled = tabPageShow
                            End If

                            If arrTabPage(n).Enabled = True Then
                                intNewTabVisu = intNewTabVisu + 2 ^ n
                            End If
                        Next

                        ' When the mask is unchanged, the tabs are not rebuilt and translatedName
                        ' is not applied.
                        If Not intNewTabVisu = arrTabVisu Then
                            'Neuzuweisen
                            arrTabVisu = intNewTabVisu

                            'TabControl erzeugen
                            Me.TabPages.Clear()
                            ' Shown pages are re-added in internal order, and each VisuIndex is
                            ' the count before its Add, so visual positions stay consecutive.
                            For n = 0 To arrTabPage.GetUpperBound(0) Step 1
                                If arrTabPage(n).Enabled = True Then
                                    arrTabPage(n).VisuIndex = Me.TabPages.Count
                                    Me.TabPages.Add(arrTabPage(n).TabPage)

                                    ' The rename applies only to the page being switched, and only
                                    ' while it is shown.
                                    If n = tabPageIndex AndAlso translatedName.Length > 0 Then
                                        Me.TabPages(Me.TabPages.Count - 1).Text = translatedName
                                    End If

                                    Me.Appearance = Windows.Forms.TabAppearance.Normal
                                Else
                                    arrTabPage(n).VisuIndex = -1
                                End If
                            Next n
                        End If
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Sub

    Public Sub WriteNameTabPage(ByVal tabPageIndex As Integer, ByVal translatedName As String)

        Try
            Dim n As Integer = 0
            ' arrTabPage must already be filled. A hidden page is skipped, so its text is left as
            ' it is.
            For n = 0 To arrTabPage.GetUpperBound(0) Step 1
                If arrTabPage(n).Enabled = True Then
                    If n = tabPageIndex Then
                        Me.TabPages(CType(arrTabPage(n).VisuIndex, Integer)).Text = translatedName
                        Exit For
                    End If
                End If
            Next n
        Catch
            Throw
        End Try
    End Sub

    ''' Übersetzt Visual-Index der TabPages in internen Index (kann bei Branching abweichen)
    Public Function GetIndexTabPage(ByVal tabPageVisuIndex As Integer) As Integer
        Dim intIndex As Integer = -1

        Try

            ' Returns -1 when the visual index is out of range or matches no shown page. Example:
            ' with pages 0 and 2 shown, visual index 1 maps to internal index 2.
            If tabPageVisuIndex >= 0 AndAlso tabPageVisuIndex <= Me.TabPages.Count - 1 Then
                For n As Integer = 0 To arrTabPage.GetUpperBound(0) Step 1
                    If arrTabPage(n).Enabled = True AndAlso arrTabPage(n).VisuIndex = tabPageVisuIndex Then
                        intIndex = n
                        Exit For
                    End If
                Next n
            End If
        Catch
            Throw
        End Try

        Return intIndex
    End Function

    '''Wählt die Seite mit dem angegebenen Index (internen Index) aus; falls die Seite nicht vorhanden wie immer auf erste
    Public Shadows Sub SelectTabPage(ByVal tabPageInternIndex As Integer)
        Try
            'Seite, welche über tabPageInternIndex gewählt wurde, suchen
            If tabPageInternIndex >= 0 AndAlso tabPageInternIndex <= arrTabPage.GetUpperBound(0) Then
                If arrTabPage(tabPageInternIndex).Enabled Then
                    Me.SelectTab(arrTabPage(tabPageInternIndex).VisuIndex)
                Else
                    Me.SelectTab(0)
                End If
            Else
                Me.SelectTab(0)
            End If
        Catch
            Throw
        End Try
    End Sub

    Public Sub SetFontSize(ByVal fontSize As Single)
        Try
            ' A new Font is built because Font is immutable; family and style are kept and only
            ' the size changes.
            Me.Font = New Font(Me.Font.FontFamily, fontSize, Me.Font.Style)
        Catch
            Throw
        End Try
    End Sub

    Private Sub initArray()
        Try
            ' The guard makes the capture happen once, so later calls cannot overwrite the
            ' original page list with a reduced TabPages set.
            If arrTabPage Is Nothing OrElse arrTabPage.Count = 0 Then
                If Me.TabPages.Count > 0 Then
                    ReDim arrTabPage(Me.TabPages.Count - 1)
                    For n As Integer = 0 To arrTabPage.GetUpperBound(0) Step 1
                        arrTabPage(n).Enabled = True
                        arrTabPage(n).Name = Me.TabPages(n).Name
                        arrTabPage(n).TabPage = Me.TabPages(n)
                        arrTabPage(n).VisuIndex = n

                        ' Sets every bit for the initially visible pages, for example 1 + 2 + 4 =
                        ' 7 for three pages, matching the all-enabled state.
                        arrTabVisu += 2 ^ n
                    Next
                End If
            End If
        Catch
            Throw
        End Try
    End Sub

End Class
