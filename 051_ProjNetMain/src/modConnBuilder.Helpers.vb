Imports System.IO

Partial Module modConnBuilder

    ''' <summary>
    ''' The form construction of the runtime controls (projRuntimeControls.clsConstruction): the
    ''' screens built from LangRes\Form\FormConstruction\*.xcon. That part builds on this one, so it is
    ''' reached late-bound by its ProgId.
    ''' </summary>
    Friend cConstr As Object
    Private defaultPath As String = ""

    ''' <summary>
    ''' Creates the form construction on first use.
    ''' </summary>
    Friend Sub createFormConstr()
        Try
            If cConstr Is Nothing Then cConstr = CreateObject("projRuntimeControls.clsConstruction")
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Form construction (projRuntimeControls) not available!", False)
        End Try
    End Sub

    ''' <summary>
    ''' An empty path is set to the last path given; any other path becomes the new default. Returns
    ''' the default path.
    ''' </summary>
    Friend Function SetPath(ByRef path As String) As String
        If path = "" Then
            path = defaultPath
        Else
            defaultPath = path
        End If
        Return defaultPath
    End Function

    ''' <summary>
    ''' Shows a picture file (relative to appPath\Bilder when no folder is given) in the scroll viewer.
    ''' </summary>
    Friend Sub showPicture(ByVal owner As Form, ByVal pic As String, ByVal caption As String)
        Try
            Dim f As String = pic
            If Path.GetDirectoryName(f) = "" Then f = appPath & "\Bilder\" & pic
            Dim frm As New frmScrollPic
            frm.Image = Image.FromFile(f)
            frm.windowText = caption
            frm.showIt(owner)
        Catch ex As Exception
            cLog.msgBoxComm(ex, "showPicture " & pic, True)
        End Try
    End Sub

    ''' <summary>
    ''' Collapses the tree nodes below the level shown by default (treeLevel).
    ''' </summary>
    Friend Sub collapsNodes(ByVal nodes As C1.Win.C1FlexGrid.NodeCollection)
        For Each nd As C1.Win.C1FlexGrid.Node In nodes
            If nd.Level >= treeLevel Then nd.Collapsed = True
        Next
    End Sub

    ''' <summary>
    ''' Registers a connection of the manual functions (SPS-Hand).
    ''' </summary>
    Friend Sub addHand(ByVal c As clsConn)
        If colHand Is Nothing Then colHand = New Collection
        If Not colHand.Contains(c.id) Then colHand.Add(c, c.id)
    End Sub

    ''' <summary>
    ''' Text of a name (file, table or area) from the System resources, keyed by the name itself.
    ''' </summary>
    Friend Function getSystemResWithoutPrefix(ByVal name As String) As String
        Try
            res.resName = "System"
            Return res.resStr(name, name)
        Catch ex As Exception
            Return name
        End Try
    End Function

    ''' <summary>
    ''' Colour of a message by its priority: messages 101 to 107 cyan, faults gold.
    ''' </summary>
    Friend Function getErrBackColor(ByVal prior As Integer) As Color
        If prior >= 101 And prior <= 107 Then Return Color.Cyan
        Return Color.Gold
    End Function

    Friend Sub setErrBackColor(ByVal prior As Integer, ByVal style As C1.Win.C1TrueDBGrid.Style)
        style.BackColor2 = Color.White
        style.BackColor = getErrBackColor(prior)
    End Sub

    ''' <summary>
    ''' Unhandled exceptions of the program and of its UI thread go to the log instead of ending it.
    ''' </summary>
    Friend Sub initException()
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf unhandledException
        AddHandler Application.ThreadException, AddressOf threadException
    End Sub

    Private Sub unhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Try
            cLog.msgBoxComm(CType(e.ExceptionObject, Exception), "Unhandled exception", True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub threadException(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        Try
            cLog.msgBoxComm(e.Exception, "Unhandled exception", True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' True when both arrays hold the same values (both Nothing counts as equal).
    ''' </summary>
    Friend Function IsEqual(ByVal a() As Integer, ByVal b() As Integer) As Boolean
        If a Is Nothing OrElse b Is Nothing Then Return a Is b
        If a.Length <> b.Length Then Return False
        For i As Integer = 0 To a.Length - 1
            If a(i) <> b(i) Then Return False
        Next
        Return True
    End Function

End Module
