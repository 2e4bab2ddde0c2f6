' Declares the state of a partial class that ties a form to a named resource: the events it
' raises, WithEvents fields for the form, its controls, menus, splitter and touch components,
' collections and dictionaries for per-control data, and fields that track gestures. The resource
' name can be read but not set from outside, the system menu can be set only within the class, and
' the zoom factor is read from the zoom component with a fallback of 1.0. These fields are
' per-instance state for the class's other parts, except the shared cAds.
#Region "Imports"
Imports System.ComponentModel
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Util
Imports System.configuration
Imports System.Resources
Imports ProjStyleIcons
Imports C1.Win.C1Report
Imports C1.C1Report
Imports ProjTpyParser
Imports ProjNetMain.clsFieldTranspose
Imports ProjNetMain.clsTpyLex
Imports projFip
Imports ProjNetMain.clsADS
Imports C1.C1Pdf
Imports C1.Win.C1TrueDBGrid
Imports C1.Win.C1SuperTooltip
Imports C1.Win.TouchToolKit
Imports System.Net.Mail
#End Region

Partial Public Class clsFormRes
    Private Const DBG_BY_CTRLNAME = False ' nur zum DebugZweck
    Private Const SetMouseEnter = True

    Public Event evUserFkt As evUserFktEventHandler

    Public Event errLine As errLineEventHandler
    Public Event refreshForm As refreshFormEventHandler
    Public Event refreshFormAfterEdit As refreshFormAfterEditEventHandler
    Public Event ZoomFactorChanged As ZoomFactorChangedEventHandler
    Public Event GestureAction As GestureActionEventHandler

    ''' <summary>
    ''' Gives Friend code the same resName value that resourceName returns.
    ''' </summary>
    Friend ReadOnly Property internalResName As String
        Get
            Return resName
        End Get
    End Property
    Friend frmMaximized As Boolean
    Public changed As Boolean

    ''' <summary>
    ''' Instance fields, so a gesture's state, delta arguments, point count, start point and target
    ''' keep their values between calls.
    ''' </summary>
    Private gestureState As enumGestureState
    Private gestureDeltaArgs As ManipulationDeltaEventArgs
    Private gesturePoints As Integer
    Private gestureStart As Point
    Private gestureTarget As Control
    Private exclCtrl() As Control

    Friend WithEvents frmMain As Form
    Private fktContainer As Control
    Private ds As DataSet

    Private resName As String
    Private resNameMenu As String
    Friend subDir As String

    Private cRes As clsResource

    Private WithEvents cFktButton As clsFktButton
    ''' <summary>
    ''' A WithEvents field follows only the object currently assigned. Assigning another control
    ''' unhooks the Handles-bound handlers from the old one and hooks them to the new one.
    ''' </summary>
    Private WithEvents button As Button
    Private WithEvents label As Label
    Private WithEvents textbox As TextBox

    ''' <summary>
    ''' Both flags are Boolean, and both start False.
    ''' </summary>
    Private flagSplitterChanged, flagSplitterSave As Boolean
    Private WithEvents cSplitter As clsInternSettings
    Private WithEvents split As SplitContainer

    Private colSplit As Collection
    Private colMouse As Collection
    Private colGrid As Collection
    Private colButton As Collection
    Private colLabel As Collection
    Private colTextbox As Collection
    Private colMenu As Collection
    Private colContextMenu As Collection

    Private resFileName As String
    Private resSplitName As String

    Private WithEvents mnu As ToolStripItem
    Private mMenu As MenuStrip
    Private sysmenu As ContextMenuStrip

    ''' <summary>
    ''' The dictionaries are only declared here, so they stay Nothing until some code assigns them.
    ''' </summary>
    Friend dicGridRes As Dictionary(Of String, clsGridRes)
    Friend dicDataGridRes As Dictionary(Of String, clsDataGridRes)

    ''' <summary>
    ''' Shared, so every clsFormRes instance uses the same clsADS object.
    ''' </summary>
    Private Shared cAds As clsADS
    Private colCtrl As Collection

    ''' <summary>
    ''' Created with New at construction, so these menu items exist before any menu is built, and
    ''' their Handles-bound handlers are hooked from the start.
    ''' </summary>
    Private WithEvents mnuTmpHelp As New ToolStripMenuItem
    Private WithEvents mnuTmp1 As New ToolStripMenuItem
    Private WithEvents mnuTmp2 As New ToolStripMenuItem
    Private WithEvents mnuTmp3 As New ToolStripMenuItem
    Private WithEvents mnuRootHome As New ToolStripMenuItem
    Private withoutSystemMenu As Boolean
    Private objFocus As Control
    Private currLangStr As String
    Private currUser As String
    Private autoRefreshFormAfterEdit As Boolean

    ''' <summary>
    ''' Can be Nothing; zoomFaktor checks for that before reading the factor.
    ''' </summary>
    Private WithEvents c1Zoom As C1.Win.TouchToolKit.C1Zoom
    Private WithEvents c1Touch As C1.Win.TouchToolKit.C1TouchEventProvider

    Private MouseWheelObj As Control
    Private cHelpToolTips As clsHelpToolTips

    Private menuHelpOnOff As ToolStripItem
    Private lostFocusAction As Short

    ''' <summary>
    ''' The setter is Private and only logs a message without storing the value, so resName never
    ''' changes through this property.
    ''' </summary>
    Public Property resourceName() As String
        Get
            Return resName
        End Get
        Private Set(value As String)
            Call cLog.msgBoxComm("Setting ResourceName is RealOnly!")
        End Set
    End Property

    ''' <summary>
    ''' Callers can only read the system menu. It is set only from inside this class.
    ''' </summary>
    Public Property getSysMenu() As ContextMenuStrip
        Get
            Return sysmenu
        End Get
        Private Set(value As ContextMenuStrip)
            sysmenu = value
        End Set
    End Property

    Public ReadOnly Property zoomFaktor As Single
        Get
            ' Defaults to 1.0, meaning unscaled, so callers can scale sizes without a null check.
            ' With no zoom component, or when reading it throws, the factor stays 1.0.
            Dim rVal As Single = 1.0!
            Try
                If Not c1Zoom Is Nothing Then
                    ' For example, a factor of 1.5 makes a caller that multiplies a 100-pixel
                    ' width by zoomFaktor get 150 pixels.
                    rVal = c1Zoom.ZoomFactor
                End If
            Catch ex As Exception
                rVal = 1.0!
            End Try
            Return rVal
        End Get
    End Property

End Class
