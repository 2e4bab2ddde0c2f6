Imports ProjNetMain
Partial Friend Class clsHandleRuntimeControls
	Private Const MIN_WH As Integer = 10
	Private th As System.Threading.Thread

	''' <summary>
	''' These are the Win32 virtual-key codes for the right and left mouse buttons, in the form
	''' GetAsyncKeyState takes.
	''' </summary>
	Private Const VK_RBUTTON As Integer = &H2
	Private Const VK_LBUTTON As Integer = &H1
	''' <summary>
	''' Both fields are String, because in VB.NET one As clause types every name in the list. The
	''' same holds for xBase/yBase and the four Long fields further down.
	''' </summary>
	Public aktMDB, aktTable As String 'Zugriff von außen
	Public aktWkz As Long
	Public flagSetFocus As Boolean 'Für sauberes Control-Hide in InsertCtrlActivate
	'Collections
    'Hier werden alle Ctrl´s in jeder Instanz von Form frmMain gesammelt
	
    Dim nDragPos As Point 'Neue Position - für Verschieben von Controls
    Friend nSystemPos As Point
    Dim flagSave As Boolean
    Dim flagFktButton As Boolean
    Dim flagSurpressFktButton As Boolean 'Damit Fkt´s nicht nach Drag&Drop aufgerufen werden
    ''Aktionsbutton drag&drop
    Dim xBase, yBase As Double 'Relativierung auf FormVerzeichnis!
    Dim flagResize As Boolean
    Dim flagReadVal As Boolean
    Dim myWidth, myHeight, myTop, myLeft As Long
    Dim ds As DataSet
    Dim settingName As String 'Welches Setting
	Friend frmName As String
    Dim dbName As String
    Private WithEvents btnEnde As modControls.myEndeButton
    Private WithEvents cFkt As clsFktButton
    Friend Const txtHeight As Long = 30
    Friend Const txtWidth As Long = 70
    Private rBase As DataRow
    Private tFkt As DataTable
    Friend tCtrl As DataTable
    Private flagInit As Boolean
    Public Disabled As Boolean 'Bei Dialogen wie Kalender oder LoadDB enablen!´
    'Im lokalen Modus (auch bei Reports) hier die Base-FormName angeben um doppelte Nennungen auszuschließen
    Private baseFormName As String
    Private constType As clsPanelConstruction.enumConstructType
    Private aktLang As ProjNetMain.clsConnBuilder.enumLanguageID
    Private aktRefresh As Integer

    ''' <summary>
    ''' GetAsyncKeyState reports the key's physical state when it is called, not the state of a
    ''' queued message. The most significant bit of the result is set while the key is down.
    ''' </summary>
    Private Declare Function GetAsyncKeyState Lib "user32.dll" (ByVal vKey As Integer) As Integer
    ''' <summary>
    ''' The result is the handle of the window that currently has user input, which may belong to
    ''' another process.
    ''' </summary>
    Private Declare Function GetForegroundWindow Lib "user32" () As IntPtr
End Class
