' Declares the form's two clsMySettings fields and its clsFormRes field WithEvents, so Handles
' clauses in this partial class can receive their events.
Imports projStyleIcons
Imports ProjNetMain
Imports C1.Win.C1TrueDBGrid
Imports System.Windows.Forms
Imports Microsoft.Win32.TaskScheduler
Imports System.Drawing
Imports projFIp
Imports System.Globalization.CultureInfo
Imports VB = Microsoft.VisualBasic

Partial Class frmBackupCfg
    Inherits System.Windows.Forms.Form

#Region "Form-Settings"
    ''' <summary>
    ''' Both settings fields share one type, so each handler must name the field whose events it
    ''' receives.
    ''' </summary>
    Private WithEvents FormSettings As clsMySettings
    Private WithEvents ProjSettings As clsMySettings
#End Region
#Region "FormResources"
    Private WithEvents ResF As clsFormRes

#End Region
End Class
