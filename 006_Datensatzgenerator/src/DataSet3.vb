''' <summary>
''' The steel pieces that Generate_Datensatz collects for the steel cutting plan (StahlOptidaten).
''' </summary>
Partial Public Class DataSet3
    Inherits DataSet

    Public Sub New()
        DataSetName = "DataSet3"
        ' The constructor creates the table itself, so every DataSet3 has a Stahlzuschnitt table
        ' before any row is added.
        Tables.Add(New StahlzuschnittDataTable())
    End Sub

    Public ReadOnly Property Stahlzuschnitt As StahlzuschnittDataTable
        Get
            ' Looks the table up by name on each call. The cast holds because the constructor
            ' added a StahlzuschnittDataTable.
            Return CType(Tables("Stahlzuschnitt"), StahlzuschnittDataTable)
        End Get
    End Property

    Public Class StahlzuschnittDataTable
        Inherits TypedTable(Of StahlzuschnittRow)

        Public Sub New()
            MyBase.New("Stahlzuschnitt")
            ' These column names must match the strings the row properties index by. A renamed
            ' column makes those properties throw.
            Columns.Add("StahlteileNr", GetType(Integer))
            Columns.Add("PVCTeilenummer", GetType(Integer))
            Columns.Add("Stahlname", GetType(String))
            Columns.Add("Stahllaenge", GetType(Double))
            Columns.Add("Stahlanwahl", GetType(Short))
        End Sub

        Public Function NewStahlzuschnittRow() As StahlzuschnittRow
            ' NewRow builds the row through NewRowFromBuilder below, which is why this cast holds.
            ' The row stays detached until AddStahlzuschnittRow adds it.
            Return CType(NewRow(), StahlzuschnittRow)
        End Function

        Public Sub AddStahlzuschnittRow(row As StahlzuschnittRow)
            Rows.Add(row)
        End Sub

        ''' <summary>
        ''' DataTable calls this for each new row, so rows of this table come out as
        ''' StahlzuschnittRow.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New StahlzuschnittRow(builder)
        End Function
    End Class

    Public Class StahlzuschnittRow
        Inherits DataRow

        ''' <summary>
        ''' Friend, so code outside the assembly cannot create rows directly and must go through the
        ''' table.
        ''' </summary>
        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property StahlteileNr As Integer
            Get
                ' The columns have no default, so a field never set holds DBNull, and this cast
                ' then throws InvalidCastException.
                Return CType(Me("StahlteileNr"), Integer)
            End Get
            Set(value As Integer)
                Me("StahlteileNr") = value
            End Set
        End Property

        Public Property PVCTeilenummer As Integer
            Get
                Return CType(Me("PVCTeilenummer"), Integer)
            End Get
            Set(value As Integer)
                Me("PVCTeilenummer") = value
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

        Public Property Stahllaenge As Double
            Get
                Return CType(Me("Stahllaenge"), Double)
            End Get
            Set(value As Double)
                Me("Stahllaenge") = value
            End Set
        End Property

        Public Property Stahlanwahl As Short
            Get
                Return CType(Me("Stahlanwahl"), Short)
            End Get
            Set(value As Short)
                Me("Stahlanwahl") = value
            End Set
        End Property
    End Class
End Class
