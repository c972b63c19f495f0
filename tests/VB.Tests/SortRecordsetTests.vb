Imports CALNEVIO

' frmSortRecordset: the three sort levels, each a field and a direction.
Public Class SortRecordsetTests

    <Fact>
    Public Sub Sort_GivesBackTheChosenFieldsAndDirections_FirstLevelDefaultingToTheFirstField()
        ' Index 0 of both arrays is blank, so fields start at 1. The combo index maps straight
        ' onto this array: index 2 gives SPEC_DATE and index 3 gives WARD.
        Dim names() As String = {"", "ORGANISM", "SPEC_DATE", "WARD"}
        Dim descriptions() As String = {"", "Organism", "Specimen date", "Location"}
        Dim sortNames(3) As String
        Dim sortAscending(3) As Boolean
        Using form As New frmSortRecordset()
            form.LoadSort(names, descriptions, sortNames, sortAscending)
            form.Show()
            ' cmbDataFieldList1 and optDesc1 set the second level. The first level, left alone,
            ' takes the first field ascending, and the third name stays Nothing.
            form.cmbDataFieldList1.SelectedIndex = 2
            form.optDesc1.Checked = True
            form.cmdSortButton.PerformClick()
            form.RetrieveFormOptions(sortNames, sortAscending)
        End Using
        Assert.Equal("ORGANISM", sortNames(1))
        Assert.True(sortAscending(1))
        Assert.Equal("SPEC_DATE", sortNames(2))
        Assert.False(sortAscending(2))
        Assert.Null(sortNames(3))
    End Sub

    <Fact>
    Public Sub Sort_WithAShortAscendingArrayFromTheCaller_StillGivesBackAllThreeLevels()
        Dim names() As String = {"", "ORGANISM", "SPEC_DATE", "WARD"}
        Dim descriptions() As String = {"", "Organism", "Specimen date", "Location"}
        ' Arrays of length one are passed in, yet RetrieveFormOptions gives back an upper bound of
        ' 3, with the untouched third level ascending.
        Dim sortNames(0) As String
        Dim sortAscending(0) As Boolean
        Using form As New frmSortRecordset()
            form.LoadSort(names, descriptions, sortNames, sortAscending)
            form.Show()
            form.cmbDataFieldList1.SelectedIndex = 3
            form.optDesc1.Checked = True
            form.cmdSortButton.PerformClick()
            form.RetrieveFormOptions(sortNames, sortAscending)
        End Using
        Assert.Equal(3, UBound(sortAscending))
        Assert.Equal("ORGANISM", sortNames(1))
        Assert.True(sortAscending(1))
        Assert.Equal("WARD", sortNames(2))
        Assert.False(sortAscending(2))
        Assert.True(sortAscending(3))
    End Sub
End Class
