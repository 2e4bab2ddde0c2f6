Option Explicit On
Option Infer Off
Imports ProjNetMain

''' <summary>
''' Form for netBda
''' It serves as mdi component and as standalone form
''' </summary>
''' <remarks></remarks>
Public Class frmMasterBdaVisu
#Region "classMembers"
   Private Const FRM_VERSION As String = "1.0.0.3"
   Private cBase As clsAppData
   Private WithEvents resF As clsFormRes
   Private bFirstDisplayDone As Boolean
   Private flag_LockSizing As Boolean

#Region "languageEntries"
   Private Const FRMRES_NAME As String = "MasterBDA"
   Public Enum MASTERBDAMSGID As Integer
      MNU_HEADER = 0
      HINT_INTERNALERR

      MAX
   End Enum

   ''' <summary>
   ''' Entries must stay in the same order as MASTERBDAMSGID, and there must be one per id before
   ''' MAX (here 2), because lookups index this array by enum value.
   ''' </summary>
   Private masterBdaMsg() As String = {"Betriebsdatenanzeige", "Interner Fehler / Funktion nicht möglich! (siehe Details)"}
#End Region

#End Region

#Region "constructors&inits"
   ''' <summary>
   ''' constructor is called, if form is instantiated via new
   ''' </summary>
   ''' <param name="cBda"></param>
   ''' <remarks></remarks>
   Public Sub New(ByRef cBda As projNetBDA.clsNetBDA)
      InitializeComponent()
      ' cBase must exist before initForm, which uses it in the lookup loop and in its error
      ' handler.
      cBase = New clsAppData
      initForm(cBase.appPath)

      ' With Nothing, the control's show and pause delegates stay unset.
      If cBda IsNot Nothing Then
         CtrlMasterBdaVisu1.showVisuBdaTable = AddressOf cBda.showBDA
         CtrlMasterBdaVisu1.showVisuWartung = AddressOf cBda.showWartung
         CtrlMasterBdaVisu1.machineStartPause = AddressOf cBda.PauseStart
         CtrlMasterBdaVisu1.machineStopPause = AddressOf cBda.PauseStop
         CtrlMasterBdaVisu1.machineCallReason = AddressOf cBda.getUserReason
      End If

   End Sub

   ''' <summary>
   ''' ShowMenue sets the language texts and shows the form
   ''' </summary>
   ''' <remarks></remarks>
   Public Sub ShowMenue(Optional ByVal applPath As String = Nothing, Optional ByVal showMaximized As Boolean = False)
      Me.Cursor = Cursors.WaitCursor

      Try
         setMnuVisible(showMaximized)

         ' Setting TopMost on and off again brings the window to the front without keeping it
         ' above other windows.
         Me.TopMost = True
         Me.TopMost = False
      Catch ex As Exception

      Finally
         ' The cursor is reset here even if showing the form fails.
         Me.Cursor = Cursors.Default
      End Try
   End Sub

   Public Sub CloseForm()
      Try
         ' A failure while closing the resource object is ignored, so the form is still hidden and
         ' closed.
         If resF IsNot Nothing Then resF.close()
      Catch ex As Exception

      End Try

      ' Visible must be False before Close, so that FormClosing lets this close go through instead
      ' of turning it into a hide.
      Me.Visible = False
      Me.Close()
   End Sub
#End Region

#Region "controlEvents"
   ''' <summary>
   ''' force refresh of data display
   ''' </summary>
   ''' <param name="sender"></param>
   ''' <param name="e"></param>
   ''' <remarks></remarks>
   Private Sub mnuRefresh_Click(sender As Object, e As EventArgs) Handles mnuRefresh.Click
      Try
         CtrlMasterBdaVisu1.refreshVisu()
      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' close form via menu end
   ''' </summary>
   ''' <param name="sender"></param>
   ''' <param name="e"></param>
   ''' <remarks></remarks>
   Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
      Try
         Me.Close()
      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' close event for FRM, when clicking on X ond upper right
   ''' </summary>
   ''' <param name="sender"></param>
   ''' <param name="e"></param>
   ''' <remarks></remarks>
   Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
      Try
         ' Only a user close of a visible window becomes a hide; other close reasons and CloseForm
         ' really close it. The hidden instance can be shown again through ShowMenue.
         If e.CloseReason = CloseReason.UserClosing AndAlso Me.Visible = True Then
            e.Cancel = True
            ' Database access is switched off while the window is hidden.
            CtrlMasterBdaVisu1.bSwitchOffDbAccess = True

            Me.Hide()
         End If
      Catch ex As Exception

      End Try
   End Sub
#End Region

