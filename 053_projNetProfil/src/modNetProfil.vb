' Shared state and helpers for the profile editor: open forms, OLE DB adapters and datasets,
' database object names, option flags, and functions used across those forms. The existence checks
' run on a background thread with a timeout, and getConnString uses one to validate a database
' file before building a Jet connection string. loadStdPara reopens connProf, fills the standard
' parameter view and then calls loadParameterNamen, which needs colBearbListeFields and
' colNCProgListeFields to be filled first. updateAccess writes single values back through any open
' connection. Most helpers report errors through app, so app must be assigned before they are
' called.
Imports System.IO
Imports System.Data.OleDb
Imports ProjNetMain.clsAppData
Imports System.Threading

Module modNetProfil
    Private m_flagEditOnOff As Boolean

    Friend app As ProjNetMain.clsAppData

    Friend fRefresh As frmRefresh
    Friend appPath As String
    Friend systemPath As String
    Friend winPath As String
    ''' <summary>
    ''' Editing is allowed only when valEditOnOff is above zero and app.isAdmin() returns True; with
    ''' zero or a negative value it is False and app is not consulted.
    ''' </summary>
    Friend ReadOnly Property flagEditOnOff As Boolean
        Get
            If valEditOnOff > 0 Then
                Return (app.isAdmin())
            Else
                Return (False)
            End If
        End Get
    End Property

	Friend fProfListe As frmProfilListe
	Friend fBearbeitungen As frmBearbeitungen
	Friend fKopfdaten As frmKopfdaten
	Friend fStahlKorr As frmStahlKorrektur
	Friend fFarbKorr As frmFarbKorrektur
	Friend fMacroEditor As frmMacroEditor
	Friend fNewStahl As frmNewStahl
	Friend fEditUpr As frmEditUpr
	Friend fEditFormel As frmEditFormel
	Friend fNewBearb As frmNewBearb
	Friend fSaegeKorr As frmSaegeKorr
	Friend fSaegeAnKorr As frmSaegeAnKorr
	Friend fOrgFormel As frmOrgFormel
	Friend fNewColor As frmNewColor
	Friend fNewStdPara As frmNewStdPara

	Friend profilExt As String

	Friend idProfil As String = ""
	Friend downlProfil As String = ""
	Friend idParameter As String = ""

	Friend sProfilListe As String = "ProfilListe"		 'Profilliste (Combo)
	Friend qProfBearb As String = "ProfilBearbeitungsdaten"
	Friend qProfPara As String = "ProfilParameterdaten"
	Friend qFarbKorr As String = "ProfilFarbKorrektur"
	Friend qStahlKorr As String = "ProfilStahldaten"
	Friend qExport As String = "ProfilListeExport"
	''' <summary>
	''' Holds the same table name that loadParameterNamen reads directly.
	''' </summary>
	Friend qInsParam As String = "NC-ParameterNamen"
	Friend qInsBearb As String = "NC-ProgrammeListe"
    Friend qInsHerst As String = "ProfilHersteller"
    Friend adapStdPara As OleDbDataAdapter
    Friend dsStdPara As DataSet
    Friend dvStdPara As DataView
    Friend dsProfilListe As DataSet
	'Profilliste
    Friend adapProfilListe As OleDbDataAdapter
    Friend colProfillisteFields As Collection
    Friend colNCProgListeFields As Collection
    Friend colBearbListeFields As Collection
    Friend dsProfBearb As DataSet
    Friend adapProfBearb As OleDbDataAdapter
    Friend dsProfPara As DataSet
    Friend adapProfPara As OleDbDataAdapter
    Friend dsFarbKorr As DataSet
    Friend adapFarbKorr As OleDbDataAdapter
    Friend dsStahlKorr As DataSet
    Friend adapStahlKorr As OleDbDataAdapter
    Friend fExport As frmExport
    Friend dsExport As DataSet
    Friend adapExport As OleDbDataAdapter
    Friend fInsParamInsBearb As frmInsParam
    Friend fInsParamBearb As frmInsParam
    Friend fInsParamMacro As frmInsParam
    Friend fInsBearb As frmInsBearb
    Friend fInsBearbParam As frmInsBearb
    Friend dsInsParam As DataSet
    Friend adapInsParam As OleDbDataAdapter
    Friend dsInsBearb As DataSet
    Friend adapInsBearb As OleDbDataAdapter

    Friend dsProfBearbeitungen As DataSet
    Friend adapProfBearbeitungen As OleDbDataAdapter
    Friend fGetHersteller As frmGetHersteller
    Friend dsInsHerst As DataSet
    Friend adapInsHerst As OleDbDataAdapter
    Friend cFormel As clsProfilFormeln
    Friend cExport As clsProfilExport
    Friend cDirData As clsDirData


    Friend hasSaegeKorr As Boolean
    Friend hasSaegeAnKorr As Boolean
    Friend fktButtonStyle As Integer = 0
    Friend flagImportDelete As Integer = 1
    Friend flagImportIgnoreError As Integer = 1

    Friend flagProfilKopfLocked As Integer = 1
    Friend flagProfilListeSuche As Integer = 0
    Friend refKopf As Boolean
    Friend refBearb As Boolean
    Friend refListe As Boolean
    ''' <summary>
    ''' Selects the folder layout in getProfPath; only the values 1 to 4 produce a path.
    ''' </summary>
    Friend flagProfilPic As Integer = 1
    Friend flagToolPic As Integer = 3
    Friend flagNCPic As Integer = 3
    Friend toolchar As String = "W"
    Friend externApp As String = ""
    Friend externAppPath As String = ""

    Friend flagImportBNr As Integer = 0
    Friend flagDXFEdit As Integer = 0
    Friend flagBearbFilter As Integer = 0
	Friend dxfProfilFilePath As String = ""
	Friend dxfProfilFehlerhinweis As Integer = 0
	Friend flagFormelEdit As Integer = 0
    Friend flagFormelRuns As Integer = 0

    Friend flagProfilLageStahl As Integer = 0
    Friend flagStahldaten As Integer = 0
    Friend valEditOnOff As Integer = 0
    Friend flagLeaveMenuEsc As Integer = 0
    Friend sortBearb As String = ""
    Friend sortProfilListe As String = ""

    Friend colKopfBereiche As Collection
    Friend colKopfColumnBereich As Collection
    Friend colKopfColumn As Collection
    Friend colKopfColumnTab As Collection
    Friend colNCParaNamen As Collection
    Friend flagRefreshKopfdaten As Boolean
    Friend profDBConnString As String = ""

    Friend flagProfilLagePvc As Int16 = 0

    Friend colExport As Collection
    Friend exportFile As String
    Friend exportCalcFormel As Boolean
    Friend exportExpFormel As Boolean
    Friend exportExpFormelAll As Boolean
    Friend exportExpBearb As Boolean
    Friend exportExpStahl As Boolean
    Friend exportExpFarbe As Boolean

    Friend getHerstellerStr As String

    Friend Const ParaKennbuchstabe As String = "@"
    Friend Const BearbKennbuchstabe As String = "&"
    Friend Const KopfKennbuchstabe As String = "$"

    ''' <summary>
    ''' The formula markers currently hold the same characters as the markers above.
    ''' </summary>
    Friend Const ParaKennbuchstabeFormel As String = "@"
    Friend Const BearbKennbuchstabeFormel As String = "&"
    Friend Const KopfKennbuchstabeFormel As String = "$"

    Friend fCopyBez As String
    Friend fCopyWkz As Integer
    Friend fCopyBnr As Integer
    Friend fCopySpalte As String
    Friend fCopyProfil As String
    Friend fCopyFStat As clsProfilFormeln.enumFormelStatus

	Friend gridHandleLangColAutom As Boolean = True
	Friend infoBild As String = ""
	Friend flagStatusMsg As Integer = 0


	Friend flagFormelToolTip As Boolean = True
	Friend flagFormelCellColor As Boolean = True

	Friend flagDelFormelAfterEdit As Boolean = False

	''' <summary>
	''' Runs Directory.Exists on a separate thread and waits at most timeout milliseconds, so a slow
	''' or unreachable network path cannot block the caller longer than that. The lambda captures
	''' exists, and CheckPathFunction writes into it through ByRef, so the result is visible after
	''' Join. Example: with timeout 3000 and a check that needs 10 seconds, Join returns False, the
	''' thread is aborted and False is returned.
	''' </summary>
	Function PathExists(path As String, timeout As Int32) As Boolean
		Dim exists As Boolean = False
		Try
			'==> ausgelagerte Funktion in Thread starten
			Dim oThread As New Thread(New ThreadStart(Function() CheckPathFunction(path, exists)))
			' A background thread does not keep the process alive if a check is still hanging at
			' exit.
			oThread.IsBackground = True
			oThread.Start()

			'==> timeout-Zeit warten, das Thread beendet
			Dim result As Boolean = oThread.Join(timeout) 'time/gap
			If result = False Then
				'==> Timeout
				oThread.Abort()
			End If
		Catch ex As Exception
		End Try
		' Any exception, including one from Abort, is ignored and leaves exists False.
		Return exists
	End Function

	Function CheckPathFunction(ByVal file As String, ByRef exists As Boolean) As Boolean
		Try
			' Reset first so that a throwing Exists call leaves False behind.
			exists = False
			exists = Directory.Exists(file)
		Catch ex As Exception
		End Try
		'Exceptions will be ignored
		Return exists
	End Function

	''' <summary>
	''' Same timeout pattern as PathExists, but checks for a file with File.Exists.
	''' </summary>
	Function FileExists(file As String, timeout As Int32) As Boolean
		Dim exists As Boolean = False
		Try
			'==> ausgelagerte Funktion in Thread starten
			Dim oThread As New Thread(New ThreadStart(Function() CheckFileFunction(file, exists)))
			oThread.IsBackground = True
			oThread.Start()

			'==> timeout-Zeit warten, das Thread beendet
			Dim result As Boolean = oThread.Join(timeout) 'time/gap
			If result = False Then
				'==> Timeout
				oThread.Abort()
			End If
		Catch ex As Exception
		End Try
		Return exists
	End Function

	Function CheckFileFunction(ByVal file As String, ByRef exists As Boolean) As Boolean
		Try
			exists = False
			exists = System.IO.File.Exists(file)
		Catch ex As Exception
		End Try
		'Exceptions will be ignored
		Return exists
	End Function

	''' <summary>
	''' Text that starts with PROVIDER, ignoring case and surrounding blanks, is returned unchanged
	''' as a full connection string. Anything else is treated as a database file path, checked with
	''' a 3-second timeout and wrapped into a Jet 4.0 OLE DB string. Example: C:\db\p.mdb gives
	''' "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\db\p.mdb;Persist Security Info=False;". A
	''' missing file or an error shows a message and returns an empty string.
	''' </summary>
	Friend Function getConnString(ByVal fileName As String) As String
		Dim ret As String = ""
		Dim s As String = fileName.ToUpper.Trim

		Try
			If s.StartsWith("PROVIDER") Then
				ret = fileName
				If s.Contains("CATALOG") Then
					If s.Contains("SQL") Then
					End If
				End If
			Else
				Try
					If FileExists(fileName, 3000) Then
						ret = "Provider=Microsoft.Jet.OLEDB.4.0;" &
							"Data Source=" & fileName &
							";Persist Security Info=False;"
					Else
						app.msgBoxComm("Error DB-File not found:" & fileName)
						ret = ""
					End If
				Catch ex As Exception
					ret = ""
					app.msgBoxComm(ex, "Error opening DB-File:" & fileName)
				End Try
			End If
		Catch ex As Exception
			ret = ""
			app.msgBoxComm(ex, "Error building connectionstring: ")
		End Try

		Return ret
	End Function

	''' <summary>
	''' Requests a timed save of the formulas only after the last of the three main forms
	''' (Bearbeitungen, ProfListe, Kopfdaten) is hidden. It does nothing while any of them is still
	''' visible or when cFormel was never created.
	''' </summary>
	Friend Sub afterFormClosing()
		Try
			If (cFormel Is Nothing) Then Return
			If Not (fBearbeitungen Is Nothing) Then
				If (fBearbeitungen.Visible) Then Return
			End If
			If Not (fProfListe Is Nothing) Then
				If (fProfListe.Visible) Then Return
			End If
			If Not (fKopfdaten Is Nothing) Then
				If (fKopfdaten.Visible) Then Return
			End If
			If Not (cFormel Is Nothing) Then cFormel.flagTimerSave = True
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Hides the auxiliary dialogs first and the three main forms last. Forms that are Nothing are
	''' skipped. Hide keeps the instances so they can be shown again. An exception stops the
	''' remaining hides without notice.
	''' </summary>
	Friend Sub closeModaleForms()
		Dim frm As Form
		Try
			frm = fOrgFormel
			If (Not (frm) Is Nothing) Then
				If (frm.Visible) Then frm.Hide()
			End If

			frm = fEditFormel
			If (Not (frm) Is Nothing) Then
				If (frm.Visible) Then frm.Hide()
			End If


			frm = fInsParamMacro
			If (Not (frm) Is Nothing) Then
				If (frm.Visible) Then frm.Hide()
			End If

			frm = fInsParamBearb
			If (Not (frm) Is Nothing) Then
				If (frm.Visible) Then frm.Hide()
			End If

			frm = fInsParamInsBearb
			If (Not (frm) Is Nothing) Then
				If (frm.Visible) Then frm.Hide()
			End If

			frm = fInsBearb
			If (Not (frm) Is Nothing) Then
				If (frm.Visible) Then frm.Hide()
			End If

			frm = fInsBearbParam
			If (Not (frm) Is Nothing) Then
				If (frm.Visible) Then frm.Hide()
			End If

			frm = fGetHersteller
			If (Not (frm) Is Nothing) Then
				If (frm.Visible) Then frm.Hide()
			End If

			frm = fMacroEditor
			If (Not (frm) Is Nothing) Then
				If (frm.Visible) Then frm.Hide()
			End If

			frm = fFarbKorr
			If (Not (frm) Is Nothing) Then
				If (frm.Visible) Then frm.Hide()
			End If

			frm = fStahlKorr
			If (Not (frm) Is Nothing) Then
				If (frm.Visible) Then frm.Hide()
			End If

			frm = fBearbeitungen
			If (Not (frm) Is Nothing) Then
				If (frm.Visible) Then frm.Hide()
			End If

			frm = fProfListe
			If (Not (frm) Is Nothing) Then
				If (frm.Visible) Then frm.Hide()
			End If

			frm = fKopfdaten
			If (Not (frm) Is Nothing) Then
				If (frm.Visible) Then frm.Hide()
			End If
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Saves the formulas and then, if a profile name is pending in downlProfil, writes it to
	''' .EditProfilName on the PLC.
	''' </summary>
	Friend Sub editDone()
		Try
			If Not (cFormel Is Nothing) Then cFormel.save(False, False)
		Catch ex As Exception
			' A failed save clears the pending name, so no download is triggered for unsaved data.
			downlProfil = ""
		End Try
		Try
			If downlProfil <> "" Then
				app.WriteToPLC(".EditProfilName", downlProfil, True) ' Download of Profilfile !!
			End If
		Catch ex As Exception

		End Try
		' Always cleared, so the next edit session starts with no pending download.
		downlProfil = ""
	End Sub
    Friend Function updateAccess(ByVal conn As OleDbConnection,
                                    ByVal table As String, ByVal where As String,
                                   ByVal Column As String, ByVal val As String,
                                   Optional ByVal profil As String = "") As Boolean

        Dim sqlStr As String = ""
        Dim comm As System.Data.OleDb.OleDbCommand
        Dim i As Integer = 0
        Dim ok As Boolean = False
        Dim done As Boolean = True

        ' An open failure is only reported; the next block tries to open again before executing.
        Try
            If conn.State <> ConnectionState.Open Then conn.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

        Try

            sqlStr = "Update " & table &
                " Set " & Column & "=?" &
                " Where " & where
            If conn.State <> ConnectionState.Open Then conn.Open()
            comm = New System.Data.OleDb.OleDbCommand(sqlStr, conn)
            ' Nothing is sent as an empty string on this first attempt.
            comm.Parameters.AddWithValue("@val", If(val, ""))
            i = comm.ExecuteNonQuery()

        Catch ex As Exception

            ' If the string parameter is rejected, the value is retried as a typed value: a number
            ' parsed with invariant culture ("1.5" becomes 1.5 on any locale), a Boolean ("true"),
            ' or DBNull for the text Null in any case with surrounding blanks. Text matching none
            ' of these gets no retry.
            Try
                Try
                    Dim num As Double
                    Dim flag As Boolean
                    Dim typedVal As Object = Nothing
                    If Double.TryParse(val, System.Globalization.NumberStyles.Float,
                                       System.Globalization.CultureInfo.InvariantCulture, num) Then
                        typedVal = num
                    ElseIf Boolean.TryParse(val, flag) Then
                        typedVal = flag
                    ElseIf val IsNot Nothing AndAlso String.Equals(val.Trim, "Null", StringComparison.OrdinalIgnoreCase) Then
                        typedVal = DBNull.Value
                    End If
                    If typedVal IsNot Nothing Then
                        sqlStr = "Update " & table &
                            " Set " & Column & "=?" &
                            " Where " & where
                        If conn.State <> ConnectionState.Open Then conn.Open()
                        comm = New System.Data.OleDb.OleDbCommand(sqlStr, conn)
                        comm.Parameters.AddWithValue("@val", typedVal)
                        i = comm.ExecuteNonQuery()
                    End If

                Catch ex2 As Exception

                End Try
            Catch ex2 As Exception

            End Try

        End Try
        Try
            ' i stays 0 when both attempts fail, so the result is False.
            If i <> 1 Then
                done = False
            End If
            ' With flagStatusMsg above zero, every call shows the row count and SQL text.
            If flagStatusMsg > 0 Then
                app.msgBoxComm(i & " Update : " & sqlStr, False, True)
            End If
        Catch ex As Exception

        End Try

        Return done
    End Function

    ''' <summary>
    ''' Builds the path for flagProfilPic: 4 gives externApp\Profile[\Hersteller]\name, 3 gives
    ''' externApp\Profile\name\name, 2 gives appPath\Bilder\Profile\name\name, 1 gives
    ''' appPath\Bilder\Profile\name. Example: flag 1, appPath C:\App and name P100 give
    ''' C:\App\Bilder\Profile\P100 followed by profilExt. profHersteller is used only by mode 4. Any
    ''' other flag leaves f empty, so the result is profilExt alone or an empty string.
    ''' </summary>
    Friend Function getProfPath(profName As String, Optional profHersteller As String = "", _
								Optional ByVal withExtension As Boolean = True) As String
		Dim ret As String = ""
		Try
			Dim fdir As String
			Dim f As String = ""
			If (flagProfilPic = 4) Then
				If profHersteller <> "" Then
					fdir = externApp & "\Profile\" & profHersteller
				Else
					fdir = externApp & "\Profile"
				End If
				f = fdir & "\" & profName
			End If
			If flagProfilPic = 3 Then
				fdir = externApp & "\Profile\" & profName
				f = fdir & "\" & profName
			End If
			If flagProfilPic = 2 Then
				fdir = appPath & "\Bilder\Profile\" & profName
				f = fdir & "\" & profName
			End If
			If flagProfilPic = 1 Then
				fdir = appPath & "\Bilder\Profile"
				f = fdir & "\" & profName
			End If

			If withExtension Then
				ret = f & profilExt
			Else
				ret = f
			End If
		Catch ex As Exception

		End Try

		Return ret
	End Function

	Friend Sub loadStdPara()
		Try
			' Closed and reopened so the load starts on a fresh connection.
			If (connProf.State = ConnectionState.Open) Then connProf.Close()
			connProf.Open()
		Catch ex As Exception
			app.msgBoxComm(ex)
		End Try
		Try
			Dim sqlStr As String = ""
			sqlStr = "SELECT * FROM [NC-StdParameter];"
			' Fills table Std of a new dataset; a failed fill leaves the adapter, dataset or view
			' partly replaced without a message.
			adapStdPara = New OleDbDataAdapter(sqlStr, connProf)
			adapStdPara.AcceptChangesDuringUpdate = True
			adapStdPara.AcceptChangesDuringFill = True
			dsStdPara = New DataSet("Std")
			adapStdPara.Fill(dsStdPara, "Std")
			dvStdPara = dsStdPara.Tables("Std").DefaultView
			' Sorting on IDBearbeitung lets callers use Find and FindRows on that column of
			' dvStdPara.
			dvStdPara.Sort = "IDBearbeitung"
		Catch ex As Exception

		End Try
		Try
			loadParameterNamen()
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Rebuilds colNCParaNamen with the original spelling as value and the upper-case name as key.
	''' Names already present as keys in colBearbListeFields or colNCProgListeFields are left out,
	''' so both collections must be filled before this runs.
	''' </summary>
	Friend Sub loadParameterNamen()
		Try
			If (connProf.State <> ConnectionState.Open) Then connProf.Open()
		Catch ex As Exception

		End Try

		Try
			colNCParaNamen = New Collection
			Dim sqlStr As String = "Select * from [NC-ParameterNamen]"
			Dim cmd As New OleDbCommand(sqlStr, connProf)
			Dim rd As OleDbDataReader = cmd.ExecuteReader()
			If (rd.HasRows) Then
				While rd.Read
					Try
						sqlStr = rd("ParameterName").ToString
						If Not (colBearbListeFields.Contains(sqlStr.ToUpper)) Then
							If Not (colNCProgListeFields.Contains(sqlStr.ToUpper)) Then
								' A name that repeats, in any case, throws on Add. The catch shows
								' a message and keeps the first entry.
								colNCParaNamen.Add(sqlStr, sqlStr.ToUpper)
							End If
						End If
					Catch ex As Exception
						app.msgBoxComm(ex, "Doppelte ParameterNamen gefunden ! " & sqlStr)
					End Try
				End While
			End If
			rd.Close()
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Returns myInp.ret only when myInp.ok is True and an empty string otherwise, so the caller
	''' cannot tell an empty entry from an unconfirmed one. Exceptions also yield an empty string.
	''' </summary>
	Friend Function myInputBox(ByVal parent As Form, ByVal prompt As String, Optional ByVal defValue As String = "") As String
		Dim ret As String = ""
		Try
			Dim myInp As New frmInputBox(parent, prompt, defValue)
			If (myInp.ok) Then
				ret = myInp.ret
			End If
		Catch ex As Exception

		End Try
		Return ret
	End Function

	''' <summary>
	''' Makes filter text literal inside a RowFilter Like pattern: quotes are doubled and the
	''' characters *, %, [ and ] are enclosed in brackets.
	''' </summary>
	Friend Function escapeLikeValue(ByVal s As String) As String
		Dim sb As New System.Text.StringBuilder
		For Each c As Char In s
			' Example: 50%'x becomes 50[%]''x.
			Select Case c
				Case "'"c
					sb.Append("''")
				Case "*"c, "%"c, "["c, "]"c
					sb.Append("[").Append(c).Append("]")
				Case Else
					sb.Append(c)
			End Select
		Next
		Return sb.ToString
	End Function

	''' <summary>
	''' Asks app for the image with an empty second argument; any exception yields Nothing, so
	''' callers must handle Nothing.
	''' </summary>
	Friend Function getImageDef(key As String) As Image
		Dim bmp As Image = Nothing
		Try
			bmp = app.getImageDef(key, "")
		Catch ex As Exception
			bmp = Nothing
		End Try
		Return bmp
	End Function

End Module
