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

    ''' <summary>The user presses a function key of a form's own key bar (clsFormRes) as the mouse does.</summary>
    Friend Sub FormTaste(f As Form, name As String)
        Dim b As Button = f.Controls.Find(name, True).OfType(Of Button)().First()
        Dim m As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
        For Each ev As String In {"OnMouseDown", "OnClick", "OnMouseUp"}
            b.GetType().GetMethod(ev, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(b, {If(ev = "OnClick", EventArgs.Empty, m)})
        Next
    End Sub

    ''' <summary>
    ''' The user presses the function key of the running program's main screen (051 frmMain, shown by the
    ''' builder) that the shipped resources (LangRes\Form\System\Default.xfrm) give the user function
    ''' "Shell~ShowCOMObject~ProgId~Method"; 051 creates the class by its ProgId and calls the method.
    ''' Waits until the form named form (by default the ProgId's class) shows; returns the open form of
    ''' the ProgId's class, if it is one.
    ''' </summary>
    Friend Function ShowComObject(progId As String, method As String, Optional form As String = Nothing) As Object
        Dim fkt As String = "Shell~ShowCOMObject~" & progId & "~" & method
        Dim taste As String = Xml.Linq.XDocument.Load(IO.Path.Combine(Env.appPath, "LangRes", "Form", "System", "Default.xfrm")).Root.Elements("Control").First(Function(c) c.Attribute("UserFkt")?.Value = fkt).Attribute("Name").Value
        Env.Taste(taste)
        If form Is Nothing Then form = progId.Substring(progId.LastIndexOf("."c) + 1)
        Env.WarteAuf(Function() Env.OpenForm(form) IsNot Nothing)
        Return Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.GetType().FullName = progId)
    End Function
End Module
