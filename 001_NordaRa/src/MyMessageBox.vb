''' <summary>
''' Dialog that replaces MessageBox and shows translated button texts. B1 on the left is the
''' AcceptButton and B3 on the right is the CancelButton. The Style passed in decides each button's
''' text, whether it is visible, and which DialogResult its click returns.
''' </summary>
Public Class MyMessageBox

    ' Variable für den Style (Standartbuttons)
    Private _Style As MessageBoxButtons


    ''' <summary>
    ''' Neue MessageBox mit individuelen Button Texten
    ''' </summary>
    ''' <param name="Message">Nachricht</param>
    ''' <param name="Titel">Titel</param>
    ''' <param name="Style">Styleattribut mit den Standartbuttons</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Message As String, ByVal Titel As String, ByVal Style As MessageBoxButtons)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fragezeichen Icon anzeigen
        Me.Icon = System.Drawing.SystemIcons.Question

        'Text in das Form Schreiben
        Label1.Text = Message

        'Titel in das From schreiben
        Me.Text = Titel

        ' Variable für den Style beschreiben
        _Style = Style

        ' Case für den Style, je nach Button Code, Buttontext zuordnen
        Select Case _Style
            ' Two-button styles use only the outer buttons and hide B2, so Enter picks the left
            ' answer and Esc picks the right one.
            Case MessageBoxButtons.YesNo
                ' Texte der ersten drei Buttons austauschen
                B1.Text = Texte("Ja")
                B2.Visible = False
                B3.Text = Texte("Nein")
            ' The order here is Retry, Ignore, Abort, not the usual Abort, Retry, Ignore, so Enter
            ' gives Retry.
            Case MessageBoxButtons.AbortRetryIgnore
                B1.Text = Texte("Wiederholen")
                B2.Text = Texte("Ignorieren")
                B3.Text = Texte("Abbruch")
            Case MessageBoxButtons.OK
                B1.Text = Texte("OK")
                B2.Visible = False
                B3.Visible = False
            Case MessageBoxButtons.OKCancel
                B1.Text = Texte("OK")
                B2.Visible = False
                B3.Text = Texte("Abbruch")
            Case MessageBoxButtons.RetryCancel
                B1.Text = Texte("Wiederholen")
                B2.Visible = False
                B3.Text = Texte("Abbruch")
            ' Cancel sits in the middle and No on the right, so Esc (B3) answers No here, not
            ' Cancel.
            Case MessageBoxButtons.YesNoCancel
                B1.Text = Texte("Ja")
                B2.Text = Texte("Abbruch")
                B3.Text = Texte("Nein")
        End Select
    End Sub

    Private Sub MyMessageBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    ''' <summary>
    ''' Click Event für den ersten Button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub B1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B1.Click
        ' B1 always carries the positive answer: Yes, Retry or OK, because it is the AcceptButton.
        Select Case _Style
            Case MessageBoxButtons.YesNo
                Me.DialogResult = Windows.Forms.DialogResult.Yes
            Case MessageBoxButtons.AbortRetryIgnore
                Me.DialogResult = Windows.Forms.DialogResult.Retry
            Case MessageBoxButtons.OK
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case MessageBoxButtons.OKCancel
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case MessageBoxButtons.RetryCancel
                Me.DialogResult = Windows.Forms.DialogResult.Retry
            Case MessageBoxButtons.YesNoCancel
                Me.DialogResult = Windows.Forms.DialogResult.Yes
        End Select
        ' Once DialogResult is set, a modal ShowDialog returns. Hiding instead of closing keeps
        ' the instance alive for the caller.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Click Event für den zweiten Button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub B2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B2.Click
        ' B2 is visible only for AbortRetryIgnore and YesNoCancel. The None values belong to
        ' styles where B2 is hidden.
        Select Case _Style
            Case MessageBoxButtons.YesNo
                Me.DialogResult = Windows.Forms.DialogResult.None
            Case MessageBoxButtons.AbortRetryIgnore
                Me.DialogResult = Windows.Forms.DialogResult.Ignore
            Case MessageBoxButtons.OK
                Me.DialogResult = Windows.Forms.DialogResult.None
            Case MessageBoxButtons.OKCancel
                Me.DialogResult = Windows.Forms.DialogResult.None
            Case MessageBoxButtons.RetryCancel
                Me.DialogResult = Windows.Forms.DialogResult.None
            Case MessageBoxButtons.YesNoCancel
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End Select
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Click Event für den dritten Button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub B3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B3.Click
        ' The designer gives B3 DialogResult Cancel, but this handler runs after the button
        ' applies it and overwrites it, for example with No or Abort.
        Select Case _Style
            Case MessageBoxButtons.YesNo
                Me.DialogResult = Windows.Forms.DialogResult.No
            Case MessageBoxButtons.AbortRetryIgnore
                Me.DialogResult = Windows.Forms.DialogResult.Abort
            Case MessageBoxButtons.OK
                Me.DialogResult = Windows.Forms.DialogResult.None
            Case MessageBoxButtons.OKCancel
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case MessageBoxButtons.RetryCancel
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case MessageBoxButtons.YesNoCancel
                Me.DialogResult = Windows.Forms.DialogResult.No
        End Select
        Me.Hide()
    End Sub
End Class
