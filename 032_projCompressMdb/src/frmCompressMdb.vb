' Compacts Access .mdb files the user picks, first converting older formats to format 9 through
' Access automation. Button1_Click runs CheckDBFormat and then compressMDB on each file twice:
' once with msg off, then again with msg on, so only the second pass shows message boxes.
' CheckDBFormat writes a converted copy to the file name plus ".mdb" and copies it over the
' original. compressMDB deletes that leftover, copies the original to the same name, compacts the
' copy with JRO into a name plus ".mdb.mdb", and moves the result back over the original. After a
' successful compaction, openDB opens the file through OLE DB and creates and drops a scratch
' table.
Imports System.IO
Imports System.Data.OleDb
Imports System

Public Class frmCompressMdb
    ''' <summary>
    ''' Start folder for the open dialog. After each processed file it becomes that file's folder,
    ''' so the next dialog opens where the last file was.
    ''' </summary>
    Private appPath As String = Application.StartupPath
    Private dlgOpen As New OpenFileDialog
    ''' <summary>
    ''' Gates every message box in the form; Button1_Click turns it off for the first pass over each
    ''' file and on for the second.
    ''' </summary>
    Private msg As Boolean = True

    Private Sub frmCompressMdb_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' A failure to set the button image is swallowed so loading the form still completes.
            Button1.Image = iml.Images.Item("compress")
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            dlgOpen.InitialDirectory = appPath
            dlgOpen.Filter = "(*.mdb)|*.mdb"
            dlgOpen.Multiselect = True
            Dim r As DialogResult = dlgOpen.ShowDialog
            If r = Windows.Forms.DialogResult.OK Then
                ' Each file gets the format check and compaction twice: the first pass runs
                ' silently, and the second repeats both steps on the already processed file with
                ' messages enabled.
                For Each f As String In dlgOpen.FileNames
                    msg = False
                    CheckDBFormat(f)
                    compressMDB(f)
                    msg = True
                    CheckDBFormat(f)
                    compressMDB(f)
                    appPath = Path.GetDirectoryName(f)
                Next
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Compacts fProg in place through temporary siblings: for C:\d\a.mdb the copy is
    ''' C:\d\a.mdb.mdb and the compacted output is C:\d\a.mdb.mdb.mdb. An empty path or a missing
    ''' file skips straight to the cleanup at the end. Errors are reported only when msg is True.
    ''' </summary>
    Friend Sub compressMDB(ByVal fProg As String)
        Try
            If fProg <> "" Then
                If File.Exists(fProg) Then
                    ' The lock file shares the base name, so C:\d\a.mdb is checked as C:\d\a.ldb;
                    ' if it exists the database is treated as open and is not compacted.
                    Dim ldb As String = Path.GetDirectoryName(fProg) & "\" & Path.GetFileNameWithoutExtension(fProg) & ".ldb"
                    If Not File.Exists(ldb) Then
                        Try
                            ' The JRO engine is late-bound; if the COM class can't be created, the
                            ' exception goes to the inner Catch and the cleanup below still runs.
                            Dim objJet As Object = CreateObject("JRO.JetEngine")
                            If objJet IsNot Nothing Then
                                Dim tempMDB1, tempMDB2 As String
                                ' A leftover copy, such as CheckDBFormat's converted file, is
                                ' removed first, because File.Copy without the overwrite flag
                                ' throws when the target exists.
                                If File.Exists(fProg & ".mdb") Then
                                    System.IO.File.Delete(fProg & ".mdb")
                                End If
                                System.IO.File.Copy(fProg, fProg & ".mdb")
                                If File.Exists(fProg & ".mdb") Then
                                    tempMDB1 = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fProg & ".mdb"
                                    tempMDB2 = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fProg & ".mdb.mdb"

                                    ' Only the copy is compacted, so the original stays untouched
                                    ' until a compacted file is known to exist.
                                    objJet.CompactDatabase(tempMDB1, tempMDB2)

                                    ' Success is judged only by the output file existing. Only
                                    ' then is the original replaced by it and the copy removed.
                                    If File.Exists((fProg & ".mdb.mdb")) Then
                                        If File.Exists(fProg) Then
                                            System.IO.File.Delete(fProg)
                                        End If
                                        System.IO.File.Move(fProg & ".mdb.mdb", fProg)
                                        If File.Exists(fProg & ".mdb") Then
                                            System.IO.File.Delete(fProg & ".mdb")
                                        End If
                                        openDB(fProg)
                                        If msg Then MsgBox("MDB " & Path.GetFileName(fProg) & " compressed!", MsgBoxStyle.SystemModal)
                                    Else
                                        If msg Then MsgBox("Error compressing MDB! (0)", MsgBoxStyle.SystemModal)
                                    End If

                                Else
                                    If msg Then MsgBox("Error MDB not found!", MsgBoxStyle.SystemModal)
                                End If
                                ' Releases the COM reference on both the success and the
                                ' copy-not-found paths.
                                If Runtime.InteropServices.Marshal.IsComObject(objJet) Then Runtime.InteropServices.Marshal.ReleaseComObject(objJet)
                                objJet = Nothing
                            End If
                        Catch ex As Exception
                            If msg Then MsgBox("Error Compress MDB (1)   " & ex.ToString, MsgBoxStyle.SystemModal)
                        End Try
                    Else
                        If msg Then MsgBox("Nothing compressed! MDB " & fProg & " is not closed! ", MsgBoxStyle.SystemModal)
                        ' openDB is still called when the lock file exists, so its create and drop
                        ' commands run against a database that is open elsewhere.
                        openDB(fProg)
                    End If
                End If
            End If
        Catch ex As Exception
            If msg Then MsgBox("Error Compress MDB (2)" & ex.ToString, MsgBoxStyle.SystemModal)
        End Try
        ' Both temp names are removed on every exit path, including after a failed compaction or a
        ' skipped file. If the original was deleted but the output not moved in, the copy takes its
        ' name back first.
        Try
            If Not File.Exists(fProg) AndAlso File.Exists(fProg & ".mdb") Then System.IO.File.Move(fProg & ".mdb", fProg)
            If System.IO.File.Exists((fProg & ".mdb")) Then
                System.IO.File.Delete(fProg & ".mdb")
            End If
            If System.IO.File.Exists((fProg & ".mdb.mdb")) Then
                System.IO.File.Delete(fProg & ".mdb.mdb")
            End If
        Catch ex As Exception
            If msg Then MsgBox("Error Compress MDB (3)" & ex.ToString, MsgBoxStyle.SystemModal)
        End Try

    End Sub

    ''' <summary>
    ''' Opens mdbFile through OLE DB, then drops, creates, alters and drops a scratch table named
    ''' [###]. The first drop clears a leftover from an earlier run; it fails normally when the
    ''' table is absent, so its error is ignored. Errors from create and alter are shown when msg is
    ''' True; the final drop's errors are not.
    ''' </summary>
    Private Sub openDB(ByVal mdbFile As String)
        Try
            Dim cmdText As String = "CREATE TABLE [###]"


            Dim myAccessConn As New OleDbConnection(getConnString(mdbFile))

            myAccessConn.Open()

            Try
                cmdText = "DROP TABLE [###]"
                Dim myCommand As OleDbCommand = New OleDbCommand(cmdText, myAccessConn)
                myCommand.ExecuteNonQuery()

            Catch ex As Exception

            End Try
            '//Create The Table
            Try
                cmdText = "CREATE TABLE [###]"
                Dim myCommand As OleDbCommand = New OleDbCommand(cmdText, myAccessConn)
                myCommand.ExecuteNonQuery()

            Catch ex As Exception
                If msg Then MsgBox("Error Open compressed MDB " & ex.ToString, MsgBoxStyle.SystemModal)
            End Try
            Try
                cmdText = "Alter TABLE [###] ADD ID char"
                Dim myCommand As OleDbCommand = New OleDbCommand(cmdText, myAccessConn)
                myCommand.ExecuteNonQuery()

            Catch ex As Exception
                If msg Then MsgBox("Error Open compressed MDB " & ex.ToString, MsgBoxStyle.SystemModal)
            End Try
            Try
                cmdText = "DROP TABLE [###]"
                Dim myCommand As OleDbCommand = New OleDbCommand(cmdText, myAccessConn)
                myCommand.ExecuteNonQuery()

            Catch ex As Exception

            End Try

            myAccessConn.Close()

        Catch ex As Exception
            If msg Then MsgBox("Error Open compressed MDB " & ex.ToString, MsgBoxStyle.SystemModal)
        End Try


    End Sub

    Private Function getConnString(ByVal path As String) As String
        Dim strPath As String = ""

        ' Both values are wrapped in Chr(34) quotes, so C:\my data\a.mdb gives Data Source="C:\my
        ' data\a.mdb";Provider="Microsoft.Jet.OLEDB.4.0" and a path containing a semicolon stays
        ' one value.
        strPath = "Data Source=" & Chr(34) & path & Chr(34) & ";Provider=" & Chr(34) & "Microsoft.Jet.OLEDB.4.0" & Chr(34)

        Return strPath
    End Function

    ''' <summary>
    ''' Converts file to Access format 9, the value CheckDBFormat labels 2000, writing the result to
    ''' file plus ".mdb" and leaving the original in place. It returns quietly when CreateObject
    ''' yields Nothing; an exception from CreateObject is reported when msg is True.
    ''' </summary>
    Private Sub convertMDBFormatTo2000(ByVal file As String)
        Try
            Dim accessApp = CreateObject("Access.Application")
            If accessApp Is Nothing Then
                Return
            End If
            With accessApp
                'Call the ConvertAccessProject if it was found.
                .ConvertAccessProject(file, file & ".mdb", 9)
            End With
            Try

            Catch ex As Exception
                accessApp.Quit()
                accessApp = Nothing

            End Try

        Catch ex As Exception
            If msg Then MsgBox("Error Open compressed MDB " & ex.ToString, MsgBoxStyle.SystemModal)
        End Try


    End Sub

    ''' <summary>
    ''' Reads the file's format through Access automation and converts formats 0, 2, 7 and 8 to
    ''' format 9 in file plus ".mdb", then copies that over the original. If Access can't be
    ''' started, the method returns with no message and the file is left as it is.
    ''' </summary>
    Sub CheckDBFormat(ByVal file As String)
        Dim ACMsg As String = ""

        Dim AccessApp As Object = Nothing ' set reference to access

        Dim fileFormat As Integer = 0

        Dim Converted As Boolean = False
        Try
            Try
                AccessApp = CreateObject("Access.Application") ' open access
            Catch ex As Exception
                Return
            End Try

            If AccessApp Is Nothing Then Return ' if access isnt installed, exit the function.

            With AccessApp

                ' Clears temp names left by earlier runs so the conversion target is free.
                Try
                    If System.IO.File.Exists(file & ".mdb") Then
                        System.IO.File.Delete(file & ".mdb")
                    End If
                    If System.IO.File.Exists(file & ".mdb.mdb") Then
                        System.IO.File.Delete(file & ".mdb.mdb")
                    End If
                Catch ex As Exception
                    If msg Then MsgBox("Error CheckDBFormat (1)" & ex.ToString, MsgBoxStyle.SystemModal)
                End Try
                Try
                    'Call the OpenCurrentDatabase method and pass it the database to be opened.
                    .OpenCurrentDatabase(file)
                Catch ex As Exception

                End Try

                'Get the format of the current database
                Try
                    ' If no database could be opened, this read fails and fileFormat stays 0,
                    ' which the Select below handles like a convertible format.
                    fileFormat = .CurrentProject.FileFormat
                Catch ex As Exception
                    fileFormat = 0
                End Try
                Try
                    ' Converted is set only when ConvertAccessProject returns without throwing.
                    ' Formats 9, 10, 11, 12 and 14 just record a label, and any other value leaves
                    ' ACMsg empty, so nothing is reported.
                    Select Case fileFormat
                        Case 0
                            ' Case 0 has no label, so its success message reads "Convert Access
                            ' Format  to 2000".
                            ACMsg = ""
                            Try
                                .ConvertAccessProject(file, file & ".mdb", 9)
                                Converted = True
                            Catch ex As Exception

                            End Try


                        Case 2
                            ACMsg = "2"
                            Try
                                .ConvertAccessProject(file, file & ".mdb", 9)
                                Converted = True
                            Catch ex As Exception

                            End Try
                        Case 7
                            ACMsg = "95"
                            Try
                                .ConvertAccessProject(file, file & ".mdb", 9)
                                Converted = True
                            Catch ex As Exception

                            End Try
                        Case 8
                            ACMsg = "97"
                            Try
                                .ConvertAccessProject(file, file & ".mdb", 9)
                                Converted = True
                            Catch ex As Exception

                            End Try
                        Case 9
                            ACMsg = "2000"
                        Case 10
                            ACMsg = "2002"
                        Case 11
                            ACMsg = "2003"
                        Case 12
                            ACMsg = "2007"
                        Case 14
                            ACMsg = "2010"

                    End Select
                Catch ex As Exception

                End Try

                Try
                    'Close the current database
                    .CloseCurrentDatabase()
                Catch ex As Exception

                End Try

            End With
            Try
                'Quit the Access application
                AccessApp.Quit()
                AccessApp = Nothing
            Catch ex As Exception

            End Try
        Catch ex As Exception
            If msg Then MsgBox("Error CheckDBFormat (2)" & ex.ToString, MsgBoxStyle.SystemModal)
        End Try
        Try
            ' The converted copy replaces the original, but file plus ".mdb" stays on disk;
            ' compressMDB deletes it before making its own copy.
            If Converted Then
                If msg Then MsgBox("Convert Access Format " & ACMsg & " to 2000 :" & file, MsgBoxStyle.SystemModal)
                If System.IO.File.Exists(file & ".mdb") Then
                    If System.IO.File.Exists(file) Then
                        System.IO.File.Delete(file)
                    End If
                    IO.File.Copy(file & ".mdb", file)

                End If
            Else

                If ACMsg <> "" Then
                    If msg Then MsgBox("Access Format is " & ACMsg & "  :" & file, MsgBoxStyle.SystemModal)
                End If

            End If
        Catch ex As Exception
            If msg Then MsgBox("Error CheckDBFormat (3)" & ex.ToString, MsgBoxStyle.SystemModal)
        End Try

    End Sub
End Class
