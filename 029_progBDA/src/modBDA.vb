' Holds the program-wide state: the shared BDA object, the start form, control flags, the
' application path and the connection builder, whose applicationEnd event closes the start form.
Imports System

Module modBDA
    Public cBda As projNetBDA.clsNetBDA
    Public fStart As frmStart
    Public flagSilent, flagEnde, flagStop, flagMaschdat, flagApp, flagNoLoad, flagMachine As Boolean
    Public appPath As String
    Public WithEvents cBuild As ProjNetMain.clsConnBuilder
    Public Function getConString(ByRef fileName As String) As String
        getConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fileName & ";Persist Security Info=False"
    End Function
    ''' <summary>
    ''' Closing fStart runs its FormClosing cleanup; before the form has registered itself,
    ''' Application.Exit is used instead.
    ''' </summary>
    Public Sub stopMe()
        Try
            If fStart IsNot Nothing Then
                fStart.Close()
            Else
                Application.Exit()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cBuild_applicationEnd() Handles cBuild.applicationEnd
        Try
            fStart.Close()

        Catch ex As Exception

        End Try

    End Sub
End Module
