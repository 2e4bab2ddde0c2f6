''' <summary>
''' Elements of a DXF drawing as DxfReader reads them, named by their DXF group codes: the geometry
''' (Profil), the line types (Linien) and the layers (Layer).
''' </summary>
Partial Public Class GrafikElementeDataSet
    Inherits DataSet

    ''' <summary>
    ''' Adds the three tables in a fixed order. The properties below find each table again by the
    ''' name given to its constructor, so those names and the lookups must stay the same text.
    ''' </summary>
    Public Sub New()
        DataSetName = "GrafikElementeDataSet"
        Tables.Add(New ProfilDataTable())
        Tables.Add(New LinienDataTable())
        Tables.Add(New LayerDataTable())
    End Sub

    ''' <summary>
    ''' Looks up the table by name and casts it. If no table is named "Profil", the collection gives
    ''' Nothing, and the property then returns Nothing instead of throwing.
    ''' </summary>
    Public ReadOnly Property Profil As ProfilDataTable
        Get
            Return CType(Tables("Profil"), ProfilDataTable)
        End Get
    End Property

    Public ReadOnly Property Linien As LinienDataTable
        Get
            Return CType(Tables("Linien"), LinienDataTable)
        End Get
    End Property

    Public ReadOnly Property Layer As LayerDataTable
        Get
            Return CType(Tables("Layer"), LayerDataTable)
        End Get
    End Property

    ''' <summary>
    ''' Holds one row per drawing element. The names follow DXF group codes: 10/20 and 11/21 are the
    ''' X and Y of a first and second point, 8 the layer name, 6 the line type name and 62 the
    ''' colour number.
    ''' </summary>
    Public Class ProfilDataTable
        Inherits TypedTable(Of ProfilRow)

        ''' <summary>
        ''' Only _6 and _8 get a default value. Every other column stays DBNull on a new row until
        ''' it is set.
        ''' </summary>
        Public Sub New()
            MyBase.New("Profil")
            Columns.Add("_Objekt", GetType(String))
            Columns.Add("ElementTyp", GetType(String))
            ' The coordinates, 40 to 42 and the angles 50/51 are stored as Single. Values read as
            ' Double lose precision here.
            Columns.Add("_10", GetType(Single))
            Columns.Add("_11", GetType(Single))
            Columns.Add("_20", GetType(Single))
            Columns.Add("_21", GetType(Single))
            Columns.Add("_40", GetType(Single))
            Columns.Add("_41", GetType(Single))
            Columns.Add("_42", GetType(Single))
            Columns.Add("_50", GetType(Single))
            Columns.Add("_51", GetType(Single))
            ' _6 and _8 start as empty text, so their getters work on a new row even if the
            ' element names no line type or layer.
            Columns.Add(New DataColumn("_6", GetType(String)) With {.DefaultValue = ""})
            Columns.Add(New DataColumn("_8", GetType(String)) With {.DefaultValue = ""})
            ' _62 has no default. A row whose colour was never set holds DBNull, and its getter
            ' then throws InvalidCastException. Settings fills the pen table for colour numbers 0
            ' to 256.
            Columns.Add("_62", GetType(Integer))
        End Sub

        ''' <summary>
        ''' NewRow creates the row through NewRowFromBuilder, so the cast to ProfilRow always
        ''' succeeds. The row is detached and not part of the table until AddProfilRow is called.
        ''' </summary>
        Public Function NewProfilRow() As ProfilRow
            Return CType(NewRow(), ProfilRow)
        End Function

        ''' <summary>
        ''' Rows.Add throws ArgumentException if the row is already in this table or belongs to
        ''' another one.
        ''' </summary>
        Public Sub AddProfilRow(row As ProfilRow)
            Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Makes the table create ProfilRow objects instead of plain DataRows. The typed properties
        ''' and the cast in NewProfilRow rely on this.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New ProfilRow(builder)
        End Function
    End Class

    ''' <summary>
    ''' Holds the line type entries of the drawing. In the DXF line type table, code 2 is the name
    ''' and code 3 the description.
    ''' </summary>
    Public Class LinienDataTable
        Inherits TypedTable(Of LinienRow)

        ''' <summary>
        ''' All columns except _Objekt start as empty text, so a line type read without a
        ''' description can still be read back.
        ''' </summary>
        Public Sub New()
            MyBase.New("Linien")
            Columns.Add("_Objekt", GetType(String))
            Columns.Add(New DataColumn("_2", GetType(String)) With {.DefaultValue = ""})
            Columns.Add(New DataColumn("_3", GetType(String)) With {.DefaultValue = ""})
            ' _LineRaster is not a DXF group code and is set only by the code that fills the
            ' table.
            Columns.Add(New DataColumn("_LineRaster", GetType(String)) With {.DefaultValue = ""})
        End Sub

        Public Function NewLinienRow() As LinienRow
            Return CType(NewRow(), LinienRow)
        End Function

        Public Sub AddLinienRow(row As LinienRow)
            Rows.Add(row)
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New LinienRow(builder)
        End Function
    End Class

    ''' <summary>
    ''' Holds the layers. Code 2 is the layer name, 6 its line type and 62 its colour. An element
    ''' whose own colour is "by layer" (256) still draws black in the Settings colour table.
    ''' </summary>
    Public Class LayerDataTable
        Inherits TypedTable(Of LayerRow)

        ''' <summary>
        ''' As in Profil, _62 has no default and stays DBNull until it is set. The text columns
        ''' start empty.
        ''' </summary>
        Public Sub New()
            MyBase.New("Layer")
            Columns.Add("_Objekt", GetType(String))
            Columns.Add(New DataColumn("_2", GetType(String)) With {.DefaultValue = ""})
            Columns.Add(New DataColumn("_6", GetType(String)) With {.DefaultValue = ""})
            ' Reading _62 on a layer whose colour was never written throws InvalidCastException,
            ' because the getter casts DBNull to Integer.
            Columns.Add("_62", GetType(Integer))
        End Sub

        Public Function NewLayerRow() As LayerRow
            Return CType(NewRow(), LayerRow)
        End Function

        Public Sub AddLayerRow(row As LayerRow)
            Rows.Add(row)
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New LayerRow(builder)
        End Function
    End Class

    ''' <summary>
    ''' Gives typed access to the Profil columns. Each property reads or writes the column of the
    ''' same name, so a renamed column breaks the property only when it runs.
    ''' </summary>
    Public Class ProfilRow
        Inherits DataRow

        ''' <summary>
        ''' Friend, so rows are made only through the table's NewProfilRow and NewRowFromBuilder,
        ''' never directly by callers.
        ''' </summary>
        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        ''' <summary>
        ''' CType to String throws on DBNull, so _Objekt and ElementTyp must be set before they are
        ''' read.
        ''' </summary>
        Public Property _Objekt As String
            Get
                Return CType(Me("_Objekt"), String)
            End Get
            Set(value As String)
                Me("_Objekt") = value
            End Set
        End Property

        Public Property ElementTyp As String
            Get
                Return CType(Me("ElementTyp"), String)
            End Get
            Set(value As String)
                Me("ElementTyp") = value
            End Set
        End Property

        ''' <summary>
        ''' The Single getters throw InvalidCastException on DBNull. A row should have every
        ''' coordinate it is read for set first, even as 0.
        ''' </summary>
        Public Property _10 As Single
            Get
                Return CType(Me("_10"), Single)
            End Get
            Set(value As Single)
                Me("_10") = value
            End Set
        End Property

        Public Property _11 As Single
            Get
                Return CType(Me("_11"), Single)
            End Get
            Set(value As Single)
                Me("_11") = value
            End Set
        End Property

        Public Property _20 As Single
            Get
                Return CType(Me("_20"), Single)
            End Get
            Set(value As Single)
                Me("_20") = value
            End Set
        End Property

        Public Property _21 As Single
            Get
                Return CType(Me("_21"), Single)
            End Get
            Set(value As Single)
                Me("_21") = value
            End Set
        End Property

        Public Property _40 As Single
            Get
                Return CType(Me("_40"), Single)
            End Get
            Set(value As Single)
                Me("_40") = value
            End Set
        End Property

        Public Property _41 As Single
            Get
                Return CType(Me("_41"), Single)
            End Get
            Set(value As Single)
                Me("_41") = value
            End Set
        End Property

        Public Property _42 As Single
            Get
                Return CType(Me("_42"), Single)
            End Get
            Set(value As Single)
                Me("_42") = value
            End Set
        End Property

        Public Property _50 As Single
            Get
                Return CType(Me("_50"), Single)
            End Get
            Set(value As Single)
                Me("_50") = value
            End Set
        End Property

        Public Property _51 As Single
            Get
                Return CType(Me("_51"), Single)
            End Get
            Set(value As Single)
                Me("_51") = value
            End Set
        End Property

        Public Property _6 As String
            Get
                Return CType(Me("_6"), String)
            End Get
            Set(value As String)
                Me("_6") = value
            End Set
        End Property

        Public Property _8 As String
            Get
                Return CType(Me("_8"), String)
            End Get
            Set(value As String)
                Me("_8") = value
            End Set
        End Property

        ''' <summary>
        ''' Colour number as written in the drawing. It is also the first index into
        ''' Variablen._ACADColour, whose table runs from 0 to 256.
        ''' </summary>
        Public Property _62 As Integer
            Get
                Return CType(Me("_62"), Integer)
            End Get
            Set(value As Integer)
                Me("_62") = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Typed access to the Linien columns. Each property reads or writes the column of the same
    ''' name.
    ''' </summary>
    Public Class LinienRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property _Objekt As String
            Get
                Return CType(Me("_Objekt"), String)
            End Get
            Set(value As String)
                Me("_Objekt") = value
            End Set
        End Property

        Public Property _2 As String
            Get
                Return CType(Me("_2"), String)
            End Get
            Set(value As String)
                Me("_2") = value
            End Set
        End Property

        Public Property _3 As String
            Get
                Return CType(Me("_3"), String)
            End Get
            Set(value As String)
                Me("_3") = value
            End Set
        End Property

        ''' <summary>
        ''' The getter casts with CType, so a DBNull written back into this column makes it throw.
        ''' </summary>
        Public Property _LineRaster As String
            Get
                Return CType(Me("_LineRaster"), String)
            End Get
            Set(value As String)
                Me("_LineRaster") = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Typed access to the Layer columns. Reading _62 needs the colour to have been written first.
    ''' </summary>
    Public Class LayerRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property _Objekt As String
            Get
                Return CType(Me("_Objekt"), String)
            End Get
            Set(value As String)
                Me("_Objekt") = value
            End Set
        End Property

        Public Property _2 As String
            Get
                Return CType(Me("_2"), String)
            End Get
            Set(value As String)
                Me("_2") = value
            End Set
        End Property

        Public Property _6 As String
            Get
                Return CType(Me("_6"), String)
            End Get
            Set(value As String)
                Me("_6") = value
            End Set
        End Property

        ''' <summary>
        ''' Same rule as ProfilRow._62: it throws on DBNull and is used as a colour number from 0 to
        ''' 256.
        ''' </summary>
        Public Property _62 As Integer
            Get
                Return CType(Me("_62"), Integer)
            End Get
            Set(value As Integer)
                Me("_62") = value
            End Set
        End Property
    End Class
End Class
