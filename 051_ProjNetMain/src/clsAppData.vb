Option Explicit On
Imports projStyleIcons
Imports projStyleIcons.StyleIcons

Public Class clsAppData
    Dim resName As String = ""


    ''' <summary>  constructor  </summary>
    Public Sub New()
        Try
            resName = getCallingModul()
        Catch ex As Exception
            resName = ""
            'nur kein Absturz
        End Try
        Try
            If cBuild Is Nothing Then
                If cLog Is Nothing Then cLog = New clsLogdatei
                cLog.msgBoxComm("Error: Connbuilder Class not found! Please Generate ConnBuilder Class first!")
            End If
        Catch ex As Exception
            'nur kein Absturz
        End Try
    End Sub

    ''' <summary>  constructor </summary>
    ''' <param name="resourceName">modul / classname</param>
    ''' 
    Public Sub New(resourceName As String)
        Try
            resName = resourceName
        Catch ex As Exception
            resName = ""
        End Try
        Try
            If cBuild Is Nothing Then
                If cLog Is Nothing Then cLog = New clsLogdatei
                cLog.msgBoxComm("Error: Connbuilder Class not found! Please Generate ConnBuilder Class first!")

            End If
        Catch ex As Exception
            'nur kein Absturz
        End Try
    End Sub

    Public Function ConnBuilder() As clsConnBuilder
        Return cBuild
    End Function

    Public Function getFkt() As String
        Dim ret As String = ""
        Try
            For Each fkt As userFktData In res.colFktList
                ret &= fkt.FuncName & "~" & fkt.SubFuncName & vbCrLf
            Next
        Catch ex As Exception
            'display error
        End Try
        Return ret
    End Function

    Public Function getImageDef(key As String, Optional reference As String = "") As Image
        Try
            Return modPublic.getImageDef(key, reference)
        Catch ex As Exception
            'nur kein Absturz
            Return Nothing
        End Try
    End Function
    Friend Function getImageDef(imgName As DefIconNames, Optional iconSize As Integer = -1) As Image
        Dim bmp As Image = Nothing
        Try
            bmp = cBuild.StyleIcons.GetImageFromStyleImageList(Me.fktButtonStyle, imgName, iconSize)
        Catch
        End Try
        Return bmp
    End Function
    Friend Function getImageDef(imgName As String, iconSize As Integer) As Image
        Dim bmp As Image = Nothing
        Try
            bmp = cBuild.StyleIcons.GetImageFromStyleImageList(Me.fktButtonStyle, imgName, iconSize)
        Catch
        End Try
        Return bmp
    End Function
    ''' <summary>gibt ein Image (bmp) aus dem StyleImageList zurück, oder allenfalls ein default image, wenn die angegebene id nicht gefunden wird</summary>
    ''' <param name="baseImageID">id to look for</param>
    ''' <param name="baseImageSize">id to look for (not yet used)</param>
    Public Function GetImageFromStyleImageList(baseImageID As StyleIcons.DefIconNames, Optional baseImageSize As Integer = -1) As Image
        Dim bmp As Image = Nothing
        Try
            bmp = cBuild.StyleIcons.GetImageFromStyleImageList(Me.fktButtonStyle, baseImageID, baseImageSize)
        Catch
        End Try
        Return bmp       'Bitmap of the Requested style
    End Function
    ''' <summary>gibt ein Image (bmp) aus dem StyleImageList zurück, oder allenfalls ein default image, wenn die angegebene id nicht gefunden wird</summary>
    ''' <param name="baseImageName">bild to look for depends on fktButtonStyle</param>
    ''' <param name="baseImageSize">size of image (not yet used)</param>
    Public Function GetImageFromStyleImageList(baseImageName As String, Optional baseImageSize As Integer = -1) As Image
        Dim bmp As Image = Nothing
        Try
            bmp = cBuild.StyleIcons.GetImageFromStyleImageList(Me.fktButtonStyle, baseImageName, baseImageSize)
        Catch
        End Try
        Return bmp          'Bitmap of the Requested style
    End Function

    ''' <summary>gibt ein Icon aus dem StyleImageList zurück, oder allenfalls ein default icon, wenn die angegebene id nicht gefunden wird</summary>
    ''' <param name="baseImageID">id to look for</param>
    ''' <param name="baseImageSize">id to look for (not yet used)</param>
    Public Function GetIconFromStyleImageList(baseImageID As DefIconNames, Optional baseImageSize As Integer = -1) As Icon
        Dim ico As Icon = Nothing
        Try
            ico = cBuild.StyleIcons.GetIconFromStyleImageList(Me.fktButtonStyle, baseImageID, baseImageSize)
        Catch
        End Try
        Return ico          'Icon of the Requested style
    End Function

    ''' <summary>Scale oBitmap to maxWidth,maxHeight</summary>
    ''' <param name="oBitmap">  Image to Scale       </param>
    ''' <param name="bStretch">Stretch to file into maxWidth,maxHeight (width,height can change)</param>
    ''' <returns>Bitmap Image or Nothing if Error</returns>
    Public Function ScalImageSize(ByVal oBitmap As Image, ByVal maxWidth As Integer, ByVal maxHeight As Integer, Optional bStretch As Boolean = False) As Image
        Try
            Return cBuild.StyleIcons.ImageScalToSize(oBitmap, maxWidth, maxHeight, bStretch)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>Write Coresponding Image ref in ctrl(?).Tag</summary>
    ''' <param name="ctrl">             where to write                                                        </param>
    ''' <param name="baseImageID">      ID to look for                                                        </param>
    ''' <param name="imageBaseSize">    ID to look for  (not used yet)                                        </param>
    ''' <remarks>          </remarks>
    Public Sub WriteStyleIconInfoToCtrlTag(ByRef ctrl As ToolStripMenuItem, ByVal baseImageID As StyleIcons.DefIconNames, Optional ByVal imageBaseSize As Integer = -1)
        Dim newTag As clsMenuTag = New clsMenuTag

        Try
            newTag.ImageBaseID = baseImageID
            newTag.ImageIconSize = imageBaseSize

            If (ctrl.Image Is Nothing) Then
                Try
                    ctrl.Image = Me.getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)

                    ctrl.Image.Tag = newTag.ImageBaseID
                Catch
                    'Error
                    'nur kein Absturz
                End Try
            Else
                If ctrl.Image.Tag IsNot Nothing Then
                    Try
                        ctrl.Image = Me.getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)

                        ctrl.Image.Tag = newTag.ImageBaseID
                    Catch
                        'Error
                        'nur kein Absturz
                    End Try
                End If
            End If               ' if icon created from scalling an Image, the tag of the scalled icon is loaded with newTag.ImageBaseID
            ctrl.Tag = newTag
        Catch
            'Error
            'nur kein Absturz
        End Try
    End Sub

    ''' <summary>Write Coresponding Image ref in ctrl(?).Tag</summary>
    ''' <param name="ctrl">             where to write                                                        </param>
    ''' <param name="baseImageID">      ID to look for                                                        </param>
    ''' <param name="imageBaseSize">    ID to look for  (not used yet)                                        </param>
    ''' <remarks>          </remarks>
    Public Sub WriteStyleIconInfoToCtrlTag(ByRef ctrl As ToolStripStatusLabel, ByVal baseImageID As StyleIcons.DefIconNames, Optional ByVal imageBaseSize As Integer = -1)
        Dim newTag As clsMenuTag = New clsMenuTag

        Try
            newTag.ImageBaseID = baseImageID
            newTag.ImageIconSize = imageBaseSize

            If (ctrl.Image Is Nothing) Then
                Try
                    ctrl.Image = Me.getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)

                    ctrl.Image.Tag = newTag.ImageBaseID
                Catch
                    'Error
                    'nur kein Absturz
                End Try
            Else
                If ctrl.Image.Tag IsNot Nothing Then
                    Try
                        ctrl.Image = Me.getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                        ctrl.Image.Tag = newTag.ImageBaseID
                    Catch
                        'Error
                        'nur kein Absturz
                    End Try
                End If
            End If               ' if icon created from scalling an Image, the tag of the scalled icon is loaded with newTag.ImageBaseID
            ctrl.Tag = newTag
        Catch
            'Error
        End Try
    End Sub
    ''' <summary>Write Coresponding Image ref in ctrl(?).Tag</summary>
    ''' <param name="ctrl">             where to write                                                        </param>
    ''' <param name="baseImageID">      ID to look for                                                        </param>
    ''' <param name="imageBaseSize">    ID to look for  (not used yet)                                        </param>
    ''' <remarks>          </remarks>
    Public Sub WriteStyleIconInfoToCtrlTag(ByRef ctrl As ToolStripLabel, ByVal baseImageID As StyleIcons.DefIconNames, Optional ByVal imageBaseSize As Integer = -1)
        Dim newTag As clsMenuTag = New clsMenuTag

        Try
            newTag.ImageBaseID = baseImageID
            newTag.ImageIconSize = imageBaseSize

            If (ctrl.Image Is Nothing) Then
                ctrl.Image = Me.getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)

                ctrl.Image.Tag = newTag.ImageBaseID
            Else
                If ctrl.Image.Tag IsNot Nothing Then
                    ctrl.Image = Me.getImageDef(newTag.ImageBaseID, newTag.ImageIconSize)
                    ctrl.Image.Tag = newTag.ImageBaseID
                End If
            End If               ' if icon created from scalling an Image, the tag of the scalled icon is loaded with newTag.ImageBaseID
            ctrl.Tag = newTag
        Catch
            'Error
        End Try
    End Sub

    Public Sub resizeFrm(frm As Form)
        Try
            cBuild.resizeFrm(frm)
        Catch ex As Exception
            'Error
        End Try
    End Sub

    Public Sub getUser(ByRef userName As String, ByRef UserRights As clsConnBuilder.enumUserRights, ByRef language As clsConnBuilder.enumLanguageID, ByRef hideSystem As Integer)
        Try
            userName = cUser.currentUser
            UserRights = CType(cUser.currentMember, Integer)
            language = cUser.currentLanguage
            hideSystem = cUser.currentHideSystem
        Catch ex As Exception
            'Error
            'handling
            'log
        End Try
    End Sub

    Public Function isAdmin() As Boolean
        Dim ret As Boolean = False
        Try
            ret = cUser.isAdmin
        Catch ex As Exception

        End Try
        Return ret
    End Function

    Public Function isOffice() As Boolean
        Dim ret As Boolean = False
        Try
            ret = office
        Catch ex As Exception

        End Try
        Return ret
    End Function

    Public ReadOnly Property isResourceEditAktiv() As Boolean
        Get
            Dim ret As Boolean = False
            Try
                ret = res.isEditMode
            Catch ex As Exception

            End Try
            Return ret
        End Get
    End Property

    ''' <summary>Der User ist berechtigt das History auch schon vorab ein oder auszuschalten.
    ''' Über SetFirstChangeLogOnOff kann dies gemacht werden.
    ''' </summary>
    Public Property firstChangeLogOnOff() As Boolean
        Get
            Dim ret As Boolean = True  'wie bisher History immer ein ausser explizit ausschalten 
            Try
                ret = cLog.firstChangeLogOnOff   'Get Methode aufrufen
            Catch ex As Exception
                'Error
                'handling
                'log
            End Try
            Return ret
        End Get
        Set(value As Boolean)
            Try
                cLog.firstChangeLogOnOff = value
            Catch ex As Exception
                'Error
                'handling
                'log
            End Try
        End Set
    End Property
    Public Sub getUser(ByRef userName As String)
        Try
            userName = cUser.currentUser
        Catch ex As Exception
            'Error
            'handling
            'log
        End Try
    End Sub
    Public Sub getUser(ByRef userName As String, ByRef UserRights As clsConnBuilder.enumUserRights)
        Try
            userName = cUser.currentUser
            UserRights = CType(cUser.currentMember, Integer)
        Catch ex As Exception
            'Error
            'handling
            'log
        End Try
    End Sub
    Public Sub getUser(ByRef UserRights As clsConnBuilder.enumUserRights)
        Try
            UserRights = CType(cUser.currentMember, Integer)
        Catch ex As Exception
            'Error
            'handling
            'log
        End Try
    End Sub

    Public Function getCurrendUserName() As String        'wird von espalt benötigt
        Dim userName As String = ""
        Try
            userName = cUser.currentUser
        Catch ex As Exception
            'handling 
            'log

        End Try
        Return userName
    End Function

    Public Function getCurrendLangId() As clsConnBuilder.enumLanguageID

        Dim retId As clsConnBuilder.enumLanguageID = clsConnBuilder.enumLanguageID.LG_German

        Try   'aktLanguage 
            If aktLanguage <> clsConnBuilder.enumLanguageID.LG_NONE And aktLanguage <> 0 Then
                retId = aktLanguage
            End If

        Catch ex As Exception
            'handling 
            'log

        End Try
        Return retId
    End Function

    Public Function getCurrendLangString() As String

        Dim retStr As String = "German"

        Try
            If aktLanguage <> clsConnBuilder.enumLanguageID.LG_NONE And aktLanguage <> 0 Then
                retStr = aktLanguageStr
            End If
        Catch ex As Exception
            'handling 
            'log

        End Try
        Return retStr
    End Function

    ''' <summary>Retrun collection that cntains all language strings used in  aktLanguage </summary>
    Public Function getCurrendLangStrings() As Collection
        Dim colStr As Collection = Nothing
        Try
            colStr = colLangStr
        Catch ex As Exception
            'handling 
            'log

        End Try
        If colStr Is Nothing Then colStr = New Collection
        Return colStr
    End Function

    ''' <summary>Get the number of the current shift. Else return 0</summary>
    Public Function getCurrendShiftNr() As Integer

        Dim retNr As Integer = 0

        Try
            retNr = cUser.currendShiftNo
        Catch ex As Exception
            'handling 
            'log

        End Try
        Return retNr
    End Function
    '
    ''' <summary>Flag from UserTable if Resize of Screen is allowed or not</summary>
    ReadOnly Property LockResize() As Integer
        Get
            Try
                Return cUser.currentLockResize
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>Handle resize and show form</summary>
    Public Sub showFrm(frm As Form, Optional opt As String = "")
        Try
            cBuild.showFrm(frm, opt)

        Catch ex As Exception
            'display error
        End Try
    End Sub

    ''' <summary>Set the number of the current shift</summary>
    Public Function setCurrendShiftNr(ByVal shiftNo As Integer) As Integer
        Dim retNr As Integer = 0

        Try
            cUser.currendShiftNo = shiftNo
            retNr = cUser.currendShiftNo
        Catch ex As Exception
            'handling 
            'log

        End Try
        Return retNr
    End Function

    Public Function handleFkt(fkt As String) As Long
        Dim ret As Long = 0
        Dim tmp As String = ""
        Try
            Dim subFkt As String()
            Dim newFkt As New clsFormRes.evUserFktArgs
            subFkt = fkt.Split("~"c)         'avoid ~ in fkt names
            newFkt.fktName = Replace(subFkt(0), "System-", "")
            If subFkt.GetUpperBound(0) > 0 Then
                newFkt.subFktName = subFkt(1)
            End If
            If subFkt.GetUpperBound(0) > 1 Then
                newFkt.path = subFkt(2)
            End If
            If subFkt.GetUpperBound(0) > 2 Then
                newFkt.parameter = subFkt(3)
            End If

            newFkt.buttonUp = True   'handle Button Up as default
            newFkt.doResize = True
            res.fireFktButtonEvent(newFkt)
        Catch ex As Exception

        End Try
        Return ret
    End Function

    Public Function appPath() As String
        Return modPublic.appPath
    End Function
    Public Function importExportPath() As String
        Return modConnBuilder.importExportPath
    End Function

    ''' <summary>
    '''  if you define with SetLanguageResStr you use language resource,chosen at runtime by variable aktLangug
    '''  Else you use for every language a own  resource,chosen at project time by Name of mdiRes
    ''' </summary>
    ''' <param name="orgVal">  If there is not match "Default" returned value is orgVal</param>
    ''' <param name="key">     </param>
    ''' <returns></returns>
    Public Function getLanguageResStr(orgVal As String, key As String, Optional languageName As String = "German") As String
        Dim ret As String = orgVal
        Try
            res.resName = resName
            ret = res.getLanguageResStr(orgVal, key, languageName)
        Catch ex As Exception
        End Try
        Return ret
    End Function

    ''' <summary>Get key and text from current mdires(database Name) and fill Text and tooltip to collection </summary>
    Public Function setLanguageResStr(text As String, key As String, languageName As String) As String
        Dim ret As String = text
        Try
            res.resName = resName
            ret = res.setLanguageResStr(text, key, languageName)
        Catch ex As Exception
        End Try
        Return ret
    End Function


    Public Overridable Function resStr(orgVal As String, key As String) As String
        Dim ret As String = orgVal
        Try
            res.resName = resName
            ret = res.resStr(orgVal, key)
        Catch ex As Exception
        End Try
        Return ret
    End Function
    Public Overridable Function resStr(orgVal As String, typ As clsResourceKeys) As String
        Dim ret As String = orgVal
        Try
            res.resName = resName
            ret = res.resStr(orgVal, typ)
        Catch ex As Exception
        End Try
        Return ret
    End Function

    Public Overridable Function resStr(oldVal As String, oldKey As String, newVal As String, newKey As String) As String
        Dim ret As String = newVal
        Try
            res.resName = resName
            ret = res.resStr(oldVal, oldKey, newVal, newKey)
        Catch ex As Exception
        End Try
        Return ret
    End Function

    Public Overridable Function resStr(orgVal As String) As String
        Dim ret As String = orgVal
        Try
            res.resName = resName
            ret = res.resStr(orgVal)
        Catch ex As Exception
        End Try
        Return ret
    End Function
    ''' <summary>register the userFkt and orviding the additional Info like the displayname and the language translation info.
    ''' If this is not called, then userlist can not display the userFkt correct!</summary>
    '''<remarks></remarks>
    ''' <param name="resName">name of the resource</param>
    ''' <param name="subFktName">name of the sub function</param>
    ''' <param name="stddImageId">id of the image</param>
    Public Sub resAddUserFkt(resName As String, subFktName As String, _
                    Optional ByVal stddImageId As StyleIcons.DefIconNames = Nothing)
        Try
            res.addUserFkt(resName, subFktName, stddImageId)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>Show Info in dialogbox, if parameter history then writes History and error information to logged-in tableAndzu einer Tabelle</summary>
    Public Overridable Sub msgBoxComm(userMsgText As String, logType As clsConnBuilder.enumLogEntry, entryType As System.Diagnostics.EventLogEntryType, priority As Integer, Optional showMsgBox As Boolean = False)
        Try
            cLog.msgBoxComm(userMsgText, logType, entryType, priority, showMsgBox, True)
        Catch ex As Exception
            'No handling, because absolutly no need
        End Try
    End Sub

    ''' <summary>Show Info in messagebox, if parameter history is true then writes History and error information to logged-in table</summary>
    Public Overridable Sub msgBoxComm(userMsgText As String, logType As clsConnBuilder.enumLogEntry, entryType As System.Diagnostics.EventLogEntryType, Optional showMsgBox As Boolean = False)
        Try
            cLog.msgBoxComm(userMsgText, logType, entryType, 1, showMsgBox, True)
        Catch ex As Exception
            'No handling, because absolutly no need
        End Try
    End Sub
    ''' <summary>Show Info in messagebox, if parameter history is true then writes History and error information to logged-in table</summary>
    Public Overridable Sub msgBoxComm(area As String, userMsgText As String, logType As clsConnBuilder.enumLogEntry, entryType As System.Diagnostics.EventLogEntryType, Optional showMsgBox As Boolean = False)
        Try
            cLog.msgBoxComm(Nothing, area, userMsgText, logType, entryType, 1, showMsgBox, True)
        Catch ex As Exception
            'No handling, because absolutly no need
        End Try
    End Sub
    ''' <param name="showMsgBox">depents if a messagebox is shown</param>
    Public Overridable Sub msgBoxComm(userMsgText As String, showMsgBox As Boolean)
        Try
            cLog.msgBoxComm(userMsgText, clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Information, 1, showMsgBox, True)
        Catch ex As Exception
            'No handling, because absolutly no need
        End Try
    End Sub
    ''' <param name="showMsgBox">depends if a messagebox is shown</param>
    ''' <param name="writeHistory">depends if a file is written</param>
    Public Overridable Sub msgBoxComm(userMsgText As String, showMsgBox As Boolean, writeHistory As Boolean)
        Try
            cLog.msgBoxComm(userMsgText, clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Information, 1, showMsgBox, writeHistory)
        Catch ex As Exception
            'No handling, because absolutly no need
        End Try
    End Sub
    Public Overridable Sub msgBoxComm(userMsgText As String)
        Try
            cLog.msgBoxComm(userMsgText, clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Information, 1, True, True)
        Catch ex As Exception
            'No handling, because absolutly no need
        End Try
    End Sub
    Public Overridable Sub msgBoxComm(area As String, userMsgText As String)
        Try
            cLog.msgBoxComm(Nothing, area, userMsgText, clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Information, 1, True, True)
        Catch ex As Exception
            'No handling, because absolutly no need
        End Try
    End Sub

    ''' <summary>Show Info in dialogbox, if parameter history then writes History and error information to logged-in tableAndzu einer Tabelle</summary>
    Public Overridable Sub msgBoxComm(e As Exception)
        Try
            cLog.msgBoxComm(e, "", True)
        Catch ex As Exception
            'No handling, because absolutly no need
        End Try

    End Sub
    Public Overridable Sub msgBoxComm(e As Exception, userMsgText As String)
        Try
            cLog.msgBoxComm(e, userMsgText, True)
        Catch ex As Exception
            'No handling, because absolutly no need
        End Try
    End Sub
    ''' <summary>
    '''  Show Info in dialogbox, if parameter history then writes History and error information to logged-in table
    ''' </summary>
    ''' <param name="showHistory">depends if a file is written</param>
    Public Overridable Sub msgBoxComm(e As Exception, userMsgText As String, showMsgBox As Boolean, showHistory As Boolean)
        Try
            cLog.msgBoxComm(e, userMsgText, showMsgBox, showHistory)

        Catch ex As Exception
            'No handling, because absolutly no need
        End Try

    End Sub
    Public Overridable Sub msgBoxComm(e As Exception, area As String, userMsgText As String)
        Try
            cLog.msgBoxComm(e, area, userMsgText, True)
        Catch ex As Exception
            'No handling, because absolutly no need
        End Try

    End Sub

    Public Overridable Sub msgBoxComm(userMsgText As String, ByRef fktTasten As clsMsgBoxFunc)
        Try
            cLog.msgBoxComm(userMsgText, fktTasten, True)
        Catch ex As Exception
            'No handling, because absolutly no need
        End Try

    End Sub

    Public Sub addUserFkt(fktName As String, subFktName As String)
        Try
            cBuild.addUserFkt(fktName, subFktName)
        Catch ex As Exception
            'No handling, because absolutly no need
        End Try
    End Sub
    Public Sub WaitCursor(onOff As Boolean)
        Try
            If onOff = True Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            Else
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End If
        Catch ex As Exception
            'No handling, because absolutly no need
        End Try

    End Sub
    Public ReadOnly Property prodDatOnOff() As Integer
        Get
            Try
                Return flagProdDatOnOff
            Catch ex As Exception
                Return 0
            End Try

        End Get
    End Property
    Public ReadOnly Property profDatOnOff() As Integer
        Get
            Try
                Return flagProfilOnOff
            Catch ex As Exception
                Return 0
            End Try

        End Get
    End Property

    ''' <summary>Build SQL Select for a Query with from and where statement</summary>
    ''' <param name="query"></param>
    ''' <param name="where"></param>
    ''' <returns>Total SQL Statement</returns>
    Public Function sqlGetString(ByRef query As String, ByRef where As String) As String
        Dim ret As String = ""
        Try
            ret = modMDB.getSql(query, where)
        Catch ex As Exception
            'Keine Funktion
            'Error handling
            'log
        End Try
        Return ret
    End Function

    ''' <summary>Write to Plc</summary>
    ''' <returns>Result of write</returns>
    Public Function WriteToPLC(ByVal SPSVarName As String, ByVal value As Object, Optional ByVal silent As Boolean = False) As Long

        Dim result As Long = 0
        Try
            result = cAds.WriteToPLC(SPSVarName, value, silent)
        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>Read from Plc</summary>
    ''' <returns>Result of Read</returns>
    Public Function ReadFromPLC(ByVal SPSVarName As String, ByRef strVal As String, Optional ByVal silent As Boolean = False) As Long

        Dim result As Long = 0
        Try
            result = cAds.ReadFromPLC(SPSVarName, strVal, silent)
        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>Öffnet Touch Eingabe Box</summary>
    '''<returns>retuns true, when TouchInput was from Modul Tochtools </returns>
    Public Overridable Function textBoxInput(t As TextBox) As Boolean
        Dim ret As Boolean = False
        Try
            If t.Enabled Then
                '=====================================================
                'modal dialog for integer input with numeric button
                '=====================================================
                If flagOnlyTouch Then
                    If fNumInput Is Nothing Then fNumInput = New frmNumInput
                    fNumInput.Value = t.Text
                    fNumInput.ok = False
                    fNumInput.ShowDialog()
                    If fNumInput.ok = True Then
                        t.Text = fNumInput.Value
                        ret = True
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        Return ret
    End Function
    ''' <summary>Öffnet Touch Eingabe Box</summary>
    '''<returns>retuns true, when TouchInput was from Modul Tochtools </returns>
    Public Overridable Function textBoxInput(ByRef str As String) As Boolean
        Dim ret As Boolean = False
        Try
            '=====================================================
            'modal dialog for integer input with numeric button
            '=====================================================
            If flagOnlyTouch Then
                If fNumInput Is Nothing Then fNumInput = New frmNumInput
                fNumInput.Value = str
                fNumInput.ok = False
                fNumInput.ShowDialog()
                If fNumInput.ok = True Then
                    str = fNumInput.Value
                    ret = True
                End If
            End If
        Catch ex As Exception
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Lesen eines Parameters aus der Registry
    ''' </summary>
    Public Function readAppRegistry(ByVal path As String, key As String) As String
        Try
            Return modRegistry.readOptionRegistry(path, key)
        Catch
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Schreiben eines Parameters in der Registry
    ''' </summary>
    Public Function writeAppRegistry(ByVal path As String, key As String, value As String) As Long
        Try
            Return modRegistry.writeOptionRegistry(path, key, value)
        Catch
            Return 1
        End Try
    End Function

    Public Function ContrastForeColor(ByVal Col As Color) As Color
        Try
            Dim i As Short

            Dim d As Double
            d = 1 - (0.299 * Col.R + 0.587 * Col.G + 0.114 * Col.B) / 255

            If d < 0.5 Then
                i = 0
            Else
                i = 255
            End If
            Return Color.FromArgb(i, i, i)


        Catch
        End Try
    End Function

    Public Function GetLighterColor(basecolor As Color, Optional increase As Integer = 50) As Color
        Dim R As Integer = Math.Min(basecolor.R + increase, 255)
        Dim G As Integer = Math.Min(basecolor.G + increase, 255)
        Dim B As Integer = Math.Min(basecolor.B + increase, 255)

        Return Color.FromArgb(R, G, B)

    End Function

    ''' <summary>lese Color aus Zahl int</summary>
    ''' <param name="iColor">Zahl in int</param>
    ''' <returns>System.Drawing.Color</returns>
    Public Function getBackColor(iColor As Integer, defColor As Color) As Color
        Dim ret As Color = defColor
        Try
            ' if color =0 nothing to do
            If iColor <> 0 Then
                If iColor >= 1 And iColor <= 167 Then
                    Dim knColor As KnownColor = Nothing
                    knColor = CType(iColor, KnownColor)
                    ret = Drawing.Color.FromKnownColor(knColor)
                ElseIf iColor = -1 Then
                    ret = Drawing.Color.Transparent
                Else
                    ' Use converter which converts a Win32 color code (BGR) to known value
                    ret = ColorTranslator.FromWin32(iColor)
                End If
            End If
        Catch ex As Exception

        End Try
        Return ret

    End Function

    ''' <summary>Set CellColor of flxGrid in row and column (First Col is ZERO)</summary>
    ''' <param name="Color">Zahl in int</param>
    Public Sub SetCellColor(flxGrid As C1.Win.C1FlexGrid.C1FlexGrid, Row As Integer, Column As Integer, Color As Integer)

        Try

            Dim styleName As String = "Style_" + CType(Row, String) + "_" + CType(Column, String)

            Dim st As C1.Win.C1FlexGrid.CellStyle = flxGrid.Styles.Add(styleName)

            st.BackColor = Me.getBackColor(Color, st.BackColor)

            Dim cr As C1.Win.C1FlexGrid.CellRange = flxGrid.GetCellRange(Row, Column, Row, Column)
            cr.Style = flxGrid.Styles.Item(styleName)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>Return clsMySettings</summary>
    ''' <returns>Instance of clsMySettings</returns>
    Public Function getSettings(settingName As String) As clsMySettings
        Dim ret As clsMySettings = Nothing
        Try
            If dicSetRes.ContainsKey(settingName) = True Then
                ret = dicSetRes.Item(settingName)
            End If

        Catch ex As Exception
            'handling 
            cLog.msgBoxComm(ex, "Error getSettings " + settingName, True)
            ret = Nothing
        End Try

        Return ret

    End Function

    ''' <summary>Read Setting and Return clsMySettings</summary>
    ''' <returns>Instance of clsMySettings</returns>
    Public Function reloadSettings(settingName As String) As clsMySettings
        Dim ret As clsMySettings = Nothing
        Try
            If dicSetRes.ContainsKey(settingName) = True Then
                ret = dicSetRes.Item(settingName)
                ret.Reload()

            End If

        Catch ex As Exception
            'handling 
            cLog.msgBoxComm(ex, "Error reloadSettings " + settingName, True)
            ret = Nothing
        End Try

        Return ret

    End Function

    Public Function inputBoxModal(owner As Form, prompt As String, ByRef defaultText As String, title As String) As MsgBoxResult
        Dim erg As MsgBoxResult = MsgBoxResult.Cancel
        Try
            Using frm As New frmInputModal(prompt, defaultText, title, False, "", "")
                If owner Is Nothing Then
                    frm.ShowDialog()
                Else
                    frm.ShowDialog(owner)
                End If
                If frm.OK = True Then
                    defaultText = frm.txtInput1.Text
                    erg = MsgBoxResult.Ok
                End If
            End Using
        Catch ex As Exception

        End Try
        Return erg
    End Function

    Public Function MsgBoxModal(owner As Form, prompt As String, title As String) As MsgBoxResult
        Dim erg As MsgBoxResult = MsgBoxResult.Cancel
        Try
            Using frm As New frmMsg(prompt, title)
                If owner Is Nothing Then
                    frm.ShowDialog()
                Else
                    frm.ShowDialog(owner)
                End If
                If frm.OK = True Then
                    erg = MsgBoxResult.Ok
                End If
            End Using
        Catch ex As Exception

        End Try
        Return erg
    End Function


    ''' <summary>Get the connection string to access mdb</summary>
    ''' <param name="fileName">access mbd filename</param>
    ''' <returns>Connetionstring</returns>
    Friend Function getConString(ByRef fileName As String) As String
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + fileName + ";Persist Security Info=False"

    End Function


    Public Function GetTables(ByVal conn As System.Data.OleDb.OleDbConnection) As DataTable
        Dim schemaTable As DataTable = conn.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        Return schemaTable
    End Function

    Public Function GetQuerys(ByVal conn As System.Data.OleDb.OleDbConnection) As DataTable
        Dim schemaTable As DataTable = conn.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Views, New Object(2) {})
        Return schemaTable
    End Function


    Public Function GetProcedures(ByVal conn As System.Data.OleDb.OleDbConnection) As DataTable
        Dim schemaTable As DataTable = conn.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Procedures, New Object(2) {})
        Return schemaTable
    End Function

    Public Function GetDBObjects(ByVal conn As System.Data.OleDb.OleDbConnection) As DataTable
        Dim schemaTable As DataTable = conn.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, New Object(2) {})
        Return schemaTable
    End Function
    Public Function getQueryText(conn As System.Data.OleDb.OleDbConnection, queryName As String, Optional defaultSelectString As String = "") As String
        Dim sel As String = ""
        Try
            sel = modConnBuilder.getQueryText(conn, queryName, defaultSelectString)
        Catch ex As Exception
            sel = ""
            cBuild.msgBoxComm(ex, "Error get query " & queryName & "!")
        End Try
        Return sel
    End Function

    ''' <summary>Update one value in table</summary>
    ''' <param name="conn">Connection</param>
    ''' <param name="table">Tablename</param>
    ''' <param name="where">Selection criteria</param>
    ''' <param name="Column">Writedown in this field</param>
    ''' <param name="val">Writedown this value</param>
    ''' <returns>True if all writedown OK</returns>
    Public Overloads Function updateAccess(conn As OleDb.OleDbConnection, table As String, where As String, Column As String, val As String) As Boolean
        Dim ret As Boolean = False
        Dim sel As String
        Dim sqlComd As System.Data.OleDb.OleDbCommand
        Dim rCnt As Integer

        'open the connection
        Try
            If conn.State <> ConnectionState.Open Then
                conn.Open()
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error update Table:" + table + "   Column:" + Column + "  Where:" + where, True)
        End Try


        'write val as string in table 
        Try
            'Access koennte Probleme machen
            sel = "Update " & table & " Set " & Column & "='" & Replace(val, "'", "''") & "' Where " & where
            If conn.State <> ConnectionState.Open Then
                conn.Open()
            End If
            sqlComd = New OleDb.OleDbCommand(sel, conn)
            rCnt = sqlComd.ExecuteNonQuery()
            ret = True
        Catch ex As Exception
            'write val as long or integer
            Try
                If Not IsNumeric(val) Then Throw New FormatException("Value is not numeric")
                sel = "Update " & table & " Set " & Column & "=" & val & " Where " & where
                If conn.State <> ConnectionState.Open Then
                    conn.Open()
                End If
                sqlComd = New OleDb.OleDbCommand(sel, conn)
                rCnt = sqlComd.ExecuteNonQuery()
                ret = True
            Catch ex1 As Exception
                'write val with " 
                Try
                    sel = "Update " & table & " Set " & Column & "=""" & Replace(val, """", """""") & """ Where " & where
                    If conn.State <> ConnectionState.Open Then
                        conn.Open()
                    End If
                    sqlComd = New OleDb.OleDbCommand(sel, conn)
                    rCnt = sqlComd.ExecuteNonQuery()
                    ret = True
                Catch ex2 As Exception
                    cLog.msgBoxComm(ex2, "Error update Table:" + table + "   Column:" + Column + "  Where:" + where, True)
                End Try
            End Try
        End Try

        Return ret
    End Function

    ''' <summary>Set default path, if path is empty</summary>
    ''' <param name="path">path used as new default path</param>
    ''' <returns>retuns the new default path, if empty </returns>
    Public Function SetPath(ByRef path As String) As String
        Dim ret As String
        Try
            ret = modConnBuilder.SetPath(path)
        Catch ex As Exception
            ret = ""
        End Try

        Return ret
    End Function
    ''' <summary>Remove all wildcards in str </summary>
    ''' <returns>string wihtout wildcards</returns>
    Public Function removeWildcards(ByRef str As String) As String
        Dim ret As String

        Try
            ret = modPublic.removeWildcards(str)
        Catch ex As Exception
            ' returns the old string
            ret = str
        End Try

        Return ret
    End Function

    ''' <summary>Remove some access wildcards in str </summary>
    ''' <returns>string wihtout access wildcards</returns>
    Public Function removeAccessWildcards(ByRef str As String) As String
        Dim ret As String

        Try
            ret = modPublic.removeAccessWildcards(str)
        Catch ex As Exception
            ' returns the old string
            ret = str
        End Try

        Return ret
    End Function

    ''' <summary>Replace * wildcards with % in str</summary>
    ''' <returns> string wth % wildcards </returns>
    Public Function replaceWildcards(ByRef str As String) As String
        Dim ret As String

        Try
            ret = modPublic.replaceWildcards(str)
        Catch ex As Exception
            ' returns the old string
            ret = str
        End Try

        Return ret
    End Function

    Public Function testAccessWildcards(ByRef str As String, Source As String) As Boolean
        Dim ret As Boolean = True

        Try
            ret = modPublic.testAccessWildcards(str, Source)
        Catch ex As Exception
            ' returns true
            ret = True
        End Try

        Return ret
    End Function

    ''' <summary>Make Screenshoot as bmp file </summary>
    Public Sub CaptureScreenToDisk(frmMain As Form, Optional overwrite As Boolean = True)

        Try
            modPublic.CaptureScreen(frmMain, overwrite)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>Show Picture on frmBlank</summary>
    Public Sub showPicture(owner As Form, pic As String, caption As String)
        Try
            modConnBuilder.showPicture(owner, pic, caption)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>Current style of the function buttons</summary>
    Public Function fktButtonStyle() As Integer
        Return modConnBuilder.fktButtonStyle
    End Function

    ''' <summary>Get caller class or frm class, when Module</summary>
    Private Function getCallingModul() As String
        Dim ret As String
        Dim tmpNameCls As String = ""
        Dim tmpNameMod As String = ""
        Dim tmpNameFrm As String = ""
        Dim tmpName As String = ""
        ret = ""
        Try
            Dim st As New StackTrace(True)
            If st.FrameCount > 1 Then
                For i As Integer = 2 To st.FrameCount - 1
                    Dim frame As StackFrame = Nothing
                    Dim methodName As String = ""
                    Try
                        frame = st.GetFrame(i)
                        If frame IsNot Nothing Then
                            methodName = frame.GetFileName()

                            '="F:\Dokumente\code\..\src\Modules\modTextPad.vb"
                            If methodName <> "" Then
                                Dim pos As Integer = methodName.LastIndexOf("\")
                                If pos > 0 Then methodName = methodName.Substring(pos + 1)

                                If methodName.StartsWith("frm") Then
                                    tmpNameFrm = methodName
                                    Exit For
                                End If
                                If methodName.StartsWith("cls") Then
                                    tmpNameCls = methodName
                                    Exit For
                                End If
                                If methodName.StartsWith("mod") AndAlso tmpNameMod = "" Then
                                    tmpNameMod = methodName
                                End If
                            End If
                        End If
                    Catch
                    End Try
                Next
            End If
        Catch
        End Try

        If tmpNameCls <> "" Then tmpName = tmpNameCls
        If tmpNameMod <> "" Then tmpName = tmpNameMod
        If tmpNameFrm <> "" Then tmpName = tmpNameFrm

        ret = tmpName

        Return ret
    End Function


End Class
