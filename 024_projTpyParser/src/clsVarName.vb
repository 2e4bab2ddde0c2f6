' Builds a dotted path one level at a time: add appends a segment and remembers the earlier length
' for that level, and del cuts the name back to that length. getTabName counts repeated requests
' for the same child name under the current path, and getTabIndex reads that count back. init must
' run before add, because it sets the name and allocates the length array.
Imports System.Text

Class clsVarName
    Private name As String
    Private level As Short
    ''' <summary>
    ''' len(i) holds the name length from before the segment at level i was added.
    ''' </summary>
    Private len() As Short
    Private colIndex As New Collection
    Public debugMode As Boolean = False
    Public sBD As StringBuilder


    Overrides Function ToString() As String
        Return name
    End Function

    Public Sub init()
        Try
            name = ""
            level = 0
            ReDim len(100)
        Catch ex As Exception

        End Try

    End Sub

    Public Function add(ByVal subName As String) As String
        Try
            ' Erweiterung falls zu wenig Level Objekte erzeugt wurden
            If len.Length <= level Then
                ' Grows by 100 slots once level reaches the array size, so deep nesting never runs
                ' out of slots.
                ReDim Preserve len(len.Length + 100)
            End If
            ' Merken, den alten Name Länge, um nach löschen einer Level Ebene das vorherige Laenge einlesen zu koennen
            len(level) = name.Length

            If name = "" Then
                name = subName
            Else
                name = name & "." & subName
            End If
            level += 1

        Catch ex As Exception

        End Try
        Try
            ' sBD is only used in debug mode, so it must be assigned before debugMode is set to
            ' true.
            If debugMode Then
                sBD.AppendLine(name)
            End If

        Catch ex As Exception

        End Try

        Return name
    End Function

    Public Function del() As String

        Try
            If level > 0 Then
                level -= 1
                ' Example: "a" at level 1, then add("b") stores len(1)=1 and gives "a.b"; del
                ' restores "a".
                name = name.Substring(0, len(level))
            Else
                ' A del without a matching add resets the name to empty and leaves level at 0.
                msgBoxComm("clsVarName Level out of Range!")
                name = ""
            End If

        Catch ex As Exception

        End Try

        Return name
    End Function

    Public Function getTabName(ByVal newName As String) As String
        Dim strTabName As String = ""

        strTabName = name & "." & newName
        Try
            If colIndex.Contains(strTabName) Then
                ' Collection items cannot be replaced in place, so the count is removed and
                ' re-added under the same key: the first call stores 0, the second stores 1.
                Dim id As Integer = colIndex.Item(strTabName) + 1
                colIndex.Remove(strTabName)
                colIndex.Add(id, strTabName)
            Else
                colIndex.Add(0, strTabName)
            End If
        Catch ex As Exception

        End Try
        Return strTabName
    End Function

    Public Function getTabIndex(ByVal newName As String) As Integer
        Dim id As Integer = 0
        Dim strTabName As String = name & "." & newName

        Try
            If colIndex.Contains(strTabName) Then
                ' Gives 0 both for an unseen name and for a name requested once.
                id = colIndex.Item(strTabName)
            End If
        Catch ex As Exception
        End Try
        Return id
    End Function


End Class
