Imports TwinCAT.Ads
Imports ProjNetMain

''' <summary>
''' ADS client that tracks whether TwinCAT and the PLC are running. It reconnects by itself on PLC
''' state and router changes and reports changes through TwincatState and PlcState.
''' </summary>
Public Class CLS_Ads
    Inherits TcAdsClient

    Public Event TwincatState(ByVal TwincatInRunMode As Boolean)
    Public Event PlcState(ByVal PLCinRunMode As Boolean)
    Dim _TwincatInRunMode As Boolean
    Dim _PLCinRunMode As Boolean
    Dim _ADS_NetID As String
    Dim _ADS_Port As Integer
    Dim _VarHandle As Integer
    Dim _LastErrorMessage As String

    ''' <summary>
    ''' The parameters are untyped and are converted on assignment, so a port that cannot become an
    ''' Integer throws here. No connection is made until ADS_Connect is called.
    ''' </summary>
    Public Sub New(ByVal ADS_NetID, ByVal ADS_Port)
        ' This call initializes variables and builds the ADSClient
        MyBase.New()
        _ADS_NetID = ADS_NetID
        _ADS_Port = ADS_Port
    End Sub

    ''' <summary>
    ''' Setzt die Eigenschaft TwincatInRunMode
    ''' </summary>
    Public Property TwincatInRunMode() As Boolean
        Set(ByVal value As Boolean)
            _TwincatInRunMode = value
        End Set
        Get
            Return _TwincatInRunMode
        End Get
    End Property

    ''' <summary>
    ''' Setzt die Eigenschaft PLCinRunMode
    ''' </summary>
    Public Property PLCinRunMode() As Boolean
        Set(ByVal value As Boolean)
            _PLCinRunMode = value
        End Set
        Get
            Return _PLCinRunMode
        End Get
    End Property

    ''' <summary>
    ''' Setzt die Eigenschaft ADS_NetID
    ''' </summary>
    Public Property ADS_NetID() As String
        Set(ByVal value As String)
            _ADS_NetID = value
        End Set
        Get
            Return _ADS_NetID
        End Get
    End Property

    ''' <summary>
    ''' Setzt die Eigenschaft ADS_Port
    ''' </summary>
    Public Property ADS_Port() As Integer
        Set(ByVal value As Integer)
            _ADS_Port = value
        End Set
        Get
            Return _ADS_Port
        End Get
    End Property

    ''' <summary>
    ''' Erstellt die ADS Verbindung
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ADS_Connect()
        Try
            Dim tcadsState As StateInfo
            ' Lets pending UI messages run before the blocking connect.
            Application.DoEvents()
            Connect(_ADS_NetID, _ADS_Port)                                      ' AMS Router verbindung Herstellen
            If TryReadState(tcadsState) <> AdsErrorCode.NoError Then            ' Status des Twincat abfragen
                RaiseEvent TwincatState(False)
                Exit Sub
            End If
            ' DeviceState 0 or 1 counts as TwinCAT running. This method only ever sets the flag to
            ' True; it goes back to False only in the router notification.
            If tcadsState.DeviceState = 0 Or tcadsState.DeviceState = 1 Then    ' Wenn Twincat im RUN Modus ist *
                _TwincatInRunMode = True                                        ' Eigenschaft setzen
                RaiseEvent TwincatState(_TwincatInRunMode)                      ' Event auslösen
            End If
            ' The handle stays 0 when the PLC is not in Run. That lets the next Run notification
            ' call ADS_Connect again.
            If tcadsState.AdsState <> AdsState.Run Then Exit Sub                ' Wenn die SPS nicht im RUN Modus ist, keine Kommunikation aufbauen
            ' A nonzero handle marks the link as established. The state handlers test for 0 to
            ' decide whether to reconnect.
            _VarHandle = CreateVariableHandle(".PI")                            ' ADS-Kommunikation starten
            _PLCinRunMode = True                                                ' Eigenschaft setzen
            RaiseEvent PlcState(_PLCinRunMode)                                  ' Event auslösen

        Catch ex As Exception
            ' These three message prefixes only show a box and return, so TwincatState(False) is
            ' not raised. The check matches message text and depends on its language.
            If ex.Message.StartsWith("Länge ") Or ex.Message.StartsWith("Ads-Error 0x12") Or ex.Message.StartsWith("Ads-Error 0x710") Then
                ' DefaultDesktopOnly shows the box on the active desktop even though no owner
                ' window is given.
                MessageBox.Show(ex.Message, ex.TargetSite.ToString, MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                Exit Sub
            End If
            RaiseEvent TwincatState(False)
        End Try
    End Sub

    Private Sub _ADS_AdsStateChanged(ByVal sender As Object, ByVal e As AdsStateChangedEventArgs) Handles MyBase.AdsStateChanged
        ' Reconnecting only while no handle exists stops repeated Run notifications from creating
        ' extra handles.
        If e.State.AdsState = AdsState.Run Then                     ' Wenn die SPS in den Run Modus wechselt und die Kommunikation aber noch nicht hergestellt ist *

            If _VarHandle = 0 Then ADS_Connect()                    ' ADS Verbindung Herstellen

        ElseIf e.State.AdsState = AdsState.Stop Then                ' Wenn die SPS in den Stop Modus wechselt

            ' The handle is only reset to 0, so the next change to Run creates a new one through
            ' ADS_Connect.
            _VarHandle = 0                                          '   Eigenschaft setzen
            _PLCinRunMode = False                                   '   Eigenschaft setzen
            RaiseEvent PlcState(_PLCinRunMode)                      '   Event auslösen

        End If
    End Sub

    Private Sub _ADS_AmsRouterNotification(ByVal sender As Object, ByVal e As AmsRouterNotificationEventArgs) Handles MyBase.AmsRouterNotification
        ' Any router state other than Start clears both run flags and the handle.
        If e.State <> AmsRouterState.Start Then                     ' Wenn der Router nicht gestartet ist

            _VarHandle = 0                                          '   Eigenschaft setzen
            _PLCinRunMode = False                                   '   Eigenschaft setzen
            _TwincatInRunMode = False                               '   Eigenschaft setzen
            RaiseEvent TwincatState(_TwincatInRunMode)              '   Event auslösen
            RaiseEvent PlcState(_PLCinRunMode)                      '   Event auslösen

        Else

            If _VarHandle = 0 Then ADS_Connect()                    ' ADS Verbindung Herstellen

        End If
    End Sub

    ''' <summary>
    ''' Ereignisänderung festlegen
    ''' </summary>
    ''' <param name="variableName">Name der PLC Variable</param>
    ''' <param name="transMode">Übertragungs modus</param>
    ''' <param name="cycleTime">Zykluszeit</param>
    ''' <param name="maxDelay">maximale verzögerung bis die daten übertragen werden</param>
    ''' <param name="userData">Userdaten die an die Empfangsroutine weitergegeben werden (in diesem Fall der Index</param>
    ''' <param name="type">Type des Daten</param>
    ''' <returns>NotificationHandle der Zugriffsroutine übergeben</returns>
    Public Overloads Function AddDeviceNotificationEx(ByVal variableName As String, ByVal transMode As AdsTransMode, _
                ByVal cycleTime As Integer, ByVal maxDelay As Integer, _
                ByVal userData As Object, ByVal type As [Type]) As Integer
        ' Rethrows with the variable name in the message, so callers can see which variable
        ' failed.
        Try
            Return MyBase.AddDeviceNotificationEx(variableName, transMode, cycleTime, maxDelay, userData, type)
        Catch ex As Exception
            Throw Texte.AsException("Fehler beim verbinden der Variable ""{0}"". Message: {1}", variableName, ex.Message)
        End Try
    End Function

    Public Overloads Function AddDeviceNotificationEx(ByVal variableName As String, ByVal transMode As AdsTransMode, _
                ByVal cycleTime As Integer, ByVal maxDelay As Integer, ByVal userData As Object, ByVal type As [Type], _
                ByVal args As Integer()) As Integer
        Try
            Return MyBase.AddDeviceNotificationEx(variableName, transMode, cycleTime, maxDelay, userData, type, args)
        Catch ex As Exception
            Throw Texte.AsException("Fehler beim verbinden der Variable ""{0}"". Message: {1}", variableName, ex.Message)
        End Try
    End Function

    Public Overloads Function CreateVariableHandle(ByVal variableName As String) As Integer
        Try
            Return MyBase.CreateVariableHandle(variableName)
        Catch ex As Exception
            Throw Texte.AsException("Fehler beim ermitteln des Handles der Variable ""{0}"". Message: {1}", variableName, ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Global xml to symbol
    ''' </summary>
    ''' <param name="PlcVarName">String: name of the plc variable the data is given to</param>
    ''' <param name="sXML">String: Xml text itself</param>
    ''' <param name="xPath">String: defines where in the PLC variable the xml document is located</param>
    ''' <returns>Long: error code (bet does not give error acces PLC and errors instead are thrown)</returns>
    ''' <remarks></remarks>
    Public Function WriteXmlToSymbol(ByVal PlcVarName As String, ByVal sXML As String, Optional ByVal xPath As String = "/dataentry") As Long
        ' Creates a new XML data server object on every call. On success the function reaches its
        ' end and returns 0; any error is reported and returns -1.
        Try
            Dim XMLDAT As New TCXMLDATASRVLib.TcXmlDataSrv
            XMLDAT.WriteXmlToSymbol(_ADS_NetID, _ADS_Port, PlcVarName, sXML, xPath) ' Im Ads eintragen
        Catch ex As Exception
            cApp.msgBoxComm(Texte("Fehler WriteXmlToSymbol : {0}", ex.Message), clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Error, 0, True)
            Return -1
        End Try
    End Function


    ''' <summary>
    ''' Liest eine XML Datei ein und schreibt deren Inhalt in die PLC Variable
    ''' </summary>
    ''' <param name="PlcVarName">String: name of the plc variable the data is given to</param>
    ''' <param name="XmlFile">String: path of the xml file</param>
    ''' <param name="xPath">String: defines where in the PLC variable the xml document is located</param>
    ''' <returns>Long: -1 on error</returns>
    Function WriteXmlFileToSymbol(ByVal PlcVarName As String, ByVal XmlFile As String, Optional ByVal xPath As String = "/dataentry") As Long
        ' A file that does not exist skips the write and returns 0, the same value as a successful
        ' write.
        Try
            Dim fiXmlDatei = New System.IO.FileInfo(XmlFile)
            If fiXmlDatei.Exists Then
                Dim xml As String = ""
                Dim ri = New System.IO.StreamReader(fiXmlDatei.FullName)
                xml = ri.ReadToEnd
                ri.Close()
                ' Errors from WriteXmlToSymbol are already caught inside it and come back as -1.
                Return WriteXmlToSymbol(PlcVarName, xml, xPath)
            End If
        Catch ex As Exception
            cApp.msgBoxComm(Texte("Fehler WriteXmlFileToSymbol : {0}", ex.Message), clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Error, 0, True)
            Return -1
        End Try
    End Function

End Class
