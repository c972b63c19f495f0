' Restores the summary-variable panel of the analysis selection form from the settings stored in
' Globals.Analysis. SetSummaryVariables first refills the five summary combo boxes and finds the
' ORGANISM and SPEC_DATE lab fields, whose numbers become defaults for unset settings. It then
' reads the row and column settings that belong to the current m_AnalysisButton and
' m_FormatButton, turns the stored field numbers into combo indexes, selects them and shows or
' hides picSummaryVariables. Last, for each of the five slots it shows the date-format combo only
' for date fields, and selects the stored interval code. Any runtime error is passed to errMsg.
Option Strict Off
Option Explicit On
Namespace CALNEVIO
Partial Friend NotInheritable Class frmAnalysisSelect
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Module name passed to errMsg by the error handler below, so reports name this module.
	''' </summary>
	Private Const MODULE_NAME As String = "frmGetAnalysis"

    ' m_AnalysisButton, m_FormatButton: declared in frmAnalysisSelect.vb

    Private Sub SetSummaryVariables()

        'sets lists and picture boxes based in calling procedure
        'and store values from Globals.Analysis

        Dim i As Integer
        Dim strRowInterval1 As String
        Dim strRowInterval2 As String
        Dim strRowInterval3 As String
        Dim strRow4 As String
        Dim strColumnInterval As String
        Dim intOrgField As Integer
        Dim intSpecDateField As Integer
        Dim intRowVariable1 As Integer
        Dim intRowVariable2 As Integer
        Dim intRowVariable3 As Integer
        Dim intRowVariable4 As Integer
        Dim intColVariable As Integer
        Dim intRowIndex1 As Integer
        Dim intRowIndex2 As Integer
        Dim intRowIndex3 As Integer
        Dim intRowIndex4 As Integer
        Dim intColIndex As Integer
        ' One flag per summary slot; a set flag means that slot's date-format combo is shown or
        ' hidden by the chosen field's type. The ReDim gives indexes 0 to 8, but the final loop
        ' reads only 0 to 4.
        Dim boolSummaryVariable(-1) As Boolean
        Dim boolIsVisible As Boolean
        Dim intLabDataFieldIndex As Integer
        Dim strDateFormat As String

        On Error GoTo VBRigErrorRoutine

        ReDim boolSummaryVariable(8)

        ' Combos must be filled before the selections below, because each SelectedIndex is
        ' assigned only when its combo has items.
        For i = 0 To 4
            FillSummaryVariableComboBox(i)
        Next i

        'find specimen date and organism fields
        'needed for some listings
        For i = 1 To UBound(s_labDataFields)
            Select Case s_labDataFields(i).dbName
                Case "ORGANISM"
                    intOrgField = i
                Case "SPEC_DATE"
                    intSpecDateField = i
            End Select
            If intOrgField <> 0 And intSpecDateField <> 0 Then
                Exit For
            End If
        Next

        'set default summary variables displayed
        'if g_analysis doesn't have values set
        With Globals.Analysis
            ' These defaults are written back into Globals.Analysis, so they persist after this call. If
            ' ORGANISM or SPEC_DATE is absent, the default is 0 and the setting stays unset.
            If .ListingSummaryRowVariable1 = 0 Then
                .ListingSummaryRowVariable1 = intOrgField
            End If
            If .ClusterAlertsRowVariable1 = 0 Then
                .ClusterAlertsRowVariable1 = intOrgField
            End If

            If .ListingSummaryColumnVariable = 0 Then
                .ListingSummaryColumnVariable = intSpecDateField
            End If
            If .ProfileSummaryColumnVariable = 0 Then
                .ProfileSummaryColumnVariable = intSpecDateField
            End If
            If .ClusterAlertsColumnVariable = 0 Then
                .ClusterAlertsColumnVariable = intSpecDateField
            End If
        End With

        'get variable index
        intRowIndex1 = -1
        intRowIndex2 = -1
        intRowIndex3 = -1
        intRowIndex4 = -1
        intColIndex = -1
        strRowInterval1 = vbNullString
        strRowInterval2 = vbNullString
        strColumnInterval = vbNullString
        boolIsVisible = False

        ' Combo 0 and the column subtract one from the stored field number, while rows 2 and 3 use
        ' it directly. For example, a stored 5 selects item 4 in combo 0 but item 5 in combo 1.
        ' Cases 3 and 5 read no settings, so the panel stays hidden.
        Select Case m_AnalysisButton
            Case 0
                'get summary variables
                boolSummaryVariable(0) = True
                boolSummaryVariable(1) = True
                boolSummaryVariable(2) = True
                boolSummaryVariable(4) = True

                ' For this analysis the panel is shown only with format 5 or 6.
                If m_FormatButton = 5 Or m_FormatButton = 6 Then
                    boolIsVisible = True
                End If

                intRowVariable1 = Globals.Analysis.ListingSummaryRowVariable1
                intRowVariable2 = Globals.Analysis.ListingSummaryRowVariable2
                intRowVariable3 = Globals.Analysis.ListingSummaryRowVariable3
                intRowIndex1 = intRowVariable1 - 1
                intRowIndex2 = intRowVariable2
                intRowIndex3 = intRowVariable3

                'get date formats
                strRowInterval1 = Globals.Analysis.ListingSummaryRowTimeInterval1
                strRowInterval2 = Globals.Analysis.ListingSummaryRowTimeInterval2
                strRowInterval3 = Globals.Analysis.ListingSummaryRowTimeInterval3

                intColVariable = Globals.Analysis.ListingSummaryColumnVariable
                intColIndex = intColVariable - 1

                strColumnInterval = Globals.Analysis.ListingSummaryColumnTimeInterval

            Case 1
                'get summary variables
                boolSummaryVariable(1) = True
                boolSummaryVariable(2) = True
                boolSummaryVariable(3) = True

                ' Format 7 shifts the three stored row settings into combos 1 to 3. Combo 0 gets
                ' item 0, and the column gets no selection.
                If m_FormatButton = 7 Then
                    boolIsVisible = True
                    intRowVariable1 = 0
                    intRowVariable2 = Globals.Analysis.RisRowVariable1
                    intRowVariable3 = Globals.Analysis.RisRowVariable2
                    intRowVariable4 = Globals.Analysis.RisRowVariable3
                    intRowIndex1 = intRowVariable1
                    intRowIndex2 = intRowVariable2
                    intRowIndex3 = intRowVariable3
                    intRowIndex4 = intRowVariable4
                    ' A negative fourth row would leave combo 3 with nothing selected, so it falls
                    ' back to item 0.
                    If intRowIndex4 < 0 Then
                        intRowIndex4 = 0
                    End If

                    'get date formats
                    strRowInterval1 = vbNullString
                    strRowInterval2 = Globals.Analysis.RisRowTimeInterval1
                    strRowInterval3 = Globals.Analysis.RisRowTimeInterval2
                    strRow4 = Globals.Analysis.RisRowTimeInterval3

                    intColIndex = -1
                Else
                    boolIsVisible = True
                    intRowVariable1 = 0
                    intRowVariable2 = Globals.Analysis.RisSummaryRowVariable2
                    intRowVariable3 = Globals.Analysis.RisSummaryRowVariable3
                    intRowIndex1 = intRowVariable1
                    intRowIndex2 = intRowVariable2
                    intRowIndex3 = intRowVariable3

                    'get date formats
                    strRowInterval1 = vbNullString
                    strRowInterval2 = Globals.Analysis.RisSummaryRowTimeInterval2
                    strRowInterval3 = Globals.Analysis.RisSummaryRowTimeInterval3

                    intColVariable = RisSummaryColumnVariable
                    intColIndex = intColVariable
                End If

            ' Sets no slot flags, so every date-format combo is hidden in the final loop.
            Case 2
                If m_FormatButton <> 0 Then
                    boolIsVisible = True
                End If

                intRowIndex1 = 0
                intColVariable = RisSummaryColumnVariable
                intColIndex = intColVariable
                strRowInterval1 = Globals.Analysis.RisSummaryRowTimeInterval1

            Case 3

            Case 4
                ' Shown for every format except 4; row 1 keeps its stored number unshifted, unlike
                ' the column.
                If m_FormatButton <> 4 Then
                    boolIsVisible = True
                End If

                'get summary variables
                boolSummaryVariable(1) = True
                boolSummaryVariable(2) = True
                boolSummaryVariable(4) = True

                intRowVariable1 = Globals.Analysis.ProfileSummaryRowVariable1
                intRowVariable2 = Globals.Analysis.ProfileSummaryRowVariable2
                intRowVariable3 = Globals.Analysis.ProfileSummaryRowVariable3
                intRowIndex1 = intRowVariable1
                intRowIndex2 = intRowVariable2
                intRowIndex3 = intRowVariable3

                'get date formats
                strRowInterval1 = vbNullString
                strRowInterval2 = Globals.Analysis.ProfileSummaryRowTimeInterval2
                strRowInterval3 = Globals.Analysis.ProfileSummaryRowTimeInterval3

                intColVariable = Globals.Analysis.ProfileSummaryColumnVariable
                intColIndex = intColVariable - 1
                strColumnInterval = Globals.Analysis.ProfileSummaryColumnTimeInterval

            Case 5

            Case 6
                boolIsVisible = True

                'summary variables
                intRowVariable1 = Globals.Analysis.ClusterAlertsRowVariable1
                intRowVariable2 = Globals.Analysis.ClusterAlertsRowVariable2
                intRowVariable3 = Globals.Analysis.ClusterAlertsRowVariable3
                ' A stored -1 selects the entry placed after the s_numLabDataFieldsWithoutAbx
                ' plain fields. Row 1 maps it to that count because it subtracts one, while rows 2
                ' and 3 add one. A stored 0 leaves row 1 unselected and puts rows 2 and 3 on item
                ' 0.
                Select Case intRowVariable1
                    Case -1
                        intRowIndex1 = s_numLabDataFieldsWithoutAbx
                    Case 0
                        intRowIndex1 = -1
                    Case Else
                        intRowIndex1 = intRowVariable1 - 1
                End Select
                Select Case intRowVariable2
                    Case -1
                        intRowIndex2 = s_numLabDataFieldsWithoutAbx + 1
                    Case 0
                        intRowIndex2 = 0
                    Case Else
                        intRowIndex2 = intRowVariable2
                End Select
                Select Case intRowVariable3
                    Case -1
                        intRowIndex3 = s_numLabDataFieldsWithoutAbx + 1
                    Case 0
                        intRowIndex3 = 0
                    Case Else
                        intRowIndex3 = intRowVariable3
                End Select
                ' A missing column setting defaults to the first entry of m_LabDateFields, and
                ' that default is written back to Globals.Analysis.
                If Globals.Analysis.ClusterAlertsColumnVariable = 0 Then
                    Globals.Analysis.ClusterAlertsColumnVariable = m_LabDateFields(0)
                End If
                ' The search starts at entry 1, and a match at entry i selects combo item i - 1.
                ' With no match, the column stays at -1.
                For i = 1 To UBound(m_LabDateFields)
                    If m_LabDateFields(i) = Globals.Analysis.ClusterAlertsColumnVariable Then
                        intColIndex = i - 1
                        Exit For
                    End If
                Next i
                strColumnInterval = Globals.Analysis.ClusterAlertsColumnTimeInterval
        End Select

        'set list box or combo box based on
        'selections from previous analysis menu
        cmbAnalysisSummaryVariable(0).SelectedIndex = -1
        cmbAnalysisSummaryVariable(1).SelectedIndex = -1
        ' Rows 2 and 3 are clamped so their combos always get a selection (item 0 at least),
        ' unlike combo 0 and the column.
        If intRowIndex2 < 0 Then
            intRowIndex2 = 0
        End If
        If intRowIndex3 < 0 Then
            intRowIndex3 = 0
        End If

        ' An index past a combo's item count raises an error that jumps to VBRigErrorRoutine, so
        ' every later combo and the date formats are skipped.
        If Me.cmbAnalysisSummaryVariable(0).Items.Count > 0 Then
            Me.cmbAnalysisSummaryVariable(0).SelectedIndex = intRowIndex1
        End If

        If Me.cmbAnalysisSummaryVariable(1).Items.Count > 0 Then
            Me.cmbAnalysisSummaryVariable(1).SelectedIndex = intRowIndex2
        End If

        If Me.cmbAnalysisSummaryVariable(2).Items.Count > 0 Then
            Me.cmbAnalysisSummaryVariable(2).SelectedIndex = intRowIndex3
        End If

        If Me.cmbAnalysisSummaryVariable(3).Items.Count > 0 Then
            Me.cmbAnalysisSummaryVariable(3).SelectedIndex = intRowIndex4
        End If

        If Me.cmbAnalysisSummaryVariable(4).Items.Count > 0 Then
            Me.cmbAnalysisSummaryVariable(4).SelectedIndex = intColIndex
        End If

        'show or not
        Me.picSummaryVariables.Visible = boolIsVisible

        'set date formats
        For i = 0 To 4

            ' Reset on each pass so an unflagged slot never reuses the previous slot's field or
            ' interval.
            intLabDataFieldIndex = 0
            strDateFormat = vbNullString

            If boolSummaryVariable(i) Then
                Select Case i
                    Case 0
                        intLabDataFieldIndex = intRowVariable1
                        strDateFormat = strRowInterval1
                    Case 1
                        intLabDataFieldIndex = intRowVariable2
                        strDateFormat = strRowInterval2
                    Case 2
                        intLabDataFieldIndex = intRowVariable3
                        strDateFormat = strRowInterval3
                    Case 3
                        intLabDataFieldIndex = intRowVariable4
                        strDateFormat = strRow4
                    Case 4
                        intLabDataFieldIndex = intColVariable
                        strDateFormat = strColumnInterval
                End Select

                ' Only flagged slots reach this lookup, so the -1 row values of case 6 never index
                ' s_labDataFields. A field number of 0 reads element 0, which the field search
                ' above skips.
                Me.cmbDateSummaryFormat(i).Visible = s_labDataFields(intLabDataFieldIndex).dbType = FieldTypes.Date_

            Else
                'assume that cluster alerts column variable
                'is always a date
                If i = 4 AndAlso m_AnalysisButton = 6 Then
                    Me.cmbDateSummaryFormat(i).Visible = True
                    strDateFormat = strColumnInterval

                Else
                    Me.cmbDateSummaryFormat(i).Visible = False
                    strDateFormat = vbNullString
                End If
            End If

            ' An empty interval leaves the combo's current selection untouched. Otherwise the code
            ' maps d, w, m, q and yyyy to items 0 to 4, and any other code falls back to item 0.
            ' For example, a stored "q" selects item 3.
            If strDateFormat <> vbNullString Then
                With Me.cmbDateSummaryFormat(i)

                    Select Case strDateFormat
                        Case "d"
                            .SelectedIndex = 0
                        Case "w"
                            .SelectedIndex = 1
                        Case "m"
                            .SelectedIndex = 2
                        Case "q"
                            .SelectedIndex = 3
                        Case "yyyy"
                            .SelectedIndex = 4
                        Case Else
                            .SelectedIndex = 0
                    End Select

                End With
            End If

        Next i
        Exit Sub

VBRigErrorRoutine:

        ' Reports the error through errMsg under the procedure and module names, then leaves, so
        ' any settings applied before the failure stay in place.
        errMsg(Err, "SetSummaryVariables", MODULE_NAME, False, False)
        Exit Sub

        Resume

    End Sub
End Class
End Namespace
