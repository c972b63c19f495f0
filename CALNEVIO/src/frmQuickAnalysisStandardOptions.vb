' Edits the shared quick-analysis options in s_quickAnalysisStandardOptions. On load, it copies
' each section flag and the two validity dates into nine check boxes and two text boxes. cmdAction
' copies them back and then closes the form. Nothing is written back unless both dates parse, so
' the shared options change together or not at all. Check box indices 0 to 8 map to sections A and
' C through J, with no B, in both handlers, so both lists must stay in the same order.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace CALNEVIO
Friend Class frmQuickAnalysisStandardOptions
    Inherits System.Windows.Forms.Form
    Const MODULE_NAME As String = "frmQuickAnalysisStandardOptions"

    Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
        ' A date that cannot be read keeps the window open and every setting as it was.
        If Not IsDate(txtStartDate.Text) Or Not IsDate(txtEndDate.Text) Then
            MessageBox.Show(TorroTec_Resources.Resources.InvalidDate)
            Exit Sub
        End If
        With s_quickAnalysisStandardOptions
            ' Only Checked counts as included; an Indeterminate box reads as False.
            .SectionA = (chkIncludeSection.Item(0).CheckState = System.Windows.Forms.CheckState.Checked)
            .SectionC = (chkIncludeSection.Item(1).CheckState = System.Windows.Forms.CheckState.Checked)
            .SectionD = (chkIncludeSection.Item(2).CheckState = System.Windows.Forms.CheckState.Checked)
            .SectionE = (chkIncludeSection.Item(3).CheckState = System.Windows.Forms.CheckState.Checked)
            .SectionF = (chkIncludeSection.Item(4).CheckState = System.Windows.Forms.CheckState.Checked)
            .SectionG = (chkIncludeSection.Item(5).CheckState = System.Windows.Forms.CheckState.Checked)
            .SectionH = (chkIncludeSection.Item(6).CheckState = System.Windows.Forms.CheckState.Checked)
            .SectionI = (chkIncludeSection.Item(7).CheckState = System.Windows.Forms.CheckState.Checked)
            .SectionJ = (chkIncludeSection.Item(8).CheckState = System.Windows.Forms.CheckState.Checked)
            .StartValidDate = CDate(txtStartDate.Text)
            .EndValidDate = CDate(txtEndDate.Text)
        End With
        Close()

    End Sub

    Private Sub frmQuickAnalysisStandardOptions_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        With s_quickAnalysisStandardOptions
            ' CInt turns True into -1 and False into 0. Math.Abs makes that 1 or 0, which Option
            ' Strict Off lets convert implicitly to CheckState.Checked or Unchecked.
            chkIncludeSection.Item(0).CheckState = Math.Abs(CInt(.SectionA))
            chkIncludeSection.Item(1).CheckState = Math.Abs(CInt(.SectionC))
            chkIncludeSection.Item(2).CheckState = Math.Abs(CInt(.SectionD))
            chkIncludeSection.Item(3).CheckState = Math.Abs(CInt(.SectionE))
            chkIncludeSection.Item(4).CheckState = Math.Abs(CInt(.SectionF))
            chkIncludeSection.Item(5).CheckState = Math.Abs(CInt(.SectionG))
            chkIncludeSection.Item(6).CheckState = Math.Abs(CInt(.SectionH))
            chkIncludeSection.Item(7).CheckState = Math.Abs(CInt(.SectionI))
            chkIncludeSection.Item(8).CheckState = Math.Abs(CInt(.SectionJ))
            ' Shows the day without a leading zero, the abbreviated month name and a four-digit
            ' year. The text must still pass IsDate when it is saved.
            txtStartDate.Text = VB6.Format(.StartValidDate, "D-MMM-YYYY")
            txtEndDate.Text = VB6.Format(.EndValidDate, "D-MMM-YYYY")
        End With
    End Sub

End Class
End Namespace
