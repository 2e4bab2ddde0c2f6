Imports System.Windows.Forms
Imports Xunit
Imports ProjNetMain
Public Class ExperimentTests
    <Fact>
    Public Sub Forms()
        TestEnv.newAppPath()
        Dim msgs As New List(Of String)
        modLogdatei.cLog = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(clsLogdatei)), clsLogdatei)
        Dim makers As New Dictionary(Of String, Func(Of Form)) From {
            {"frmRefresh", Function() New frmRefresh(Nothing)},
            {"frmMain", Function() New frmMain(New frmRefresh(Nothing))},
            {"frmLogdatei", Function() New frmLogdatei},
            {"frmUserList", Function() New frmUserList},
            {"frmEditResource", Function() New frmEditResource},
            {"frmEditFrmRes", Function() New frmEditFrmRes},
            {"frmEditGridRes", Function() New frmEditGridRes},
            {"frmLogin", Function() New frmLogin},
            {"frmSplash", Function() New frmSplash},
            {"frmInputModal", Function() New frmInputModal("a", "b", "c", True, "d", "e")},
            {"frmWatchTree", Function() New frmWatchTree},
            {"frmAnlagenstatus", Function() New frmAnlagenstatus},
            {"frmFavoriteSettings", Function() New frmFavoriteSettings},
            {"frmAbout", Function() New frmAbout},
            {"frmNotify", Function() New frmNotify},
            {"frmErrorList", Function() New frmErrorList},
            {"frmPlcMan", Function() New frmPlcMan}}
        For Each kv In makers
            IO.File.AppendAllText("/tmp/exp.log", kv.Key & vbLf)
            Try
                Dim f As Form = kv.Value.Invoke()
                f.Dispose()
                msgs.Add(kv.Key & " ok")
            Catch ex As Exception
                IO.File.AppendAllText("/tmp/exp.log", ex.ToString & vbLf)
                msgs.Add(kv.Key & " FAIL " & ex.GetBaseException.GetType.Name & ": " & ex.GetBaseException.Message & " @ " & ex.GetBaseException.StackTrace.Split(ChrW(10))(0))
            End Try
        Next
        Assert.Equal("", String.Join(vbLf, msgs))
    End Sub
End Class