#Region "controlMethods"
   ''' <summary>
   ''' encapsulated the inits of the form
   ''' </summary>
   ''' <param name="applPath"></param>
   ''' <remarks></remarks>
   Private Sub initForm(ByVal applPath As String)
      Try

         resF = New clsFormRes(Me, FRMRES_NAME, FRMRES_NAME, Nothing, Nothing, False, Nothing, "", True, 0)

         'check for language resources
         For i As Integer = 0 To MASTERBDAMSGID.MAX - 1
            Try
               cBase.resStr(masterBdaMsg(i))
            Catch ex As Exception
               Exit For
            End Try
         Next

         ' The form stays hidden until ShowMenue shows it.
         Me.Visible = False
      Catch ex As Exception
         ' The tag after the message marks this place in the log entry.
         cBase.msgBoxComm(ex.Message & " <MBDA:3>", clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Error, True)
      End Try
   End Sub
   ''' <summary>
   ''' sets language dependent texts; 
   ''' </summary>
   ''' <remarks></remarks>
   Private Sub setLanguage()
      Try
         setFixFieldText()
         setFixProperties()

      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' set form texts
   ''' </summary>
   ''' <remarks></remarks>
   Private Sub setFixFieldText()
      Try
         Me.Text = getResText(MASTERBDAMSGID.MNU_HEADER)

         mnuSubVersion.Text = Me.ProductName & vbCrLf & Me.Name & " / V " & FRM_VERSION

      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' sets all fix text in frm, which is not handled via language mechanism <br/>
   ''' only those properties are set, which are not handled by language resources<br/>
   ''' 
   ''' </summary>
   ''' <remarks></remarks>
   Private Sub setFixProperties()
      Try
         'assign icons to menu items
         cBase.WriteStyleIconInfoToCtrlTag(mnuVersion, projStyleIcons.StyleIcons.DefIconNames.coffeY, -1)
         cBase.WriteStyleIconInfoToCtrlTag(mnuSubVersion, projStyleIcons.StyleIcons.DefIconNames.coffeY, -1)

         cBase.WriteStyleIconInfoToCtrlTag(mnuData, projStyleIcons.StyleIcons.DefIconNames.statistic, -1)
         cBase.WriteStyleIconInfoToCtrlTag(mnuRefresh, projStyleIcons.StyleIcons.DefIconNames.Refresh, -1)

         cBase.WriteStyleIconInfoToCtrlTag(mnuExit, projStyleIcons.StyleIcons.DefIconNames.powerDown, -1)


      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' sets language texts and shows the form normal or maximized
   ''' </summary>
   ''' <param name="showMaximized"></param>
   ''' <remarks></remarks>
   Private Sub setMnuVisible(Optional ByVal showMaximized As Boolean = False)
      Try
         setLanguage()


         ' The window state is reset to Normal only on the first display; later displays keep the
         ' state the user left.
         If Me.bFirstDisplayDone = False Then
            Me.bFirstDisplayDone = True

            Me.WindowState = FormWindowState.Normal
         End If

         ' A normal display goes through cBase.showFrm; a maximized one is shown and activated
         ' directly.
         If showMaximized = False Then
            cBase.showFrm(Me, "")
         Else
            Me.WindowState = FormWindowState.Maximized
            Me.Show()
            Me.Activate()
         End If

      Catch ex As Exception


      End Try
   End Sub
   ''' <summary>
   ''' get text resource from base by internal id <br />
   ''' </summary>
   ''' <param name="resTextID">enum MASTERBDAMSGID as text identifier</param>
   ''' <param name="killPlural">if string # nothing : substitutes the text in brackets with this text</param>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Private Function getResText(ByVal resTextID As Integer, Optional ByVal killPlural As String = Nothing) As String
      Dim tmpStr As String
      Try
         ' resTextID indexes masterBdaMsg, and the default text is passed to resStr.
         getResText = cBase.resStr(masterBdaMsg(resTextID))

         If (killPlural IsNot Nothing) Then
            tmpStr = getResText
            If tmpStr.Contains("(") Then
               If tmpStr.Contains(")") Then
                  Dim posA As Integer = tmpStr.IndexOf("(")
                  Dim posB As Integer = tmpStr.IndexOf(")")
                  Try
                     ' Replaces the span from the first "(" to the first ")". Example:
                     ' "Ereignis(se)" with "" gives "Ereignis", with "se" gives "Ereignisse".
                     ' Every occurrence of that span is replaced. If the span can't be taken, the
                     ' text stays unchanged.
                     getResText = tmpStr.Replace(tmpStr.Substring(posA, Math.Abs(posB - posA + 1)), killPlural)
                  Catch ex As Exception
                  End Try

               End If
            End If
            tmpStr = Nothing
         End If
      Catch ex As Exception
         ' Fallback for a failed lookup or an id out of range, e.g. "masterBdaResMsgID: 5 ".
         getResText = "masterBdaResMsgID: " & resTextID & " "
      End Try
   End Function
#End Region

End Class
