''' <summary>
''' Status window with a message line, an optional progress bar and an optional cancel button.
''' Callers update it through AddText, which hides the bar for a negative maximum and otherwise sets
''' maximum and value, then calls Application.DoEvents so the window repaints during long work on
''' the UI thread. Setting ShowAbbruch toggles the button, enlarges the form when true and resets
''' Abbruch. The button only sets Abbruch, which callers must poll. Timer1 closes the form when it
''' ticks.
''' </summary>
Public Class FRM_Status

    Private _ShowAbbruch As Boolean = False
    Private _Abbruch As Boolean = False

    Public Property ShowAbbruch() As Boolean
        Get
            Return _ShowAbbruch
        End Get
        Set(value As Boolean)
            _ShowAbbruch = value
            BTN_Abbruch.Visible = value
            If value Then
                Me.Height = 161
            End If
            _Abbruch = False
        End Set
    End Property

    Public ReadOnly Property Abbruch() As Boolean
        Get
            Return _Abbruch
        End Get
    End Property

    Sub New()
        InitializeComponent()


    End Sub

    Sub New(ByVal Text As String)
        InitializeComponent()
        Label1.Text = Text
    End Sub

    Private Sub FRM_Status_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = Texte("Server Status")
        BTN_Abbruch.Text = Texte("Abbruch")
    End Sub

    Sub AddText(ByVal Text As String)
        AddText(Text, -1, 0)
    End Sub

    Sub AddText(ByVal Text As String, ByVal ProgressMax As Integer, ByVal ProgressCount As Integer)
        If ProgressMax < 0 Then
            ProgressBar1.Visible = False
        Else
            ProgressBar1.Visible = True
            ProgressBar1.Maximum = ProgressMax
            ProgressBar1.Value = ProgressCount
        End If
        Label1.Text = Text
        Application.DoEvents()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.Close()
    End Sub

    Private Sub BTN_Abbruch_Click(sender As Object, e As EventArgs) Handles BTN_Abbruch.Click
        _Abbruch = True
    End Sub
End Class
