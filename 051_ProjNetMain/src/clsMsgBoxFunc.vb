' Holds the setup of up to five numbered function buttons for a message box. Each button has a
' callback, a prompt, an image and a close-after-press flag. The class also holds callbacks for
' the OK button and for closing the form, plus a help file and a picture name. All of it is public
' fields filled in by the caller.
Option Explicit Off

Imports System.Data.OleDb

''' <summary>
''' API to show an msgbox.
''' F1 is the built in Help Button, F2..Fn are customized buttons that have to be reaccessed by the key func1...5 when the eventfunction is called.
''' </summary>
Public Class clsMsgBoxFunc

    '### 16.12.09 new Func-Keys
    Public Delegate Function FuncKeyPressed() As Integer

    Public OKButtonCallback As FuncKeyPressed

    Public OKButtonMappingFkt1 As Boolean

    Public PlcResponseFormClosed As String

    Public FormClosedCallback As FuncKeyPressed

    ''' <summary>
    ''' A function button counts for visible only through its callback; the prompt, image and close
    ''' flag with the same number do not affect it.
    ''' </summary>
    Public fkt1Callback As FuncKeyPressed
    Public fkt2Callback As FuncKeyPressed
    Public fkt3Callback As FuncKeyPressed
    Public fkt4Callback As FuncKeyPressed
    Public fkt5Callback As FuncKeyPressed

    Public fkt1Prompt As String
    Public fkt2Prompt As String
    Public fkt3Prompt As String
    Public fkt4Prompt As String
    Public fkt5Prompt As String

    Public fkt1Image As Image = Nothing
    Public fkt2Image As Image = Nothing
    Public fkt3Image As Image = Nothing
    Public fkt4Image As Image = Nothing
    Public fkt5Image As Image = Nothing

    Public fkt1CloseAfterPress As Boolean
    Public fkt2CloseAfterPress As Boolean
    Public fkt3CloseAfterPress As Boolean
    Public fkt4CloseAfterPress As Boolean
    Public fkt5CloseAfterPress As Boolean

    Public helpFile As String = ""
    Public msgPicture As String = ""

    ''' <summary>
    ''' True when at least one of the five function callbacks is set. The OK and form-closed
    ''' callbacks do not count, and the setter ignores the value.
    ''' </summary>
    Public Property visible() As Boolean
        Get
            Dim v As Boolean = False
            If Not fkt1Callback Is Nothing Then
                v = True
            End If
            If Not fkt2Callback Is Nothing Then
                v = True
            End If
            If Not fkt3Callback Is Nothing Then
                v = True
            End If
            If Not fkt4Callback Is Nothing Then
                v = True
            End If
            If Not fkt5Callback Is Nothing Then
                v = True
            End If
            Return v
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Resets every callback, image, prompt and flag. Most of them already start as Nothing, empty
    ''' or False from their declarations, and PlcResponseFormClosed is left untouched.
    ''' </summary>
    Public Sub New()
        Try
            fkt1Callback = Nothing
            fkt2Callback = Nothing
            fkt3Callback = Nothing
            fkt4Callback = Nothing
            fkt5Callback = Nothing
            OKButtonCallback = Nothing

            fkt1Image = Nothing
            fkt2Image = Nothing
            fkt3Image = Nothing
            fkt4Image = Nothing
            fkt5Image = Nothing

            '### 16.12.09 new Func-Keys

            fkt1Prompt = ""
            fkt2Prompt = ""
            fkt3Prompt = ""
            fkt4Prompt = ""
            fkt5Prompt = ""

            OKButtonMappingFkt1 = False

            helpFile = ""
            msgPicture = ""
        Catch ex As Exception

        End Try
    End Sub

End Class
