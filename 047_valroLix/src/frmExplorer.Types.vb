' Declares the nested types that frmExplorer uses for its file list: column and text-id
' enumerations, a deletion-scope flag set, a background-work state holder, a list-view sorter and
' folder enumeration helpers. The comparer orders rows so that items tagged "Folder" come before
' files. It then compares dates for columns above 0 and text for column 0. fileInfoDetect returns
' the visible, writable entries of one folder level and adds to a caller-owned ByRef counter,
' while GetLoadCountAll gives the unfiltered total of the same listing. SHFILEINFO reproduces the
' memory layout of the Win32 shell structure of that name.
Imports System.IO
Imports System.Runtime.InteropServices

Partial Class frmExplorer
    Inherits System.Windows.Forms.Form

#Region " enum / struct / class declarations "

#Region "   enum FILELISTTABLE_COLUMNS"
    ''' <summary>
    ''' Column indexes of the file list, numbered 0 to 6. The comparer treats index 0 as text and
    ''' every higher index as a date, so FILETYP and FILESIZE cells normally fail to parse and
    ''' compare as equal.
    ''' </summary>
    Enum FILELISTTABLE_COLUMNS
        COL_FILENAME = 0
        COL_FILETYP
        COL_FILESIZE
        COL_CREATETIME
        COL_LASTWRITE
        COL_LASTACCESS
        COL_COPYTIME
    End Enum
#End Region

#Region "   enum LOCAL_TEXTID"
    Enum LOCAL_TEXTID

        GRIDNAME = 0
        FILEFOLDER
        SELFOLDER
        SELFILE
        BASEPATH
        HEADER_DEL
        QUEST_DEL
        DONE_DEL
        HEADER_COPY
        DONE_COPY
        INFOLINE_COPY
        INFOLINE_DEL

        FN_SETSRCPATH
        FN_SETTRGPATH

        SETTINGSRCPATH
        SETTINGTRGPATH

        PATHNOTFOUND
        SRCEQTRG

        NO_DATASEL
        FUNC_START

        BGLOAD_RUNS
        HINT_INTERNALERR

        ''' <summary>
        ''' MAX follows the last id, so its value (22) equals the number of text ids above it.
        ''' </summary>
        MAX
    End Enum
