Imports CALNEVIO

' IntrinsicResistanceRuleDisplay: the rules table is shown as given, and later changes to it appear.
Public Class IntrinsicResistanceRuleDisplayTests

    <Fact>
    Public Sub Rules_AreShownFromTheTableItself()
        Dim rules As New DataTable()
        rules.Columns.Add("Organism")
        rules.Columns.Add("Antibiotic")
        rules.Rows.Add("kpn", "AMP")
        Using form As New IntrinsicResistanceRuleDisplay(rules)
            form.Show()
            rules.Rows.Add("pae", "CTX")
            Assert.Equal(2, form.RuleDataGrid.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow))
            Assert.Equal("pae", form.RuleDataGrid.Rows(1).Cells("Organism").Value)
        End Using
    End Sub
End Class
