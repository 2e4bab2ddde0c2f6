''' <summary>
''' Dialog for editing a font setting string: the constructor builds a clsFontGridData from the
''' incoming string and fills three text boxes from it, and OK writes the boxes back and stores the
''' object's toString in setFontSize. OK stays False unless btnOK is clicked, so callers should
''' check it before using setFontSize. Load creates cFormRes and FormClosing closes and releases it.
''' </summary>
Friend Class frmEditGridFont
    Private cf As clsFontGridData
    Public cFormRes As clsFormRes
    Public setFontSize As String
    Public OK As Boolean

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        OK = True
        Try
            If Me.txtFontSize.Text <> "" Then
                ' Text that CInt cannot convert throws into the Catch, so both "abc" and an empty
                ' box give 0.
                cf.fontGrid = CInt(Me.txtFontSize.Text)
            Else
                cf.fontGrid = 0
            End If
        Catch ex As Exception
            cf.fontGrid = 0
        End Try
        Try
            If Me.txtCapFontSize.Text <> "" Then
                ' The Catch here is empty, so unconvertible text leaves fontCap at its earlier
                ' value instead of 0.
                cf.fontCap = CInt(Me.txtCapFontSize.Text)
            Else
                cf.fontCap = 0
            End If
        Catch ex As Exception
        End Try
        Try
            If Me.txtCapFont.Text <> "" Then
                ' CShort throws outside -32768..32767, giving 0.
                cf.capLines = CShort(Me.txtCapFont.Text)
            Else
                cf.capLines = 0
            End If
        Catch ex As Exception
            cf.capLines = 0
        End Try
        ' setFontSize is assigned only here, so it is unchanged after Cancel.
        setFontSize = cf.toString
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        OK = False
        Me.Close()
    End Sub

    Public Sub New(ByVal fontSize As String)
        InitializeComponent()
        Try
            ' If this throws, cf stays Nothing and the reads below throw into an empty Catch,
            ' leaving the boxes as they were.
            cf = New clsFontGridData(fontSize)
        Catch ex As Exception
        End Try
        Try
            Me.txtFontSize.Text = cf.sFontGrid
            Me.txtCapFontSize.Text = cf.sFontCap
            Me.txtCapFont.Text = cf.sCapLines
        Catch ex As Exception
        End Try
        OK = False
    End Sub

    Private Sub frmEditUserText_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' If cFormRes was never created in Load, it is Nothing and the Try swallows the
            ' failure.
            cFormRes.close()
            cFormRes = Nothing
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmEditUserText_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            cFormRes = New clsFormRes(Me, "EditUserFont", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception
        End Try
        Try
            ' This repeats the constructor's filling of the boxes from cf.
            Me.txtFontSize.Text = cf.sFontGrid
            Me.txtCapFontSize.Text = cf.sFontCap
            Me.txtCapFont.Text = cf.sCapLines
        Catch ex As Exception
        End Try
    End Sub
End Class
