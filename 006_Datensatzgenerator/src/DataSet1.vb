''' <summary>
''' The edited test dataset: bars (Stabdaten), their parts (Teiledaten), the parts' steel and machinings,
''' and the to-do list with its notes. SetSpeichern/SetLaden keep it as XML under Projekte\.
''' </summary>
Partial Public Class DataSet1
    Inherits DataSet

    ''' <summary>
    ''' Adds the six tables first and the two relations after, because each Relations.Add reads its
    ''' columns through the typed properties. Those properties look the tables up by name and would
    ''' return Nothing before the tables exist.
    ''' </summary>
    Public Sub New()
        DataSetName = "DataSet1"
        ' Each table is registered under the name its class hands to MyBase.New. The properties
        ' below find the tables by those same strings, so renaming only one side makes the
        ' matching property return Nothing.
        Tables.Add(New StabdatenDataTable())
        Tables.Add(New TeiledatenDataTable())
        Tables.Add(New StahldatenDataTable())
        Tables.Add(New BearbeitungenDataTable())
        Tables.Add(New ToDoDataTable())
        Tables.Add(New NotizDataTable())
        ' Relations.Add(name, parent, child) also creates a foreign key constraint by default.
        ' While constraints are enforced, a non-null Teiledaten.StabID must match an existing
        ' Stabdaten.StabID. By the default Cascade rules, deleting or renumbering a bar also
        ' deletes or renumbers its parts.
        Relations.Add("FK_Stabdaten_Teiledaten", Stabdaten.StabIDColumn, Teiledaten.StabIDColumn)
        Relations.Add("FK_Teiledaten_Bearbeitungen", Teiledaten.TeilIDColumn, Bearbeitungen.TeilIDColumn)
    End Sub

    ''' <summary>
    ''' Each table property casts the entry found by name. It returns Nothing if no table of that
    ''' name is present, and throws InvalidCastException if a table of another type holds the name.
    ''' </summary>
    Public ReadOnly Property Stabdaten As StabdatenDataTable
        Get
            Return CType(Tables("Stabdaten"), StabdatenDataTable)
        End Get
    End Property

    Public ReadOnly Property Teiledaten As TeiledatenDataTable
        Get
            Return CType(Tables("Teiledaten"), TeiledatenDataTable)
        End Get
    End Property

    Public ReadOnly Property Stahldaten As StahldatenDataTable
        Get
            Return CType(Tables("Stahldaten"), StahldatenDataTable)
        End Get
    End Property

    Public ReadOnly Property Bearbeitungen As BearbeitungenDataTable
        Get
            Return CType(Tables("Bearbeitungen"), BearbeitungenDataTable)
        End Get
    End Property

    Public ReadOnly Property ToDo As ToDoDataTable
        Get
            Return CType(Tables("ToDo"), ToDoDataTable)
        End Get
    End Property

    Public ReadOnly Property Notiz As NotizDataTable
        Get
            Return CType(Tables("Notiz"), NotizDataTable)
        End Get
    End Property

    ''' <summary>
    ''' One bar per row; StabID is the key that Teiledaten rows point to through
    ''' FK_Stabdaten_Teiledaten.
    ''' </summary>
    Public Class StabdatenDataTable
        Inherits TypedTable(Of StabdatenRow)

        Public Sub New()
            MyBase.New("Stabdaten")
            ' Seed 1 with the default step of 1 numbers new rows 1, 2, 3 and so on. The value is
            ' drawn as soon as NewRow creates the row, so a row that is created but never added
            ' still uses up a number.
            Columns.Add(New DataColumn("StabID", GetType(Integer)) With {.AutoIncrement = True, .AutoIncrementSeed = 1})
            Columns.Add("StabOrder", GetType(Integer))
            Columns.Add("Profilname", GetType(String))
            Columns.Add("Rohlaenge", GetType(Double))
            Columns.Add("Restlaenge", GetType(Double))
            ' The empty-string default lets the Bezeichnung getter work on rows that never set it.
            ' StabOrder, Profilname, Rohlaenge and Restlaenge have no default and start as DBNull.
            Columns.Add(New DataColumn("Bezeichnung", GetType(String)) With {.DefaultValue = ""})
            ' The primary key makes StabID unique and non-null, so adding a second row with an
            ' existing StabID throws a ConstraintException.
            PrimaryKey = {Columns("StabID")}
        End Sub

        Public ReadOnly Property StabIDColumn As DataColumn
            Get
                Return Columns("StabID")
            End Get
        End Property

        ''' <summary>
        ''' The cast succeeds because DataTable.NewRow builds the row through the NewRowFromBuilder
        ''' override below. The returned row stays detached, and no constraint is checked, until
        ''' AddStabdatenRow is called.
        ''' </summary>
        Public Function NewStabdatenRow() As StabdatenRow
            Return CType(NewRow(), StabdatenRow)
        End Function

        ''' <summary>
        ''' Attaching the row checks the primary key and the relation constraints. A row that
        ''' already belongs to a table cannot be added again.
        ''' </summary>
        Public Sub AddStabdatenRow(row As StabdatenRow)
            Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Supplies the typed row class whenever this table creates a row. Without it, NewRow would
        ''' produce plain DataRow objects and the casts in NewStabdatenRow would fail.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New StabdatenRow(builder)
        End Function
    End Class

    ''' <summary>
    ''' One part per row, child of a bar through StabID and parent of its Bearbeitungen rows through
    ''' TeilID.
    ''' </summary>
    Public Class TeiledatenDataTable
        Inherits TypedTable(Of TeiledatenRow)

        Public Sub New()
            MyBase.New("Teiledaten")
            ' This counter runs per table, so a TeilID and a StabID with equal values are
            ' unrelated.
            Columns.Add(New DataColumn("TeilID", GetType(Integer)) With {.AutoIncrement = True, .AutoIncrementSeed = 1})
            ' Foreign key column for FK_Stabdaten_Teiledaten. It allows DBNull, but any value set
            ' on an attached row must already exist as a Stabdaten.StabID.
            Columns.Add("StabID", GetType(Integer))
            Columns.Add("Laenge", GetType(Double))
            Columns.Add("OnCutID", GetType(Integer))
            Columns.Add("OffCutID", GetType(Integer))
            Columns.Add("AnGehrung", GetType(Double))
            Columns.Add("AbGehrung", GetType(Double))
            Columns.Add("KappHoeheAnschnitt", GetType(Double))
            Columns.Add("KappHoeheAbschnitt", GetType(Double))
            ' TeilOrder has no default, like StabOrder, so rows that never set it hold DBNull.
            ' IsTeilOrderNull tells callers when the getter would fail.
            Columns.Add("TeilOrder", GetType(Integer))
            PrimaryKey = {Columns("TeilID")}
        End Sub

        Public ReadOnly Property TeilIDColumn As DataColumn
            Get
                Return Columns("TeilID")
            End Get
        End Property

        Public ReadOnly Property StabIDColumn As DataColumn
            Get
                Return Columns("StabID")
            End Get
        End Property

        ''' <summary>
        ''' The new part already has its TeilID drawn. Set StabID to an existing bar, or leave it
        ''' null, before AddTeiledatenRow, or the foreign key check rejects the row.
        ''' </summary>
        Public Function NewTeiledatenRow() As TeiledatenRow
            Return CType(NewRow(), TeiledatenRow)
        End Function

        Public Sub AddTeiledatenRow(row As TeiledatenRow)
            Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Rows.Find works here only because TeilID is the primary key. It returns Nothing when no
        ''' part has the given ID, and the cast passes that Nothing through.
        ''' </summary>
        Public Function FindByTeilID(TeilID As Integer) As TeiledatenRow
            Return CType(Rows.Find(TeilID), TeiledatenRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New TeiledatenRow(builder)
        End Function
    End Class

    ''' <summary>
    ''' Steel data keyed by its own StahlID. The part and the bar are named only by plain integer
    ''' columns, which are not checked against Teiledaten or Stabdaten.
    ''' </summary>
    Public Class StahldatenDataTable
        Inherits TypedTable(Of StahldatenRow)

        Public Sub New()
            MyBase.New("Stahldaten")
            Columns.Add(New DataColumn("StahlID", GetType(Integer)) With {.AutoIncrement = True, .AutoIncrementSeed = 1})
            Columns.Add("TeilID", GetType(Integer))
            Columns.Add("StabID", GetType(Integer))
            ' Stored as Short, so the row property takes and returns Short and only values from
            ' -32768 to 32767 fit.
            Columns.Add("Stahlanwahl", GetType(Short))
            Columns.Add("StahlNr", GetType(String))
            Columns.Add("Stahllaenge", GetType(Double))
            Columns.Add("Stahleinschubtiefe", GetType(Double))
            PrimaryKey = {Columns("StahlID")}
        End Sub

        Public ReadOnly Property TeilIDColumn As DataColumn
            Get
                Return Columns("TeilID")
            End Get
        End Property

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
    ''' Machinings of a part, linked to Teiledaten by TeilID through FK_Teiledaten_Bearbeitungen, so
    ''' the default cascade removes them together with their part.
    ''' </summary>
    Public Class BearbeitungenDataTable
        Inherits TypedTable(Of BearbeitungenRow)

        Public Sub New()
            MyBase.New("Bearbeitungen")
            Columns.Add(New DataColumn("QuamevexID", GetType(Integer)) With {.AutoIncrement = True, .AutoIncrementSeed = 1})
            Columns.Add("TeilID", GetType(Integer))
            Columns.Add("QuamevexNr", GetType(String))
            Columns.Add("XPos", GetType(Double))
            Columns.Add("YPos", GetType(Double))
            Columns.Add("ZPos", GetType(Double))
            ' Laenge defaults to 0.0, so a machining added without a length reads 0 instead of
            ' failing on DBNull. XPos, YPos and ZPos have no default.
            Columns.Add(New DataColumn("Laenge", GetType(Double)) With {.DefaultValue = 0.0})
            PrimaryKey = {Columns("QuamevexID")}
        End Sub

        Public ReadOnly Property TeilIDColumn As DataColumn
            Get
                Return Columns("TeilID")
            End Get
        End Property

        Public Function NewBearbeitungenRow() As BearbeitungenRow
            Return CType(NewRow(), BearbeitungenRow)
        End Function

        Public Sub AddBearbeitungenRow(row As BearbeitungenRow)
            Rows.Add(row)
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New BearbeitungenRow(builder)
        End Function
    End Class

    ''' <summary>
    ''' To-do entries. This NotizID counts independently of the Notiz table's NotizID, so equal
    ''' numbers in the two tables do not refer to each other.
    ''' </summary>
    Public Class ToDoDataTable
        Inherits TypedTable(Of ToDoRow)

        Public Sub New()
            MyBase.New("ToDo")
            Columns.Add(New DataColumn("NotizID", GetType(Integer)) With {.AutoIncrement = True, .AutoIncrementSeed = 1})
            Columns.Add("Kategorie", GetType(String))
            Columns.Add("NotizText", GetType(String))
            Columns.Add("Zuständigkeit", GetType(String))
            Columns.Add("TimeAdd", GetType(Date))
            ' TimeReady has no default and stays DBNull until set. Callers can check
            ' IsNull("TimeReady") before reading it through the row property.
            Columns.Add("TimeReady", GetType(Date))
            ' New entries start with Erledigt = False, so the getter is readable on every newly
            ' created row.
            Columns.Add(New DataColumn("Erledigt", GetType(Boolean)) With {.DefaultValue = False})
            PrimaryKey = {Columns("NotizID")}
        End Sub

        Public Function NewToDoRow() As ToDoRow
            Return CType(NewRow(), ToDoRow)
        End Function

        Public Sub AddToDoRow(row As ToDoRow)
            Rows.Add(row)
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New ToDoRow(builder)
        End Function
    End Class

    ''' <summary>
    ''' Free notes with an auto-numbered NotizID and a timestamp, linked to no other table.
    ''' </summary>
    Public Class NotizDataTable
        Inherits TypedTable(Of NotizRow)

        Public Sub New()
            MyBase.New("Notiz")
            Columns.Add(New DataColumn("NotizID", GetType(Integer)) With {.AutoIncrement = True, .AutoIncrementSeed = 1})
            Columns.Add("Notiz", GetType(String))
            Columns.Add("TimeAdd", GetType(Date))
            PrimaryKey = {Columns("NotizID")}
        End Sub

        Public Function NewNotizRow() As NotizRow
            Return CType(NewRow(), NotizRow)
        End Function

        Public Sub AddNotizRow(row As NotizRow)
            Rows.Add(row)
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New NotizRow(builder)
        End Function
    End Class

    ''' <summary>
    ''' Each getter casts the stored value, so reading an Integer or Double column that holds DBNull
    ''' throws InvalidCastException. Each setter writes straight into the row and is checked against
    ''' the column type and, once attached, the constraints.
    ''' </summary>
    Public Class StabdatenRow
        Inherits DataRow

        ''' <summary>
        ''' Friend constructor, so code outside the assembly obtains rows through NewStabdatenRow
        ''' rather than constructing them.
        ''' </summary>
        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        ''' <summary>
        ''' Setting StabID by hand overrides the auto-number. On an attached row the value must stay
        ''' unique, and the relation's default update rule carries the new value into this bar's
        ''' Teiledaten rows.
        ''' </summary>
        Public Property StabID As Integer
            Get
                Return CType(Me("StabID"), Integer)
            End Get
            Set(value As Integer)
                Me("StabID") = value
            End Set
        End Property

        Public Property StabOrder As Integer
            Get
                Return CType(Me("StabOrder"), Integer)
            End Get
            Set(value As Integer)
                Me("StabOrder") = value
            End Set
        End Property

        ''' <summary>
        ''' Check this before reading StabOrder; the column has no default and the getter throws on
        ''' DBNull.
        ''' </summary>
        Public Function IsStabOrderNull() As Boolean
            Return IsNull("StabOrder")
        End Function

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

        Public Property Restlaenge As Double
            Get
                Return CType(Me("Restlaenge"), Double)
            End Get
            Set(value As Double)
                Me("Restlaenge") = value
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
    End Class

    Public Class TeiledatenRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        ''' <summary>
        ''' Changing TeilID on an attached row carries the new value into this part's Bearbeitungen
        ''' rows through the relation's default update rule.
        ''' </summary>
        Public Property TeilID As Integer
            Get
                Return CType(Me("TeilID"), Integer)
            End Get
            Set(value As Integer)
                Me("TeilID") = value
            End Set
        End Property

        ''' <summary>
        ''' Assigning a value with no matching Stabdaten row on an attached part throws
        ''' InvalidConstraintException while constraints are enforced.
        ''' </summary>
        Public Property StabID As Integer
            Get
                Return CType(Me("StabID"), Integer)
            End Get
            Set(value As Integer)
                Me("StabID") = value
            End Set
        End Property

        Public Property Laenge As Double
            Get
                Return CType(Me("Laenge"), Double)
            End Get
            Set(value As Double)
                Me("Laenge") = value
            End Set
        End Property

        Public Property OnCutID As Integer
            Get
                Return CType(Me("OnCutID"), Integer)
            End Get
            Set(value As Integer)
                Me("OnCutID") = value
            End Set
        End Property

        Public Property OffCutID As Integer
            Get
                Return CType(Me("OffCutID"), Integer)
            End Get
            Set(value As Integer)
                Me("OffCutID") = value
            End Set
        End Property

        Public Property AnGehrung As Double
            Get
                Return CType(Me("AnGehrung"), Double)
            End Get
            Set(value As Double)
                Me("AnGehrung") = value
            End Set
        End Property

        Public Property AbGehrung As Double
            Get
                Return CType(Me("AbGehrung"), Double)
            End Get
            Set(value As Double)
                Me("AbGehrung") = value
            End Set
        End Property

        Public Property KappHoeheAnschnitt As Double
            Get
                Return CType(Me("KappHoeheAnschnitt"), Double)
            End Get
            Set(value As Double)
                Me("KappHoeheAnschnitt") = value
            End Set
        End Property

        Public Property KappHoeheAbschnitt As Double
            Get
                Return CType(Me("KappHoeheAbschnitt"), Double)
            End Get
            Set(value As Double)
                Me("KappHoeheAbschnitt") = value
            End Set
        End Property

        Public Property TeilOrder As Integer
            Get
                Return CType(Me("TeilOrder"), Integer)
            End Get
            Set(value As Integer)
                Me("TeilOrder") = value
            End Set
        End Property

        ''' <summary>
        ''' Same guard as IsStabOrderNull, for TeilOrder.
        ''' </summary>
        Public Function IsTeilOrderNull() As Boolean
            Return IsNull("TeilOrder")
        End Function
    End Class

    ''' <summary>
    ''' Typed access to one steel row; Stahlanwahl takes a Short to match its column type.
    ''' </summary>
    Public Class StahldatenRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property StahlID As Integer
            Get
                Return CType(Me("StahlID"), Integer)
            End Get
            Set(value As Integer)
                Me("StahlID") = value
            End Set
        End Property

        Public Property TeilID As Integer
            Get
                Return CType(Me("TeilID"), Integer)
            End Get
            Set(value As Integer)
                Me("TeilID") = value
            End Set
        End Property

        Public Property StabID As Integer
            Get
                Return CType(Me("StabID"), Integer)
            End Get
            Set(value As Integer)
                Me("StabID") = value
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

        Public Property StahlNr As String
            Get
                Return CType(Me("StahlNr"), String)
            End Get
            Set(value As String)
                Me("StahlNr") = value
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

        Public Property Stahleinschubtiefe As Double
            Get
                Return CType(Me("Stahleinschubtiefe"), Double)
            End Get
            Set(value As Double)
                Me("Stahleinschubtiefe") = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Laenge reads 0 by default, while XPos, YPos and ZPos throw from their getters until they are
    ''' set.
    ''' </summary>
    Public Class BearbeitungenRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property QuamevexID As Integer
            Get
                Return CType(Me("QuamevexID"), Integer)
            End Get
            Set(value As Integer)
                Me("QuamevexID") = value
            End Set
        End Property

        Public Property TeilID As Integer
            Get
                Return CType(Me("TeilID"), Integer)
            End Get
            Set(value As Integer)
                Me("TeilID") = value
            End Set
        End Property

        Public Property QuamevexNr As String
            Get
                Return CType(Me("QuamevexNr"), String)
            End Get
            Set(value As String)
                Me("QuamevexNr") = value
            End Set
        End Property

        Public Property XPos As Double
            Get
                Return CType(Me("XPos"), Double)
            End Get
            Set(value As Double)
                Me("XPos") = value
            End Set
        End Property

        Public Property YPos As Double
            Get
                Return CType(Me("YPos"), Double)
            End Get
            Set(value As Double)
                Me("YPos") = value
            End Set
        End Property

        Public Property ZPos As Double
            Get
                Return CType(Me("ZPos"), Double)
            End Get
            Set(value As Double)
                Me("ZPos") = value
            End Set
        End Property

        Public Property Laenge As Double
            Get
                Return CType(Me("Laenge"), Double)
            End Get
            Set(value As Double)
                Me("Laenge") = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Erledigt reads False by default, while the TimeAdd and TimeReady getters throw on DBNull
    ''' until those fields are set.
    ''' </summary>
    Public Class ToDoRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property NotizID As Integer
            Get
                Return CType(Me("NotizID"), Integer)
            End Get
            Set(value As Integer)
                Me("NotizID") = value
            End Set
        End Property

        Public Property Kategorie As String
            Get
                Return CType(Me("Kategorie"), String)
            End Get
            Set(value As String)
                Me("Kategorie") = value
            End Set
        End Property

        Public Property NotizText As String
            Get
                Return CType(Me("NotizText"), String)
            End Get
            Set(value As String)
                Me("NotizText") = value
            End Set
        End Property

        Public Property Zuständigkeit As String
            Get
                Return CType(Me("Zuständigkeit"), String)
            End Get
            Set(value As String)
                Me("Zuständigkeit") = value
            End Set
        End Property

        Public Property TimeAdd As Date
            Get
                Return CType(Me("TimeAdd"), Date)
            End Get
            Set(value As Date)
                Me("TimeAdd") = value
            End Set
        End Property

        Public Property TimeReady As Date
            Get
                Return CType(Me("TimeReady"), Date)
            End Get
            Set(value As Date)
                Me("TimeReady") = value
            End Set
        End Property

        Public Property Erledigt As Boolean
            Get
                Return CType(Me("Erledigt"), Boolean)
            End Get
            Set(value As Boolean)
                Me("Erledigt") = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' NotizID is drawn when the row is created, but TimeAdd starts as DBNull and its getter fails
    ''' until it is assigned.
    ''' </summary>
    Public Class NotizRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property NotizID As Integer
            Get
                Return CType(Me("NotizID"), Integer)
            End Get
            Set(value As Integer)
                Me("NotizID") = value
            End Set
        End Property

        Public Property Notiz As String
            Get
                Return CType(Me("Notiz"), String)
            End Get
            Set(value As String)
                Me("Notiz") = value
            End Set
        End Property

        Public Property TimeAdd As Date
            Get
                Return CType(Me("TimeAdd"), Date)
            End Get
            Set(value As Date)
                Me("TimeAdd") = value
            End Set
        End Property
    End Class
End Class
