' Sets up the shared profile-data module and takes it down again. The constructor finds the system
' folder and makes sure the OCX component is present and registered there. It then creates the
' folder tree under appPath and loads settings through clsMySettings stores. Next it opens the
' OleDb connection to the Access database and fills the module-level DataSets through their
' adapters, and it creates the forms last. Most results live in module-level globals (connProf,
' the ds/adap pairs, the col collections, the f forms), and cProf points at this instance. Order
' matters: init may replace profDBConnString before the connection opens, and colKopfColumn must
' be filled before initBereich reads it. The SettingsSaved events later rerun init or initBereich,
' or mark the forms as changed, and close releases the formula object, then the forms, then the
' connection.
Imports System.IO
Imports System.Data.OleDb
Imports ADODB
Imports ProjNetMain
Imports WinProjFIp

''' <summary>
''' The constructor registers each instance as cProf, and the members mostly read and write
''' module-level state rather than instance fields.
''' </summary>
Public Class clsNetProfil
    Dim res As clsFormRes
    ''' <summary>
    ''' General settings store: init reads every option from it, and its SettingsSaved event reruns
    ''' init.
    ''' </summary>
    Private WithEvents resSet As clsMySettings
    ''' <summary>
    ''' Maps a profilliste column name to its Bereich. The constructor feeds it from column
    ''' descriptions, initBereich reads it, and saving it reruns initBereich.
    ''' </summary>
    Private WithEvents resSetBereich As clsMySettings
    ''' <summary>
    ''' Project-wide settings from app; saving them only marks the open forms as changed.
    ''' </summary>
    Private WithEvents projSettings As clsMySettings

    ''' <summary>
    ''' Mirrors flagEditOnOff onto every edit on/off menu item of the five forms so they all show
    ''' the same state; a nonzero flag becomes True through CBool.
    ''' </summary>
    Sub showProfilListe()

        Try
            Dim showOnOff As Boolean = CBool(flagEditOnOff)
            fProfListe.mnuEditOnOff.Checked = showOnOff
            fProfListe.mnuPopUpEditOnOff.Checked = showOnOff
            fBearbeitungen.mnuEditOnOff.Checked = showOnOff
            fBearbeitungen.mnuParaEditOnOff.Checked = showOnOff
            fBearbeitungen.mnuPopUpEditOnOff.Checked = showOnOff
            fBearbeitungen.mnuKopfEditOnOff.Checked = showOnOff
            fKopfdaten.mnuEditOnOff.Checked = showOnOff
            fKopfdaten.mnuPopUpEditOnOff.Checked = showOnOff
            fFarbKorr.mnuEditOnOff.Checked = showOnOff
            fFarbKorr.mnuPopUpEditOnOff.Checked = showOnOff
            fStahlKorr.mnuEditOnOff.Checked = showOnOff
            fStahlKorr.mnuPopUpEditOnOff.Checked = showOnOff

        Catch ex As Exception

        End Try
        ' This call has its own Try, so a failure while setting the menus does not stop the list
        ' from being shown.
        Try
            fProfListe.showListe()
        Catch ex As Exception

        End Try
    End Sub

    Sub hintDownloadNeeded()
        Try
            ' Each save menu item gets the same hint state, which is on whenever downlProfil has a
            ' nonzero length.
            hintDownload(fProfListe.mnuSave, downlProfil.Length <> 0)
            hintDownload(fBearbeitungen.mnuSave, downlProfil.Length <> 0)
            hintDownload(fKopfdaten.mnuSave, downlProfil.Length <> 0)
            hintDownload(fFarbKorr.SaveToolStripMenuItem, downlProfil.Length <> 0)
            hintDownload(fStahlKorr.SaveToolStripMenuItem, downlProfil.Length <> 0)
        Catch ex As Exception

        End Try
    End Sub

    Sub maximizeProfildaten()
        Try
            fProfListe.WindowState = FormWindowState.Maximized
            ' Setting TopMost and clearing it at once brings the window to the front without
            ' keeping it pinned above other windows.
            fProfListe.TopMost = True
            fProfListe.TopMost = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Thin wrapper over getProfPath that returns an empty string instead of throwing when the
    ''' lookup fails.
    ''' </summary>
    Function getProfilePath(ByVal profName As String, _
                           Optional ByVal profHersteller As String = "", _
                           Optional ByVal withExtension As Boolean = True) As String
        Dim ret As String = ""

        Try
            ret = getProfPath(profName, profHersteller, withExtension)
        Catch ex As Exception

        End Try
        
        Return ret
    End Function

    Function getProfileLage() As Short
        Dim ret As Short = 0

        Try
            ' Returns 0 if reading the flag or converting it to Short fails.
            ret = flagProfilLagePvc
        Catch ex As Exception

        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Returns the schema rows in provider order; GetColumnsRow is the variant that sorts them and
    ''' is the one the constructor uses.
    ''' </summary>
    Friend Function GetColumns(ByVal conn As OleDbConnection, ByVal tab As String) As DataTable
        ' Only Pass Catalog and Tablename, leaving 
        ' schema and column name null, to bring back a 
        ' list of all columns for the specified table.

        Dim schemaTable As DataTable = _
            conn.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, _
            New Object() {Nothing, Nothing, tab, Nothing})
        Return schemaTable
    End Function

    Friend Function GetColumnsRow(ByVal conn As OleDbConnection, ByVal tab As String) As DataRow()

        Dim schemaTable As DataTable = _
            conn.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, _
            New Object() {Nothing, Nothing, tab, Nothing})

        ' A null filter keeps every row, and sorting on ORDINAL_POSITION returns the columns in
        ' table-definition order, so colKopfColumn is later filled in the same order as the
        ' columns of profilliste.
        Dim rows() As DataRow = schemaTable.Select(Nothing, "ORDINAL_POSITION", DataViewRowState.CurrentRows)

        Return rows
    End Function

    Sub New()
        Dim domain = AppDomain.CurrentDomain
        Dim module_path As String
        Dim tmpName As String
        Dim i As Integer

        ' The collections are created before anything that can fail, so initBereich and later
        ' readers find empty collections rather than Nothing.
        colExport = New Collection
        colKopfColumn = New Collection
        colKopfColumnTab = New Collection
        colKopfBereiche = New Collection
        colKopfColumnBereich = New Collection

        ' The instance is published as cProf first, so the code called during construction (init,
        ' the forms) can already reach it.
        cProf = Me

        Try
            initException()
        Catch ex As Exception

        End Try
        Try
            ' Worked case: GetFolderPath returns "C:\Windows\System32". "\SYSTEM32" is 9
            ' characters, so Substring leaves "C:\Windows", which becomes winPath, and systemPath
            ' becomes "C:\Windows\SysWOW64" if that folder exists. Otherwise systemPath returns to
            ' the System32 path.
            systemPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.System)
            ' Default used when the system path does not end in \SYSTEM32.
            winPath = "C:\WINDOWS"
            If systemPath.ToUpper.EndsWith("\SYSTEM32") Then
                systemPath = systemPath.Substring(0, systemPath.Length - 9)
                winPath = systemPath
                systemPath = systemPath & "\SysWOW64"
                If Not System.IO.Directory.Exists(systemPath) Then
                    systemPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.System)
                End If

            End If
        Catch ex As Exception

        End Try
        Try
            Dim destName As String

            module_path = systemPath

            ' The component is expected in systemPath. If it is missing, a message is shown and
            ' the current directory is searched, then its dll subfolder. The first copy found
            ' overwrites the target in systemPath and is registered with regsvr32 from systemPath.
            tmpName = module_path & "\projProfilPicDxf.ocx"
            If Not System.IO.File.Exists(tmpName) Then
                MsgBox("Component missing ! " & tmpName, MsgBoxStyle.SystemModal)
                tmpName = System.Environment.CurrentDirectory
                tmpName = tmpName & "\projProfilPicDxf.ocx"
                If System.IO.File.Exists(tmpName) Then
                    tmpName = System.Environment.CurrentDirectory
                    tmpName = tmpName & "\projProfilPicDxf.ocx"
                    destName = module_path & "\projProfilPicDxf.ocx"
                    System.IO.File.Copy(tmpName, destName, True)
                    tmpName = module_path & "\regsvr32.exe"
                    ' The third argument of Shell makes construction wait until regsvr32 has
                    ' finished before it continues.
                    Shell(tmpName & " " & destName, AppWinStyle.NormalFocus, True)
                Else
                    tmpName = System.Environment.CurrentDirectory
                    tmpName = tmpName & "\dll\projProfilPicDxf.ocx"
                    If System.IO.File.Exists(tmpName) Then
                        tmpName = System.Environment.CurrentDirectory
                        tmpName = tmpName & "\dll\projProfilPicDxf.ocx"

                        destName = module_path & "\projProfilPicDxf.ocx"
                        System.IO.File.Copy(tmpName, destName, True)
                        tmpName = module_path & "\regsvr32.exe"
                        Shell(tmpName & " " & destName, AppWinStyle.NormalFocus, True)

                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            ' The refresh form is created only once and kept if it already exists.
            If fRefresh Is Nothing Then
                fRefresh = New frmRefresh
            End If
        Catch ex As Exception

        End Try
        Try
            app = New clsAppData("Profildaten")
            appPath = app.appPath

            ' Default database path; init below can replace it from the
            ' ProfildatenDBConnectionString setting before the connection is opened.
            profDBConnString = appPath & "\Profil\Profildatenbank.mdb"

            ' CreateDirectory also creates missing parent folders, so each check on its own is
            ' enough to produce its folder.
            If Not System.IO.Directory.Exists(appPath & "\Profil\") Then
                System.IO.Directory.CreateDirectory(appPath & "\Profil\")
            End If
            If Not System.IO.Directory.Exists(appPath & "\Bilder") Then
                System.IO.Directory.CreateDirectory(appPath & "\Bilder")
            End If
            If Not System.IO.Directory.Exists(appPath & "\Bilder\Profile") Then
                System.IO.Directory.CreateDirectory(appPath & "\Bilder\Profile")
            End If
            If Not System.IO.Directory.Exists(appPath & "\Bilder\Profile\WkzBearb") Then
                System.IO.Directory.CreateDirectory(appPath & "\Bilder\Profile\WkzBearb")
            End If
            If Not System.IO.Directory.Exists(appPath & "\Bilder\Profile\NC-Bearbeitungen") Then
                System.IO.Directory.CreateDirectory(appPath & "\Bilder\Profile\NC-Bearbeitungen")
            End If
        Catch ex As Exception

        End Try
        Try
            projSettings = app.getSettings("ProjectSettings")
        Catch ex As Exception

        End Try
        Try
            fktButtonStyle = app.fktButtonStyle()

        Catch ex As Exception

        End Try

        Try

            ' If Profildaten.xse exists, it is renamed to Profildaten~Allgemein.xse so the store
            ' opened next reads its values. An existing target is deleted first because File.Move
            ' fails when the destination exists.
            If System.IO.File.Exists(appPath & "\System\Profildaten.xse") Then
                If System.IO.File.Exists(appPath & "\System\Profildaten~Allgemein.xse") Then
                    System.IO.File.Delete(appPath & "\System\Profildaten~Allgemein.xse")
                End If
                System.IO.File.Move(appPath & "\System\Profildaten.xse", appPath & "\System\Profildaten~Allgemein.xse")
            End If
            resSet = New clsMySettings("Profildaten~Allgemein")
            ' init must run here, before the connection is built, because it sets profDBConnString
            ' and the flags used further down (for example flagStahldaten).
            init()
        Catch ex As Exception

        End Try
        Try
            ' This store must exist before the column loop below adds Bereich defaults to it.
            resSetBereich = New clsMySettings("Profildaten~KopfdatenBereiche")
        Catch ex As Exception

        End Try

        Try
            connProf = New OleDbConnection
            connProf.ConnectionString = getConnString(profDBConnString)
            connProf.Open()
        Catch ex As Exception
            ' If opening fails, the error is shown, and each later query fails into its own Catch
            ' block.
            app.msgBoxComm(ex)
        End Try

        Try
            ' The query is opened only to read its column names. Each name is stored upper-cased
            ' as both value and key, so a duplicate name throws and ends this block. The next two
            ' blocks catch each field on its own and just skip duplicates.
            colProfillisteFields = New Collection

            tmpName = "ProfilAuswahlListe"
            Dim wksCmd As OleDbCommand = New OleDbCommand(tmpName, connProf)
            wksCmd.CommandType = CommandType.StoredProcedure
            Dim wksDataReader As OleDbDataReader = _
                wksCmd.ExecuteReader(CommandBehavior.KeyInfo)
            For i = 0 To wksDataReader.FieldCount - 1
                colProfillisteFields.Add(wksDataReader.GetName(i).ToUpper, wksDataReader.GetName(i).ToUpper)
            Next

            wksDataReader.Close()

        Catch ex As Exception

        End Try
        Try
            colNCProgListeFields = New Collection

            tmpName = "NC-ProgrammeListe"
            Dim wksCmd As OleDbCommand = New OleDbCommand(tmpName, connProf)
            ' TableDirect opens the table by its name rather than running an SQL statement.
            wksCmd.CommandType = CommandType.TableDirect
            Dim wksDataReader As OleDbDataReader = _
                wksCmd.ExecuteReader(CommandBehavior.KeyInfo)
            For i = 0 To wksDataReader.FieldCount - 1
                Try
                    colNCProgListeFields.Add(wksDataReader.GetName(i).ToUpper, wksDataReader.GetName(i).ToUpper)
                Catch ex As Exception

                End Try

            Next

            wksDataReader.Close()

        Catch ex As Exception

        End Try
        Try
            colBearbListeFields = New Collection

            tmpName = "Bearbeitungsdaten"
            Dim wksCmd As OleDbCommand = New OleDbCommand(tmpName, connProf)
            wksCmd.CommandType = CommandType.TableDirect
            Dim wksDataReader As OleDbDataReader = _
                wksCmd.ExecuteReader(CommandBehavior.KeyInfo)
            For i = 0 To wksDataReader.FieldCount - 1
                Try
                    colBearbListeFields.Add(wksDataReader.GetName(i).ToUpper, wksDataReader.GetName(i).ToUpper)
                Catch ex As Exception

                End Try

            Next

            wksDataReader.Close()

        Catch ex As Exception

        End Try


        ' Builds colKopfColumn (column names of profilliste in ordinal order) and colKopfColumnTab
        ' (the source table for each column, keyed by column name), and collects Bereich defaults
        ' from the column descriptions.
        Try
            Dim tmpRow As DataRow
            Dim tmpRowList() As DataRow
            Dim tmpKopfColDescr As String
            Dim tmpColArr() As String
            Dim tmpColName As String
            Dim j As Integer = 0
            Dim tmpTab As String
            Try
                j = 0
                tmpTab = "profilliste"

                ' The connection is reopened here if it is not open.
                If Not connProf.State = ConnectionState.Open Then
                    connProf.Open()
                End If
                If j > 0 Then
                    tmpRowList = GetColumnsRow(connProf, "profilliste" & j)
                    tmpTab = "profilliste" & j

                Else
                    tmpRowList = GetColumnsRow(connProf, "profilliste")
                End If
                If tmpRowList.Count > 0 Then
                    For Each tmpRow In tmpRowList
                        tmpKopfColDescr = tmpRow.Item("Description").ToString
                        tmpColName = tmpRow.Item("COLUMN_NAME").ToString
                        Try
                            ' Both collections are keyed by column name, so a repeated name
                            ' throws, is ignored, and the first entry is kept.
                            colKopfColumn.Add(tmpColName, tmpColName)
                            colKopfColumnTab.Add(tmpTab, tmpColName)
                        Catch ex As Exception

                        End Try
                        If (Not tmpKopfColDescr = "") Then
                            Try
                                ' A description that starts with '#' carries a Bereich. For
                                ' example, "#Group1#text" splits into {"", "Group1", "text"}, so
                                ' element 1 gives "Group1". A bare "#" gives an empty element 1
                                ' and is skipped, and descriptions without a leading '#' are
                                ' ignored.
                                If tmpKopfColDescr.StartsWith("#") Then
                                    tmpColArr = tmpKopfColDescr.Split("#"c)
                                    tmpKopfColDescr = tmpColArr(1)
                                    If (Not tmpKopfColDescr = "") Then
                                        Try
                                            ' Passes the Bereich found in the description as the
                                            ' value for this column into resSetBereich, which
                                            ' initBereich then reads back.
                                            resSetBereich.add(tmpColName, tmpKopfColDescr)
                                        Catch ex As Exception

                                        End Try

                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    Next
                    j = j + 1
                End If
            Catch ex As Exception

            End Try

            Try
                ' The join gives each profile row together with its manufacturer columns.
                ' dsProfilListe, table sProfilListe, is the in-memory list that getIdProfilname
                ' searches.
                tmpName = "SELECT * FROM HerstellerListe INNER JOIN ProfilListe ON HerstellerListe.IDHersteller=ProfilListe.IDHersteller;"
                adapProfilListe = New OleDbDataAdapter(tmpName, connProf)
                adapProfilListe.AcceptChangesDuringUpdate = True
                adapProfilListe.AcceptChangesDuringFill = True
                dsProfilListe = New DataSet(sProfilListe)
                ' FillSchema runs before Fill so that the table gets its keys and column
                ' constraints before the rows are loaded.
                adapProfilListe.FillSchema(dsProfilListe, SchemaType.Mapped)
                adapProfilListe.Fill(dsProfilListe, sProfilListe)
            Catch ex As Exception

            End Try

            Try
                ' Runs only after colKopfColumn has been filled above, because initBereich
                ' iterates that collection.
                initBereich()

            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Shown only for failures outside the inner Try blocks, which swallow their own
            ' errors.
            app.msgBoxComm(ex, " ProfilListe :")
        End Try

        Try
            ' qProfBearb names both the query source and the DataSet and table name; the Para,
            ' FarbKorr and StahlKorr blocks follow the same pattern.
            tmpName = "Select * from " & qProfBearb
            adapProfBearb = New OleDbDataAdapter(tmpName, connProf)
            adapProfBearb.AcceptChangesDuringUpdate = True
            adapProfBearb.AcceptChangesDuringFill = True
            dsProfBearb = New DataSet(qProfBearb)
            adapProfBearb.FillSchema(dsProfBearb, SchemaType.Mapped)
            adapProfBearb.Fill(dsProfBearb, qProfBearb)
        Catch ex As Exception
            app.msgBoxComm(ex, "Select Bearbeitungsdaten:" & qProfBearb.ToString)
        End Try

        Try
            tmpName = "Select * from " & qProfPara
            adapProfPara = New OleDbDataAdapter(tmpName, connProf)
            adapProfPara.AcceptChangesDuringUpdate = True
            adapProfPara.AcceptChangesDuringFill = True
            dsProfPara = New DataSet(qProfPara)
            adapProfPara.FillSchema(dsProfPara, SchemaType.Mapped)
            adapProfPara.Fill(dsProfPara, qProfPara)
        Catch ex As Exception
            app.msgBoxComm(ex, "Select " & qProfPara.ToString)
        End Try

        Try
            tmpName = "SELECT * FROM HerstellerListe INNER JOIN ProfilListe ON HerstellerListe.IDHersteller=ProfilListe.IDHersteller;"
            adapExport = New OleDbDataAdapter(tmpName, connProf)
            adapExport.AcceptChangesDuringUpdate = True
            adapExport.AcceptChangesDuringFill = True
            ' Same join as the profile list, but filled without FillSchema, so this copy carries
            ' no key information.
            dsExport = New DataSet(qExport)
            adapExport.Fill(dsExport, qExport)

        Catch ex As Exception

        End Try

        Try
            tmpName = "SELECT * FROM [NC-ParameterNamen];"
            adapInsParam = New OleDbDataAdapter(tmpName, connProf)
            adapInsParam.AcceptChangesDuringUpdate = True
            adapInsParam.AcceptChangesDuringFill = True
            dsInsParam = New DataSet(qInsParam)
            adapInsParam.Fill(dsInsParam, qInsParam)

        Catch ex As Exception

        End Try
        Try
            ' Only rows with Visible=True are loaded.
            tmpName = "SELECT * FROM [NC-ProgrammeListe] Where Visible=True;"
            adapInsBearb = New OleDbDataAdapter(tmpName, connProf)
            adapInsBearb.AcceptChangesDuringUpdate = True
            adapInsBearb.AcceptChangesDuringFill = True
            dsInsBearb = New DataSet(qInsBearb)
            adapInsBearb.Fill(dsInsBearb, qInsBearb)
        Catch ex As Exception
            ' Any failure of the first fill leads here. The Visible BIT column is added and set to
            ' True on every row so that all existing programs stay listed, then the same fill is
            ' retried. If these steps fail too, dsInsBearb is left as it was.
            Dim tmpCmd As OleDbCommand
            Dim tmpSql As String
            Try

                tmpSql = "ALTER TABLE [NC-ProgrammeListe] ADD COLUMN Visible BIT"

                tmpCmd = New System.Data.OleDb.OleDbCommand(tmpSql, connProf)
                tmpCmd.ExecuteNonQuery()

                tmpSql = "Update [NC-ProgrammeListe] Set Visible=True"
                tmpCmd = New System.Data.OleDb.OleDbCommand(tmpSql, connProf)
                tmpCmd.ExecuteNonQuery()

                tmpSql = "SELECT * FROM [NC-ProgrammeListe] Where Visible=True;"
                adapInsBearb = New OleDbDataAdapter(tmpSql, connProf)
                adapInsBearb.AcceptChangesDuringUpdate = True
                adapInsBearb.AcceptChangesDuringFill = True
                dsInsBearb = New DataSet(qInsBearb)
                adapInsBearb.Fill(dsInsBearb, qInsBearb)
            Catch ex1 As Exception

            End Try

        End Try

        Try
            tmpName = "SELECT * FROM [HerstellerListe];"
            adapInsHerst = New OleDbDataAdapter(tmpName, connProf)
            adapInsHerst.AcceptChangesDuringUpdate = True
            adapInsHerst.AcceptChangesDuringFill = True
            dsInsHerst = New DataSet(qInsHerst)
            adapInsHerst.Fill(dsInsHerst, qInsHerst)

        Catch ex As Exception

        End Try
        Try
            tmpName = "Select * from " & qFarbKorr
            adapFarbKorr = New OleDbDataAdapter(tmpName, connProf)
            adapFarbKorr.AcceptChangesDuringUpdate = True
            adapFarbKorr.AcceptChangesDuringFill = True
            dsFarbKorr = New DataSet(qFarbKorr)
            adapFarbKorr.FillSchema(dsFarbKorr, SchemaType.Mapped)
            adapFarbKorr.Fill(dsFarbKorr, qFarbKorr)
        Catch ex As Exception
            app.msgBoxComm(ex, "Select FarbKorrekturListe:" & qFarbKorr.ToString)
        End Try
        Try
            tmpName = "Select * from " & qStahlKorr
            adapStahlKorr = New OleDbDataAdapter(tmpName, connProf)
            adapStahlKorr.AcceptChangesDuringUpdate = True
            adapStahlKorr.AcceptChangesDuringFill = True
            dsStahlKorr = New DataSet(qStahlKorr)
            adapStahlKorr.FillSchema(dsStahlKorr, SchemaType.Mapped)
            adapStahlKorr.Fill(dsStahlKorr, qStahlKorr)
        Catch ex As Exception
            ' flagStahldaten comes from the "Stahldaten" setting read by init, so a failed
            ' StahlKorr load is reported only when that option is above 0.
            If flagStahldaten > 0 Then
                app.msgBoxComm(ex, "Select ProfilStahldaten:" & qStahlKorr.ToString)
            End If

        End Try
        Try
            loadStdPara()
        Catch ex As Exception

        End Try

        Try
            ' Sets hasSaegeKorr and hasSaegeAnKorr when tables named SAEGEKORREKTUR or
            ' ANSCHNITTKORREKTUR exist, comparing the names in upper case. The flags are only ever
            ' set to True here.
            Dim tmpTable As DataTable = GetTables(connProf)
            If Not tmpTable Is Nothing Then
                If tmpTable.Rows.Count > 0 Then
                    For Each trow As DataRow In tmpTable.Rows
                        Try
                            ' SAEGEKORREKTUR

                            If trow.Item("TABLE_NAME").ToString.ToUpper = "SAEGEKORREKTUR" Then
                                hasSaegeKorr = True
                            End If
                            If trow.Item("TABLE_NAME").ToString.ToUpper = "ANSCHNITTKORREKTUR" Then
                                hasSaegeAnKorr = True
                            End If

                        Catch ex As Exception

                        End Try

                    Next
                End If

            End If

        Catch ex As Exception

        End Try
        Try


            ' The forms are created last, once the DataSets they display exist. frmInsParam gets
            ' three separate instances, and frmInsBearb gets two, each with its own name string.
            fProfListe = New frmProfilListe
            fBearbeitungen = New frmBearbeitungen
            fKopfdaten = New frmKopfdaten
            fExport = New frmExport
            fInsParamInsBearb = New frmInsParam
            fInsParamBearb = New frmInsParam
            fInsParamMacro = New frmInsParam
            fGetHersteller = New frmGetHersteller
            fInsBearb = New frmInsBearb("InsBearbeitungen")
            fInsBearbParam = New frmInsBearb("InsBearbParam")
            fFarbKorr = New frmFarbKorrektur
            fStahlKorr = New frmStahlKorrektur
            fMacroEditor = New frmMacroEditor

            ' init calls fBearbeitungen.init only when the form already exists, and init ran
            ' earlier in this constructor, so the freshly created form is initialised here.
            fBearbeitungen.init()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the Wkz and BNr rows of one profile as a view, or Nothing when the name is unknown
    ''' or the query fails. Example: a profile whose IDProfilname is 12 runs "...where
    ''' IDProfilname=12". Each call builds a new DataSet in the Static ds, which replaces the
    ''' previous one and keeps the latest view's table referenced between calls.
    ''' </summary>
    Function getDataViewProfBearb(ByVal profilname As String) As DataView

        Static ds As DataSet
        Dim ret As DataView = Nothing
        Try
            Dim idProfilname As Integer = getIdProfilname(profilname)
            If idProfilname >= 0 Then
                Dim sqlQuery As String = "Select Wkz, BNr from Bearbeitungsdaten where IDProfilname=" & idProfilname

                openProf()
                Dim adap As OleDbDataAdapter = New OleDbDataAdapter(sqlQuery, connProf)
                adap.AcceptChangesDuringUpdate = True
                adap.AcceptChangesDuringFill = True
                ds = New DataSet(qProfBearb)
                adap.FillSchema(ds, SchemaType.Mapped)
                adap.Fill(ds, qProfBearb)
                ret = ds.Tables(qProfBearb).DefaultView

            End If
        Catch ex As Exception
            ret = Nothing
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Looks the ID up in the in-memory dsProfilListe rather than in the database. It returns -1
    ''' for an empty name, no match, or an error, and uses the first row when several rows match.
    ''' </summary>
    Friend Function getIdProfilname(ByVal profilname As String) As Integer

        Dim ret As Integer = -1
        Try
            If Not profilname = "" Then
                ' Quotes are doubled for the DataTable filter syntax, so the name A'B becomes the
                ' filter ProfilName='A''B'.
                Dim tmpRows() As DataRow = dsProfilListe.Tables(sProfilListe).Select("ProfilName='" & profilname.Replace("'", "''") & "'")
                If tmpRows.Count > 0 Then
                    ret = CInt(tmpRows(0).Item("IDProfilname"))
                End If
            End If
        Catch ex As Exception
            ret = -1
        End Try

        Return ret
    End Function
    ''' <summary>
    ''' Reads all general options from resSet into globals, each with its default, and rebuilds the
    ''' helper objects that depend on them. It runs once from the constructor and again after every
    ''' save of resSet.
    ''' </summary>
    Private Sub init()
        Try
            profilExt = resSet.add("ExtensionProfilbild", ".wmf")
            ' Normalises the image extension: "wmf" becomes ".wmf", an empty value stays empty,
            ' and any value that already contains a dot is kept as it is.
            If Not profilExt = "" Then
                If Not profilExt.Contains(".") Then
                    profilExt = "." & profilExt
                End If
            End If

            flagProfilPic = resSet.add("ProfilBildAnzeige", "2")

            flagToolPic = resSet.add("WkzBildAnzeige", "3")

            flagNCPic = resSet.add("NCBildAnzeige", "3")

            toolchar = resSet.add("WerkzeugBildSuffix", "W")

            externApp = resSet.add("ProfildatenPath", "")
            ' An empty ProfildatenPath falls back to appPath.
            If externApp = "" Then
                externApp = appPath
            End If

            flagImportBNr = resSet.add("ImportWkzBnrOderBNr", "0")

            flagDXFEdit = resSet.add("DxfProfilEditor", "0")

            dxfProfilFilePath = resSet.add("DxfProfilFilePath", "")

            dxfProfilFehlerhinweis = resSet.add("DxfProfilFehlerhinweis", "0")

            flagFormelEdit = resSet.add("Formel-Editor", "0")

            flagStahldaten = resSet.add("Stahldaten", "0")

            flagProfilLageStahl = resSet.add("ProfilLageStahl", "0")

            valEditOnOff = resSet.add("AdminEditOnOff", "0")

            flagStatusMsg = resSet.add("StatusMsgOnOff", "0")
            flagLeaveMenuEsc = resSet.add("LeaveMenuWithEscapeOnOff", "1")
            sortBearb = resSet.add("SortColumsBearbeitungsdaten", "BNr,IDParameter")

            sortProfilListe = resSet.add("SortProfilListe", "Profilhersteller,Profilname", "Default setting: Profilhersteller,Profilname")
            ' connection-string für den DB-Zugriff
            profDBConnString = resSet.add("ProfildatenDBConnectionString", "")

            ' An empty setting falls back to the default .mdb path. Only the constructor opens
            ' connProf with this value, so a later rerun of init changes the variable but not the
            ' open connection.
            If profDBConnString = "" Then
                profDBConnString = appPath & "\Profil\Profildatenbank.mdb"

            End If
            flagProfilLagePvc = resSet.add("ProfilLagePvc", "0")

            infoBild = resSet.add("ProfilInfoBildFile", "")

            flagBearbFilter = resSet.add("BearbeitungsFilterOnOff", "0")

            ' These four reads each have their own Try with a fallback (1, 1, 1, 0), so if one
            ' read or conversion fails the remaining settings still load.
            Try
                flagImportDelete = resSet.add("ImportFileDeleteOnOff", "1")
            Catch ex As Exception
                flagImportDelete = 1
            End Try
            Try
                flagImportIgnoreError = resSet.add("ImportIgnoreErrorOnOff", "1")
            Catch ex As Exception
                flagImportIgnoreError = 1
            End Try
            Try
                flagProfilKopfLocked = resSet.add("EditProfilkopfBearbOnOff", "1")
            Catch ex As Exception
                flagProfilKopfLocked = 1
            End Try
            Try
                flagProfilListeSuche = resSet.add("ProfilListeSuchfunktion", "0")
            Catch ex As Exception
                flagProfilListeSuche = 0
            End Try
            ' When the option is above 0, flagFormelRuns keeps the original value (for example 2),
            ' cFormel is created once, and flagFormelEdit is reduced to 1. When it is 0 or less,
            ' an existing cFormel is saved and released.
            If flagFormelEdit > 0 Then
                flagFormelRuns = flagFormelEdit
                If cFormel Is Nothing Then
                    cFormel = New clsProfilFormeln
                End If

                flagFormelEdit = 1
            Else
                flagFormelRuns = 0
                If Not cFormel Is Nothing Then
                    cFormel.save(False, False)
                    cFormel = Nothing
                End If
            End If
            If Not fBearbeitungen Is Nothing Then
                fBearbeitungen.init()
            End If
            If cExport Is Nothing Then
                cExport = New clsProfilExport
            End If
            ' The old cDirData is closed before a new one is opened on Bilder\Profile, so each run
            ' of init leaves exactly one instance.
            If Not cDirData Is Nothing Then
                cDirData.Close()
                cDirData = Nothing
            End If
            cDirData = New clsDirData(appPath & "\Bilder\Profile")

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the Bereich grouping from scratch. colKopfColumnBereich maps a column to its
    ''' Bereich, and colKopfBereiche lists each distinct Bereich in first-seen order. Example:
    ''' columns A and B in G1 and C in G2 give colKopfBereiche {G1, G2}. Columns without a Bereich
    ''' are left out.
    ''' </summary>
    Private Sub initBereich()
        Try
            colKopfColumnBereich = New Collection
            colKopfBereiche = New Collection
            For Each col As String In colKopfColumn
                Dim Bereich As String = ""
                Try
                    ' The empty default means that columns with no stored Bereich are skipped
                    ' below.
                    Bereich = resSetBereich.add(col, "")
                Catch ex As Exception
                    Bereich = ""
                End Try
                Try

                    If Not Bereich = "" Then
                        Try
                            ' Contains checks the key, so repeated columns or Bereich names are
                            ' added only once instead of throwing.
                            If Not colKopfColumnBereich.Contains(col) Then
                                colKopfColumnBereich.Add(Bereich, col)
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            If Not colKopfBereiche.Contains(Bereich) Then
                                colKopfBereiche.Add(Bereich, Bereich)
                            End If

                        Catch ex1 As Exception

                        End Try

                    End If
                Catch ex2 As Exception

                End Try

            Next
        Catch ex As Exception

        End Try
        ' Outside the Try, so the refresh flag is set even when the rebuild fails partway.
        flagRefreshKopfdaten = True
    End Sub
    ''' <summary>
    ''' Releases the formula object, then each form in its own Try so that one failure does not skip
    ''' the rest. The connection is closed last; on a second call connProf is Nothing, and the
    ''' resulting exception is caught.
    ''' </summary>
    Sub close()
        Try
            If Not cFormel Is Nothing Then
                cFormel.Close()
                cFormel = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            If Not fProfListe Is Nothing Then
                fProfListe.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fBearbeitungen Is Nothing Then
                fBearbeitungen.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fKopfdaten Is Nothing Then
                fKopfdaten.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fExport Is Nothing Then
                fExport.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fInsParamMacro Is Nothing Then
                fInsParamMacro.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fInsParamBearb Is Nothing Then
                fInsParamBearb.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fInsParamInsBearb Is Nothing Then
                fInsParamInsBearb.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fGetHersteller Is Nothing Then
                fGetHersteller.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fInsBearb Is Nothing Then
                fInsBearb.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fInsBearbParam Is Nothing Then
                fInsBearbParam.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fFarbKorr Is Nothing Then
                fFarbKorr.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fMacroEditor Is Nothing Then
                fMacroEditor.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fNewStahl Is Nothing Then
                fNewStahl.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fEditUpr Is Nothing Then
                fEditUpr.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fEditFormel Is Nothing Then
                fEditFormel.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fNewBearb Is Nothing Then
                fNewBearb.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fOrgFormel Is Nothing Then
                fOrgFormel.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fNewColor Is Nothing Then
                fNewColor.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fNewStdPara Is Nothing Then
                fNewStdPara.Close()

            End If
        Catch ex As Exception

        End Try
        Try
            If Not fStahlKorr Is Nothing Then
                fStahlKorr.Close()

            End If
        Catch ex As Exception

        End Try

        Try
            connProf.Close()
            connProf = Nothing
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Saving the general settings rereads them all through init.
    ''' </summary>
    Private Sub resSet_SettingsSaved() Handles resSet.SettingsSaved
        Try
            init()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Saving the Bereich settings rebuilds the column grouping.
    ''' </summary>
    Private Sub resSetBereich_SettingsSaved() Handles resSetBereich.SettingsSaved
        Try
            initBereich()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only marks each form as changed; every form has its own Try so one that is missing or closed
    ''' does not block the others.
    ''' </summary>
    Private Sub projSettings_SettingsSaved() Handles projSettings.SettingsSaved
        Try
            Try
                fProfListe.settingsChanged = True
            Catch ex As Exception

            End Try
            Try
                fBearbeitungen.settingsChanged = True
            Catch ex As Exception

            End Try
            Try
                fKopfdaten.settingsChanged = True
            Catch ex As Exception

            End Try

            Try
                fStahlKorr.settingsChanged = True
            Catch ex As Exception

            End Try

            Try
                fFarbKorr.settingsChanged = True
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub
End Class
