' Re-derives which table commands (index 0) and graph commands (index 1) are enabled from the
' grid's row count and the show flags. It then lays out the header row of controls relative to
' cmdContinue.
Imports Microsoft.VisualBasic.Compatibility

Namespace CALNEVIO
Partial Friend Class frmOutputBox
    Inherits System.Windows.Forms.Form

    Private Sub resetControls()

        ' Disabling everything first means a view that was hidden or emptied since the last call
        ' keeps no stale enabled command.
        cmdPrint(0).Enabled = False
        mnuPrint(0).Enabled = False
        cmdCopy(0).Enabled = False
        mnuCopy(0).Enabled = False
        mnuSave(0).Enabled = False
        mnuSave(0).Enabled = False

        mnuPrint(1).Enabled = False
        cmdCopy(1).Enabled = False
        mnuCopy(1).Enabled = False
        mnuSave(1).Enabled = False

        ' The table commands need at least one grid row and the table to be showing.
        If dataGrid.RowCount > 0 And m_showTable = True Then
            cmdPrint(0).Enabled = True
            mnuPrint(0).Enabled = True
            cmdCopy(0).Enabled = True
            mnuCopy(0).Enabled = True
            mnuSave(0).Enabled = True
            mnuSave(0).Enabled = True
        End If

        If m_ShowGraph = True Then
            mnuPrint(1).Enabled = True
            cmdCopy(1).Enabled = True
            mnuCopy(1).Enabled = True
            mnuSave(1).Enabled = True
        End If

        lblOrganismName.Top = cmdContinue.Top + 1
        chkShowHiddenColumns.Top = cmdContinue.Top + 1
        ' Right-aligns the checkbox 5 pixels from the client edge. For example, a 600-wide client
        ' and a 120-wide checkbox give Left 475, so with cmdContinue.Right at 100 the label width
        ' below is 374.
        chkShowHiddenColumns.Left = Me.ClientSize.Width - chkShowHiddenColumns.Width - 5
        lblOrganismName.Left = cmdContinue.Right
        lblOrganismName.Width = chkShowHiddenColumns.Left - cmdContinue.Right - 1

        ' Places the grid 30 pixels below the button row.
        dataGrid.Top = cmdContinue.Bottom + 30

    End Sub

End Class
End Namespace
