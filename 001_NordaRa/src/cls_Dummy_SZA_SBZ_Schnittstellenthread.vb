''' <summary>
''' Every member is inert: isAlive always returns False, both dictionary lookups return the
''' dictionary they were given, ClearProgMDB does nothing and DoWork always returns Nothing.
''' </summary>
Public Class CLS_Dummy_SZA_SBZ_Schnittstellenthread

    Public Function isAlive() As Boolean
        Return False
    End Function

    Public Function OnGetProfilzuordnungen(ByVal Dic As System.Collections.Generic.Dictionary(Of String, String)) As System.Collections.Generic.Dictionary(Of String, String)
        Return Dic
    End Function

    Public Function OnGetProfilWBs(ByVal profil As String, ByVal Dic As System.Collections.Generic.Dictionary(Of String, String)) As Dictionary(Of String, String)
        Return Dic
    End Function

    Public Sub ClearProgMDB()

    End Sub

    Public Function DoWork(ByVal Data As CLS_Datei, ByVal Job As CLS_Dummy_RemotingSchnittestelle.E_Job) As String
        Return Nothing
    End Function


End Class
