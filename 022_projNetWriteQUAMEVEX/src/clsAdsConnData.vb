' Holds the settings and live state of one ADS variable link: the PLC variable, the control or
' callback that receives it, its notification handle, and its current and previous values. clone
' and copyTo assign every field directly, so a copy shares its controls, symbol, data objects and
' delegates with the source. terminate deletes the device notification in hdlConnect and clears
' the cached values.
Option Explicit On
Imports TwinCAT.Ads

Friend Class clsAdsConnData
    Public varName As String
    Public stringArg As String
    Public ctrl As System.Windows.Forms.Control
    Public ctrl2 As System.Windows.Forms.Control
    Public propName As String
    Public type As Type = Type.GetType("System.Void")
    Public arrayLen As Integer

    Public sym As ITcAdsSymbol
    Public convertType As enumAdsConvertType = enumAdsConvertType.None
    Public hdlConnect As Integer
    Public data As Object
    Public lastData As Object
    Public refresh As Integer = 200
    Public tbRows As DataRowCollection
    Public refId As String
    Public minVal As Integer = -1
    Public maxVal As Integer = -1
    Public connectType As enumAdsConnectType
    Public connectID As String
    Public UserUpdateHandle As Integer
    Public UserUpdateHandleEx As Object
    Public resourceName As String
    Public useBigType As Boolean = False
    Public callBackInvoke As clsADS.CallbackInvoke
    Public callBack As clsADS.UpdateCallback
    Public callBackEx As clsADS.UpdateCallbackEx
    Public key As String
    Friend Enum enumAdsConvertType
        None
        StringOneDim
        BoolArray
        StringArray
        BigType
        Int32Array
        Uint32Array

    End Enum
    Public Enum enumAdsConnectType
        None
        CallByName
        PLCErr
        FireEvent
        UpdateCallback
        UpdateCallbackEx
    End Enum
    ''' <summary>
    ''' Builds a new instance field by field, and reference-type fields are shared rather than
    ''' duplicated. Returns Nothing if any assignment throws, so callers must check the result.
    ''' </summary>
    Public Function clone() As clsAdsConnData
        Try
            Dim ret As New clsAdsConnData
            ret.varName = varName
            ret.stringArg = stringArg
            ret.ctrl = ctrl
            ret.ctrl2 = ctrl2
            ret.propName = propName
            ret.type = type
            ret.arrayLen = arrayLen

            ret.sym = sym
            ret.hdlConnect = hdlConnect
            ret.data = data
            ret.lastData = lastData
            ret.refresh = refresh
            ret.tbRows = tbRows

            ret.refId = refId
            ret.minVal = minVal
            ret.maxVal = maxVal
            ret.connectType = connectType
            ret.connectID = connectID
            ret.UserUpdateHandle = UserUpdateHandle
            ret.UserUpdateHandleEx = UserUpdateHandleEx
            ret.resourceName = resourceName
            ret.useBigType = useBigType

            ret.callBack = callBack
            ret.callBackEx = callBackEx
            ret.callBackInvoke = callBackInvoke

            ret.key = key
            Return ret
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Overwrites des the same way clone fills its result. If des is Nothing, the first assignment
    ''' throws and the error is swallowed, so nothing is copied and the caller sees no error.
    ''' </summary>
    Public Sub copyTo(des As clsAdsConnData)
        Try

            des.varName = varName
            des.stringArg = stringArg
            des.ctrl = ctrl
            des.ctrl2 = ctrl2
            des.propName = propName
            des.type = type
            des.arrayLen = arrayLen

            des.sym = sym
            des.hdlConnect = hdlConnect
            des.data = data
            des.lastData = lastData
            des.refresh = refresh
            des.tbRows = tbRows

            des.refId = refId
            des.minVal = minVal
            des.maxVal = maxVal
            des.connectType = connectType
            des.connectID = connectID
            des.UserUpdateHandle = UserUpdateHandle
            des.UserUpdateHandleEx = UserUpdateHandleEx
            des.resourceName = resourceName
            des.useBigType = useBigType

            des.callBack = callBack
            des.callBackEx = callBackEx
            des.callBackInvoke = callBackInvoke

            des.key = key
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Passing refresh = True keeps lastData, so the previous value is still there afterwards; the
    ''' default clears both values.
    ''' </summary>
    Public Sub terminate(ads As TcAdsClient, Optional ByVal refresh As Boolean = False)
        Try
            If refresh = False Then
                lastData = Nothing
            End If
            data = Nothing
            ' With no client or a disposed client, the delete is skipped and hdlConnect keeps its
            ' old value.
            If ads Is Nothing Then
                Exit Sub
            End If
            If ads.Disposed = True Then
                Exit Sub
            End If
            ' Zero means no notification is held, so calling terminate again deletes nothing.
            If hdlConnect <> 0 Then
                ads.DeleteDeviceNotification(hdlConnect)

                hdlConnect = 0
            End If
        Catch ex As Exception
            ' If the delete throws, the handle is still reset, so no later call retries it.
            hdlConnect = 0
        End Try
    End Sub
End Class
