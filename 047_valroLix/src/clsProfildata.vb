' Loads one profile's dimensions and cutting values from the Access profile database under the
' application path into public fields, together with the saw cut correction table. LoadDataFromDB
' must run first: it opens the connection, fills dtSawCorr through getCutDistanceFormulas, then
' reads the ProfilListe row for the given name. getSawCutFormula afterwards looks up correction
' formulas in that in-memory table without touching the database.
Imports ProductionData
Imports System.Data.OleDb

Public Class clsProfildata

    ' Declarations
    ' *********************************
    Public LoadID As UInteger
    Public Name As String

    ' Declarations (Profil)
    ' *********************************
    Public Normbar As Double
    Public ProfilHeight As Double
    Public ProfilWidth As Double

    Public FirstCutNorm As Double
    Public FirstCutRest As Double
    Public CutDistance As Double

    'DataTable Anschnittkorrektur
    Public dtSawCorr As New DataTable
    Private adapSawCorr As OleDbDataAdapter

    Public Function LoadDataFromDB(ByVal appPath As String, ByVal profName As String, ByVal firstCut As Double, ByVal cutDist As Double) As Boolean
        Dim conn As New OleDbConnection
        Dim cmd As New OleDbCommand
        Dim dokreader As OleDbDataReader = Nothing

        Try
            ' create (open) connection
            ' -------------------------
            conn.ConnectionString = DB_GetConString(appPath + "\Profil\Profildatenbank.mdb", False)
            conn.Open()

            'Anschnittkorrekturformeln lesen
            getCutDistanceFormulas(conn, adapSawCorr)

            ' Create profil data to load in production order
            ' ----------------------------------------------
            cmd.Connection = conn
            ' The name is bound as a positional OLE DB parameter, and a Nothing name becomes an
            ' empty string so the query still runs.
            cmd.CommandText = "SELECT * FROM ProfilListe  WHERE (Profilname=?);"
            cmd.Parameters.AddWithValue("Profilname", If(profName, String.Empty))
            dokreader = cmd.ExecuteReader()
            ' When no row matches, Read returns False and the first field access below throws. The
            ' inner Catch then sets LoadID to 0 and returns False, while Name and the defaults
            ' stay as set here.
            dokreader.Read()
            Me.Name = profName
            Me.Normbar = 6000
            Me.FirstCutNorm = 0
            Me.FirstCutRest = 0
            Me.CutDistance = 0

            Try
                Me.LoadID = dokreader("IDProfilName").ToString
                Try
                    ' Each field is converted through its string form, so a NULL (empty string) or
                    ' non-numeric value fails conversion and the field takes its fallback; e.g.
                    ' RohLaenge 0, negative or NULL all give Normbar 6000.
                    Me.Normbar = dokreader("RohLaenge").ToString
                    If (Me.Normbar <= 0) Then
                        Me.Normbar = 6000
                    End If
                Catch ex As Exception
                    Me.Normbar = 6000
                End Try
                Try
                    Me.FirstCutNorm = dokreader("ErsterAnschnitt").ToString
                Catch ex As Exception
                    Me.FirstCutNorm = 0
                End Try
                Try
                    Me.FirstCutRest = dokreader("ErsterAnschnittRest").ToString
                Catch ex As Exception
                    ' A missing first-cut rest or cut distance falls back to the caller's firstCut
                    ' and cutDist, whereas FirstCutNorm, height and width fall back to 0.
                    Me.FirstCutRest = firstCut
                End Try
                Try
                    Me.CutDistance = dokreader("OptiVerschnitt").ToString
                Catch ex As Exception
                    Me.CutDistance = cutDist
                End Try
                Try
                    Me.ProfilHeight = dokreader("ProfilHoehe").ToString
                Catch ex As Exception
                    Me.ProfilHeight = 0
                End Try
                Try
                    Me.ProfilWidth = dokreader("ProfilBreite").ToString
                Catch ex As Exception
                    Me.ProfilWidth = 0
                End Try
                LoadDataFromDB = True
            Catch ex As Exception
                Me.LoadID = 0
                LoadDataFromDB = False
            End Try

            dokreader.Close()
            conn.Close()
        Catch ex As Exception
            Me.LoadID = 0
            LoadDataFromDB = False
        Finally
            ' The Finally closes the reader and disposes command and connection on every path,
            ' including when Open fails.
            If dokreader IsNot Nothing Then
                dokreader.Close()
            End If
            cmd.Dispose()
            conn.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' get from database table SaegeKorrektur
    ''' </summary>
    ''' <param name="sel">e.g. Siehe Profil ="63-65/1"</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getSawCutFormula(ByVal sel As String) As String
        ' sel is a DataTable.Select filter expression. The Korrektur value of the first matching
        ' row is returned, or Nothing when the table is empty, nothing matches or the filter
        ' cannot be evaluated.
        Try
            getSawCutFormula = Nothing
            If dtSawCorr.Rows.Count > 0 Then
                Dim drr() As DataRow = dtSawCorr.Select(sel)
                If drr.Count > 0 Then
                    getSawCutFormula = drr(0)("Korrektur")
                End If
            End If
        Catch ex As Exception
            getSawCutFormula = Nothing
        End Try
    End Function

    Private Sub getCutDistanceFormulas(ByVal conn As OleDbConnection, ByVal adapter As OleDbDataAdapter)
        Try
            Dim str As String = "SELECT * from SaegeKorrektur"
            adapter = New OleDbDataAdapter(str, conn)
            adapter.AcceptChangesDuringUpdate = True
            adapter.AcceptChangesDuringFill = True
            ' Fill adds the SaegeKorrektur rows to dtSawCorr; on any error the table is replaced
            ' by an empty one, so getSawCutFormula finds no rows.
            adapter.Fill(dtSawCorr)
        Catch ex As Exception
            dtSawCorr = New DataTable
        End Try

    End Sub

End Class
