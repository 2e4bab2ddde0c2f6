Imports System.Xml

Partial Module modConnBuilder

    ''' <summary>
    ''' One table of the machine tree while the XML connection files are read: file, data set and
    ''' XML node it comes from, table name and description, caption, update type, rights, picture,
    ''' icon and window id. clsConnBuilder.addConnDir turns each into a clsConn.
    ''' </summary>
    Friend Class clsTreeNode
        Friend Enum enumUpdateType
            Wert
            Value
            Table
        End Enum

        Friend fname As String = ""
        Friend ds As DataSet
        Friend n As XmlNode
        Friend tab As String = ""
        Friend desc As String = ""
        Friend Caption As clsBereichAnzeige
        Friend updateType As enumUpdateType = enumUpdateType.Wert
        Friend gridResName As String = ""
        Friend visibleRights As String = ""
        Friend lockedRights As String = ""
        Friend visibleVar As String = ""
        Friend icon As String = ""
        Friend picture As String = ""
        Friend WindowID As String = ""
        Friend input As Boolean = False
    End Class

    ''' <summary>
    ''' Table a controller variable of an XML connection file goes to (getTabName): XML node, table
    ''' name and description, the name of the node path (sNode), and for array table views
    ''' (TABLEVIEW) the view, the row (tabRow, -1 for a new row), the lower bound and the row texts.
    ''' </summary>
    Friend Class clsTab
        Friend n As XmlNode
        Friend tab As String = ""
        Friend desc As String = ""
        Friend sNode As String = ""
        Friend tabview As Integer = 0
        Friend tabRow As Integer = -1
        Friend tabLBOUND As Integer = 0
        Friend tabDesc As clsTabDesc

        Friend Function clone() As clsTab
            Return CType(MemberwiseClone(), clsTab)
        End Function
    End Class

    ''' <summary>
    ''' Row texts of a table view, given after the view number of TABLEVIEW and split by "#":
    ''' "1Left#Right" gives row 0 "Left" and row 1 "Right". A row without text gives "".
    ''' </summary>
    Friend Class clsTabDesc
        Private texts() As String

        Friend Sub New(ByVal desc As String)
            texts = desc.Split("#"c)
        End Sub

        Default Friend ReadOnly Property Item(ByVal row As Integer) As String
            Get
                If row < 0 OrElse row > texts.GetUpperBound(0) Then Return ""
                Return texts(row)
            End Get
        End Property
    End Class

End Module
