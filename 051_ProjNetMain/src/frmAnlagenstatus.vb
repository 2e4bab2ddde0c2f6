''' <summary>
''' Plant status: one row a plant section with state text, fault and step text as clsAnlagenstatus
''' reads them from the controller. The colour columns (GrPos, Auto, Stop, StepEinAus, StepWeiter)
''' hold the ARGB the controller gives for the button of the same meaning; the buttons set the bit
''' of that command in every section.
''' </summary>
Friend Class frmAnlagenstatus
    Public cFormRes As clsFormRes
    Private cStatus As clsAnlagenstatus
    Private aktStation As Integer = 0
    Private ReadOnly colorCols() As String = {"GrPos", "Auto", "Stop", "Err", "StepEinAus", "StepWeiter"}

    Public Sub New()
        InitializeComponent()
        cStatus = New clsAnlagenstatus(Me)
        Try
            For i As Integer = 0 To 2
                cboStation.Items.Add(cStatus.txtStation(i))
            Next
            cboStation.SelectedIndex = 0
        Catch ex As Exception

        End Try
        Try
            grid.DataSource = cStatus.dataSource
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the plant (section group) station, 0 to 2; -1 keeps the one shown.
    ''' </summary>
    Public Sub showAnlagenstatus(ByVal station As Integer)
        Try
            If station >= 0 Then
                aktStation = station
                cStatus.init(CShort(station))
            End If
            ' The polling of clsAnlagenstatus reads only while run is set.
            cStatus.run = True
            setCaption(cStatus.prop)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Called by the polling of clsAnlagenstatus on the UI thread.
    ''' </summary>
    Friend Sub refreshGrid(ByVal prop As String)
        Try
            cStatus.copyDs()
            grid.Refresh()
            setCaption(prop)
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub setCaption(ByVal prop As String)
        Try
            Text = res.resStr("Anlagenstatus") & " " & cStatus.txtStation(aktStation) & " " & prop
        Catch ex As Exception
            Text = "Anlagenstatus " & prop
        End Try
    End Sub

    Public Sub endIt()
        Try
            cStatus.close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub grid_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles grid.CellFormatting
        Try
            Dim colName As String = grid.Columns(e.ColumnIndex).DataPropertyName
            If Array.IndexOf(colorCols, colName) >= 0 AndAlso e.Value IsNot Nothing AndAlso Not IsDBNull(e.Value) Then
                e.CellStyle.BackColor = Color.FromArgb(CInt(e.Value))
                e.CellStyle.ForeColor = e.CellStyle.BackColor
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cboStation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboStation.SelectedIndexChanged
        If Visible Then showAnlagenstatus(cboStation.SelectedIndex)
    End Sub

    Private Sub btnGrPos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGrPos.Click
        cStatus.setBits(".startGrpos")
    End Sub

    Private Sub btnAuto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAuto.Click
        cStatus.setBits(".startAutom")
    End Sub

    Private Sub btnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.Click
        cStatus.setBits(".stopAutom")
    End Sub

    Private Sub btnStepEinAus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStepEinAus.Click
        cStatus.setBits(".stepEinAus")
    End Sub

    Private Sub btnStepWeiter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStepWeiter.Click
        cStatus.setBits(".stepWeiter")
    End Sub

    Private Sub frmAnlagenstatus_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            cFormRes = New clsFormRes(Me, "Anlagenstatus", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception

        End Try
    End Sub

End Class
