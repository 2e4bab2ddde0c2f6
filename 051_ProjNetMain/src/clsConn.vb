' Holds the settings for one data source: its OleDb connection, adapter and dataset, table and
' file names, region, PLC variable names, column indexes, key range, rights and display strings.
' All of these are Friend fields that other code sets and reads directly. The clone method copies
' most of them into a new instance, and reference-typed members end up shared between the original
' and the copy.
Imports System.Data.OleDb
Imports ADODB
Friend Class clsConn
    Friend id As String
    Friend DbConn As OleDbConnection
    Friend DbAdap As OleDbDataAdapter
    Friend DbDataSet As DataSet
    Friend DBtable As String
    Friend gridResName As String
    Friend Bereich As String
    Friend uBereich As String
    Friend SubDir As String
    Friend FileName As String
    Friend DBNameWithoutExt As String
    Friend FileNameWithoutExt As String
    Friend viewType As enumViewType
    Friend updateType As enumUpdateType
    Friend filetype As ProjNetMain.clsConnBuilder.enumConnFileType
    Friend region As ProjNetMain.clsConnBuilder.enumRegion
    Friend regionStr As String
    Friend appPath As String
    Friend flagUpdate As Boolean
    Friend plcVar As String = ""
    Friend plcStatus As String = ""
    Friend plcField As String
    ''' <summary>
    ''' colPrimaryKey and colRastend start at -1, which is outside any zero-based column index, so
    ''' until they are assigned they match no column.
    ''' </summary>
    Friend colPrimaryKey As Int32 = -1
    Friend colRastend As Int32 = -1
    Friend colFunktion As Int32
    Friend colInput As Int32
    Friend input As Boolean = False
    Friend watchSymbol As String
    ''' <summary>
    ''' Both ends of the key range start at -1 until they are assigned.
    ''' </summary>
    Friend minKeyVal As Int32 = -1
    Friend maxKeyVal As Int32 = -1
    Friend plcTabAnwahl As String
    Friend plcLineNr As String
    Friend plcOffset As Int16 = -1
    ''' <summary>
    ''' These three linked instances default to Nothing, and clone does not carry them over, so a
    ''' copy never has them set.
    ''' </summary>
    Friend clsIdMaschdat As clsConn = Nothing
    Friend clsIdMaschkonst As clsConn = Nothing
    Friend clsIdSPSHand As clsConn = Nothing
    Friend visibleRights As String = ""
    Friend visibleVar As String = ""
    Friend lockedRights As String = ""
    Friend Caption As clsBereichAnzeige = Nothing
    Friend msgTask As Boolean = False
    Friend ignore As Boolean = False
    Friend rastend As Boolean
    Friend rowCount As Int32 = 0
    Friend picture As String = ""
    Friend windowId As String = ""
    Friend icon As String = ""
    Friend flagDownload As Boolean = True
    Friend PrimaryKey As String = ""
    ''' <summary>
    ''' Builds a new instance field by field. DbAdap, FileNameWithoutExt, updateType and the three
    ''' linked clsConn fields are not assigned, so the copy keeps their declared defaults. Callers
    ''' must handle a result of Nothing.
    ''' </summary>
    Public Function clone() As clsConn
        Try
            Dim clsIdNew As New clsConn
            clsIdNew.id = id
            ' DbConn, DbDataSet and Caption are reference types, so the copy points at the same
            ' objects, and changes made through one instance are visible through the other.
            clsIdNew.DbConn = DbConn
            clsIdNew.DbDataSet = DbDataSet
            clsIdNew.DBtable = DBtable
            clsIdNew.gridResName = gridResName
            clsIdNew.Bereich = Bereich
            clsIdNew.uBereich = uBereich
            clsIdNew.SubDir = SubDir
            clsIdNew.FileName = FileName
            clsIdNew.DBNameWithoutExt = DBNameWithoutExt
            clsIdNew.viewType = viewType
            clsIdNew.filetype = filetype
            clsIdNew.region = region
            clsIdNew.regionStr = regionStr
            clsIdNew.appPath = appPath
            clsIdNew.flagUpdate = flagUpdate
            clsIdNew.plcVar = plcVar
            clsIdNew.plcStatus = plcStatus
            clsIdNew.plcField = plcField
            clsIdNew.colPrimaryKey = colPrimaryKey
            clsIdNew.colRastend = colRastend
            clsIdNew.colFunktion = colFunktion
            clsIdNew.colInput = colInput
            clsIdNew.input = input
            clsIdNew.watchSymbol = watchSymbol
            clsIdNew.minKeyVal = minKeyVal
            clsIdNew.maxKeyVal = maxKeyVal
            clsIdNew.plcTabAnwahl = plcTabAnwahl
            clsIdNew.plcLineNr = plcLineNr
            clsIdNew.plcOffset = plcOffset
            clsIdNew.visibleRights = visibleRights
            clsIdNew.visibleVar = visibleVar
            clsIdNew.lockedRights = lockedRights
            clsIdNew.Caption = Caption
            clsIdNew.msgTask = msgTask
            clsIdNew.ignore = ignore
            clsIdNew.rastend = rastend
            clsIdNew.rowCount = rowCount
            clsIdNew.windowId = windowId
            clsIdNew.picture = picture
            clsIdNew.icon = icon
            clsIdNew.flagDownload = flagDownload
            clsIdNew.PrimaryKey = PrimaryKey
            Return clsIdNew
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Members take the Integer values 0, 1 and 2 in declared order, so reordering them changes any
    ''' stored numeric value.
    ''' </summary>
    Friend Enum enumViewType
        MDB
        xml
        dom
    End Enum
    Friend Enum enumUpdateType
        Wert
        Value
        Table
    End Enum
End Class