#End Region

    ''' <summary>
    ''' Single-bit flags 1, 2 and 4 that can be combined with Or and tested with And.
    ''' DEL_FROM_ALLDRIVES is 7, which equals 1 Or 2 Or 4.
    ''' </summary>
    Enum PRODLOAD_DELFUNC
        DEL_NONE = 0
        DEL_ONLYFROM_REMOVEBLEDRIVE = 1
        DEL_ONLYFROM_NETDRIVE = 2
        DEL_ONLYFROM_LOCALDRIVE = 4
        DEL_FROM_ALLDRIVES = 7
    End Enum

    Partial Public Class fileBgWorkData
        Enum workState
            NOT_ACTIVE = 0
            IS_STARTED
            IS_ACTIVE
            WORK_OK
            WORK_CANCELED
            WORK_ERROR
        End Enum

        ''' <summary>
        ''' Returns the holder to its idle state: error text empty, both counters zero, listings
        ''' released, state NOT_ACTIVE and Runs False, so a new run does not inherit the last one's
        ''' results.
        ''' </summary>
        Public Sub resetClass()
            Try
                errString = ""
                fileCount = 0
                fileCountMax = 0
                State = workState.NOT_ACTIVE
                fileInfos = Nothing
                dirInfos = Nothing
                Runs = False
            Catch
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' IComparer for ListView sorting that holds one column index and one sort direction, both
    ''' fixed at construction. The parameterless constructor gives column 0 with SortOrder.None,
    ''' which makes every pair of non-folder items compare as 0.
    ''' </summary>
    Public Class clsListViewItemComparer
        Implements System.Collections.IComparer

        Private SortSpalteIndex As Integer
        Private SortReihenfolge As SortOrder

        ''' <summary>
        ''' Konstruktor für das Sortierobjekt
        ''' </summary>
        Public Sub New()
            SortSpalteIndex = 0
            SortReihenfolge = SortOrder.None
        End Sub

        ''' <summary>
        ''' Konstruktor, bei dem schon SortSpalteIndex und SortReihenfolge belegt werden
        ''' </summary>
        Public Sub New(ByVal sort_SpaltenIndex As Integer, ByVal sort_Reihenfolge As SortOrder)
            SortSpalteIndex = sort_SpaltenIndex
            SortReihenfolge = sort_Reihenfolge
        End Sub

        ''' <summary>
        ''' Die "magische" Methode: Compare liefert -1
        ''' wenn Element1 kleiner Element2 ist, bei 0 wenn sie gleich sind und
        ''' bei 1 wenn Element1 größer Element 2 ist.
        ''' </summary>
        ''' <param name="Element1">a zu vergleichendes ListViewItem</param>
        ''' <param name="Element2">a zu vergleichendes ListViewItem</param>
        ''' <returns>-1, if element1 lower element2
        ''' 0, if element1 equals element2
        ''' 1, if  element1 greater element2
        ''' </returns>
        Public Function Compare(ByVal Element1 As Object, ByVal Element2 As Object) As Integer _
            Implements System.Collections.IComparer.Compare

            Dim cvtElement1 As DateTime = Nothing
            Dim cvtElement2 As DateTime = Nothing
            Dim canConvert1 As Boolean = False
            Dim canConvert2 As Boolean = False

            ' Any column index above 0 is read as a date. If an item has too few sub-items, the
            ' canConvert flags stay False and the pair compares as 0.
            If SortSpalteIndex > 0 Then
                ' Für die Sortierung über die Spalteninhalte werden die beiden
                ' zu vergleichenden Spalteninhalte extrahiert ...
                If (CType(Element1, ListViewItem)).SubItems.Count > SortSpalteIndex AndAlso _
                   (CType(Element2, ListViewItem)).SubItems.Count > SortSpalteIndex Then
                    ' Both items' sub-item counts are checked before the texts are read.
                    canConvert1 = _
                        DateTime.TryParse( _
                            (CType(Element1, ListViewItem)).SubItems(SortSpalteIndex).Text, _
                            cvtElement1)
                    canConvert2 = _
                        DateTime.TryParse( _
                            (CType(Element2, ListViewItem)).SubItems(SortSpalteIndex).Text, _
                            cvtElement2)
                End If

                ' ... und geprüft, ob Datumsfelder vorliegen
                If Not (canConvert1 AndAlso canConvert2) Then
                    ' A date column only orders two rows when both texts parse as dates; otherwise
                    ' they count as equal, so non-date text keeps no defined order. Two items
                    ' tagged "Folder" compare equal and a folder sorts before a file, in both
                    ' this branch and the name branch.
                    Return 0

                ElseIf IsFolder(Element1) OrElse IsFolder(Element2) Then
                    ' Boolean.CompareTo ranks True above False. If Element1 is a folder and
                    ' Element2 a file, False.CompareTo(True) gives -1, so the folder comes first
                    ' whatever the sort direction.
                    Return IsFolder(Element2).CompareTo(IsFolder(Element1))
                Else
                    ' DateTime.Compare returns a negative, zero or positive value. Swapping the
                    ' arguments reverses the order for Descending, and SortOrder.None yields 0.
                    Select Case SortReihenfolge
                        Case SortOrder.Ascending
                            Return DateTime.Compare(cvtElement1, cvtElement2)
                        Case SortOrder.Descending
                            Return DateTime.Compare(cvtElement2, cvtElement1)
                        Case Else
                            Return 0
                    End Select
                End If
            Else
                ' Column 0 is the item's own text (SubItems(0)). Unlike the date branch, this path
                ' checks for folders before reading any text.
                If IsFolder(Element1) OrElse IsFolder(Element2) Then
                    Return IsFolder(Element2).CompareTo(IsFolder(Element1))
                Else
                    Select Case SortReihenfolge
                        Case SortOrder.Ascending
                            ' StrComp returns -1, 0 or 1. Swapping its arguments in the Descending
                            ' case reverses the order.
                            Return StrComp(CType(Element1, ListViewItem).SubItems(SortSpalteIndex).Text, _
                                           CType(Element2, ListViewItem).SubItems(SortSpalteIndex).Text)
                        Case SortOrder.Descending
                            Return StrComp(CType(Element2, ListViewItem).SubItems(SortSpalteIndex).Text, _
                                           CType(Element1, ListViewItem).SubItems(SortSpalteIndex).Text)
                    End Select
                    Return 0
                End If
            End If
        End Function

        Private Shared Function IsFolder(ByVal Element As Object) As Boolean
            ' Every compared item needs a non-null Tag, because Tag.ToString is called without a
            ' check.
            Return CType(Element, ListViewItem).Tag.ToString = "Folder"
        End Function
    End Class

    Public Class fileInfoDetect
        ''' <summary>
        ''' Lists one folder level with the pattern "*." &amp; ext, so ext "txt" gives "*.txt". It
        ''' keeps only files with none of the Hidden, System or ReadOnly attributes, and adds each
        ''' kept file to counter without resetting it first.
        ''' </summary>
        Public Function GetAllFileInfos(ByVal srcPath As String, ByVal ext As String, ByRef counter As Integer) As FileInfo()
            Dim selFiles As FileInfo
            Dim lstFile As New List(Of FileInfo)
            Dim allFiles As FileInfo()

            Try
                For Each strFile As String In Directory.GetFiles(srcPath, "*." & ext)
                    selFiles = New FileInfo(strFile)
                    If (selFiles.Attributes And FileAttributes.Hidden) = 0 AndAlso _
                       (selFiles.Attributes And FileAttributes.System) = 0 AndAlso _
                       (selFiles.Attributes And FileAttributes.ReadOnly) = 0 Then

                        lstFile.Add(selFiles)
                        counter += 1
                    End If
                Next

            Catch
            Finally
                ' The result is built in Finally, so an exception part-way stops the loop and the
                ' method still returns the files kept so far, or an empty array.
                allFiles = lstFile.ToArray
            End Try

            Return allFiles
        End Function

        ''' <summary>
        ''' Lists the direct subdirectories of srcPath with the same attribute filter as
        ''' GetAllFileInfos. The result is built in Finally, so a failure returns the directories
        ''' gathered so far.
        ''' </summary>
        Public Function GetAllDirectories(ByVal srcPath As String, ByRef counter As Integer) As DirectoryInfo()
            Dim selDir As DirectoryInfo
            Dim lstDirs As New List(Of DirectoryInfo)
            Dim allDirs As DirectoryInfo()

            Try
                For Each strDir As String In Directory.GetDirectories(srcPath)
                    selDir = New DirectoryInfo(strDir)
                    If (selDir.Attributes And FileAttributes.Hidden) = 0 AndAlso _
                       (selDir.Attributes And FileAttributes.System) = 0 AndAlso _
                       (selDir.Attributes And FileAttributes.ReadOnly) = 0 Then

                        lstDirs.Add(selDir)
                    End If
                    ' Unlike the file listing, counter grows for every directory found, including
                    ' ones the attribute filter skips.
                    counter += 1
                Next

            Catch
            Finally
                allDirs = lstDirs.ToArray
            End Try

            Return allDirs
        End Function

        ''' <summary>
        ''' Counts subdirectories plus files matching "*." &amp; ext with no attribute filtering.
        ''' For example, 3 folders and 5 matching files give 8. If either listing throws, the method
        ''' returns 0.
        ''' </summary>
        Public Function GetLoadCountAll(ByVal srcPath As String, ByVal ext As String) As Integer
            Try
                GetLoadCountAll = Directory.GetDirectories(srcPath).Count
                GetLoadCountAll += Directory.GetFiles(srcPath, "*." & ext).Count

            Catch ex As Exception
                GetLoadCountAll = 0
            End Try
        End Function

    End Class

#Region " struct SHFileInfo"
    ''' <summary>
    ''' Sequential layout keeps the fields in native order. ByValTStr embeds fixed buffers of 260
    ''' and 80 characters inline in the structure.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure SHFILEINFO
        Public hIcon As IntPtr 'TYPE : Handle to the icon that represents the file
        Public iIcon As Int32 'TYPE : Index of the icon
        Public dwAttributes As Int32 'TYPE : SFGAO_ flags
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> _
        Public szTypeName As String
    End Structure
#End Region

#End Region

End Class
