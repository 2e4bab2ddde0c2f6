' Dialog that collects export options and passes them to the owning resource editor form. On load,
' it fills a date combo with each distinct LastAccess day from the LanguageStrings database, lists
' the available languages in a checked list, and creates a clsFormRes helper. On export, the
' unchecked languages go into the editor's colExport collection before exportToExcel is called
' with the chosen date text and exportType. The editor must be passed to the constructor, because
' Load already writes to its collection.
Option Explicit On
Imports System.Data.OleDb

Friend Class frmResourceExport
    Public cFormRes As clsFormRes
    ''' <summary>
    ''' Read only by the export button; only the four Excel values lead to an export call, so xml
    ''' does nothing here.
    ''' </summary>
    Public exportType As enumEportType


    Friend Enum enumEportType
        EmptyToEcxel = 1
        EmptyFilteredToEcxel = 2
        AllFilteredToExcel = 3
        AllToExcel = 4
        xml = 5

    End Enum

    Private fEditRes As frmEditResource

    Private Sub frmResourceExport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Releases the helper created in Load; if Load failed to create it, the swallowed
            ' exception keeps closing possible.
            cFormRes.close()
            cFormRes = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmResourceExport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                Me.Close()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmResourceExport_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            fillAccessDate()
        Catch ex As Exception
        End Try

        'alle verfuegbaren sprachen in checkbox eintragen 
        Try
            Dim strLang As String
            chkl.CheckOnClick = True
            chkl.Items.Clear()

            ' A fresh collection on each load keeps languages from an earlier dialog from carrying
            ' over.
            fEditRes.colExport = New Collection

            For Each strLang In colLangStr
                ' For example, "LG_English" is listed as "English"; Neutral and German become
                ' empty and are never offered.
                strLang = strLang.Replace("LG_", "")
                If strLang = "Neutral" Then strLang = ""
                If strLang = "German" Then strLang = ""

                If strLang <> "" Then chkl.Items.Add(strLang, False)
            Next
        Catch ex As Exception

        End Try


        Try
            cFormRes = New clsFormRes(Me, "ExportLanguage", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim i As Integer
        Try
            For i = 0 To chkl.Items.Count - 1
                ' The collection receives the unchecked languages, not the checked ones.
                If chkl.GetItemChecked(i) = False Then
                    fEditRes.colExport.Add(chkl.Items(i))
                End If
            Next
        Catch ex As Exception

        End Try



        Try
            If exportType = enumEportType.AllToExcel Or exportType = enumEportType.EmptyToEcxel Or _
            exportType = enumEportType.AllFilteredToExcel Or exportType = enumEportType.EmptyFilteredToEcxel Then
                ' Trimmed date text, which is empty when no date was picked or the list could not
                ' be filled.
                fEditRes.exportToExcel(cboDatum.Text.Trim(), exportType)

            End If

        Catch ex As Exception

        End Try
        ' Runs even when the export threw, since every error above is swallowed.
        Me.Close()
    End Sub

    Public Sub New(ByVal fEditResource As frmEditResource)
        MyBase.New()
        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        ' Set here because Load, which runs later, uses the editor form.
        fEditRes = fEditResource
    End Sub


    Friend Sub fillAccessDate()

        Dim conn As OleDbConnection = Nothing
        Dim dbcmd As OleDbCommand = Nothing
        Dim strSql As String
        Dim rs As OleDbDataReader = Nothing
        Dim datum As Date
        Dim db As String

        Try
            db = (appPath & "\System\LanguageStrings.mdb")
            conn = New OleDbConnection
            conn.ConnectionString = getConnString(db)
            conn.Open()

            ' Grouping on the day-formatted text gives one row per date, and the "yyyy/mm/dd" text
            ' sorts in calendar order.
            strSql = "Select Format([LastAccess],""yyyy/mm/dd"") AS [Date] from [Resources] Group By Format([LastAccess],""yyyy/mm/dd"") Order By Format([LastAccess],""yyyy/mm/dd"")"
            cboDatum.Items.Clear()
            Try
                dbcmd = New OleDbCommand(strSql, conn)
                rs = dbcmd.ExecuteReader()
                If rs.HasRows Then
                    Do While rs.Read
                        Try
                            ' A row whose value cannot convert to Date is skipped by the inner
                            ' Try, and the other dates are still listed.
                            datum = rs("Date")
                            cboDatum.Items.Add(datum.ToShortDateString)
                        Catch ex As Exception

                        End Try
                    Loop
                End If
            Catch ex As Exception

            End Try

            ' Each close has its own Try, so a failed reader close, for example when the query
            ' never ran, still lets the connection close.
            Try
                rs.Close()
            Catch ex As Exception

            End Try
            Try
                conn.Close()
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
