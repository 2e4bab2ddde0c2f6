''' <summary>
''' Shows an About dialog: the load handler fills the labels, the logo and a long description text
''' from assembly metadata, the TwinCAT and XMLDataSvr versions from GetSystemType, the ADS NetId,
''' the registration text, process memory figures and every loaded assembly, then shows the current
''' user. Most steps sit in their own empty Try blocks, so a failing step only leaves its text out.
''' Escape hides the form, and a modal instance cannot stay minimized. OK asks for a registration
''' key when the product is not registered, then closes the form. Tooltips are owner-drawn: each
''' Draw first swaps in the current ADS status and paints only once the tooltip text matches it.
''' </summary>
Friend NotInheritable Class frmAbout
    Public LogoPicFilePath As String

    Private Sub frmAbout_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            If e.KeyCode = Windows.Forms.Keys.Escape Then 'escape key pressed
                ' Marking the key handled stops Escape from being processed further after the form
                ' hides itself.
                e.Handled = True
                Me.Hide()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Set the Title property dynamically from the Assembly information.
        Dim ApplicationTitle As String
        ' These defaults stay in place if GetSystemType throws, so 0 versions leave the version
        ' lines out of the description.
        Dim targetVersion As Short = 0
        Dim targetDevice As Short = 0
        Dim block As Boolean = False
        Try
            GetSystemType(targetVersion, targetDevice, block)
        Catch ex As Exception
        End Try
        ' Set Form Title
        If My.Application.Info.Title <> "" Then
            ApplicationTitle = My.Application.Info.Title
        Else
            ' When the title is empty, the assembly name is used with its last dotted part cut
            ' off, so a name like "Proj.Main" becomes "Proj".
            ApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        ' This caption is replaced further down by the Windows login text when getUserStatus
        ' succeeds.
        Me.Text = String.Format("About {0}", ApplicationTitle)
        ' Initialize all of the text displayed on the About Box.
        Me.LabelProductName.Text = My.Application.Info.ProductName
        Me.LabelVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        Try
            ' The executable's last write time is added to the version label, and the plain
            ' version stays if the file cannot be read.
            Me.LabelVersion.Text = Me.LabelVersion.Text & "  " & System.IO.File.GetLastWriteTime(Application.ExecutablePath)
        Catch ex As Exception
        End Try
        '
        If Not cBuild.logoPicturePath Is Nothing AndAlso cBuild.logoPicturePath.Length > 0 Then
            Try
                ' A logo path that cannot be loaded leaves the picture box unchanged.
                picLogoPicture.Load(cBuild.logoPicturePath)
            Catch
            End Try
        End If
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.LabelCompanyName.Text = My.Application.Info.CompanyName
        ' Build A Description
        Dim str As String = ""
        Try
            str = My.Application.Info.Description
            ' The "TwinCAT 3 disabled!" line only appears when no TwinCAT version was found and
            ' block is True.
            If targetVersion <> 0 Then
                str = str & vbNewLine & "TwinCAT Version: " & targetVersion
            Else
                If block Then str &= vbNewLine & "TwinCAT 3 disabled!"
            End If
            If targetDevice <> 0 Then
                str = str & vbNewLine & "XMLDataSvr Version: " & targetDevice
            End If
            str = str & vbNewLine & "Path: " & appPath
            Try
                ' A configured NetId takes priority, and the ADS client is only queried when the
                ' setting is empty.
                If settingADSAmsNetId <> "" Then
                    str = str & vbNewLine & "NetId: " & settingADSAmsNetId
                Else
                    str = str & vbNewLine & "NetId: " & cAds.getAdsClientNetId()
                End If
            Catch ex As Exception
            End Try
            Try
                str = str & vbNewLine & cReg.toString & vbNewLine & vbNewLine
            Catch ex As Exception
            End Try
            Try
                ' If any process property throws, the figures after it are skipped, but the lines
                ' already added are kept.
                Dim p As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess
                str &= "Handle(s) = " & p.HandleCount
                str &= vbNewLine
                str &= "Thread(s) = " & p.Threads.Count
                str &= vbNewLine
                str &= "Total Processortime = " & p.TotalProcessorTime.ToString
                str &= vbNewLine
                str &= "WorkingSet = " & formatByte(p.WorkingSet64)
                str &= vbNewLine
                str &= "WorkingSet Peak = " & formatByte(p.PeakWorkingSet64)
                str &= vbNewLine
                str &= "NonPaged System Mem. = " & formatByte(p.NonpagedSystemMemorySize64)
                str &= vbNewLine
                str &= "Paged System Mem. = " & formatByte(p.PagedSystemMemorySize64)
                str &= vbNewLine
                str &= "Paged Mem. = " & formatByte(p.PagedMemorySize64)
                str &= vbNewLine
                str &= "Paged Mem. Peak = " & formatByte(p.PeakPagedMemorySize64)
                str &= vbNewLine
                str &= "Virtual Mem. = " & formatByte(p.VirtualMemorySize64)
                str &= vbNewLine
                str &= "Virtual Mem. Peak = " & formatByte(p.PeakVirtualMemorySize64)
                str &= vbNewLine
                str &= "Private Mem. = " & formatByte(p.PrivateMemorySize64)
                str &= vbNewLine
            Catch ex As Exception
            End Try
            Dim assemblyInfoCollection() As Reflection.Assembly
            assemblyInfoCollection = System.AppDomain.CurrentDomain.GetAssemblies()
            ' Each assembly is concatenated in full before the assignment, so if CodeBase throws
            ' (as it does for dynamic assemblies), that assembly adds nothing and the loop moves
            ' on.
            For Each a As Reflection.Assembly In assemblyInfoCollection
                Try
                    str &= a.FullName & "   " & a.CodeBase
                    ' Only the assembly with an entry point, the executable, gets its entry method
                    ' name added.
                    If Not a.EntryPoint Is Nothing Then str &= "    " & a.EntryPoint.Name
                    str &= vbNewLine
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
        Try
            ' The ADS status sits outside the outer Try, so it is appended even when building the
            ' description failed earlier.
            str &= vbNewLine & cBuild.adsStatus(False)
        Catch ex As Exception
        End Try
        Me.TextBoxDescription.Text = str
        ' str is reused here to build the user label after the description has been assigned.
        str = ""
        res.resName = "System"
        str = res.resStr("Current User :")
        str &= " " & cUser.currentUser
        str &= " / " & cUser.getMemberStr()
        Try
            Me.Text = "Windows Login: " & getUserStatus()
        Catch ex As Exception
        End Try
        Try
            ' A single-space placeholder makes the tooltip appear at all, and ToolTip1_Draw
            ' replaces it with the real status text.
            ToolTip1.SetToolTip(Me.TextBoxDescription, " ")
            ToolTip1.SetToolTip(Me.OKButton, " ")
            ToolTip1.AutoPopDelay = 10000
            ToolTip1.InitialDelay = 50
            ToolTip1.ReshowDelay = 10
            ' OwnerDraw sends all tooltip painting to ToolTip1_Draw.
            ToolTip1.OwnerDraw = True
            ToolTip1.ShowAlways = True
        Catch ex As Exception
        End Try
        Me.lblUser.Text = str
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Try
            ' An empty or cancelled InputBox returns "", so nothing is registered, and the form
            ' closes either way, even if register throws.
            If cReg.isRegistrated = False Then
                Dim str As String = InputBox("Registration Key:", "Registration")
                If str <> "" Then cReg.register(str, True)
            End If
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub

    Private Sub frmAbout_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            ' Only a modal instance is restored, while a non-modal one may stay minimized.
            If Me.WindowState = FormWindowState.Minimized Then If Me.Modal Then Me.WindowState = FormWindowState.Normal
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolTip1_Draw(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawToolTipEventArgs) Handles ToolTip1.Draw
        Try
            Dim str As String = cBuild.adsStatus(False)
            ' If the text differs, for example the initial " " placeholder, it is only replaced
            ' and nothing is painted; the next Draw with matching text does the painting.
            If str <> ToolTip1.GetToolTip(e.AssociatedControl) Then
                ToolTip1.SetToolTip(e.AssociatedControl, str)
            Else
                ' The light lines along the left and top edges and the dark lines along the bottom
                ' and right edges give a raised border, and the -1 offsets keep the lines inside
                ' the bounds.
                e.DrawBackground()
                ' Draw the border.
                e.Graphics.DrawLines(SystemPens.ControlLightLight, New Point() { _
              New Point(0, e.Bounds.Height - 1), _
              New Point(0, 0), _
              New Point(e.Bounds.Width - 1, 0)})
                e.Graphics.DrawLines(SystemPens.ControlDarkDark, New Point() { _
              New Point(0, e.Bounds.Height - 1), _
              New Point(e.Bounds.Width - 1, e.Bounds.Height - 1), _
              New Point(e.Bounds.Width - 1, 0)})
                Dim flags As TextFormatFlags = TextFormatFlags.NoFullWidthCharacterBreak Or TextFormatFlags.VerticalCenter
                e.DrawText(flags)
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
