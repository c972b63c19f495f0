Imports CALNEVIO

' frmAbxBreakpointsGeneral, disk diffusion: the grid shows R <= low - 1 and S >= high + 1 of the zone
' antibiotics only, and OK stores the edited R and S back as low = R + 1 and high = S - 1 (an empty cell as 0).
Public Class AbxBreakpointsGeneralTests

    ''' <summary>
    ''' Builds a drug with only its name, test method and default breakpoints set. Because this
    ''' function is named Drug, the tests reach the type's enum as TorroTec.Drug.TestCodes.
    ''' </summary>
    Private Shared Function Drug(ByVal name As String, ByVal method As Drug.TestCodes, ByVal low As Single, ByVal high As Single) As Drug
        Dim d As New Drug()
        d.DrugNameComplete = name
        d.TestMethod = method
        d.LowBreakpointDefault = low
        d.HighBreakpointDefault = high
        Return d
    End Function

    <Fact>
    Public Sub Ok_StoresTheEditedZoneBreakpointsOfTheListedAntibiotics()
        ' Entry 0 of s_labDrugs is a bare New Drug(), so the lab's antibiotics sit at 1 and 2, and
        ' the assertions index them that way.
        Globals.s_mic = {0, 1, 1}
        Globals.s_labDrugs = {New Drug(), Drug("Ampicillin", TorroTec.Drug.TestCodes.MIC, 8, 16), Drug("Cefoxitin", TorroTec.Drug.TestCodes.Zone, 15, 17)}
        Using form As New frmAbxBreakpointsGeneral()
            form.LoadGeneralBreakpointsForm(0)
            form.Show()
            ' One row: Cefoxitin, the zone drug, is listed and Ampicillin, an MIC drug, is left
            ' out.
            Assert.Equal(1, form.DataGridView1.Rows.Count)
            Dim row As DataGridViewRow = form.DataGridView1.Rows(0)
            Assert.Equal("Cefoxitin", row.Cells(0).Value)
            ' Worked: low 15 is shown as R 15 - 1 = 14 in cell 1, high 17 as S 17 + 1 = 18 in cell
            ' 3.
            Assert.Equal("14", row.Cells(1).Value)
            Assert.Equal("18", row.Cells(3).Value)
            ' Editing R to 12 and S to 20 should store low 12 + 1 = 13 and high 20 - 1 = 19, as
            ' asserted after the form is disposed.
            row.Cells(1).Value = "12"
            row.Cells(3).Value = "20"
            form.cmdAction(0).PerformClick()
        End Using
        Assert.Equal(13.0!, Globals.s_labDrugs(2).LowBreakpointDefault)
        Assert.Equal(19.0!, Globals.s_labDrugs(2).HighBreakpointDefault)
        ' The MIC drug, not shown in the grid, keeps its low breakpoint of 8.
        Assert.Equal(8.0!, Globals.s_labDrugs(1).LowBreakpointDefault)
    End Sub

    <Fact>
    Public Sub Ok_StoresAnEmptyZoneSusceptibleCellAsNoHighBreakpoint()
        Globals.s_labDrugs = {New Drug(), Drug("Cefoxitin", TorroTec.Drug.TestCodes.Zone, 15, 17)}
        Globals.s_mic = {0, 1, 1}
        Using form As New frmAbxBreakpointsGeneral()
            form.LoadGeneralBreakpointsForm(0)
            form.Show()
            ' Before clearing, S is 17 + 1 = 18.
            Assert.Equal("18", form.DataGridView1.Rows(0).Cells(3).Value)
            form.DataGridView1.Rows(0).Cells(3).Value = String.Empty
            form.cmdAction(0).PerformClick()
        End Using
        ' The untouched R cell (14) goes back as 14 + 1 = 15, while the emptied S cell becomes 0
        ' rather than 0 - 1.
        Assert.Equal(15.0!, Globals.s_labDrugs(1).LowBreakpointDefault)
        Assert.Equal(0.0!, Globals.s_labDrugs(1).HighBreakpointDefault)
    End Sub

    <Fact>
    Public Sub Ok_StoresAHalfTypedWithACommaAsTheMicSusceptibleBreakpoint()
        Globals.s_mic = {0, 1, 1}
        Globals.s_labDrugs = {New Drug(), Drug("Ampicillin", TorroTec.Drug.TestCodes.MIC, 8, 16)}
        Using form As New frmAbxBreakpointsGeneral()
            ' Index 1 here lists the MIC drug, where index 0 listed the zone drug.
            form.LoadGeneralBreakpointsForm(1)
            form.Show()
            Dim grid As DataGridView = form.DataGridView1
            grid.CurrentCell = grid.Rows(0).Cells(1)
            grid.BeginEdit(True)
            ' The text goes into the editing control, as typing would, rather than into the cell's
            ' Value.
            grid.EditingControl.Text = "0,5"
            ' Moving the current cell ends the edit and commits "0,5" to the cell before OK reads
            ' the grid.
            grid.CurrentCell = grid.Rows(0).Cells(2)
            form.cmdAction(0).PerformClick()
        End Using
        ' For this MIC drug the typed value is stored as is (0.5, with no +1), and the untouched
        ' high breakpoint stays 16.
        Assert.Equal(0.5!, Globals.s_labDrugs(1).LowBreakpointDefault)
        Assert.Equal(16.0!, Globals.s_labDrugs(1).HighBreakpointDefault)
    End Sub
End Class
