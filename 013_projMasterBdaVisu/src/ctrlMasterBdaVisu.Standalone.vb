Imports ProjNetMain

''' <summary>
''' begin the control example with the control itself as standalone<br />
''' </summary>
''' <remarks></remarks>
Public Class ctrlMasterBdaVisu
#Region "classMembers"
   ''' <summary>
   ''' The form sets this from its clsNetBDA instance; it stays Nothing when none is passed.
   ''' </summary>
   Public Delegate Sub showBdaTableVisu(ByVal myFrm As projNetBDA.clsNetBDA.enumBdaVisuForms, ByVal sh As Boolean)
   Public Property showVisuBdaTable() As showBdaTableVisu
   Public Delegate Sub showBdaWartungVisu(ByVal myFrm As Form, ByVal sh As Boolean)
   Public Property showVisuWartung() As showBdaWartungVisu

   Private WithEvents resC As clsCtrlRes


#Region "languageEntries"
   Private Const MODULE_ABBREVIAT As String = "MBDA"
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <remarks></remarks>
   Public Enum MASTERBDAMSGID As Integer
      SUCHE_IN_ARBEIT = 0
      FESTLICHEEREIGNISSE

      MAX
   End Enum

   ''' <summary>
   ''' Order must match MASTERBDAMSGID; one text per id before MAX (here 2).
   ''' </summary>
   Private masterBdaMsg() As String = {"suche in Arbeit", "Festliche Ereignisse"}
#End Region


#End Region

#Region "constructors&inits"
   ''' <summary>
   ''' handles the form initialization 
   ''' </summary>
   ''' <remarks></remarks>
   Public Sub InitForm(ByVal applPath As String)
      Try
         ' resC must exist before the lookup check and setLanguage.
         resC = New clsCtrlRes(Me, MODULE_ABBREVIAT, MODULE_ABBREVIAT, False)

         'check for language resources 
         For i = 0 To MASTERBDAMSGID.MAX - 1
            Try
               cBase.resStr(masterBdaMsg(i))
            Catch ex As Exception
               Exit For
            End Try
         Next

         setLanguage()

         ' The control stays hidden after init.
         Me.Visible = False
      Catch ex As Exception
      End Try
   End Sub


#End Region

#Region "controlProperties&Events"
   Public WriteOnly Property bSwitchOffDbAccess() As Boolean
      Set(ByVal value As Boolean)

         Try
         Catch ex As Exception

         End Try

      End Set
   End Property


#Region "resourceEvents"
   Private Sub resC_textChanged(ByVal msg As String) Handles resC.textChanged
      Try
         ' Text changes from the resource object go to the control's Text.
         Me.Text = msg
      Catch ex As Exception
      End Try
   End Sub
#End Region

#End Region

#Region "controlMethods"
   ''' <summary>
   ''' just closes form
   ''' </summary>
   ''' <remarks></remarks>
   Public Sub closeVisu()
      Try

      Catch ex As Exception
         cBase.msgBoxComm("beim Schliessen der Gruppenvisu" & vbCrLf & ex.Message, clsConnBuilder.enumLogEntry.Entry_Alarm, EventLogEntryType.Error)
      End Try
   End Sub

   ''' <summary>
   ''' starts the refresh of current visu by passing a message to the application data object <br/>
   ''' via this any application connected can react to this call<br />
   ''' </summary>
   ''' <remarks></remarks>
   Public Sub refreshVisu()
      Try
         ' Reload is sent as a global action through cBase, so every connected part reacts, not
         ' only this control.
         cBase.callGlobalAction(clsAppData.CONT_ACTIONS.RELOAD)

      Catch ex As Exception
         cBase.msgBoxComm(cBase.resStr(clsAppData.DEFAULT_TEXTS.FORMFAILUREINIT) & vbCrLf & ex.Message, clsConnBuilder.enumLogEntry.Entry_Alarm, EventLogEntryType.Error)
      End Try
   End Sub
#End Region

#Region "languageControls"
   ''' <summary>
   ''' sets language dependent texts; the methods are in the control themselves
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
   ''' sets language dependent texts as default texts; all may be overwritten from main;
   ''' </summary>
   ''' <remarks></remarks>
   Private Sub setFixFieldText(Optional ByVal ignoreExistingText As Boolean = False)
      Try
         'translation for masterBda strings done in controls itsself 

      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' sets all fix text in frm, which is not handled via language mechanism <br/>
   ''' only those properties are set, which are not handled neither by clsResCtrl to a control nor by clsStyleIcons<br/>
   ''' 
   ''' </summary>
   ''' <remarks></remarks>
   Private Sub setFixProperties()
      Try

      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   '''  centrally gets text resource from language specific collection; via resid<br />
   ''' </summary>
   ''' <param name="resId"></param>
   ''' <param name="nextID"></param>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Private Function setResText(Byval resId As integer, ByRef nextID As integer) As String
      Try
         ' nextID is set before the lookup, so the caller gets resId + 1 even when the lookup
         ' fails.
         nextID = resId + 1
         setResText = cBase.resStr(masterBdaMsg(resId))
      Catch ex As Exception
         ' Example fallback: "MBDAMsgID: 5 " followed by the exception message.
         setResText = MODULE_ABBREVIAT & "MsgID: " & resId & " " & ex.Message
      End Try
   End Function

#End Region

End Class
