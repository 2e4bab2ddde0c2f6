''' <summary>
''' Profile data loaded from Profildatenbank.mdb (ProfilListe, Bearbeitungsdaten, Stahldaten); kept as
''' Data\dataset2.xml between runs.
''' </summary>
Partial Public Class DataSet2
    Inherits DataSet

    ''' <summary>
    ''' Registers the three tables without relations or primary keys. IDProfilname values are
    ''' therefore never checked against each other and may repeat within any table.
    ''' </summary>
    Public Sub New()
        DataSetName = "DataSet2"
        ' These nested classes share names with those in DataSet1 but are separate types with
        ' different columns. A DataSet1.StabdatenRow cannot stand in for a DataSet2.StabdatenRow.
        Tables.Add(New StabdatenDataTable())
        Tables.Add(New StahldatenDataTable())
        Tables.Add(New QuamevexDataTable())
    End Sub

    ''' <summary>
    ''' Each property looks its table up by name and returns Nothing if no table of that name is
    ''' present.
    ''' </summary>
    Public ReadOnly Property Stabdaten As StabdatenDataTable
        Get
            Return CType(Tables("Stabdaten"), StabdatenDataTable)
        End Get
    End Property

    Public ReadOnly Property Stahldaten As StahldatenDataTable
        Get
            Return CType(Tables("Stahldaten"), StahldatenDataTable)
        End Get
    End Property

    Public ReadOnly Property Quamevex As QuamevexDataTable
        Get
            Return CType(Tables("Quamevex"), QuamevexDataTable)
        End Get
    End Property

    ''' <summary>
    ''' One profile per row. IDProfilname is a plain integer, neither auto-numbered nor a key, so
    ''' whoever fills the table must supply it. Stahldaten and Quamevex rows refer to a profile only
    ''' by holding an equal value.
    ''' </summary>
    Public Class StabdatenDataTable
        Inherits TypedTable(Of StabdatenRow)

        Public Sub New()
            MyBase.New("Stabdaten")
            Columns.Add("IDProfilname", GetType(Integer))
            Columns.Add("Profilname", GetType(String))
            Columns.Add("Rohlaenge", GetType(Double))
            Columns.Add("ProfilBreite", GetType(Double))
            Columns.Add("ProfilHoehe", GetType(Double))
            Columns.Add(New DataColumn("Bezeichnung", GetType(String)) With {.DefaultValue = ""})
            ' Bezeichnung and Ueberschlag default to "" and 0.0, so their getters work on new
            ' rows. IDProfilname, Rohlaenge, ProfilBreite and ProfilHoehe start as DBNull, and
            ' their getters throw until set.
            Columns.Add(New DataColumn("Ueberschlag", GetType(Double)) With {.DefaultValue = 0.0})
        End Sub

        ''' <summary>
        ''' The row is returned detached. Rows.Find cannot be used on this table because it has no
        ''' primary key, so lookups by IDProfilname have to scan or filter.
        ''' </summary>
        Public Function NewStabdatenRow() As StabdatenRow
            Return CType(NewRow(), StabdatenRow)
        End Function

        Public Sub AddStabdatenRow(row As StabdatenRow)
            Rows.Add(row)
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New StabdatenRow(builder)
        End Function
    End Class

    ''' <summary>
    ''' Steel names per profile. Several rows may share one IDProfilname, and nothing groups them
    ''' but the equal value.
    ''' </summary>
    Public Class StahldatenDataTable
        Inherits TypedTable(Of StahldatenRow)

        Public Sub New()
            MyBase.New("Stahldaten")
            Columns.Add("IDProfilname", GetType(Integer))
            Columns.Add("Stahlname", GetType(String))
        End Sub

        Public Function NewStahldatenRow() As StahldatenRow
            Return CType(NewRow(), StahldatenRow)
        End Function

        Public Sub AddStahldatenRow(row As StahldatenRow)
            Rows.Add(row)
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New StahldatenRow(builder)
        End Function
    End Class

    ''' <summary>
    ''' Pairs a profile ID with a BNr; without a key, duplicate pairs are accepted as separate rows.
    ''' </summary>
    Public Class QuamevexDataTable
        Inherits TypedTable(Of QuamevexRow)

        Public Sub New()
            MyBase.New("Quamevex")
            Columns.Add("IDProfilname", GetType(Integer))
            Columns.Add("BNr", GetType(Integer))
        End Sub

        Public Function NewQuamevexRow() As QuamevexRow
            Return CType(NewRow(), QuamevexRow)
        End Function

        Public Sub AddQuamevexRow(row As QuamevexRow)
            Rows.Add(row)
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New QuamevexRow(builder)
        End Function
    End Class

    ''' <summary>
    ''' The getters cast the stored value, so reading IDProfilname or a dimension that was never set
    ''' throws InvalidCastException.
    ''' </summary>
    Public Class StabdatenRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property IDProfilname As Integer
            Get
                Return CType(Me("IDProfilname"), Integer)
            End Get
            Set(value As Integer)
                Me("IDProfilname") = value
            End Set
        End Property

        Public Property Profilname As String
            Get
                Return CType(Me("Profilname"), String)
            End Get
            Set(value As String)
                Me("Profilname") = value
            End Set
        End Property

        Public Property Rohlaenge As Double
            Get
                Return CType(Me("Rohlaenge"), Double)
            End Get
            Set(value As Double)
                Me("Rohlaenge") = value
            End Set
        End Property

        Public Property ProfilBreite As Double
            Get
                Return CType(Me("ProfilBreite"), Double)
            End Get
            Set(value As Double)
                Me("ProfilBreite") = value
            End Set
        End Property

        Public Property ProfilHoehe As Double
            Get
                Return CType(Me("ProfilHoehe"), Double)
            End Get
            Set(value As Double)
                Me("ProfilHoehe") = value
            End Set
        End Property

        Public Property Bezeichnung As String
            Get
                Return CType(Me("Bezeichnung"), String)
            End Get
            Set(value As String)
                Me("Bezeichnung") = value
            End Set
        End Property

        Public Property Ueberschlag As Double
            Get
                Return CType(Me("Ueberschlag"), Double)
            End Get
            Set(value As Double)
                Me("Ueberschlag") = value
            End Set
        End Property
    End Class

    Public Class StahldatenRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property IDProfilname As Integer
            Get
                Return CType(Me("IDProfilname"), Integer)
            End Get
            Set(value As Integer)
                Me("IDProfilname") = value
            End Set
        End Property

        Public Property Stahlname As String
            Get
                Return CType(Me("Stahlname"), String)
            End Get
            Set(value As String)
                Me("Stahlname") = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Neither BNr nor IDProfilname has a default; reading either before it is set throws
    ''' InvalidCastException.
    ''' </summary>
    Public Class QuamevexRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property IDProfilname As Integer
            Get
                Return CType(Me("IDProfilname"), Integer)
            End Get
            Set(value As Integer)
                Me("IDProfilname") = value
            End Set
        End Property

        Public Property BNr As Integer
            Get
                Return CType(Me("BNr"), Integer)
            End Get
            Set(value As Integer)
                Me("BNr") = value
            End Set
        End Property
    End Class
End Class
