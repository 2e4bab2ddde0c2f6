Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports ADODB
Imports C1.Win.C1FlexGrid
Imports System.Collections.Generic


Partial Public Class clsFormRes


    ''' <summary>
    ''' Die Funktion dient die aktuelle FormResource im Dictionary
    ''' </summary>
    ''' <param name="cRes">Das Resource Objekt in da mehrere Bezüge stehen Formular, resorce  </param>
    ''' <param name="Name"> Das ist nur der Name für das Dictionary</param>
    ''' <remarks>Fehlermeldungen treten auf, wenn das Dic fehlerhaft</remarks>
    Friend Sub addDataGridRes(cRes As clsDataGridRes, Name As String)
        Try
            ' An existing entry with the same name is replaced, so a name never appears twice.
            If Not dicDataGridRes.ContainsKey(Name) Then
                dicDataGridRes.Add(Name, cRes)
            Else
                dicDataGridRes.Remove(Name)
                dicDataGridRes.Add(Name, cRes)
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Sub

    Friend Sub delDataGridRes(Name As String)
        Try
            ' A name that is not present is ignored.
            If dicDataGridRes.ContainsKey(Name) Then
                dicDataGridRes.Remove(Name)
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Diese Funktion ruft das Grid auf welches genutzt wird 
    ''' </summary>
    Friend Sub doGridFunc(e As clsFormRes.evUserFktArgs)
        Dim cGridRes As clsGridRes, eventGridKey As String
        cGridRes = Nothing

        Try
            If e.cFormRes Is Nothing Then Exit Sub
            If e.cFormRes.dicGridRes Is Nothing Then Exit Sub
            If e.cFormRes.dicGridRes.Count = 0 Then Exit Sub

            'Das Grid was hier aufgerufen wird ist das erste Element
            eventGridKey = e.cFormRes.dicGridRes.Keys(0)
            ' The first key in the dictionary's enumeration order is taken. Dictionary does not
            ' promise insertion order once entries have been removed.
            cGridRes = e.cFormRes.dicGridRes(eventGridKey)

            If cGridRes Is Nothing Then Exit Sub

        Catch ex As Exception

        End Try


        Try
            ' All seven names go to the same grid call, and any other name does nothing. An error
            ' in either block is swallowed, so the call is skipped and nothing is reported.
            Select Case e.subFktName
                Case "GridMovePageDown"
                    cGridRes.doGridfunc(e)
                Case "GridMovePageUp"
                    cGridRes.doGridfunc(e)
                Case "GridMoveNext"
                    cGridRes.doGridfunc(e)
                Case "GridMovePrevius"
                    cGridRes.doGridfunc(e)
                Case "GridMoveFirst"
                    cGridRes.doGridfunc(e)
                Case "GridMoveLast"
                    cGridRes.doGridfunc(e)
                Case "GridPrint"
                    cGridRes.doGridfunc(e)
            End Select


        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Set all formulars with also level 2-n new
    ''' </summary>
    Function refresh() As Long
        ' The result is always 1.
        refresh = 1
        Dim currKey As String
        Dim currGrid As clsGridRes
        Dim currDataGrid As clsDataGridRes

        Try

            changed = True

            ' Without auto refresh only the listeners are told, and they must reload the form
            ' themselves; "changed" is set either way.
            If Not autoRefreshFormAfterEdit Then
                Try
                    RaiseEvent refreshFormAfterEdit()
                Catch ex As Exception

                End Try
                Exit Function
            End If

        Catch ex As Exception

        End Try

        ' Language and user are cleared before the form is loaded again.
        currLangStr = ""
        currUser = ""

        Try
            'close own ads resources
            Try
                ' The ADS resources held under internalResName are closed before the form
                ' resources are loaded again.
                cAds.close(internalResName)
            Catch ex As Exception

            End Try


            'Add new Menu for system(when it exists)
            Try
                ' The system menu is added again only if one already exists, either in sysmenu or
                ' on the form.
                If withoutSystemMenu Then
                    If sysmenu IsNot Nothing Then
                        addSysMenu(Me, Nothing, True)
                    End If
                Else
                    If frmMain.ContextMenuStrip IsNot Nothing Then
                        addSysMenu(Me, frmMain, True)
                    End If
                End If
            Catch ex As Exception

            End Try


            Try
                loadFormRes(frmMain, False, True, False)
            Catch ex As Exception

            End Try

            'lock logoutbutton an exitbutton when system logged in
            Try
                lockSysMenu(Me, frmMain, True)
            Catch ex As Exception

            End Try

            ' The loop is inside a single Try, so an exception from one grid stops the refresh of
            ' all the grids after it.
            Try
                'refresh Grids und Lists
                For i As Integer = 0 To dicGridRes.Count - 1
                    ' Entries with an empty key are skipped rather than refreshed.
                    currKey = dicGridRes.Keys(i)
                    If currKey <> "" Then
                        currGrid = dicGridRes(currKey)
                        currGrid.refresh()
                    End If
                Next
            Catch ex As Exception
                cLog.msgBoxComm(ex, True)
            End Try

            Try
                'refresh Grids und Lists
                For i As Integer = 0 To dicDataGridRes.Count - 1
                    currKey = dicDataGridRes.Keys(i)
                    If currKey <> "" Then
                        currDataGrid = dicDataGridRes(currKey)
                        currDataGrid.refresh()
                    End If
                Next
            Catch ex As Exception
                cLog.msgBoxComm(ex, True)
            End Try



        Catch ex As Exception

        End Try


        Try
            ' Listeners are told only after the menu, the form and all grids have been processed,
            ' even if some of those steps failed.
            RaiseEvent refreshFormAfterEdit()
        Catch ex As Exception

        End Try


    End Function

    ''' <remarks>Lädt das Formular und die Ressourcen des Formulars </remarks>
    Public Function reload() As Long
        ' This only loads the form again. ADS, the system menu and the grids are not touched, and
        ' no event is raised.
        reload = 1
        Try
            loadFormRes(frmMain, False, True, False)
        Catch ex As Exception

        End Try
    End Function

End Class
