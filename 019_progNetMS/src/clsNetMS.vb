Imports ProjNetMain.clsConnBuilder.enumRegion
Imports projNetProd
Imports ProjNetMain
Public Class clsNetMS

    ''' <summary>
    ''' Builds the shared connection builder from the working directory. A failure is shown in a
    ''' message box and the constructor still returns.
    ''' </summary>
    Public Sub New()
        '' #####################################################################################
        'Eigentliche Kamikaze! Entweder es gibt die Oberfläche, oder nicht, 
        '########################################################################################
        Try
            Dim Args(0) As String


            ' appPath follows the process working directory, which depends on how the program was
            ' started, not on where the executable lies.
            appPath = IO.Directory.GetCurrentDirectory

            Try
                cBuild = New ProjNetMain.clsConnBuilder(appPath, "")
                If Not flagSilent Then cBuild.showSplash("")
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Registers a region with cBuild and updates the splash unless flagSilent is set. Errors are
    ''' reported through cBuild, or in a message box when cBuild is unset.
    ''' </summary>
    Public Sub initMachine(ByVal region As clsConnBuilder.enumRegion)
        Try
            If Not flagSilent Then
                cBuild.showSplash("Init " & region.ToString)
            End If

            cBuild.addRegion(region)

        Catch ex As Exception
            If cBuild IsNot Nothing Then
                cBuild.msgBoxComm(ex)
            Else
                MsgBox(ex.ToString)
            End If
        End Try

    End Sub
End Class
