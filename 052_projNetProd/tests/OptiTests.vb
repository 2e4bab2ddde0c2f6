''' <summary>The cut-length optimisation (projNetOpti) as the production overview starts it (F11 Optimierung).</summary>
Public Class OptiTests

    ''' <summary>The part's clsAppData, keeping what is handed to msgBoxComm (messages go to the notify queue).</summary>
    Private Class MeldeApp
        Inherits ProjNetMain.clsAppData
        Friend ReadOnly Texte As New List(Of String)
        Public Sub New()
            MyBase.New("Proddaten")
        End Sub
        Public Overrides Sub msgBoxComm(userMsgText As String)
            Texte.Add(userMsgText)
            MyBase.msgBoxComm(userMsgText)
        End Sub
    End Class

    ''' <summary>Without a registration the optimiser refuses: its message, and the bars stay as they were.</summary>
    <Fact>
    Public Sub OptimierungOfTheCurrentProfileIsRefusedWithoutRegistration()
        Dim p = Start()
        p.showProddaten()
        Dim f = projNetProd.modNetProd.fProdDaten
        f.setAnsicht(1)
        Waehle(f.gridProd, "LosName", "E5")
        Dim vorher = Sql("prog.mdb", "SELECT ID, StabNr, RohLaenge FROM StabDaten ORDER BY ID")
        Dim partApp = projNetProd.modNetProd.app
        Dim melde As New MeldeApp
        projNetProd.modNetProd.app = melde
        Try
            Dim e As New ProjNetMain.clsFormRes.evUserFktArgs With {.fktName = "Proddaten", .subFktName = "Optimierung", .buttonUp = True}
            f.GetType().GetMethod("resF_evUserFkt", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {e})
        Finally
            projNetProd.modNetProd.app = partApp
        End Try
        Assert.Equal({"Error: Registration not found!"}, melde.Texte)
        Dim nachher = Sql("prog.mdb", "SELECT ID, StabNr, RohLaenge FROM StabDaten ORDER BY ID")
        Assert.Equal(vorher.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)), nachher.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
        f.setAnsicht(0)
    End Sub
End Class
