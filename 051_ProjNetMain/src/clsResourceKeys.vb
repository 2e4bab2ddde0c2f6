''' <summary>
''' Builds resource keys from a fixed prefix. PrefixResValue keys are prefix plus value;
''' PrefixResNameResValue keys are prefix, name, "~" and value.
''' </summary>
Public Class clsResourceKeys
    Private mKey As String
    Private mKeyU As String
    Private mType As enumKeyTypen
    Public Shared ReadOnly cellText As New clsResourceKeys("~cell.txt~", enumKeyTypen.PrefixResValue)
    Public Shared ReadOnly columnText As New clsResourceKeys("~grid.col~", enumKeyTypen.PrefixResValue)
    Public Shared ReadOnly captionText As New clsResourceKeys("~grid.cap~", enumKeyTypen.PrefixResValue)
    Public Shared ReadOnly captionSplitText As New clsResourceKeys("~grid.capsp~", enumKeyTypen.PrefixResValue)
    Public Shared ReadOnly userText As New clsResourceKeys("~user.txt~", enumKeyTypen.PrefixResValue)
    Public Shared ReadOnly msgText As New clsResourceKeys("~msg.txt~", enumKeyTypen.PrefixResValue)
    Public Shared ReadOnly plcloc As New clsResourceKeys("~plc.loc~", clsResourceKeys.enumKeyTypen.PrefixResValue)
    Public Shared ReadOnly dynamicText As New clsResourceKeys("~dyn.txt~", enumKeyTypen.PrefixResValue)

    Public Enum enumKeyTypen
        PrefixResValue
        PrefixResNameResValue
    End Enum

    ''' <summary>
    ''' These prefixes end in "." rather than "~" because ToString puts the resource name and then
    ''' "~" after them, for example "~btn.txt." + "ok" + "~" + "OK".
    ''' </summary>
    Public Shared ReadOnly labelText As New clsResourceKeys("~lbl.txt.", enumKeyTypen.PrefixResNameResValue)
    Public Shared ReadOnly menueText As New clsResourceKeys("~mnu.txt.", enumKeyTypen.PrefixResNameResValue)
    Public Shared ReadOnly buttonText As New clsResourceKeys("~btn.txt.", enumKeyTypen.PrefixResNameResValue)

    ''' <summary>
    ''' Texts of one program (projAutostart): its product name is part of the key, for a product named
    ''' Prog "~appl.txt.Prog~" + value.
    ''' </summary>
    Public Shared ReadOnly applText As New clsResourceKeys("~appl.txt." & Application.ProductName & "~", enumKeyTypen.PrefixResValue)

    ''' <summary>
    ''' Initialisiert die Eigenschaften
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="typ"></param>
    ''' <remarks></remarks>
    Friend Sub New(key As String, typ As enumKeyTypen)
        mKey = key
        ' The upper-case form is computed once here, so the key must not change after
        ' construction.
        mKeyU = key.ToUpper
        mType = typ
    End Sub

    ''' <summary>
    ''' Gibt den Key zurück
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Key As String
        Get
            Return mKey
        End Get
    End Property

    ''' <summary>
    ''' Gibt den Typ (Value/Name) des Keys zurück
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Type As enumKeyTypen
        Get
            Return mType
        End Get
    End Property

    ''' <summary>
    ''' Gibt den artgleichen Key zurück
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property UpperKey As String
        Get
            Return mKeyU
        End Get
    End Property

    ''' <summary>
    ''' Gibt den Key zurück
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function ToString() As String
        ' Declared Overloads rather than Overrides, so a call through an Object reference does not
        ' reach this method.
        ToString = mKey
    End Function

    ''' <summary>
    ''' Gibt den ResourceKey für die Resource zurück
    ''' </summary>
    ''' <param name="resName">Bei Name/Value wird der Name angegeben</param>
    ''' <param name="resValue">Bei Name/Value wird der Value angegeben oder bei Value der gesamte Value</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <summary>
    ''' The key of a value, for key types without a resource name (applText.ToString("Days")).
    ''' </summary>
    Public Overloads Function ToString(resValue As String) As String
        Return ToString("", resValue)
    End Function

    Public Overloads Function ToString(resName As String, resValue As String) As String
        ToString = ""

        If mType = enumKeyTypen.PrefixResValue Then
            ' Here resName is ignored. For example, cellText.ToString("x", "Hello") gives
            ' "~cell.txt~Hello".
            ToString = mKey & resValue
        Else
            ' A missing name is only reported, and the key is still built with an empty name. Any
            ' failure in the report is swallowed.
            If resName = "" Then Try : cLog.msgBoxComm("Error while building ResourceKey: Resourcename missing! Value:" & resValue) : Catch : End Try
            ToString = mKey & resName & "~" & resValue
        End If
    End Function
End Class
