' Applies stored layout settings to tab controls, tab pages and forms. Each getItem overload
' fetches or creates the control's row in the "Control" table through getRow and fills a new row
' from the live control. It then writes the row's text, colours, font size, user rights and
' optional external objects back onto the control. Texts are resolved through res using keys built
' from resName and the control name, and colour or enabled state can be bound to a variable
' through cAds.addConnect. The TabControl overload keeps its pages in its Tag and then runs the
' TabPage overload for each page, so hidden pages can be restored later.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb

Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic


Partial Public Class clsFormRes


    ''' <summary>
    ''' Applies the stored row to a tab control, then processes each of its pages. The return value
    ''' is never assigned, so it stays 0.
    ''' </summary>
    Friend Overridable Function getItem(ByVal ctrl As TabControl) As Long

        Dim flagnew As Boolean


        ' The mouse hook runs in its own Try before the null check, so a failure there cannot stop
        ' the settings from being applied.
        Try
            hookMouseMove(ctrl)
        Catch ex As Exception

        End Try
        Try
            If IsNothing(ctrl) Then Exit Function

            Dim ctrlType As System.Type = ctrl.GetType()
            Dim cRow As System.Data.DataRow = Nothing
            ' getRow sets flagnew; True is treated as a freshly created row that still has to be
            ' filled from the live control.
            cRow = getRow("Control", ctrl.Name, flagnew)

            cRow.Item("Typ") = ctrlType.Name

            Dim text As String
            Dim ResKey, value1 As String


            ' For example, resName "Main" and control "tabData" give "~tab.txt.Main~tabData". The
            ' same key is used to resolve the text and is stored in the row's Key column.
            ResKey = "~tab.txt." & resName & "~" & ctrl.Name
            ' Only a new row takes its font size, text and rights from the control itself.
            ' Existing rows keep whatever was stored, and the control is overwritten from them
            ' below.
            If flagnew Then
                flagSave = True
                cRow.Item("FontSize") = ctrl.Font.Size
                Try
                    If cRow.Item("Text").ToString = "" Then
                        If ctrl.Text <> "" Then
                            res.resName = subDir
                            ' The designer text is looked up as a German resource string. It is
                            ' stored only when the lookup returns something, so a row may keep an
                            ' empty Text.
                            value1 = res.getLanguageResStr(ctrl.Text, ResKey, "German")
                            If value1 <> "" Then
                                cRow.Item("Text") = value1
                                flagSave = True
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
                ' An empty rights string is the default, and the code treats it as enabled.
                cRow.Item("UserRights") = "" 'default enabled
            End If


            cRow.Item("Key") = ResKey

            ' A blank stored text clears the control's caption instead of keeping the designer
            ' text. A non-blank text is translated through res.resStr under ResKey.
            text = cRow.Item("text").ToString.Trim
            If text <> "" Then

                res.resName = subDir
                ctrl.Text = res.resStr(text, ResKey)
            Else
                ctrl.Text = ""
            End If

            text = cRow.Item("BackColor").ToString
            ' ResKey is reused with a different prefix for the colour binding, so the text key and
            ' the colour key never clash.
            ResKey = "~tab.BColor." & resName & "~" & ctrl.Name
            If text <> "" Then
                Try
                    ' Chr(35) is '#'. The stored value may be "argb#variable", for example
                    ' "-1#Var1", which gives FromArgb(-1) as the colour and binds BackColor to
                    ' Var1.
                    Dim f() As String = text.Split(Chr(35))
                    text = f(0)
                    ctrl.BackColor = System.Drawing.Color.FromArgb(Convert.ToInt32(text))
                    ' A combined value is split into the two columns, so the next call finds a
                    ' plain number in BackColor and the variable in BackColorConnectVar.
                    If f.GetUpperBound(0) > 0 Then
                        cRow.Item("BackColorConnectVar") = f(1)
                        cRow.Item("BackColor") = f(0)
                        cAds.addConnect(f(1), ResKey, ctrl, "BackColor", internalResName, 0)
                    Else
                        text = ""
                        ' With no '#' in the value, the binding comes from the separate
                        ' BackColorConnectVar column, if one is set.
                        text = cRow.Item("BackColorConnectVar").ToString
                        If text <> "" Then
                            cAds.addConnect(text, ResKey, ctrl, "BackColor", internalResName, 0)
                        End If
                    End If
                Catch ex As Exception

                End Try


            Else
                ' An empty BackColor falls back to mainBackColor, but a stored binding variable is
                ' still connected.
                ctrl.BackColor = mainBackColor
                text = ""
                text = cRow.Item("BackColorConnectVar").ToString
                If text <> "" Then
                    cAds.addConnect(text, ResKey, ctrl, "BackColor", internalResName, 0)
                End If
            End If

            text = cRow.Item("ForeColor").ToString
            If text <> "" Then
                Try

                    ' A value that is not a valid integer is swallowed, and the current ForeColor
                    ' stays as it is.
                    ctrl.ForeColor = System.Drawing.Color.FromArgb(Convert.ToInt32(text))
                Catch ex As Exception

                End Try
            Else
                ctrl.ForeColor = System.Windows.Forms.Control.DefaultForeColor
            End If


            ' getStrZahl's result is turned into a Single by late conversion under Option Strict
            ' Off. A non-numeric string throws and leaves the font unchanged.
            text = getStrZahl(cRow.Item("FontSize").ToString)
            If text <> "" Then

                Try
                    Dim iValue As Single = 0
                    iValue = text
                    ' For example, a stored "8" becomes 10. The font is rebuilt only when the
                    ' clamped size differs from the current one, and the clamp keeps the value
                    ' above zero.
                    If iValue < 10 Then iValue = 10 'smalest size 10
                    If iValue <> ctrl.Font.Size Then
                        If iValue > 0 Then


                            ctrl.Font = New Drawing.Font(ctrl.Font.FontFamily, iValue)

                        End If
                    End If
                Catch ex As Exception

                End Try

            End If

            Try
                text = cRow.Item("UserFkt").ToString
                If text <> "" Then
                    Try
                        ' Chr(126) is '~'. A value such as "Shell~SetCalledObject~MyLib.MyClass"
                        ' needs at least three parts, and any other first or second part is
                        ' ignored.
                        Dim f() As String = text.Split(Chr(126))
                        If f.GetUpperBound(0) >= 2 Then
                            If f(0) = "Shell" Then
                                If f(1) = "SetCalledObject" Then
                                    text = f(2).ToUpper
                                    Dim ObjectRef As Object = Nothing
                                    Try
                                        If Not earlyInitOff Then
                                            ' Created objects are cached in colObj under the
                                            ' upper-cased ProgID, so every control naming the same
                                            ' ProgID shares one instance. When earlyInitOff is
                                            ' set, nothing is created and the call below is
                                            ' skipped.
                                            If colObj.Contains(text) Then


                                                ObjectRef = colObj.Item(text)
                                            Else

                                                ObjectRef = CreateObject(text, "")
                                                colObj.Add(ObjectRef, text)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        cLog.msgBoxComm(ex, "Error Create object :" & text, True)
                                    End Try

                                    If Not ObjectRef Is Nothing Then
                                        ' The instance is called late-bound with the control as
                                        ' its argument; an object without SetCalledObject throws
                                        ' and is logged by the outer Catch.
                                        CallByName(ObjectRef, "SetCalledObject", CallType.Method, ctrl)
                                    End If


                                End If

                            End If
                        End If

                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Error Create object :" & text, True)
                    End Try
                End If
            Catch ex As Exception

            End Try

            ' Enabled is recomputed from the stored rights on every call, so a rights change takes
            ' effect the next time getItem runs.
            ctrl.Enabled = cUser.getEnabledAccess(cRow.Item("UserRights").ToString)

            Try
                text = ""
                text = cRow.Item("UserRightsConnectVar").ToString
                If text <> "" Then
                    ' The enabled binding gets its own "~tab.Enabled." key, next to the text and
                    ' colour keys built from the same names.
                    ResKey = "~tab.Enabled." & resName & "~" & ctrl.Name
                    cAds.addConnect(text, ResKey, ctrl, "Enabled", internalResName, 0)
                End If
            Catch ex As Exception

            End Try


            Try
                ' colCtrl records each processed control name once, with the name as both value
                ' and key; Contains prevents a duplicate-key error on repeated calls.
                If Not colCtrl.Contains(ctrl.Name) Then
                    'add the ctrl value across ctrl name
                    colCtrl.Add(ctrl.Name, ctrl.Name)
                End If
            Catch ex As Exception

            End Try
        Catch

        End Try

        Try
            Dim col As VB.Collection = Nothing
            ' On the first call Tag holds no collection. The pages are collected by name and each
            ' page's Tag is pointed back at this TabControl. Later calls reuse the same
            ' collection, so pages removed from TabPages are still listed.
            col = ctrl.Tag
            If col Is Nothing Then
                col = New VB.Collection
                For Each p As TabPage In ctrl.TabPages
                    If Not col.Contains(p.Name) Then
                        col.Add(p, p.Name)
                        p.Tag = ctrl
                    End If
                Next
                ctrl.Tag = col
            End If
            If Not col Is Nothing Then
                ' Each page goes through the TabPage overload. A failure on one page is swallowed,
                ' so the remaining pages are still processed.
                For Each p As TabPage In col
                    Try
                        getItem(p)
                    Catch ex As Exception

                    End Try

                Next
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Applies the stored row to one tab page, including optional embedded controls and whether the
    ''' page is shown at all. The font size is stored for new rows but not applied here.
    ''' </summary>
    Friend Overridable Function getItem(ByVal ctrl As TabPage) As Long

        Dim flagnew As Boolean

        Try
            hookMouseMove(ctrl)
        Catch ex As Exception

        End Try

        Try
            If IsNothing(ctrl) Then Exit Function

            Dim ctrlType As System.Type = ctrl.GetType()
            Dim cRow As System.Data.DataRow = Nothing
            cRow = getRow("Control", ctrl.Name, flagnew)

            cRow.Item("Typ") = ctrlType.Name

            Dim text As String
            Dim ResKey, value1 As String


            ' The page uses the same "~tab.txt." prefix as its TabControl; only the control name
            ' tells the two keys apart.
            ResKey = "~tab.txt." & resName & "~" & ctrl.Name
            Dim setVisible As Boolean

            If flagnew Then
                flagSave = True

                cRow.Item("FontSize") = ctrl.Font.Size
                Try
                    If cRow.Item("Text").ToString = "" Then
                        If ctrl.Text <> "" Then
                            res.resName = subDir
                            value1 = res.getLanguageResStr(ctrl.Text, ResKey, "German")
                            If value1 <> "" Then
                                cRow.Item("Text") = value1
                                flagSave = True
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
                cRow.Item("UserRights") = "" 'default enabled
            End If


            cRow.Item("Key") = ResKey

            text = cRow.Item("text").ToString.Trim
            If text <> "" Then

                res.resName = subDir
                ctrl.Text = res.resStr(text, ResKey)
            Else
                ctrl.Text = ""
            End If
            Try
                text = cRow.Item("UserFkt").ToString
                If text <> "" Then
                    Try
                        Dim f() As String = text.Split(Chr(126))
                        If f.GetUpperBound(0) >= 2 Then
                            If f(0) = "Shell" Then
                                If f(1) = "SetCalledObject" Then
                                    text = f(2).ToUpper
                                    Dim ObjectRef As Object = Nothing
                                    ' Change logging is switched off only while the object is
                                    ' looked up or created, and switched back on before it is
                                    ' used.
                                    cLog.firstChangeLogOnOff = False
                                    Try
                                        If Not earlyInitOff Then
                                            If colObj.Contains(text) Then


                                                ObjectRef = colObj.Item(text)
                                            Else

                                                ObjectRef = CreateObject(text, "")
                                                colObj.Add(ObjectRef, text)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        cLog.msgBoxComm(ex, "Error Create object :" & text, True)
                                    End Try
                                    cLog.firstChangeLogOnOff = True
                                    If Not ObjectRef Is Nothing Then
                                        CallByName(ObjectRef, "SetCalledObject", CallType.Method, ctrl)
                                    End If


                                End If
                                ' "ShowUserCtrl" and "ShowCOMObject" both embed the created object
                                ' as a child control of the page. This check is separate from the
                                ' SetCalledObject branch above.
                                If f(1) = "ShowUserCtrl" Or f(1) = "ShowCOMObject" Then
                                    text = f(2).ToUpper
                                    ' Typed as Control, so a created or cached object that is not
                                    ' a WinForms control fails the late conversion and is logged
                                    ' as an error.
                                    Dim ObjectRef As Windows.Forms.Control = Nothing
                                    cLog.firstChangeLogOnOff = False
                                    Try
                                        If Not earlyInitOff Then
                                            If colObj.Contains(text) Then


                                                ObjectRef = colObj.Item(text)
                                            Else

                                                ObjectRef = CreateObject(text, "")
                                                colObj.Add(ObjectRef, text)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        cLog.msgBoxComm(ex, "Error Create object :" & text, True)
                                    End Try
                                    cLog.firstChangeLogOnOff = True
                                    If Not ObjectRef Is Nothing Then
                                        ' The Contains check keeps repeated calls from adding the
                                        ' control twice. Because colObj shares one instance per
                                        ' ProgID, a second page naming the same ProgID receives
                                        ' that same control.
                                        If Not ctrl.Controls.Contains(ObjectRef) Then
                                            Try

                                                ctrl.Controls.Add(ObjectRef)
                                            Catch ex As Exception

                                            End Try
                                        End If
                                        ObjectRef.Visible = True

                                        ' Fill docking and BringToFront make the embedded control
                                        ' cover the whole page, above any designer controls on it.
                                        ObjectRef.Dock = Windows.Forms.DockStyle.Fill
                                        ObjectRef.BringToFront()
                                    End If

                                End If

                            End If
                        End If

                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Error Create object :" & text, True)
                    End Try
                End If
            Catch ex As Exception

            End Try

            setVisible = cUser.getVisibleAccess(cRow.Item("UserRights").ToString)
            Try
                ' A page that was removed earlier has no Parent, so the TabControl stored in its
                ' Tag by the TabControl overload is used to find the owner again.
                Dim ctrlPar As Windows.Forms.TabControl = ctrl.Parent
                If ctrlPar Is Nothing Then ctrlPar = ctrl.Tag
                If Not ctrlPar Is Nothing Then
                    ' Visible rights add the page back if it is missing; otherwise the page is
                    ' removed from TabPages and stays reachable only through the parent's Tag
                    ' collection.
                    If setVisible = True Then

                        If ctrlPar.TabPages.Contains(ctrl) = False Then
                            ctrlPar.TabPages.Add(ctrl)
                        End If
                    Else

                        If ctrlPar.TabPages.Contains(ctrl) = True Then
                            ctrlPar.TabPages.Remove(ctrl)
                        End If
                    End If

                End If
            Catch ex As Exception

            End Try


            Try
                If Not colCtrl.Contains(ctrl.Name) Then
                    'add the ctrl value across ctrl name
                    colCtrl.Add(ctrl.Name, ctrl.Name)
                End If
            Catch ex As Exception

            End Try
        Catch

        End Try

    End Function
    ''' <summary>
    ''' Applies the stored row to a form: caption, minimum image size, maximized state and an
    ''' optional called object. It returns 0 once the row has been read.
    ''' </summary>
    Friend Overridable Function getItem(ByVal ctrl As Form) As Long


        Dim flagnew As Boolean


        Try
            hookMouseMove(ctrl)
        Catch ex As Exception

        End Try

        Try
            Dim ctrlType As System.Type
            Dim cRow As System.Data.DataRow
            Dim text As String
            Dim ResKey, value1 As String
            Dim cCP As ProjNetMain.clsControlProperty
            If IsNothing(ctrl) = True Then
                Exit Function
            End If
            ' Tag holds the form's resource name, unlike the tab controls, whose Tag holds page
            ' collections or the parent.
            ctrl.Tag = resName 'save resource name of leading form
            ctrlType = ctrl.GetType()
            cRow = getRow("Control", ctrl.Name, flagnew)

            cRow.Item("Typ") = ctrlType.Name


            ' Forms use the "~frm.txt." prefix, so a form and a control with the same name still
            ' get different keys.
            ResKey = "~frm.txt." & resName & "~" & ctrl.Name
            If flagnew = True Then
                flagSave = True
                cRow.Item("FontSize") = ctrl.Font.Size
                Try
                    If cRow.Item("Text").ToString = "" Then
                        If ctrl.Text <> "" Then
                            res.resName = subDir
                            value1 = res.getLanguageResStr(ctrl.Text, ResKey, "German")
                            If value1 <> "" Then
                                cRow.Item("Text") = value1
                                flagSave = True
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
                cRow.Item("Key") = ""
            End If


            ' Any Key value written for a new row is replaced here, so every call ends with the
            ' current ResKey stored.
            cRow.Item("Key") = ResKey

            text = cRow.Item("text").ToString.Trim
            If text <> "" Then
                res.resName = subDir
                ctrl.Text = res.resStr(text, ResKey)
            Else
                ctrl.Text = ""
            End If

            Try
                ' Val returns 0 for an empty or non-numeric value, so a missing ImageSize leaves
                ' minImageSize at 0.
                minImageSize = Val(cRow.Item("ImageSize").ToString.Trim)
            Catch ex As Exception
                minImageSize = 0 'use default  
            End Try

            ' Typ first receives the runtime type name and is then fixed to "Form", so derived
            ' form classes are all stored under one type.
            cRow.Item("Typ") = "Form"

            ' The Property column is parsed by clsControlProperty. frmMaximized is reset on every
            ' call and set only when the stored state is Maximized.
            cCP = New ProjNetMain.clsControlProperty(cRow.Item("Property").ToString, "Form")
            frmMaximized = False
            If cCP.maximized = System.Windows.Forms.FormWindowState.Maximized Then
                Try
                    frmMaximized = True
                    ' The stored maximized state is always recorded in frmMaximized, but the
                    ' window itself is maximized only for users who are not the current
                    ' programmer.
                    If cUser.currentProgrammer = False Then
                        ctrl.WindowState = Windows.Forms.FormWindowState.Maximized
                    End If
                Catch ex As Exception

                End Try
            End If


            ' Set before the optional called-object step, so a failure in that step still returns
            ' 0.
            getItem = 0
            Try
                text = cRow.Item("UserFkt").ToString
                If text <> "" Then
                    Try
                        Dim f() As String = text.Split(Chr(126))
                        If f.GetUpperBound(0) >= 2 Then
                            If f(0) = "Shell" Then
                                If f(1) = "SetCalledObject" Then
                                    text = f(2).ToUpper
                                    Dim ObjectRef As Object = Nothing
                                    Try
                                        If Not earlyInitOff Then
                                            If colObj.Contains(text) Then


                                                ObjectRef = colObj.Item(text)
                                            Else

                                                ObjectRef = CreateObject(text, "")
                                                colObj.Add(ObjectRef, text)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        cLog.msgBoxComm(ex, "Error Create object :" & text, True)
                                    End Try

                                    If Not ObjectRef Is Nothing Then
                                        CallByName(ObjectRef, "SetCalledObject", CallType.Method, ctrl)
                                    End If


                                End If

                            End If
                        End If

                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Error Create object :" & text, True)
                    End Try
                End If
            Catch ex As Exception

            End Try

            Try
                If Not colCtrl.Contains(ctrl.Name) Then
                    'add the ctrl value across ctrl name
                    colCtrl.Add(ctrl.Name, ctrl.Name)
                End If
            Catch ex As Exception

            End Try
        Catch

        End Try
    End Function

End Class
