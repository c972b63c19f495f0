Imports TorroTec
Imports TorroTec.TorroTec_Resources
Imports TorroTec.TorroTec_Resources.Resources

Namespace CALNEVIO
Public Class IntrinsicResistanceRuleDisplay
    ''' <summary>
    ''' The table is bound, not copied; its later changes appear in the grid.
    ''' </summary>
    Sub New(ByVal rules As DataTable)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        RuleDataGrid.DataSource = rules
    End Sub

    ''' <summary>
    ''' Replaces the designer's English captions with translated resource strings.
    ''' </summary>
    Protected Overrides Sub ApplyTranslations()
        Me.Text = IntrinsicInterpretationRules
        OK_Button.Text = OK1
    End Sub
End Class
End Namespace
