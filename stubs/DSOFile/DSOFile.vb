' Stand-in for the DSOFile COM library (dsofile.dll, OLE document properties). ProjNetMain's
' regDsoFile only checks that the class can be created by its ProgId; with it, no registration
' (regsvr32) is attempted. projShowPLCVars reads and writes the custom (user-defined) properties
' of its watch files through it. For a file that is no OLE compound document the library keeps
' the properties in the file's "\005DocumentSummaryInformation" stream beside the data
' (an NTFS alternate stream, "file:stream"); here that stream is the file "<file>:<stream>" in
' the same folder, in the OLE property-set format (user-defined section, strings as VT_LPWSTR).
Imports System.IO
Imports System.Text

Namespace DSOFile

    Public Enum dsoFileOpenOptions
        dsoOptionDefault = 0
        dsoOptionDontAutoCreate = 1
        dsoOptionOpenReadOnlyIfNoWriteAccess = 2
        dsoOptionUseMBCStringsForNewSets = 4
    End Enum

    Public Interface OleDocumentProperties
        Sub Open(ByVal sfilename As String, Optional ByVal [ReadOnly] As Boolean = False, Optional ByVal Options As dsoFileOpenOptions = dsoFileOpenOptions.dsoOptionDefault)
        ReadOnly Property CustomProperties As CustomProperties
        Sub Save()
        Sub Close(Optional ByVal SaveBeforeClose As Boolean = False)
    End Interface

    Public Class CustomProperty
        Friend ReadOnly owner As CustomProperties
        Private ReadOnly pName As String
        Private pValue As Object

        Friend Sub New(ByVal owner As CustomProperties, ByVal name As String, ByVal value As Object)
            Me.owner = owner
            pName = name
            pValue = value
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return pName
            End Get
        End Property

        Public Property Value As Object
            Get
                Return pValue
            End Get
            Set(ByVal v As Object)
                pValue = v
                owner.dirty = True
            End Set
        End Property

        Public Sub Remove()
            owner.list.Remove(Me)
            owner.dirty = True
        End Sub
    End Class

    Public Class CustomProperties
        Implements IEnumerable
        Friend ReadOnly list As New List(Of CustomProperty)
        Friend dirty As Boolean

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        ''' <summary>By position (0-based) or by name.</summary>
        Default Public ReadOnly Property Item(ByVal index As Object) As CustomProperty
            Get
                If TypeOf index Is String Then
                    For Each p In list
                        If String.Compare(p.Name, CStr(index), True) = 0 Then Return p
                    Next
                    Throw New ArgumentException("Property not found: " & CStr(index))
                End If
                Return list(CInt(index))
            End Get
        End Property

        Public Function Add(ByVal sPropName As String, ByRef Value As Object) As CustomProperty
            For Each p In list
                If String.Compare(p.Name, sPropName, True) = 0 Then Throw New ArgumentException("Property exists: " & sPropName)
            Next
            Dim c As New CustomProperty(Me, sPropName, Value)
            list.Add(c)
            dirty = True
            Return c
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    <System.Runtime.InteropServices.ProgId("DSOFile.OleDocumentProperties")>
    Public Class OleDocumentPropertiesClass
        Implements OleDocumentProperties

        Private Shared ReadOnly fmtUser As New Guid("D5CDD505-2E9C-101B-9397-08002B2CF9AE")
        Private Shared ReadOnly fmtDoc As New Guid("D5CDD502-2E9C-101B-9397-08002B2CF9AE")
        Private Const streamName As String = ChrW(5) & "DocumentSummaryInformation"

        Private fName As String
        Private readOnlyOpen As Boolean
        Private props As CustomProperties

        Private Function streamFile() As String
            Return fName & ":" & streamName
        End Function

        ''' <summary>
        ''' Options is ignored here, so write access is never checked at Open. The library honours
        ''' its flags, such as dsoOptionOpenReadOnlyIfNoWriteAccess, which opens read-only when the
        ''' file cannot be written.
        ''' </summary>
        Public Sub Open(ByVal sfilename As String, Optional ByVal [ReadOnly] As Boolean = False, Optional ByVal Options As dsoFileOpenOptions = dsoFileOpenOptions.dsoOptionDefault) Implements OleDocumentProperties.Open
            If fName IsNot Nothing Then Throw New InvalidOperationException("A document is already open.")
            If Not File.Exists(sfilename) Then Throw New FileNotFoundException("File not found", sfilename)
            fName = sfilename
            readOnlyOpen = [ReadOnly]
            props = New CustomProperties
            If File.Exists(streamFile) Then readSet(File.ReadAllBytes(streamFile))
        End Sub

        Public ReadOnly Property CustomProperties As CustomProperties Implements OleDocumentProperties.CustomProperties
            Get
                If props Is Nothing Then Throw New InvalidOperationException("No document open.")
                Return props
            End Get
        End Property

        Public Sub Save() Implements OleDocumentProperties.Save
            If props Is Nothing Then Throw New InvalidOperationException("No document open.")
            If readOnlyOpen Then Throw New IOException("Document is open read-only.")
            File.WriteAllBytes(streamFile, writeSet())
            props.dirty = False
        End Sub

        Public Sub Close(Optional ByVal SaveBeforeClose As Boolean = False) Implements OleDocumentProperties.Close
            If SaveBeforeClose AndAlso props IsNot Nothing AndAlso props.dirty Then Save()
            props = Nothing
            fName = Nothing
        End Sub

        ' Property set stream: header (byte order FFFE, version, system id, class id, section
        ' count), section list (format id, offset), then the user-defined section: size, count,
        ' (id, offset) pairs, the dictionary (id 0), the code page (id 1) and the values.
        Private Sub readSet(ByVal b() As Byte)
            If b.Length < 28 OrElse BitConverter.ToUInt16(b, 0) <> &HFFFE Then Throw New IOException("No property set stream")
            Dim nSec As Integer = BitConverter.ToInt32(b, 24)
            For s As Integer = 0 To nSec - 1
                Dim g(15) As Byte
                Array.Copy(b, 28 + s * 20, g, 0, 16)
                If New Guid(g) <> fmtUser Then Continue For
                Dim sec As Integer = BitConverter.ToInt32(b, 28 + s * 20 + 16)
                Dim n As Integer = BitConverter.ToInt32(b, sec + 4)
                Dim offs As New Dictionary(Of Integer, Integer)
                For i As Integer = 0 To n - 1
                    offs(BitConverter.ToInt32(b, sec + 8 + i * 8)) = sec + BitConverter.ToInt32(b, sec + 12 + i * 8)
                Next
                Dim codePage As Integer = 1252
                If offs.ContainsKey(1) Then codePage = BitConverter.ToUInt16(b, offs(1) + 4)
                Dim enc As Encoding = If(codePage = 1200, Encoding.Unicode, Encoding.GetEncoding(codePage))
                Dim names As New Dictionary(Of Integer, String)
                If offs.ContainsKey(0) Then
                    Dim p As Integer = offs(0)
                    Dim cnt As Integer = BitConverter.ToInt32(b, p)
                    p += 4
                    For i As Integer = 0 To cnt - 1
                        Dim id As Integer = BitConverter.ToInt32(b, p)
                        Dim len As Integer = BitConverter.ToInt32(b, p + 4)
                        p += 8
                        If codePage = 1200 Then
                            names(id) = Encoding.Unicode.GetString(b, p, len * 2).TrimEnd(ChrW(0))
                            p += len * 2
                            p = (p + 3) And Not 3
                        Else
                            names(id) = enc.GetString(b, p, len).TrimEnd(ChrW(0))
                            p += len
                        End If
                    Next
                End If
                For Each kv In names
                    If offs.ContainsKey(kv.Key) Then props.list.Add(New CustomProperty(props, kv.Value, readValue(b, offs(kv.Key), enc)))
                Next
            Next
        End Sub

        Private Shared Function readValue(ByVal b() As Byte, ByVal p As Integer, ByVal enc As Encoding) As Object
            Dim vt As Integer = BitConverter.ToUInt16(b, p)
            p += 4
            Select Case vt
                Case 2 : Return BitConverter.ToInt16(b, p)
                Case 3 : Return BitConverter.ToInt32(b, p)
                Case 5 : Return BitConverter.ToDouble(b, p)
                Case 11 : Return BitConverter.ToInt16(b, p) <> 0
                Case 30 : Return enc.GetString(b, p + 4, BitConverter.ToInt32(b, p)).TrimEnd(ChrW(0))
                Case 31 : Return Encoding.Unicode.GetString(b, p + 4, BitConverter.ToInt32(b, p) * 2).TrimEnd(ChrW(0))
                Case 64 : Return DateTime.FromFileTimeUtc(BitConverter.ToInt64(b, p)).ToLocalTime
                Case Else : Return Nothing
            End Select
        End Function

        Private Function writeSet() As Byte()
            Dim vals As New MemoryStream
            Dim w As New BinaryWriter(vals)
            Dim offs As New List(Of Integer)
            Dim n As Integer = props.Count
            Dim head As Integer = 8 + (n + 2) * 8
            ' dictionary (id 0)
            offs.Add(head + CInt(vals.Position))
            w.Write(n)
            For i As Integer = 0 To n - 1
                Dim s As String = props.list(i).Name & ChrW(0)
                w.Write(i + 2)
                w.Write(s.Length)
                w.Write(Encoding.Unicode.GetBytes(s))
                pad(w)
            Next
            ' code page (id 1): Unicode
            offs.Add(head + CInt(vals.Position))
            w.Write(CInt(2))
            w.Write(CShort(1200))
            w.Write(CShort(0))
            For Each p In props.list
                offs.Add(head + CInt(vals.Position))
                Dim v As Object = p.Value
                If TypeOf v Is Integer OrElse TypeOf v Is Short Then
                    w.Write(CInt(3)) : w.Write(CInt(v))
                ElseIf TypeOf v Is Boolean Then
                    w.Write(CInt(11)) : w.Write(CShort(If(CBool(v), -1, 0))) : w.Write(CShort(0))
                ElseIf TypeOf v Is Double OrElse TypeOf v Is Single Then
                    w.Write(CInt(5)) : w.Write(CDbl(v))
                ElseIf TypeOf v Is Date Then
                    w.Write(CInt(64)) : w.Write(CDate(v).ToFileTimeUtc)
                Else
                    Dim s As String = CStr(v) & ChrW(0)
                    w.Write(CInt(31)) : w.Write(s.Length) : w.Write(Encoding.Unicode.GetBytes(s))
                    pad(w)
                End If
            Next
            w.Flush()
            Dim secBody() As Byte = vals.ToArray
            Dim ms As New MemoryStream
            Dim o As New BinaryWriter(ms)
            o.Write(CUShort(&HFFFE)) : o.Write(CUShort(0)) : o.Write(CInt(&H20006))
            o.Write(Guid.Empty.ToByteArray)
            o.Write(CInt(2))
            ' an empty DocumentSummaryInformation section first, as the library writes it
            o.Write(fmtDoc.ToByteArray) : o.Write(CInt(68))
            o.Write(fmtUser.ToByteArray) : o.Write(CInt(76))
            o.Write(CInt(8)) : o.Write(CInt(0))
            o.Write(CInt(head + secBody.Length)) : o.Write(n + 2)
            For i As Integer = 0 To offs.Count - 1
                o.Write(i)
                o.Write(offs(i))
            Next
            o.Write(secBody)
            o.Flush()
            Return ms.ToArray
        End Function

        Private Shared Sub pad(ByVal w As BinaryWriter)
            While w.BaseStream.Position Mod 4 <> 0
                w.Write(CByte(0))
            End While
        End Sub

    End Class

End Namespace
