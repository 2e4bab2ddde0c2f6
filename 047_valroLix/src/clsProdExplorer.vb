' Holds a single production explorer form and forwards calls to it, for loading production files
' from a source directory into a local target directory. The constructor creates the form
' minimized and hidden, the showProdExplorer overloads display it, and close ends it. Errors are
' caught per method and handed to ShowHint with a tag telling which overload failed.
Imports DBControlForABTools
Imports valroLix.modABTools

'LAYOUT MIT 16.09.19
''' <summary>
''' delegates to load production data in local dirs
''' </summary>
''' <remarks></remarks>
Public Class clsProdExplorer

    ' Declarations
    ' *********************************
    Private fExplorer As frmExplorer

    ' Methods
    ' *********************************
    Public Enum PRODLOAD_DELFUNC
        DEL_NONE = 0
        DEL_ONLYFROM_REMOVABLEDRIVE = 1
        DEL_ONLYFROM_NETDRIVE = 2
        DEL_ONLYFROM_LOCALDRIVE = 4
        ''' <summary>
        ''' The values are distinct bits so they combine with Or; DEL_FROM_ALLDRIVES is 1 Or 2 Or 4
        ''' = 7, the three single-drive flags together.
        ''' </summary>
        DEL_FROM_ALLDRIVES = 1 Or 2 Or 4
    End Enum

    Public Sub New()

        Try
            fExplorer = New frmExplorer
            fExplorer.WindowState = FormWindowState.Minimized
            fExplorer.Hide()

        Catch ex As Exception
            ShowHint(ex.Message, "newFrmProdExplorer", "Message from internal function:", True)
        End Try

    End Sub

    Public Sub showProdExplorer(Optional showMaximized As Boolean = False)

        Try

            fExplorer.ShowDir(showMaximized)

        Catch ex As Exception
            ShowHint(ex.Message, "showProdExplorer (0)", "Message from internal function:", True)
        End Try
    End Sub
    Public Sub showProdExplorer(ByVal applPath As String,
                       ByVal srcPath As String, 'e.g. "H:\Fertigung"
                       ByVal trgPath As String, 'e.g. "E:\temp\Profil\Fertigung"
                       ByVal ext As String,     'e.g. "*.prod"
                       ByVal delFunc As PRODLOAD_DELFUNC)

        Try

            ' This overload hands all paths, the extension filter and the deletion flags straight
            ' to the form without checking them.
            fExplorer.ShowDir(applPath, srcPath, trgPath, ext, delFunc, False)

        Catch ex As Exception
            ShowHint(ex.Message, "showProdExplorer (1)", "Message from internal function:", True)
        End Try
    End Sub

    Public Sub close()
        ' Close form
        ' ++++++++++++++++++++++++++++++++++++
        Try

            fExplorer.CloseForm()

        Catch

        End Try

    End Sub


End Class
