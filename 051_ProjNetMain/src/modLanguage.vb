' Handles the user-interface language and text encoding. changeLanguage turns a language name into
' an enumLanguageID through getLangID and checks that resources exist for it. It then refreshes
' all screens, writes machine data and PLC info, saves the choice for the user, raises the console
' change event and writes HMI info, advancing an optional progress bar before each step.
' getLangStr maps ids back to names, and isLangColumn picks the columns whose text is translated.
' writeLoc and readLoc convert strings to and from the UTF-7 or UTF-8 form chosen by flagUTF7Loc,
' and decodePLCString puts German letters back into PLC text.
Imports ProjNetMain.clsConnBuilder

Module modLanguage
    '
    Friend WithEvents cGenResource As clsGenResource
    ''' <summary>
    ''' Name and id of the current language; changeLanguage sets both together, and only when
    ''' resources for the language exist.
    ''' </summary>
    Friend aktLanguageStr As String
    Friend aktLanguage As enumLanguageID
    '
    Friend Function changeLanguage(ByVal langStr As String, Optional ByRef progressBar As ProgressBar = Nothing) As Long
        '
        changeLanguage = 1 ' Switch language code....
        '
        Try
            '
            Dim newLangID As enumLanguageID
            '
            newLangID = getLangID(langStr)
            '
            Select Case langStr
                ' An empty name returns at once, before any progress display or write;
                ' changeLanguage returns the 1 set at its start on this path and on every other.
                Case ""
                    Exit Function
                Case Else
                    '
                    ' Now change GUI refresh and write to PLC
                    '
                    ' Langugae change requested
                    '
                    If progressBar IsNot Nothing Then setLoadingInfo(True, progressBar, 3)
                    '
                    If res.langImplemeted(langStr) Then
                        ' getLangStr takes newLangID by reference and turns LG_German into
                        ' LG_Neutral. So from here on the saved id and the change event carry
                        ' LG_Neutral for German, while aktLanguage keeps LG_German.
                        aktLanguage = newLangID
                        aktLanguageStr = getLangStr(newLangID, True)
                        '
                        ' there is resources for the required language so change reource 
                        ' now change resource classes, refresh screens and write into PLC system..
                        showLoadingInfo(progressBar)
                        ' Each step has its own Try, so an exception in one step does not skip the
                        ' later writes and progress updates.
                        Try
                            res.refreshAllScreens(progressBar)
                        Catch ex As Exception
                            '   Don´t display any error msg
                        End Try
                        '
                        Try
                            showLoadingInfo(progressBar)
                            cWriteMaschdat.writeMaschdat(cConnData.dataSet, True)
                        Catch ex As Exception
                            '
                        End Try
                        '
                        Try
                            showLoadingInfo(progressBar)
                            connectPLCError() ' Write PLC info..
                        Catch ex As Exception
                            '
                        End Try

                        Try
                            showLoadingInfo(progressBar)
                            cUser.saveAktLanguage(CInt(newLangID)) ' Write language id
                        Catch ex As Exception
                            '
                        End Try

                        '
                        Try
                            ' inform console structure of language change
                            showLoadingInfo(progressBar)
                            cBuild.fireChangeLanguage(newLangID, langStr)
                        Catch ex As Exception
                            '
                        End Try
                        '
                        Try
                            ' HMI Info write, write the language code !
                            showLoadingInfo(progressBar)
                            cUser.writeHMIInfo()
                        Catch ex As Exception
                            '
                            '
                        End Try
                        showLoadingInfo(progressBar) '8
                        '
                    Else
                        '   Language not implemeted.
                        cLog.msgBoxComm("Language :" & langStr & " not implemented !", enumLogEntry.SystemLog, EventLogEntryType.Error, 0, True, True)
                    End If
                    ' The bar is switched off on both the implemented and the not-implemented
                    ' path.
                    If progressBar IsNot Nothing Then setLoadingInfo(False, progressBar, 3)

            End Select
            '
        Catch ex As Exception
            '
        End Try
        '
    End Function
    '
    Friend Function getLangID(ByVal lStr As String) As enumLanguageID
        '
        Try
            '
            getLangID = enumLanguageID.LG_Neutral
            '
            lStr = lStr.ToUpper
            '
            Dim strLang As String
            '
            ' Look if not delimetered itself with differing number....
            Dim langList() As String = [Enum].GetNames(GetType(enumLanguageID))
            '
            For Each strLang In langList
                ' Each enum name loses its first three characters before the test, so LG_German
                ' becomes GERMAN, and an input such as "German (DE)" yields LG_German. Names are
                ' tried in declaration order, and the first hit wins.
                If lStr.Contains(strLang.ToUpper.Substring(3)) Then ' was 3 (sonst wird " " mit vergeliche)
                    Try
                        getLangID = CType([Enum].Parse(GetType(enumLanguageID), strLang), enumLanguageID)
                        Exit Function
                    Catch ex As Exception
                        '
                    End Try
                End If
            Next
            ' "ENGLISCH" does not contain "ENGLISH" (a C sits between S and H), so this spelling
            ' needs its own check. Any other unmatched input, and any input that throws, such as
            ' Nothing, returns the LG_Neutral set at the start.
            If lStr.Contains("ENGLISCH") Then Return enumLanguageID.LG_English
        Catch ex As Exception
            '
        End Try

    End Function
    '
    ' Will change the "aktual" languageId to its string representation
    ' and othewise
    '
    Friend Function getLangStr(ByRef langId As enumLanguageID, Optional ByVal msg As Boolean = False) As String
        '
        Dim langName As String
        Dim curLangId As enumLanguageID
        Try
            '
            curLangId = langId
            '
            Select Case curLangId
                ' Neutral and German both give "German" and hand LG_Neutral back through the ByRef
                ' parameter, so callers always see German stored as Neutral.
                Case enumLanguageID.LG_Neutral, enumLanguageID.LG_German
                    getLangStr = enumLanguageID.LG_German.ToString.Substring(3)
                    langId = enumLanguageID.LG_Neutral
                    Exit Function
                Case Else
                    curLangId = CType([Enum].Parse(GetType(enumLanguageID), curLangId), enumLanguageID)
                    langName = curLangId.ToString.Substring(3)
            End Select
            '
        Catch ex As Exception
            '
            If msg Then cLog.msgBoxComm(ex, "Aktual languageId:" & CStr(langId) & " not implemeted !", True)
            ' Any exception in the parse or the name step ends here: the result falls back to
            ' "German" with LG_Neutral, and a message is shown only when msg is True.
            curLangId = enumLanguageID.LG_Neutral
            langName = "German"
            '
        End Try
        getLangStr = langName
        ' The id, possibly changed in the catch, is written back to the caller's variable.
        langId = curLangId
    End Function
    '
    ' this function will look if a column requires a language change on display...
    '
    Friend Function isLangColumn(ByVal col As String) As Boolean
        '
        Try
            '
            Select Case col
                ' Both spellings of Erklärung are listed; any other column name leaves the default
                ' False.
                Case "Bezeichnung", "Bemerkung", "Meldetext", "Funktion", "Erklaerung", "Erklärung", "Dim", "Zusatzbemerkung"
                    isLangColumn = True
            End Select
            '
        Catch ex As Exception
            '
            isLangColumn = False
            '
        End Try
        '
    End Function
    '
    Private Sub cGenResource_done() Handles cGenResource.done
        '
        Try
            '
            cGenResource.close()
            ' Setting the WithEvents field to Nothing also detaches this handler before the
            ' resource database is saved.
            cGenResource = Nothing
            '
            res.saveResourceDB(False)
            '
            '
        Catch ex As Exception
            '
        End Try
    End Sub
    '
    ' decode a string if the language needs UTF7 or UTF8 decoding
    '
    Friend Function writeLoc(ByVal str As String) As String
        '
        '
        If flagUTF7Loc = 0 Then Return str
        '
        Try
            '
            Dim Unicode() As Byte
            ' Set first, so a failing conversion still returns the input unchanged; flag 0 has
            ' already returned it untouched.
            writeLoc = str
            '
            Select Case flagUTF7Loc
                ' Flag 1, and every value other than 0 and 2, uses UTF-7; flag 2 uses UTF-8.
                Case 1 ' UTF 7
                    ' unicode
                    Unicode = System.Text.Encoding.UTF7.GetBytes(str)
                    writeLoc = System.Text.Encoding.Default.GetString(Unicode)
                    '
                Case 2 ' UTF8
                    ' The UTF-8 bytes are read back as characters of the system default code page;
                    ' on Windows-1252, for example, "ü" (bytes C3 BC) becomes "Ã¼", which readLoc
                    ' turns back.
                    Unicode = System.Text.Encoding.UTF8.GetBytes(str)
                    writeLoc = System.Text.Encoding.Default.GetString(Unicode)
                Case Else ' UTF 7
                    ' unicode
                    Unicode = System.Text.Encoding.UTF7.GetBytes(str)
                    writeLoc = System.Text.Encoding.Default.GetString(Unicode)
            End Select
            '
        Catch ex As Exception
            '
        End Try
    End Function
    '
    Friend Function readLoc(ByVal str As String) As String
        '
        ' Chg 07.04.'12
        '
        Dim Unicode() As Byte
        '
        ' Chg 21.02.14: read if there is either level info, if not
        ' return without any conversion of the string !
        '
        readLoc = str
        '
        If flagUTF7Loc = 0 Then Return str
        '
        Try
            '
            Select Case flagUTF7Loc
                Case 1 ' UTF 7
                    ' Reverses writeLoc: the string goes back into default-code-page bytes, and
                    ' those are decoded as UTF-7, or as UTF-8 for flag 2; with flag 2 on
                    ' Windows-1252, "Ã¼" returns to "ü". A failure leaves the input as the result.
                    Unicode = System.Text.Encoding.Default.GetBytes(str)
                    readLoc = System.Text.Encoding.UTF7.GetString(Unicode)
                Case 2 ' UTF8
                    Unicode = System.Text.Encoding.Default.GetBytes(str)
                    readLoc = System.Text.Encoding.UTF8.GetString(Unicode)
                Case Else ' UTF 7
                    ' unicodde bytes in ascii bytes
                    Unicode = System.Text.Encoding.Default.GetBytes(str)
                    readLoc = System.Text.Encoding.UTF7.GetString(Unicode)
            End Select
            '
        Catch ex As Exception
            '
        End Try
        '
    End Function
    '
    Friend Function decodePLCString(ByVal str As String) As String
        '
        Try
            '
            str = str.Replace("ь", "ü")
            ' Each Cyrillic letter in these replacements has the same byte value in Windows-1251
            ' as its German letter has in Windows-1252 (д and ä are both 0xE4, ь and ü both 0xFC),
            ' so it is swapped for that letter.
            str = str.Replace("д", "ä")
            str = str.Replace("ц", "ö")
            '
            str = str.Replace("Ь", "Ü")
            str = str.Replace("Д", "Ä")
            str = str.Replace("Ц", "Ö")
            '
            str = str.Replace("Я", "ß")
            '
        Catch ex As Exception
            '
        End Try

        ' A Nothing input makes Replace throw into the empty catch, so Nothing is returned.
        Return str
    End Function

    '   operations with progressbar straps
    ' baseSteps is numbers of steps to display progress, is given by command
    '
    Public Sub setLoadingInfo(ByVal switchOn As Boolean, ByRef pBarLoading As ProgressBar, ByVal baseSteps As Integer)
        '
        '   override in clsMDIform !
        '
        Try
            '
            If pBarLoading Is Nothing Then Exit Sub
            '
            If switchOn Then
                '
                ShowProgressBar(pBarLoading, True, True, 100, baseSteps, False)
                '
            Else
                '   Turn off
                ShowProgressBar(pBarLoading, False, False, 100, 1, False)
                '
            End If
        Catch ex As Exception
            '
        End Try
        '
    End Sub
    '   shows loading info on screen
    Public Sub showLoadingInfo(ByRef pBarLoading As ProgressBar)
        '
        Try
            '
            If pBarLoading Is Nothing Then Exit Sub
            '
            ShowProgressBar(pBarLoading, True, False, 100, 1, False)
            '
        Catch ex As Exception
            '
        End Try
        '
    End Sub


End Module
