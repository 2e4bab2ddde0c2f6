Imports System.IO
Imports Xunit

' The program keeps its state in modules (appPath, resources, PLC memory), so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The running program as 019 starts it: a copy of the sample machine folder and the connection
''' builder over it.
''' </summary>
Friend Module Env
    Friend cBuild As ProjNetMain.clsConnBuilder
    Friend appPath As String

    Friend Function Start() As String
        If cBuild Is Nothing Then
            appPath = Path.Combine(Path.GetTempPath(), "valroLixTests", Guid.NewGuid.ToString("N"))
            copyDir(Path.Combine(machineDir(), ""), appPath)
            Directory.SetCurrentDirectory(appPath)
            cBuild = New ProjNetMain.clsConnBuilder(appPath, "")
        End If
        Return appPath
    End Function

    Friend Function machineDir() As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing AndAlso Not Directory.Exists(Path.Combine(d.FullName, "machine"))
            d = d.Parent
        End While
        Return Path.Combine(d.FullName, "machine")
    End Function

    Private Sub copyDir(src As String, trg As String)
        Directory.CreateDirectory(trg)
        For Each f As String In Directory.GetFiles(src)
            File.Copy(f, Path.Combine(trg, Path.GetFileName(f)), True)
        Next
        For Each d As String In Directory.GetDirectories(src)
            If Path.GetFileName(d) <> "schema" Then copyDir(d, Path.Combine(trg, Path.GetFileName(d)))
        Next
    End Sub
End Module
