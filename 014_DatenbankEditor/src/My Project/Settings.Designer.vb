Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' User settings of the program: LastDB is the folder of the last opened Profildatenbank.mdb.
    ''' They are saved when the program ends.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)
        Private Shared addedHandler As Boolean

        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            My.Settings.Save()
        End Sub

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                If Not addedHandler Then
                    addedHandler = True
                    AddHandler Global.System.Windows.Forms.Application.ApplicationExit, AddressOf AutoSaveSettings
                End If
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property LastDB() As String
            Get
                Return CType(Me("LastDB"), String)
            End Get
            Set(ByVal value As String)
                Me("LastDB") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.DatenbankEditor.My.MySettings
            Get
                Return Global.DatenbankEditor.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
