' Finds embedded manifest resources by the end of their name and turns them into streams, text,
' bitmaps or icons. It also reads the assembly version out of an embedded source file. Every
' loader goes through GetResourceStream, which returns Nothing when nothing matches.
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions

Public Module Mod_Resourcen

    Public Function GetResourceStream(ByVal Name As String, ByVal Ass As Assembly) As Stream
        Try
            Dim R As String() = Ass.GetManifestResourceNames()
            For Each RItem As String In R
                ' Matching ignores case and takes the part after a dot, so "logo.png" finds
                ' "Proj.Images.Logo.PNG"; the first match in manifest order wins.
                If RItem.ToUpper.EndsWith("." & Name.ToUpper) Then
                    Return Ass.GetManifestResourceStream(RItem)
                End If
            Next
            Return Nothing
        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try
    End Function

    Public Function getResourceText(ByVal Name As String) As String
        ' GetCallingAssembly names the assembly of whoever called this function. A missing
        ' resource yields a Nothing stream, which the StreamReader constructor rejects with an
        ' exception.
        Dim SR As StreamReader = New StreamReader(GetResourceStream(Name, Assembly.GetCallingAssembly))
        Dim InhaltDarin As String
        InhaltDarin = SR.ReadToEnd
        SR.Close()
        Return InhaltDarin
    End Function

    Public Function GetResourceBitmap(ByVal Name As String) As Bitmap
        Return New Bitmap(GetResourceStream(Name, Assembly.GetCallingAssembly))
    End Function
    Public Function GetResourceIcon(ByVal Name As String) As Icon
        Return New Icon(GetResourceStream(Name, Assembly.GetCallingAssembly))
    End Function
    Public Function GetResourceBitmap(ByVal Name As String, ByVal Ass As Assembly) As Bitmap
        Return New Bitmap(GetResourceStream(Name, Ass))
    End Function
    Public Function Base64ToImage(ByVal S As String) As Image
        Dim StrMemory As MemoryStream = New MemoryStream(Convert.FromBase64String(S))
        Return New Bitmap(StrMemory)
    End Function

    Public Function GetVersionFromResource() As String
        Dim Content As String = getResourceText("AssemblyInfo.vb")
        Dim R As New Regex("<Assembly\:\sAssemblyVersion\(""(\d*\.\d*\.\d*\.\d*)""\)\>")
        Dim TheMatch As Match = R.Match(Content)
        If TheMatch.Success Then
            Return TheMatch.Groups(1).Value
        End If
        Return "0.0.0.0"
    End Function

End Module
