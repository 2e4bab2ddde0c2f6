''' <summary>
''' The start of a hosted part's tests (see Env.vb): the machine copy, the project's Vorbereiten, the connection
''' builder, its Gestartet; and the main screen's function keys.
''' </summary>
Partial Friend Module Env
    Partial Private Sub Vorbereiten()
    End Sub

    Partial Private Sub Gestartet()
    End Sub

    Friend Function Start() As String
        ZeitgeberHier()
        If cBuild Is Nothing Then
            Kopie()
            Vorbereiten()
            cBuild = New ProjNetMain.clsConnBuilder(appPath, "")
            Gestartet()
        End If
        Return appPath
    End Function

    Friend Function OpenForm(name As String) As Form
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = name AndAlso f.Visible)
    End Function

    ''' <summary>
    ''' Shows the running program's main screen (051 frmMain, through the builder) and presses its function
    ''' key of the given name as the mouse does; the shipped LangRes\Form\System\Default.xfrm gives the keys
    ''' their user functions.
    ''' </summary>
    Friend Function Taste(name As String) As Button
        cBuild.showMachine()
        WarteAuf(Function() OpenForm("frmMain") IsNot Nothing)
        Dim b As Button = Application.OpenForms.Cast(Of Form)().First(Function(f) f.GetType().Name = "frmMain").Controls.Find(name, True).OfType(Of Button)().First()
        Dim m As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
        b.GetType().GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(b, {m})
        b.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(b, {EventArgs.Empty})
        b.GetType().GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(b, {m})
        Warte()
        Return b
    End Function
End Module
