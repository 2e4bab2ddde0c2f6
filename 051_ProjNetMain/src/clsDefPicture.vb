''' <summary>
''' Keeps a table that maps each control name to a picture name and control path, loaded from a text
''' file in the application's DLL\Bilder folder and written back by Save. The constructor parses
''' records separated by "~", each with the fields "picture;control;path". The pictureName property
''' reads and writes entries, and reading an unknown control registers it with an empty picture so
''' Save writes it out later. Save writes only if loading did not throw, so a failed load cannot
''' overwrite the stored file.
''' </summary>
Class clsDefPicture

    Private col As New Collection
    Private fName As String = ""
    Private loadOk As Boolean = True

    Sub New(Name As String)

        Try
            fName = appPath & "\DLL\Bilder\" & Name
            If System.IO.Directory.Exists(appPath & "\DLL\Bilder") Then
                If System.IO.File.Exists(fName) Then
                    Dim defPics As String = System.IO.File.ReadAllText(fName)
                    ' Line breaks are stripped because Save puts a newline after every "~";
                    ' records are split on "~" alone.
                    defPics = defPics.Replace(vbCr, "")
                    defPics = defPics.Replace(vbLf, "")

                    Dim singleLine As String()
                    Dim pics As String() = defPics.Split("~")

                    Dim pif As clsPicData
                    For Each sPic In pics
                        singleLine = sPic.Split(";")
                        ' Pieces with fewer than three fields are skipped, including the empty
                        ' piece after the final "~".
                        If singleLine.Length >= 3 Then
                            If singleLine(1) <> "" Then
                                ' A later record for the same control replaces an earlier one,
                                ' because Collection keys must be unique.
                                If col.Contains(singleLine(1)) Then col.Remove(singleLine(1))
                                pif = New clsPicData
                                pif.ctrlName = singleLine(1)

                                ' Any stored name starting with "Missing", such as "MissingMnu+",
                                ' loads as empty, so the getter returns "" for it.
                                If singleLine(0).StartsWith("Missing") Then
                                    ' Missing Picture
                                    pif.picName = ""
                                Else
                                    pif.picName = singleLine(0)
                                End If

                                pif.ctrlPath = singleLine(2)

                                col.Add(pif, pif.ctrlName)
                            End If
                        End If

                    Next
                End If
            End If
        Catch ex As Exception
            ' Leaving loadOk False turns Save into a no-op.
            loadOk = False
        End Try

    End Sub

    Public Class clsPicData
        Public ctrlName As String
        Public ctrlPath As String
        Public picName As String
    End Class

    Public Property pictureName(ctrlName As String, ctrlPath As String) As String
        Get

            If col.Contains(ctrlName) Then
                ' Name wurde abgelegt

                Dim p As clsPicData = col(ctrlName)
                ' An entry stored with an empty name falls through to the final Return "".
                If p.picName <> "" Then
                    Return p.picName
                End If
            Else
                Dim p As New clsPicData
                p.ctrlName = ctrlName
                p.ctrlPath = ctrlPath
                p.picName = ""

                ' The getter has a side effect: this placeholder makes Save list the control.
                col.Add(p, ctrlName)
            End If

            Return ""
        End Get
        Set(value As String)
            If col.Contains(ctrlName) Then
                col.Remove(ctrlName)
            End If

            ' Default Values ablegen

            Dim p As New clsPicData
            p.ctrlName = ctrlName
            p.ctrlPath = ctrlPath
            ' For example, "Missing" with path "--Datei" becomes "MissingMnu--", and a path
            ' starting with neither "-" nor "+" keeps "Missing".
            If value = "Missing" Then
                If ctrlPath.StartsWith("-") Then
                    value = "MissingMnu-"
                    If ctrlPath.StartsWith("--") Then
                        value = "MissingMnu--"
                    End If
                End If
                If ctrlPath.StartsWith("+") Then
                    value = "MissingMnu+"
                    If ctrlPath.StartsWith("++") Then
                        value = "MissingMnu++"
                    End If
                End If
            End If
            p.picName = value

            col.Add(p, ctrlName)

        End Set
    End Property

    Public Sub Save()
        Try
            If loadOk AndAlso System.IO.Directory.Exists(appPath & "\DLL\Bilder") Then

                Dim sb As New System.Text.StringBuilder

                ' The list is written to a temporary file first, which then replaces the stored file.
                For Each pic As clsPicData In col

                    ' The "~" ends each record, matching the constructor's split.
                    sb.AppendLine(pic.picName & ";" & pic.ctrlName & ";" & pic.ctrlPath & "~")

                Next
                System.IO.File.WriteAllText(fName & ".tmp", sb.ToString)
                If System.IO.File.Exists(fName) Then
                    ' Passing Nothing as the backup name means no backup copy is kept.
                    System.IO.File.Replace(fName & ".tmp", fName, Nothing)
                Else
                    System.IO.File.Move(fName & ".tmp", fName)
                End If
            End If
        Catch ex As Exception
            ' Errors are passed to cLog.msgBoxComm instead of propagating.
            cLog.msgBoxComm(ex, True)
        End Try
    End Sub

End Class
