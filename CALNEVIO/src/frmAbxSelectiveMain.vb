' Lets the user choose, for each antibiotic panel, which of its drugs print as first-line,
' second-line or not at all on the clinical report, along with the panel's second-line print
' settings. LoadForm copies the caller's panel arrays and snapshots the global panel and
' reporting-rule arrays. It builds a temporary DAO recordset, converts it to a DataTable bound to
' the grid, and fills the combos, and selecting the first panel then loads it. Switching panels
' writes the grid back into the local arrays before refilling it, while the checkbox and combo
' handlers write straight into g_ExpertRulesAbxPanels. After closing, RetrieveFormOptions either
' copies the edited arrays out or, on cancel, restores the snapshots.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Namespace CALNEVIO
Friend Class frmAbxSelectiveMain
    Inherits System.Windows.Forms.Form
  Private Const MODULE_NAME As String = "frmAbxSelectiveMain"
  'Local variable(s) to hold property value(s)

  Private m_DrugPanels(,) As Integer
  ''' <summary>
  ''' Working copies indexed by panel and lab drug number. m_DrugPanels holds each drug's listing
  ''' order, and a value of zero or one above the drug count keeps the drug out of the grid. This
  ''' array holds the reporting code 0, 1 or 2, which maps to grid columns 3, 4 and 5.
  ''' </summary>
  Private m_DrugPanelsSelective(,) As Integer

  ''' <summary>
  ''' Panel shown by the grid and controls. It starts at zero, so the first combo selection reads an
  ''' empty grid back for panel zero, which changes no array entry.
  ''' </summary>
  Private m_CurrentPanelNumber As Integer

  ' Panel number for each combo position, in the order the names were added.
  Private m_ComboPanelNumbers As New List(Of Integer)

  Private m_rstGridListName As String

  'Cancel flag
  Private m_Cancel As Boolean


  Dim dbConfigTempFile As DAO.Database
  ''' <summary>
  ''' Temporary recordset that defines the grid's columns; the size of field 2 (40) caps the drug
  ''' names written into the grid.
  ''' </summary>
  Dim m_rstGridList As DAO.Recordset
  ''' <summary>
  ''' DataTable built from m_rstGridList and bound to DataGridView1; its column positions 0 to 5 are
  ''' the ones LoadDrugPanel and ReadPanelsFromGrid use.
  ''' </summary>
  Private m_Table As New DataTable

  ''' <summary>
  ''' Snapshots of the global panel settings and reporting rules taken in LoadForm; the handlers
  ''' edit the globals in place, so RetrieveFormOptions puts these back on cancel.
  ''' </summary>
  Private l_AbxSelectivePanelsUnchanged() As ExpertAbxSelectivePanels

  Private l_AbxSelectiveReportingRulesUnchanged() As ExpertRule


  ''' <summary>
  ''' Scans the reporting rules from index 1 for one whose AbxSelectivePanel equals
  ''' m_CurrentPanelNumber, stopping at the first match; with no rules past index 0 it returns
  ''' False.
  ''' </summary>
  Private Function IfAnyRulesForPanel(ByRef ThePanelNumber As Integer) As Boolean

    Dim i As Integer
    Dim AnyRules As Boolean

    For i = 1 To UBound(g_ExpertRulesAbxReporting)

      If g_ExpertRulesAbxReporting(i).AbxSelectivePanel = m_CurrentPanelNumber Then
        AnyRules = True
        Exit For
      End If

    Next i

    IfAnyRulesForPanel = AnyRules

  End Function

  ''' <summary>
  ''' Shows one panel: copies its print options from g_ExpertRulesAbxPanels into the controls,
  ''' rebuilds the grid rows from the two arrays, and enables the frame's controls only when at
  ''' least one drug is listed.
  ''' </summary>
  Private Sub LoadDrugPanel(ByRef TheCurrentPanelNumber As Integer, ByRef TheDrugPanels(,) As Integer, ByRef TheDrugPanelsSelective(,) As Integer)

    Dim drug As Integer
    Dim drugn As Integer

    Dim Selective As Integer
    Dim AnyAbx As Boolean
    Dim j As Integer

    On Error GoTo ErrHandler


    With g_ExpertRulesAbxPanels(TheCurrentPanelNumber)

      ' Abs turns a stored True (-1) into 1 (Checked) and False into 0 (Unchecked). Setting these
      ' raises the change handlers, which write the same values back under m_CurrentPanelNumber,
      ' so that field must already name this panel.
      chkPrintIfResistant.CheckState = System.Math.Abs(.PrintSecondLineIfResistant)
      chkPrintIfFirstLinesResistant.CheckState = System.Math.Abs(.PrintSecondLineIfFirstLineResistant)

      ' A stored count of 3 selects index 2, whose item is "3"; the combo holds the counts 1 to 5.
      cmbNumberOfResistances.SelectedIndex = .NumberOfFirstLineResistant - 1

      If IfAnyRulesForPanel(TheCurrentPanelNumber) Then
        j = 1
      End If

      ' j is 1 (Checked) when a rule exists and stays 0 (Unchecked) otherwise.
      chkAdditionalRules.CheckState = j

    End With


    m_Table.Rows.Clear()

    Dim aRow As DataRow

    ' Rows follow the stored listing value. For value 1, then 2 and so on, the first lab drug
    ' carrying that value gets a row, and Exit For skips any later drug with the same value. If
    ' drug 7 holds 1 and drug 3 holds 2, drug 7's row comes first.
    For drug = 1 To UBound(g_LabDrugs)

      For drugn = 1 To UBound(g_LabDrugs)
        If TheDrugPanels(TheCurrentPanelNumber, drugn) = drug Then
          aRow = m_Table.NewRow
          aRow(0) = drug
          aRow(1) = drugn
          aRow(2) = VB.Left(g_LabDrugs(drugn).DrugNameComplete, m_rstGridList.Fields(2).Size)
          ' Code 0 ticks the first-line column, 1 the second-line column and 2 "Do not print"; any
          ' other code leaves all three blank.
          Select Case TheDrugPanelsSelective(TheCurrentPanelNumber, drugn)
            Case 0
              aRow(3) = True
            Case 1
              aRow(4) = True
            Case 2
              aRow(5) = True
          End Select
          m_Table.Rows.Add(aRow)
          Exit For
        End If
      Next drugn
    Next drug

    DataGridView1.Refresh()

    ' With no rows the grid is hidden behind the label placed in Load, and the frame's checkboxes,
    ' combos, labels and buttons are disabled.
    AnyAbx = (m_Table.Rows.Count > 0)
    DataGridView1.Visible = AnyAbx
    lblNoAntibiotics.Visible = Not AnyAbx

    Dim ctl As Control
    For Each ctl In fraSelectiveReporting.Controls
      If TypeOf ctl Is System.Windows.Forms.CheckBox Or TypeOf ctl Is System.Windows.Forms.ComboBox Or TypeOf ctl Is System.Windows.Forms.Label Or TypeOf ctl Is System.Windows.Forms.Button Then
        If ctl.Parent.Name = "fraSelectiveReporting" Then
          ctl.Enabled = AnyAbx
        End If
      End If
    Next ctl

    Exit Sub

ErrHandler:
    errMsg(Err, "LoadDrugPanel", MODULE_NAME, False, False)
    Exit Sub
    Resume
  End Sub
  Private loadingForm As Boolean

  ''' <summary>
  ''' Prepares the form before it is shown. loadingForm turns away a re-entrant call made while
  ''' setup is still running.
  ''' </summary>
  Public Sub LoadForm(ByRef TheDrugPanels(,) As Integer, ByRef TheDrugPanelsSelective(,) As Integer)

    If loadingForm = True Then Return

    loadingForm = True

    Dim i As Integer
    Dim k As Integer

    On Error GoTo ErrHandler

    ' Clone gives the form its own integer arrays, so the caller's arrays stay untouched until
    ' RetrieveFormOptions copies them back.
    m_DrugPanels = TheDrugPanels.Clone
    m_DrugPanelsSelective = TheDrugPanelsSelective.Clone

    l_AbxSelectivePanelsUnchanged = g_ExpertRulesAbxPanels.ToArray
    l_AbxSelectiveReportingRulesUnchanged = g_ExpertRulesAbxReporting.ToArray


    ' Entries 1 to 6 describe the recordset fields and entry 0 stays unset; grid columns 0 to 5
    ' follow the same order.
    Dim dbFields(6) As DataField

    With dbFields(1)
      .dbName = "ABX_INDEX"
      .dbType = FieldTypes.Numeric
      .dbLength = 4
    End With
    With dbFields(2)
      .dbName = "ABX_NUMBER"
      .dbType = FieldTypes.Numeric
      .dbLength = 4
    End With
    With dbFields(3)
      .dbName = "PANELS"
      .dbType = FieldTypes.Text
      .dbLength = 40
    End With


    For i = 4 To 6
      With dbFields(i)
        Select Case i
          Case 4
            .dbName = "INCLUDE"
          Case 5
            .dbName = "INCLUDE_R"
          Case 6
            .dbName = "NO_INCLUDE"
        End Select
        .dbType = FieldTypes.Boolean_
        .dbLength = 1
      End With
    Next i


    m_rstGridListName = "Grid List-Panel"
    CreateGridRecordset(dbConfigTempFile, m_rstGridList, m_rstGridListName, dbFields)
    m_Table = Nothing
    m_Table = ConvertDAORStoDataTable(m_rstGridList)

    With DataGridView1
      .DataSource = Nothing
      .DataSource = m_Table
      .Visible = True
      .Height = Frame1.Height - 25
      .Width = Frame1.Width - 15
      .Top = Frame1.Top - 9
      .Left = Frame1.Left + 1

      .AllowUserToAddRows = False
      .AllowUserToDeleteRows = False
      .AllowUserToResizeColumns = True

      ' UBound is 6, so i runs from 0 to 5 over the six columns. The index and number columns are
      ' hidden but kept, because ReadPanelsFromGrid reads the drug number from column 1.
      For i = 0 To UBound(dbFields) - 1
        Select Case i
          Case 0
            .Columns(i).HeaderText = "Index"
          Case 1
            .Columns(i).HeaderText = ivDictTranslate("Number")
          Case 2
            .Columns(i).HeaderText = ivDictTranslate("Antibiotics")
          Case 3
            .Columns(i).HeaderText = ivDictTranslate("First-line antibiotics")
          Case 4
            .Columns(i).HeaderText = ivDictTranslate("Second-line antibiotics")
          Case 5
            .Columns(i).HeaderText = ivDictTranslate("Do not print")

        End Select

        Select Case i
          Case 0, 1
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(i).Visible = False
          Case 2
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(i).Width = .Width * 0.22
          Case 3, 4, 5
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(i).Width = .Width * 0.22
        End Select

        .Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        .Columns(i).HeaderCell.Style.WrapMode = DataGridViewTriState.True

      Next i

    End With

    With cmbNumberOfResistances
      For i = 1 To 5
        .Items.Add(CStr(i))
      Next i


    End With


    With cmbAntibioticPanel

      ' Only panels with a non-empty name are offered, so combo positions and panel numbers can
      ' differ: with names for panels 1 and 3, position 1 maps to panel 3. Setting SelectedIndex
      ' to 0 raises the change handler, which loads the first named panel.
      For k = 1 To UBound(g_DrugPanels)
        If g_ProfileNames(k) <> "" Then
          .Items.Add(g_ProfileNames(k))
          m_ComboPanelNumbers.Add(k)
        End If
      Next k
      .SelectedIndex = 0

    End With

    loadingForm = False


    Exit Sub
ErrHandler:
    errMsg(Err, "LoadForm", MODULE_NAME, False, False)
    Exit Sub
    Resume

  End Sub

  ''' <summary>
  ''' With m_Cancel set, the global settings and rules return to the LoadForm snapshots and the
  ''' caller's arrays stay as they were; otherwise the caller receives copies of the edited arrays.
  ''' </summary>
  Public Sub RetrieveFormOptions(ByRef DrugPanels(,) As Integer, ByRef DrugPanelsSelective(,) As Integer)

    If m_Cancel = True Then
      g_ExpertRulesAbxPanels = l_AbxSelectivePanelsUnchanged.Clone
      g_ExpertRulesAbxReporting = l_AbxSelectiveReportingRulesUnchanged.Clone
    Else
      DrugPanels = m_DrugPanels.Clone
      DrugPanelsSelective = m_DrugPanelsSelective.Clone
    End If


  End Sub

  ''' <summary>
  ''' Runs on every close, whichever button was used, and closes the temporary recordset.
  ''' </summary>
  Private Sub CleanupGrid(ByVal s As Object, ByVal e As System.EventArgs) Handles Me.Closing

    CloseGridRecordset(dbConfigTempFile, m_rstGridList)

  End Sub

  Private Sub ReadPanelsFromGrid(ByRef TheCurrentPanelNumber As Integer, ByRef TheDrugPanels(,) As Integer, ByRef TheDrugPanelsSelective(,) As Integer)

    Dim aRow As DataRow
    Dim i As Integer

    ConvertDataTableToDAORS(m_Table, m_rstGridList)

    ' A ticked column of a row (3, 4 or 5) gives the drug's code 0, 1 or 2, as LoadDrugPanel reads
    ' it, and one ticked beside the box of the stored code wins; column 1 holds the lab drug number.
    For Each aRow In m_Table.Rows
      ' A row with no ticked column keeps its stored code. If drug 5 is stored as 0 and only "Do
      ' not print" is ticked, i reaches 5 and the code becomes 2.
      For i = 3 To 5
        If Not IsDBNull(aRow(i)) AndAlso CBool(aRow(i)) AndAlso TheDrugPanelsSelective(TheCurrentPanelNumber, aRow(1)) <> i - 3 Then
          TheDrugPanelsSelective(TheCurrentPanelNumber, aRow(1)) = i - 3
          Exit For
        End If
      Next i
    Next aRow

  End Sub

  Private Sub chkPrintIfFirstLinesResistant_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkPrintIfFirstLinesResistant.CheckStateChanged

    ' Writes straight into the global settings of the panel on show; only a cancel undoes it.
    g_ExpertRulesAbxPanels(m_CurrentPanelNumber).PrintSecondLineIfFirstLineResistant = chkPrintIfFirstLinesResistant.CheckState = System.Windows.Forms.CheckState.Checked


  End Sub

  Private Sub chkPrintIfResistant_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkPrintIfResistant.CheckStateChanged

    g_ExpertRulesAbxPanels(m_CurrentPanelNumber).PrintSecondLineIfResistant = chkPrintIfResistant.CheckState = System.Windows.Forms.CheckState.Checked

  End Sub


  Private Sub cmbAntibioticPanel_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAntibioticPanel.SelectedIndexChanged

    ' The grid of the panel shown so far is stored before it is cleared for the next one.
    ReadPanelsFromGrid(m_CurrentPanelNumber, m_DrugPanels, m_DrugPanelsSelective)
    ' Each combo position maps to the panel number recorded when its name was added in LoadForm.
    m_CurrentPanelNumber = m_ComboPanelNumbers(cmbAntibioticPanel.SelectedIndex)
    LoadDrugPanel(m_CurrentPanelNumber, m_DrugPanels, m_DrugPanelsSelective)
    If cmbAntibioticPanel.Visible = True Then
      cmbAntibioticPanel.Focus()
    End If
    Me.Text = ivDictTranslate("Antibiotics for the clinical report") + " - " + g_ProfileNames(m_CurrentPanelNumber)

  End Sub

  Private Sub cmbNumberOfResistances_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbNumberOfResistances.SelectedIndexChanged

    ' The selected item's text, "1" to "5", is converted implicitly to the stored count under
    ' Option Strict Off.
    g_ExpertRulesAbxPanels(m_CurrentPanelNumber).NumberOfFirstLineResistant = cmbNumberOfResistances.Text

  End Sub
  Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
    ' cmdAction is a control array. Index 0 saves the shown panel's grid into the local arrays and
    ' index 1 marks the edit as cancelled; both close the form, and RetrieveFormOptions acts on
    ' the result.
    Dim Index As Integer = cmdAction.GetIndex(eventSender)
    Select Case Index

      Case 0 'OK button
        Call ReadPanelsFromGrid(m_CurrentPanelNumber, m_DrugPanels, m_DrugPanelsSelective)

      Case 1 'cancel button
        m_Cancel = True

    End Select

    Me.Close()

  End Sub

  Private Sub cmdSelectiveReporting_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectiveReporting.Click

    Dim AnyAbx As Integer

    On Error GoTo ErrHandler


    ' Opens the rule-list dialog modally for the current panel and disposes it through Using.
    ' Afterwards the additional-rules box is refreshed from whether any rule now names this panel.
    Using frm As New frmAbxSelectiveRuleList
      frm.LoadForm(m_CurrentPanelNumber)
      FormHelper.ShowModalChild(Me, frm)
      frm.RetrieveFormOptions()
    End Using


    If IfAnyRulesForPanel(m_CurrentPanelNumber) Then
      AnyAbx = 1
    End If


    chkAdditionalRules.CheckState = AnyAbx

    Exit Sub
ErrHandler:
    errMsg(Err, "cmdSelectiveReporting_Click", MODULE_NAME, False, False)

  End Sub

  Private Sub frmAbxSelectiveMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

  End Sub

  ''' <summary>
  ''' Moves the empty-panel label onto the grid's container at the grid's top-left corner.
  ''' BoundsSpecified.Location keeps the label's size, and LoadDrugPanel decides when it shows.
  ''' </summary>
  Private Sub frmAbxSelectiveMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    With Me.lblNoAntibiotics
      .Visible = False
      .Parent = Me.DataGridView1.Parent
      .SetBounds(Me.DataGridView1.Left, Me.DataGridView1.Top, 0, 0, BoundsSpecified.Location)
    End With
  End Sub

End Class
End Namespace
