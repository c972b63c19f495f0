#Region "Imports statements"
Imports System.Math
Imports System.Drawing.Color
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Printing
#End Region

Namespace CALNEVIO
Partial Friend Class frmOutputBox
	Inherits System.Windows.Forms.Form
	Private Structure Type_RisSummary
		Dim Organism As String 'culture bug number
		Dim Code1 As String 'antibiotic name/abbreviation and test method
		Dim Code2 As String 'antibiotic name/abbreviation and test method
		Dim CodesCombined As String 'antibiotic name/abbreviation and test method
		Dim Description1 As String 'description1 list
		Dim Description2 As String 'description2 list
		Dim DescriptionsCombined As String 'description1 and 2 lists combined
		Dim NumTestedTotal As Integer 'total tested
		Dim DrugTested() As String 'drug name number
		Dim Susceptible() As Single 'percent susceptible
		Dim NumTestedByDrug() As Integer 'number tested
	End Structure

	Private Structure pageDetails
		Dim columns, rows, startCol, startRow As Integer
	End Structure

	Private Structure Type_RisStats
		Dim DrugNum As String 'drug name number
		Dim BreakpointDrugNumber As String
		Dim DrugCode As String 'first four characters of drug code (i.e. no test method indicated)
		Dim DrugName As String 'the drug name
		Dim Code1 As String 'Code 1 used to define rows/columns in ris summary tables
		Dim Code2 As String 'Code 2 used to define rows/columns in ris summary tables
		Dim CodesCombined As String 'Code 1 and Code 2 combined (symbol used depends on software settings)
		Dim Description1 As String 'Description 1 used to define rows/columns in ris summary tables
		Dim Description2 As String 'Description 2 used to define rows/columns in ris summary tables
		Dim DescriptionsCombined As String 'Description1 and Description 2 combined (symbol used depends on software settings)
		Dim NumTested As Integer 'not used for ris stats output
		Dim NumQuantTested As Integer 'not used for ris stats output
		Dim RR As Single 'not used for ris stats output
		Dim II As Single 'not used for ris stats output
		Dim SS As Single 'not used for ris stats output
		Dim Unk As Single 'not used for ris stats output
		Dim NonSusc As Single 'not used for ris stats output
		Dim LowerCI As Single ' Lower 95% confidence interval 
		Dim UpperCI As Single ' Upper 95% confidence interval 
	End Structure
	Private Structure Type_LineListSummary
		Dim NumTestedTotal As Integer 'total tested
		Dim RowCode1 As String 'organism and disk test info
		Dim RowCode2 As String 'organism and disk test info
		Dim RowCode3 As String 'organism and disk test info
		Dim RowCodesCombined As String 'organism and disk test info
		Dim RowDescription1 As String 'description 1 -- organism
		Dim RowDescription2 As String 'description 2 -- disk test info
		Dim RowDescription3 As String 'description 3 
		Dim RowDescriptionsCombined As String 'description 1 and 2 lists combined
		Dim ColumnCode() As String 'cluster name (column code)
		Dim ColumnData() As Integer
	End Structure
	Private Structure Type_ClusterDates
		Dim StartDate() As Object
		Dim EndDate() As Object
	End Structure
	Private Structure Type_ColumnWidths
		Dim OriginalWidth As Integer
		Dim NewWidth As Integer
	End Structure

	'**********************************************************************
	'* Description: Graphs the results of two antibiotics as a scatterplot.
	'*
	'* Parameters: none
	'*
	'* Returns: none
	'**********************************************************************
	'*
	Private Sub GraphXY()
		Dim li_Rows As Integer
		Dim li_TotalColumnsNum As Integer
		Dim li_TotalRowsNum As Integer
		Dim lstr_NumberPercentStats As String = String.Empty
		Dim li_X As Integer
		Dim li_Y As Integer
		Dim li_XIndex As Integer
		Dim li_YIndex As Integer
		Dim li_XTestMethodNum As Integer
		Dim li_YTestMethodNum As Integer

		li_XTestMethodNum = g_LabDrugs(g_Analysis.XAxisAntibioticNum).TestMethod
		li_YTestMethodNum = g_LabDrugs(g_Analysis.YAxisAntibioticNum).TestMethod

		dataGrid.Visible = False
		m_showTable = False
		lstGraphSelection(0).Visible = False
		lstGraphSelection(1).Visible = False

		With graphicalOutput
			.Titles.Clear()
			.Series.Clear()
			.ChartAreas.Clear()
			If .Height <> Screen.PrimaryScreen.Bounds.Height * 0.8 Then .Height = Screen.PrimaryScreen.Bounds.Height * 0.8
			If .Width <> Screen.PrimaryScreen.Bounds.Width * 0.6 Then .Width = Screen.PrimaryScreen.Bounds.Width * 0.6
			.Left = cmdCopy(0).Left + 11
			.Top = cmdContinue.Bottom + 25
			.Visible = m_ShowGraph
			.BringToFront()
			.Legends(0).Enabled = False

			.Series.Add("anlSeries")
			.ChartAreas.Add("anlChrtArea")

			.Series(0).ChartType = DataVisualization.Charting.SeriesChartType.Point
			.Series(0).Color = Navy
		End With

		With graphicalOutput.ChartAreas(0)
			.AxisX.MajorGrid.Enabled = False
			.AxisY.MajorGrid.Enabled = False
		End With
		If Not g_Analysis.ScatterPlotQualitative Then
			li_TotalColumnsNum = g_AnalysisOptions.NumBarsHistogram(MIC(li_XTestMethodNum)) 'set in analysis dialog
			li_TotalRowsNum = g_AnalysisOptions.NumBarsHistogram(MIC(li_YTestMethodNum)) 'set in analysis dialog

			With graphicalOutput
				With graphicalOutput.ChartAreas(0)
					.AxisY.Title = g_LabDrugs(g_Analysis.YAxisAntibioticNum).DrugCodeDisplay & " (" & g_TestMethodTextShort(li_YTestMethodNum) & ")"
					.AxisX.Title = g_LabDrugs(g_Analysis.XAxisAntibioticNum).DrugCodeDisplay & " (" & g_TestMethodTextShort(li_XTestMethodNum) & ")"
				End With
				Dim lalX As New ArrayList
				Dim lalY As New ArrayList
				Dim lalZ As New ArrayList

				'ticks every 2 dilutions
				graphicalOutput.ChartAreas(0).AxisX.Interval = 2

				For li_X = 1 To li_TotalColumnsNum
					For li_Y = 1 To li_TotalRowsNum
						Dim lsng_XValue As Double
						Dim lsng_YValue As Double

						lsng_XValue = 0
						lsng_YValue = 0
						If MIC(g_LabDrugs(g_Analysis.XAxisAntibioticNum).TestMethod) = 0 Then
							lsng_XValue = li_X + 5
						Else
							lsng_XValue = li_X + 5
						End If
						If m_NXY(li_X, li_Y) <> 0 Then
							If MIC(g_LabDrugs(g_Analysis.YAxisAntibioticNum).TestMethod) = 0 Then
								lsng_YValue = li_Y + 5
							Else
								lsng_YValue = li_Y + 5
							End If
						End If

						lalX.Add(lsng_XValue)
						lalY.Add(lsng_YValue)
						If Not g_AnalysisOptions.ScatterPlotCounts Then
							If m_GraphTot <> 0 Then lstr_NumberPercentStats = CShort((m_NXY(li_X, li_Y) / m_GraphTot) * 100)
						Else
							lstr_NumberPercentStats = m_NXY(li_X, li_Y)
						End If

						If lstr_NumberPercentStats = "0" Then
							If m_NXY(li_X, li_Y) = 0 Then
								lstr_NumberPercentStats = String.Empty
							Else
								lstr_NumberPercentStats = "."
							End If
						End If

						If lstr_NumberPercentStats <> String.Empty Then
							lalZ.Add(lstr_NumberPercentStats.ToString)
							.Series(0).Points.AddXY(lsng_XValue, lsng_YValue)
						End If
					Next
				Next
				For li_Rows = 0 To .Series(0).Points.Count - 1
					.Series(0).Points(li_Rows).Label = lalZ(li_Rows)
					.Series(0).Points(li_Rows)("LabelStyle") = "Center"
					.Series(0).Points(li_Rows).Color = .BackColor
				Next
				With graphicalOutput.ChartAreas(0)
					.RecalculateAxesScale()
					Dim liMaxX As Integer = .AxisX.Maximum / .AxisX.Interval

					For li_X = 1 To liMaxX
						Dim lfLabel As Double = 0
						If g_LabDrugs(g_Analysis.XAxisAntibioticNum).TestMethod = 0 Then
							Select Case li_X
								Case Is <= liMaxX - 2
									lfLabel = li_X * 2 + 4
								Case liMaxX - 1
									lfLabel = liMaxX - 1
								Case Else
									lfLabel = liMaxX
							End Select
						Else
							Select Case li_X
								Case 1
									.AxisX.Name = "<"
								Case Is <= liMaxX - 2
									.AxisX.Name = Trim(MicUsualValues(li_X * 2 - 1)).ToString
								Case liMaxX - 1
									.AxisX.Name = ">"
								Case Else
									.AxisX.Name = String.Empty
							End Select
						End If
						If lfLabel = liMaxX Then
							.AxisX.CustomLabels.Add(lfLabel, lfLabel + 1, "")
						Else
							.AxisX.CustomLabels.Add(lfLabel, lfLabel + 1, lfLabel.ToString)
						End If
					Next

					.AxisX.MajorTickMark.Enabled = False
					.AxisY.MajorTickMark.Enabled = False
				End With
			End With
		Else
			li_TotalColumnsNum = 3
			li_TotalRowsNum = 3
			With graphicalOutput
				With graphicalOutput.ChartAreas(0)
					.AxisY.Title = g_LabDrugs(g_Analysis.YAxisAntibioticNum).DrugCodeDisplay & " (" & g_TestMethodTextShort(li_YTestMethodNum) & ")"
					.AxisX.Title = g_LabDrugs(g_Analysis.XAxisAntibioticNum).DrugCodeDisplay & " (" & g_TestMethodTextShort(li_XTestMethodNum) & ")"
				End With
				With graphicalOutput.ChartAreas(0)
					.AxisX.MajorGrid.Enabled = True
					.AxisY.MajorGrid.Enabled = True

					.AxisX.Interval = 10
					.AxisY.Interval = 10
					.AxisY.Minimum = 0
					.AxisY.Maximum = 30
					.AxisX.Maximum = 30
				End With

				Dim sngOffsetRor As Single
				sngOffsetRor = 0.2

				'the coordinates are stored in lalX and lalY
				'and the labels in lalZ
				Dim lalX As New ArrayList
				Dim lalY As New ArrayList
				Dim lalZ As New ArrayList

				For li_X = 1 To li_TotalColumnsNum
					For li_Y = 1 To li_TotalRowsNum
						li_XIndex = 0
						li_YIndex = 0

						li_XIndex = li_X
						li_YIndex = li_Y
						lalX.Add(li_XIndex)
						lalY.Add(li_YIndex)
						If Not g_AnalysisOptions.ScatterPlotCounts Then
							lstr_NumberPercentStats = (CShort((m_NXY(li_X, li_Y) / m_GraphTot) * 100 * 10) / 10) & "%"

							If lstr_NumberPercentStats = "0%" And m_NXY(li_X, li_Y) = 0 Then
								lstr_NumberPercentStats = String.Empty
							End If
						Else
							lstr_NumberPercentStats = m_NXY(li_X, li_Y)

							If lstr_NumberPercentStats = "0" Then
								lstr_NumberPercentStats = String.Empty
							End If
						End If

						If lstr_NumberPercentStats <> String.Empty Then
							lalZ.Add(lstr_NumberPercentStats.ToString)
						Else
							lalZ.Add("")
						End If
					Next
				Next

				Dim lastr_Rows As String
				lastr_Rows = String.Empty
				For li_X = 1 To li_TotalColumnsNum
					Select Case li_X
						Case 1
							If li_XTestMethodNum = 0 Then
								lastr_Rows = ivDictTranslate("R")
							Else
								lastr_Rows = ivDictTranslate("S")
							End If
						Case 2
							lastr_Rows = "I"
						Case 3
							If li_XTestMethodNum = 0 Then
								lastr_Rows = ivDictTranslate("S")
							Else
								lastr_Rows = ivDictTranslate("R")
							End If
					End Select
				Next
				Dim lastr_Columns As String
				lastr_Columns = String.Empty

				For li_X = 1 To li_TotalRowsNum
					Select Case li_X
						Case 1
							If li_YTestMethodNum = 0 Then
								lastr_Columns = ivDictTranslate("R")
							Else
								lastr_Columns = ivDictTranslate("S")
							End If
						Case 2
							lastr_Columns = "I"
						Case 3
							If li_YTestMethodNum = 0 Then
								lastr_Columns = ivDictTranslate("S")
							Else
								lastr_Columns = ivDictTranslate("R")
							End If
					End Select
				Next

				'bind the points of the series to the coordinates
				.Series(0).Points.DataBindXY(lalX, lalY)

				'then put the labels on the points
				For li_Rows = 0 To lalX.Count - 1
					.Series(0).Points(li_Rows).Label = lalZ(li_Rows)
					.Series(0).Points(li_Rows)("LabelStyle") = "Center"
					.Series(0).Points(li_Rows).Color = .BackColor
				Next
			End With
		End If
	End Sub
	'**********************************************************************
	'* Description: Closes the temporary analysis recordsets.
	'*
	'* Parameters: none
	'*
	'* Returns: none
	'**********************************************************************
	'*
	Sub Cleanup()
		'clean up temporary table objects
		If g_Analysis.Study <> 3 And g_Analysis.Study <> 5 Then
			m1_rstAnalysisTempFile.Close()
			m1_rstAnalysisTempFileShort.Close()
		End If
	End Sub

	''' <summary>
	''' Handles the FormClosed event of the frmOutputBox control.
	''' </summary>
	''' <param name="eventSender">The source of the event.</param>
	''' <param name="eventArgs">The <see cref="System.Windows.Forms.FormClosedEventArgs" /> instance containing the event data.</param>
	Private Sub frmOutputBox_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		'clean up temporary table objects
		Cleanup()
	End Sub

	''' <summary>
	''' Handles the SelectedIndexChanged event of the lstGraphSelection control.
	''' </summary>
	''' <param name="eventSender">The source of the event.</param>
	''' <param name="eventArgs">The <see cref="System.EventArgs" /> instance containing the event data.</param>
	Private Sub lstGraphSelection_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstGraphSelection.SelectedIndexChanged
		Static lb_Updating As Boolean
		Dim Index As Integer = lstGraphSelection.GetIndex(eventSender)
		If lb_Updating Then Exit Sub
		lb_Updating = True
		lstGraphSelection(Abs(Index - 1)).SelectedIndex = -1
		lb_Updating = False
		Dim liParam1 As Integer

		Dim liParam0 As Integer
		liParam1 = lstGraphSelection(Index).SelectedIndex
		Select Case g_Analysis.Study
			Case 1
				liParam0 = liParam1 + 1
				If Index = 0 Then
					m_GraphType = "RIS STATS"
				Else
					m_GraphType = "TEST MEASUREMENTS"
					liParam0 = m_CurrentRisStatsIndexFromList(lstGraphSelection(Index).SelectedIndex) 'label graphs with drug names rather than cumulative sums of percentages
					With m_RisStats(liParam0)
						m_PerctRes = .RR
						m_PerctInt = .II
						m_PerctSusc = .SS
						m_PerctUnk = .Unk
						m_PerctNonSusc = .NonSusc
					End With
				End If
			Case 6
				If Index = 0 Then
					m_GraphType = "RIS SUMMARY ROWS"
					liParam0 = liParam1 + 1
				Else
					m_GraphType = "RIS SUMMARY COLUMNS"
					liParam0 = m_StatsIndexSelected(liParam1 + 1)
				End If
			Case 9, 10
				If Index = 0 Then
					liParam0 = liParam1 + 1
					m_GraphType = "ISOLATE SUMMARY ROWS"
				Else
					liParam0 = m_StatsIndexSelected(liParam1 + 1)
					m_GraphType = "ISOLATE SUMMARY COLUMNS"
				End If
			Case 4
				If Index = 0 Then
					liParam0 = liParam1 + 1
					m_GraphType = "PROFILE SUMMARY ROWS"
				Else
					liParam0 = m_StatsIndexSelected(liParam1 + 1)
					m_GraphType = "PROFILE SUMMARY COLUMNS"
				End If
			Case 14
				If Index = 0 Then
					liParam0 = liParam1 + 1
					m_GraphType = "ISOLATE SUMMARY ROWS"
				Else
					liParam0 = m_StatsIndexSelected(liParam1 + 1)
					m_GraphType = "ISOLATE SUMMARY COLUMNS"
				End If

			Case 5
			Case 7
			Case 8
		End Select

		GraphHistogram(m_GraphType, liParam0)
	End Sub

	''' <summary>
	''' Handles the Click event of the mnuContinue control.
	''' </summary>
	''' <param name="eventSender">The source of the event.</param>
	''' <param name="eventArgs">The <see cref="System.EventArgs" /> instance containing the event data.</param>
	Public Sub mnuContinue_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuContinue.Click
		On Error GoTo ErrorHandler
		Me.Close()
		Exit Sub
ErrorHandler:
		Const cs_errorLocation As String = "cmdContinue_Click"
		errMsg(Err, cs_errorLocation, MODULE_NAME)

	End Sub

	''' <summary>
	''' Handles the Click event of the mnuCopy control.
	''' </summary>
	''' <param name="eventSender">The source of the event.</param>
	''' <param name="eventArgs">The <see cref="System.EventArgs" /> instance containing the event data.</param>
	Public Sub mnuCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCopy.Click
		Dim Index As Integer = mnuCopy.GetIndex(eventSender)
		CopyResults(Index)
	End Sub

	''' <summary>
	''' Handles the Click event of the mnuGraphOptions control.
	''' </summary>
	''' <param name="eventSender">The source of the event.</param>
	''' <param name="eventArgs">The <see cref="System.EventArgs" /> instance containing the event data.</param>
	Public Sub mnuGraphOptions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGraphOptions.Click

	End Sub

	''' <summary>
	''' Handles the Click event of the mnuPrint control.
	''' </summary>
	''' <param name="eventSender">The source of the event.</param>
	''' <param name="eventArgs">The <see cref="System.EventArgs" /> instance containing the event data.</param>
	Public Sub mnuPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrint.Click
		Dim Index As Integer = mnuPrint.GetIndex(eventSender)
		Select Case Index
			Case 0
				m_PD = New PrintDocument()
				AddHandler m_PD.PrintPage, AddressOf m_PD_PrintPage
				AddHandler m_PD.BeginPrint, AddressOf m_PD_BeginPrint
				m_PD.Print()
			Case 1
				graphicalOutput.Printing.Print(True)
		End Select
	End Sub

	''' <summary>
	''' Handles the Click event of the mnuPrinterSetup control.
	''' </summary>
	''' <param name="eventSender">The source of the event.</param>
	''' <param name="eventArgs">The <see cref="System.EventArgs" /> instance containing the event data.</param>
	Public Sub mnuPrinterSetup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrinterSetup.Click
		On Error GoTo ErrorHandler

		Exit Sub
ErrorHandler:
		Const cs_errorLocation As String = "mnuPrinterSetup"
		errMsg(Err, cs_errorLocation, MODULE_NAME)
	End Sub

	''' <summary>
	''' Handles the Click event of the mnuSave control.
	''' </summary>
	''' <param name="eventSender">The source of the event.</param>
	''' <param name="eventArgs">The <see cref="System.EventArgs" /> instance containing the event data.</param>
	Public Sub mnuSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSave.Click
		Dim Index As Integer = mnuSave.GetIndex(eventSender)
		SaveToFile(Index)

	End Sub

	''' <summary>
	''' Handles the Click event of the mnuSelectFonts control.
	''' </summary>
	''' <param name="eventSender">The source of the event.</param>
	''' <param name="eventArgs">The <see cref="System.EventArgs" /> instance containing the event data.</param>
	Public Sub mnuSelectFonts_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSelectFonts.Click
		Dim ldefTopForm As FontInfo

		On Error GoTo ErrorHandler
		DefineFont(ldefTopForm,
				Me.Font.Name,
				Me.Font.SizeInPoints,
				g_LanguageCharacterSet,
				Me.Font.Bold,
				Me.Font.Italic,
				Me.Font.Underline)
		ShowProgramFonts(CommonDialogBoxOpen, "ANALYSIS", g_PrinterAnalysisFont, ldefTopForm)

		Exit Sub
ErrorHandler:
		Const cs_errorLocation As String = "mnuSelectFonts_Click"
		errMsg(Err, cs_errorLocation, MODULE_NAME)
	End Sub

	''' <summary>
	''' Handles the Click event of the mnuSelectLanguage control.
	''' </summary>
	''' <param name="eventSender">The source of the event.</param>
	''' <param name="eventArgs">The <see cref="System.EventArgs" /> instance containing the event data.</param>
	Public Sub mnuSelectLanguage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSelectLanguage.Click
		Using frmLanguageSelection As New frmLanguageSelection
			FormHelper.ShowModalChild(Me, frmLanguageSelection)
		End Using
		IvTranslator1.Translate()
	End Sub

	''' <summary>
	''' Handles the Click event of the mnuStopAnalysis control.
	''' </summary>
	''' <param name="eventSender">The source of the event.</param>
	''' <param name="eventArgs">The <see cref="System.EventArgs" /> instance containing the event data.</param>
	Public Sub mnuStopAnalysis_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuStopAnalysis.Click
		g_CancelAnalysis = True
		Me.Close()
	End Sub

	Private Sub m_PD_BeginPrint(ByVal sender As System.Object, ByVal e As PrintEventArgs)
		m_PD.OriginAtMargins = True
		m_PD.DefaultPageSettings.Margins = New Printing.Margins(0, 0, 0, 0)

		pages = New Dictionary(Of Integer, pageDetails)

		Dim maxWidth As Integer = CInt(m_PD.DefaultPageSettings.PrintableArea.Width) - 40
		Dim maxHeight As Integer = CInt(m_PD.DefaultPageSettings.PrintableArea.Height) - 40 + Label1.Height
		Dim pageCount As Integer = 0

		pages.Add(pageCount, New pageDetails)
		Dim tmpCols As Integer = 0
		Dim tmpColsWidths As Integer = dataGrid.RowHeadersWidth
		For j As Integer = 0 To dataGrid.Columns.Count - 1
			If tmpColsWidths + dataGrid.Columns(j).Width < maxWidth Then
				tmpColsWidths += dataGrid.Columns(j).Width
				tmpCols += 1
			Else
				pages(pageCount) = New pageDetails With {.columns = tmpCols, .rows = 0, .startCol = pages(pageCount).startCol}
				tmpColsWidths = dataGrid.RowHeadersWidth + dataGrid.Columns(j).Width
				tmpCols = 1
				pageCount += 1
				pages.Add(pageCount, New pageDetails With {.startCol = j})
			End If
			If j = dataGrid.Columns.Count - 1 Then
				If pages(pageCount).columns = 0 Then
					pages(pageCount) = New pageDetails With {.columns = tmpCols, .rows = 0, .startCol = pages(pageCount).startCol}
				End If
			End If
		Next

		maxPagesWide = pages.Keys.Max + 1
		pageCount = 0
		Dim tmpRows As Integer = 0
		Dim tmpRowsHeights As Integer = dataGrid.ColumnHeadersHeight
		For j As Integer = 0 To dataGrid.Rows.Count - 2

			If tmpRowsHeights + dataGrid.Rows(j).Height < maxHeight Then
				tmpRowsHeights += dataGrid.Rows(j).Height
				tmpRows += 1
			Else
				pages(pageCount) = New pageDetails With {.columns = pages(pageCount).columns, .rows = tmpRows,
				 .startCol = pages(pageCount).startCol, .startRow = pages(pageCount).startRow}
				For i As Integer = 1 To maxPagesWide - 1
					pages(pageCount + i) = New pageDetails With {.columns = pages(pageCount + i).columns, .rows = tmpRows,
					  .startCol = pages(pageCount + i).startCol, .startRow = pages(pageCount).startRow}
				Next

				pageCount += maxPagesWide
				For i As Integer = 0 To maxPagesWide - 1
					pages.Add(pageCount + i, New pageDetails With {.columns = pages(i).columns, .rows = 0,
					 .startCol = pages(i).startCol, .startRow = j})
				Next
				tmpRowsHeights = dataGrid.ColumnHeadersHeight + dataGrid.Rows(j).Height
				tmpRows = 1
			End If

			If j = dataGrid.Rows.Count - 2 Then
				For i As Integer = 0 To maxPagesWide - 1
					If pages(pageCount + i).rows = 0 Then
						pages(pageCount + i) = New pageDetails With {.columns = pages(pageCount + i).columns, .rows = tmpRows,
						  .startCol = pages(pageCount + i).startCol, .startRow = pages(pageCount + i).startRow}
					End If

				Next

			End If
		Next
		maxPagesTall = pages.Count \ maxPagesWide

	End Sub

	Private Sub m_PD_PrintPage(ByVal sender As System.Object, ByVal e As PrintPageEventArgs)

		Dim r As New Rectangle(20, 20, CInt(m_PD.DefaultPageSettings.PrintableArea.Width), CInt(Label1.Height))
		Dim sf As New StringFormat
		sf.Alignment = StringAlignment.Center
		sf.LineAlignment = StringAlignment.Center

		e.Graphics.DrawString("Analysis results", Label1.Font, Brushes.Black, r, sf)
		sf.Alignment = StringAlignment.Near
		Dim x, y As Integer
		x = 50
		y = r.Bottom

		Static page As Integer = 0

		For h As Integer = page To pages.Count - 1

			Dim cellRect As New Rectangle(x, y, dataGrid.RowHeadersWidth, dataGrid.ColumnHeadersHeight)
			e.Graphics.FillRectangle(New SolidBrush(SystemColors.ControlLight), cellRect)
			e.Graphics.DrawRectangle(Pens.Black, cellRect)

			y += dataGrid.ColumnHeadersHeight

			'display row headers
			For i As Integer = pages(h).startRow To pages(h).startRow + pages(h).rows - 1

				cellRect = New Rectangle(x, y, dataGrid.RowHeadersWidth, dataGrid.Rows(i).Height)
				e.Graphics.FillRectangle(New SolidBrush(SystemColors.ControlLight), cellRect)
				e.Graphics.DrawRectangle(Pens.Black, cellRect)
				If Not dataGrid.Rows(i).HeaderCell.Value Is Nothing Then e.Graphics.DrawString(dataGrid.Rows(i).HeaderCell.Value.ToString, dataGrid.Font, Brushes.Black, cellRect, sf)
				y += dataGrid.Rows(i).Height
			Next
			x = x + cellRect.Width
			y = r.Bottom

			For j As Integer = pages(h).startCol To pages(h).startCol + pages(h).columns - 1
				cellRect = New Rectangle(x, y, dataGrid.Columns(j).Width, dataGrid.ColumnHeadersHeight)
				e.Graphics.FillRectangle(New SolidBrush(SystemColors.ControlLight), cellRect)
				e.Graphics.DrawRectangle(Pens.Black, cellRect)
				If Not dataGrid.Columns(j).HeaderCell.Value Is Nothing Then e.Graphics.DrawString(dataGrid.Columns(j).HeaderCell.Value.ToString, dataGrid.Font, Brushes.Black, cellRect, sf)
				x += dataGrid.Columns(j).Width
			Next

			y = r.Bottom + dataGrid.ColumnHeadersHeight

			For i As Integer = pages(h).startRow To pages(h).startRow + pages(h).rows - 1

				x = 50 + dataGrid.RowHeadersWidth

				For j As Integer = pages(h).startCol To pages(h).startCol + pages(h).columns - 1

					cellRect = New Rectangle(x, y, dataGrid.Columns(j).Width, dataGrid.Rows(i).Height)
					e.Graphics.DrawRectangle(Pens.Black, cellRect)

					e.Graphics.DrawString(dataGrid.Item(j, i).Value.ToString, dataGrid.Font, Brushes.Black, cellRect, sf)
					x += dataGrid.Columns(j).Width
				Next
				y += dataGrid.Rows(i).Height
			Next

			If h <> pages.Count - 1 Then
				page = h + 1
				e.HasMorePages = True
				Exit For
			Else
				page = 0
			End If
		Next

	End Sub

End Class
End Namespace
