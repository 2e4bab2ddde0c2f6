Imports System.Reflection
Imports System.Windows.Forms

''' <summary>Reaches the controls of the part's forms by name, as a user would click them.</summary>
Friend Module Util
    Friend Function Ctl(Of T)(owner As Object, name As String) As T
        Dim p As PropertyInfo = owner.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        If p IsNot Nothing Then Return CType(p.GetValue(owner), T)
        Return CType(owner.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(owner), T)
    End Function

    Friend Sub Click(owner As Object, name As String)
        Dim o As Object = Ctl(Of Object)(owner, name)
        If TypeOf o Is ToolStripItem Then CType(o, ToolStripItem).PerformClick() Else CType(o, Button).PerformClick()
    End Sub

    Friend Function Invoke(owner As Object, name As String, ParamArray args() As Object) As Object
        Return owner.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance, Nothing, args.Select(Function(a) a.GetType()).ToArray(), Nothing).Invoke(owner, args)
    End Function

    ''' <summary>The plug-in path of ProjNetMain's user function "Shell~ShowCOMObject~ProgId~Method".</summary>
    Friend Function ShowComObject(progId As String, method As String) As Object
        Dim o As Object = CreateObject(progId)
        CallByName(o, method, CallType.Method)
        Env.Warte(500)
        Return o
    End Function
End Module
