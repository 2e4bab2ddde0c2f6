' Tests that frmCompressMdb compacts a database file in place. MakeDb builds an SQLite file with
' many deleted rows, which leaves free pages to reclaim. Compress runs the form's CheckDBFormat
' and then its private compressMDB on that file. Meanwhile a 50 ms timer records and closes each
' message box, so the modal boxes never wait for a user. The test then checks for exactly one
' success message, a smaller file, no leftover suffixed copies, and the 10 surviving rows.
Imports System.Reflection
Imports System.Windows.Forms
Imports Mono.Data.Sqlite

Public Class CompressMdbTests

    ''' <summary>A database with 200 rows of which 190 are deleted, so compaction has pages to free.</summary>
    Private Shared Function MakeDb(dir As String) As String
        ' The file carries the .mdb extension although it is SQLite, so the success message names
        ' it a.mdb.
        Dim f As String = Path.Combine(dir, "a.mdb")
        Using c As New SqliteConnection("Data Source=" & f & ";Version=3;")
            c.Open()
            Using cmd As New SqliteCommand("CREATE TABLE T (ID INTEGER PRIMARY KEY AUTOINCREMENT, Txt TEXT(255))", c)
                cmd.ExecuteNonQuery()
            End Using
            For i As Integer = 1 To 200
                ' At 250 characters per row, the 200 rows span many pages, and most of those pages
                ' turn free once rows are deleted.
                Using cmd As New SqliteCommand("INSERT INTO T (Txt) VALUES ('" & New String("x"c, 250) & "')", c)
                    cmd.ExecuteNonQuery()
                End Using
            Next
            ' With AUTOINCREMENT the IDs run 1 to 200, so this deletes 190 rows and leaves the 10
            ' that are counted after compression.
            Using cmd As New SqliteCommand("DELETE FROM T WHERE ID > 10", c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Return f
    End Function

    ''' <summary>Runs the form's compressMDB on the file and returns the message boxes it showed (closed at once).</summary>
    Private Shared Function Compress(file As String) As List(Of String)
        Dim shown As New List(Of String)
        Using frm As New frmCompressMdb()
            Using t As New Timer() With {.Interval = 50}
                AddHandler t.Tick, Sub()
                                       For Each f As Form In Application.OpenForms
                                           If f.GetType().Name = "MessageBoxForm" Then
                                               shown.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                                               ' Closing the box changes OpenForms, so the loop
                                               ' stops here instead of iterating a changed
                                               ' collection.
                                               f.Close()
                                               Exit For
                                           End If
                                       Next
                                   End Sub
                t.Start()
                frm.CheckDBFormat(file)
                ' compressMDB is private, so it is invoked by reflection with the file path as its
                ' only argument.
                GetType(frmCompressMdb).GetMethod("compressMDB", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, New Object() {file})
            End Using
        End Using
        Return shown
    End Function

    <Fact>
    Public Sub CompressMdb_CompactsTheFileInPlace()
        Dim dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "cmdb" & Guid.NewGuid().ToString("N"))).FullName
        Dim f As String = MakeDb(dir)
        Dim before As Long = New FileInfo(f).Length

        Dim shown As List(Of String) = Compress(f)

        Assert.Equal(New String() {"MDB a.mdb compressed!"}, shown.ToArray())
        ' Compaction must free the pages the deleted rows left behind.
        Assert.True(New FileInfo(f).Length < before)
        Assert.False(File.Exists(f & ".mdb"))
        Assert.False(File.Exists(f & ".mdb.mdb"))
        Using c As New SqliteConnection("Data Source=" & f & ";Version=3;")
            c.Open()
            Using cmd As New SqliteCommand("SELECT COUNT(*) FROM T", c)
                Assert.Equal(10L, CLng(cmd.ExecuteScalar()))
            End Using
            ' Neither suffixed copy nor a table named ### may remain after compression.
            Using cmd As New SqliteCommand("SELECT COUNT(*) FROM sqlite_master WHERE name = '###'", c)
                Assert.Equal(0L, CLng(cmd.ExecuteScalar()))
            End Using
        End Using
    End Sub

End Class
