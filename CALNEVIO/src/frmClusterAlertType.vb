' Lets the user choose a cluster-detection algorithm and edit its threshold, date range, baseline,
' cluster length, Monte Carlo count and location file, reading from and writing back to the shared
' g_AnalysisClusterDetectionOptions object. The constructor stores the starting algorithm index
' and a format-button code. The Load handler fills the controls from the shared options, and
' setting each selection raises change handlers that funnel into AdjustAlertOptions to relabel and
' enable controls. On OK, every control value is checked, given a default if needed and stored
' back in the shared options. The caller then calls RetrieveFormOptions to read the chosen
' algorithm, which is returned only when the form was not cancelled.
#Region "Imports Statements"
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO

#End Region
Namespace CALNEVIO
Partial Friend Class frmClusterAlertType
    Inherits System.Windows.Forms.Form

	'
	'=========================================================================
	' CLASS NAME: frmClusterAlertType
	'       FILE: formClusterAlertType.frm
	'
	' DESCRIPTION:  Implements form to specify parameters for alert clustering.
	'
	'=========================================================================
	'

    Const MODULE_NAME As String = "frmClusterAlertType"

	''' <summary>
	''' Algorithm index: it starts as the constructor value, the Load handler selects it in the
	''' combo box, and the OK path overwrites it with the final selection.
	''' </summary>
	Private Property m_ClusterAlgorithm As Integer

    ''' <summary>
    ''' Code for the calling screen's format button. The Load handler reads only 0, 4 and 6 to pick
    ''' the location-field caption; any other value leaves the designer caption in place.
    ''' </summary>
    Private ReadOnly Property m_AnalysisFormatButton As Integer

	''' <summary>
	''' Set only by the Cancel button. Closing the window any other way leaves it False, so
	''' RetrieveFormOptions still returns m_ClusterAlgorithm.
	''' </summary>
	Private Property m_CancelForm As Boolean = False

	'
	'=========================================================================
	' Constructor
	'=========================================================================
	'
    Public Sub New(ByVal TheClusterAlgorithm As Integer, ByVal TheAnalysisFormatButton As Integer)

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Both values are only stored here; the controls are filled later in the Load handler,
		' because the lists they select from are built there.
		m_ClusterAlgorithm = TheClusterAlgorithm
        m_AnalysisFormatButton = TheAnalysisFormatButton

	End Sub

	'
	'=========================================================================
	' SUB: cboClusterAlgorithm_SelectedIndexChanged
	'=========================================================================
	'
    Private Sub cboClusterAlgorithm_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboClusterAlgorithm.SelectedIndexChanged
        ' Adjust options based on algorithm selection
        With cmbDateSummaryFormat
            ' The list is rebuilt on every algorithm change, so it is cleared first to stop items
            ' piling up with each selection.
            .Items.Clear()
            If ((cboClusterAlgorithm.SelectedIndex = 0) Or (cboClusterAlgorithm.SelectedIndex = 1)) Then
                ' Retrospective or prospective cluster analysis
                .Items.Add(ivDictTranslate("Day"))
                .Items.Add(ivDictTranslate("Month"))
                .Items.Add(ivDictTranslate("Year"))
            Else
                .Items.Add(ivDictTranslate("Day"))
                .Items.Add(ivDictTranslate("Month"))
                .Items.Add(ivDictTranslate("Year"))
            End If
            ' Each algorithm change resets the date summary format to its first entry, Day, so an
            ' earlier choice is not kept.
            .SelectedIndex = 0
        End With

        ' Runs after the list is rebuilt so threshold labels and date controls match the newly
        ' selected algorithm.
        AdjustAlertOptions()
	End Sub

	'
	'=========================================================================
	' SUB: AdjustAlertOptions
	'=========================================================================
	'
	Private Sub AdjustAlertOptions()
        ' Adjust options based on threshold value selection
        Dim nCtr As Integer, nAnalysisType As Integer
        Dim sThresholdModifier As String = String.Empty
        Dim sThresholdVariable As String = String.Empty
        Dim sThresholdUnits As String = String.Empty
        Dim fThresholdValue As Single

        With optAnalysisType
            ' The three analysis-type options (indexes 0 to 2) are enabled only for algorithm
            ' indexes 0 and 1; the parameter and date frames below use the same test.
            For nCtr = 0 To 2
                ' Only allow user to specify retrospective, prospective, simulated prospective with Kuldorff method
		        .Item(nCtr).Enabled = ((cboClusterAlgorithm.SelectedIndex = 0) Or (cboClusterAlgorithm.SelectedIndex = 1))
            Next
        End With
        fraClusterAlertParameters.Visible = ((cboClusterAlgorithm.SelectedIndex = 0) Or (cboClusterAlgorithm.SelectedIndex = 1))
        fraDateSelection.Visible = ((cboClusterAlgorithm.SelectedIndex = 0) Or (cboClusterAlgorithm.SelectedIndex = 1))

        Select Case cboClusterAlgorithm.SelectedIndex
            Case 0, 1 'Kuldorff (p-value) or EpiJASE (recurrence interval)
                ' Cluster parameters
                If optAnalysisType(0).Checked Then
                    ' If none of the three options is checked, nAnalysisType keeps its Integer
                    ' default of 0 and the retrospective settings apply.
                    nAnalysisType = 0 'Retrospective
                ElseIf optAnalysisType(1).Checked Then
                    nAnalysisType = 1 'Prospective
                ElseIf optAnalysisType(2).Checked Then
                    nAnalysisType = 2 'Simulated prospective
                End If
                ' Retrospective runs are judged by a p-value at or below the threshold.
                ' Prospective and simulated prospective runs are judged by a recurrence interval
                ' in days at or above it, so the label, comparison sign and units switch together.
                If nAnalysisType = 0 Then
                    sThresholdVariable = "p-value"
                    fThresholdValue = g_AnalysisClusterDetectionOptions.ThresholdPvalue
                    sThresholdModifier = "<="
                    sThresholdUnits = String.Empty
                Else
                    sThresholdVariable = "Recurrence interval"
                    fThresholdValue = g_AnalysisClusterDetectionOptions.ThresholdRecurrenceInterval
                    sThresholdModifier = ">="
                    sThresholdUnits = "Days"
                End If

                ' Date parameters
                If (nAnalysisType = 2) Then
                    ' Only simulated prospective (type 2) relabels the date fields as simulation
                    ' dates; the other types use plain start and end date captions.
                    lblStartDate.Text = ivDictTranslate("Simulation start date")
                    lblEndDate.Text = ivDictTranslate("Simulation end date")
                Else
                    lblStartDate.Text = ivDictTranslate("Start date")
                    lblEndDate.Text = ivDictTranslate("End date")
                End If
                ' The baseline-day box is disabled and blanked for retrospective runs. While it is
                ' disabled, the OK path does not read it, so the stored NumberOfBaselineDays stays
                ' as it was.
                txtNumberOfBaselineDays.Enabled = Not (nAnalysisType = 0)
                ' IIf evaluates both branches, so the stored baseline value is always read; the
                ' Integer becomes text through implicit conversion.
                txtNumberOfBaselineDays.Text = IIf(nAnalysisType = 0, "", g_AnalysisClusterDetectionOptions.NumberOfBaselineDays)
                lblNumberOfBaselineDays.Enabled = Not (nAnalysisType = 0)

                ' Prospective runs (type 1) disable both start-date options and blank the start
                ' date, since no start date is taken from the user in that mode.
                optStartDateType(0).Enabled = Not (nAnalysisType = 1)
                optStartDateType(1).Enabled = Not (nAnalysisType = 1)
                ' The start-date box is enabled only when the mode allows a start date and the
                ' Custom option (index 1) is checked; optStartDateType_CheckedChanged keeps this
                ' in step afterward.
                txtStartDate.Enabled = Not (nAnalysisType = 1) AndAlso optStartDateType(1).Checked
                txtStartDate.Text = IIf(nAnalysisType = 1, "", g_AnalysisClusterDetectionOptions.StartDate)
                lblStartDate.Enabled = Not (nAnalysisType = 1)

            ' Algorithm indexes 2 to 4 compare a test statistic against ThresholdTestStatistic.
            ' For any index outside 0 to 6, the strings stay empty and the threshold shows 0.
            Case 2, 3, 4 'EARS methods
                sThresholdVariable = "Test statistic"
                fThresholdValue = g_AnalysisClusterDetectionOptions.ThresholdTestStatistic
                sThresholdModifier = ">="
                sThresholdUnits = String.Empty

            ' Indexes 5 and 6 draw on a separate stored value, ThresholdStandardDeviations, and
            ' show units of standard deviations above the mean.
            Case 5, 6 'EARS methods
                sThresholdVariable = "Test statistic"
                fThresholdValue = g_AnalysisClusterDetectionOptions.ThresholdStandardDeviations
                sThresholdModifier = ">="
                sThresholdUnits = "Standard deviations above the mean"

        End Select

        ' The variable name and units pass through ivDictTranslate like the other captions; the
        ' comparison sign is shown as is.
        lblThresholdVariable.Text = ivDictTranslate(sThresholdVariable)
        lblThresholdModifier.Text = sThresholdModifier
        lblThresholdUnits.Text = ivDictTranslate(sThresholdUnits)
        ' The Single becomes text through implicit conversion, so it appears in the current
        ' culture's number format.
        txtThresholdValue.Text = fThresholdValue

	End Sub

	'
	'=========================================================================
	' SUB: cboLocationInformation_SelectedIndexChanged
	'=========================================================================
	'
    Private Sub cboLocationInformation_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboLocationInformation.SelectedIndexChanged
        ' Set file browser and field entry enable state based on user choice
        Dim nLoc As Integer

        With g_AnalysisClusterDetectionOptions
            ' Index 0 means no location file; 1 and 2 select a latitude/longitude file or a
            ' code-group file.
            nLoc = cboLocationInformation.SelectedIndex
            Select Case cboLocationInformation.SelectedIndex
                Case 1 'Latitude + longitude
                    ' The stored path and file name are joined directly and shown only when a name
                    ' exists. Otherwise the text box keeps whatever it already held.
                    If Not String.IsNullOrEmpty(.GeoFileLatitudeLongitudeFileName) Then txtGeoFile.Text = .GeoFileLatitudeLongitudeFilePath & .GeoFileLatitudeLongitudeFileName
                Case 2 'Code groups
                    If Not String.IsNullOrEmpty(.GeoFileMetaLocationsFileName) Then txtGeoFile.Text = .GeoFileMetaLocationsFilePath & .GeoFileMetaLocationsFileName
            End Select
            ' Browse, the file box and its label are usable only when a location type other than
            ' None is chosen.
            cmdBrowse.Enabled = (nLoc <> 0)
            txtGeoFile.Enabled = (nLoc <> 0)
            lblLocationFile.Enabled = (nLoc <> 0)
        End With
	End Sub

	'
	'=========================================================================
	' SUB: cmdAction_Click
	'=========================================================================
	'
	Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
		' Process command button click event
		Dim nCtl As Integer, sGeoFile As String = String.Empty, sGeoDir As String = String.Empty, sGeoName As String = String.Empty, fThresholdValue As Single = 0.0

		' cmdAction is a control array: index 0 is OK and index 1 is Cancel.
		nCtl = cmdAction.GetIndex(eventSender)

		Select Case nCtl
			Case 0	'OK
				' Saved so RetrieveFormOptions can hand the final selection back to the caller.
				m_ClusterAlgorithm = cboClusterAlgorithm.SelectedIndex
                With g_AnalysisClusterDetectionOptions
                    ' Analysis type
                    If optAnalysisType(0).Checked Then
                        ' If no analysis-type option is checked, AnalysisType keeps its previous
                        ' value.
                        .AnalysisType = 0 'Retrospective
                    ElseIf optAnalysisType(1).Checked Then
                        .AnalysisType = 1 'Prospective
                    ElseIf optAnalysisType(2).Checked Then
                        .AnalysisType = 2 'Simulated prospective
                    End If
                    ' Date summary format
                    If ((m_ClusterAlgorithm = 0) Or (m_ClusterAlgorithm = 1)) Then
                        ' Kuldorff or EpiJASE
                        Select Case cmbDateSummaryFormat.SelectedIndex
                            Case 0 'Day
                                .AnalysisTimeUnit = "d"
                            Case 1 'Month
                                .AnalysisTimeUnit = "m"
                            Case 2 'Year
                                .AnalysisTimeUnit = "yyyy"
                        End Select
                    Else
                        ' Others
                        Select Case cmbDateSummaryFormat.SelectedIndex
                            Case 0 'Day
                                .AnalysisTimeUnit = "d"
                            Case 1 'Week
                                .AnalysisTimeUnit = "w"
                            Case 2 'Month
                                .AnalysisTimeUnit = "m"
                            Case 3 'Quarter
                                .AnalysisTimeUnit = "q"
                            Case 4 'Year
                                .AnalysisTimeUnit = "yyyy"
                        End Select
                    End If
                End With

                ' The OK branch of this selection validates the threshold and then stores dates,
                ' baseline, cluster length, Monte Carlo count and location file.
                Select Case nCtl
                    Case 1 'Cancel

                    Case 0 'OK
                        With g_AnalysisClusterDetectionOptions
                            ' Commas become periods before Val, which reads only a period as the
                            ' decimal point. For example, "0,05" becomes 0.05. Text that does not
                            ' start with a number gives 0.
                            fThresholdValue = Val(Replace(txtThresholdValue.Text, ",", "."))
                            Select Case m_ClusterAlgorithm
                                Case 0, 1 'Kuldorff (p-value) or EpiJASE (recurrence interval)
                                    Select Case .AnalysisType
                                        Case 0 'Retrospective
                                            ' A p-value outside 0 to 1 is replaced with 0.01. For
                                            ' example, 5 is stored as 0.01, while 0 passes this
                                            ' check and is stored as 0.
                                            If ((fThresholdValue < 0) Or (fThresholdValue > 1)) Then
                                                fThresholdValue = 0.01
                                            End If
                                            .ThresholdPvalue = fThresholdValue
                                        Case 1, 2 'Prospective or simulated prospective
                                            ' A zero or negative recurrence interval falls back to
                                            ' 365 days. This includes unreadable text, which Val
                                            ' turns into 0.
                                            If fThresholdValue <= 0 Then fThresholdValue = 365
                                            .ThresholdRecurrenceInterval = fThresholdValue
                                    End Select

                                Case 2 To 4 'EARS method
                                    ' Zero or negative test-statistic thresholds fall back to 3.
                                    If fThresholdValue <= 0 Then fThresholdValue = 3
                                    .ThresholdTestStatistic = fThresholdValue

                                Case 5, 6
                                    ' Zero or negative standard-deviation thresholds also fall
                                    ' back to 3.
                                    If fThresholdValue <= 0 Then fThresholdValue = 3
                                    .ThresholdStandardDeviations = fThresholdValue

                            End Select
                        End With

                        With g_AnalysisClusterDetectionOptions
                            ' If neither start-date option is checked, StartDateType keeps its
                            ' previous value.
                            If optStartDateType(0).Checked Then
                                .StartDateType = 0 'First isolate
                            ElseIf optStartDateType(1).Checked Then
                                .StartDateType = 1 'Custom
                            End If

                            ' Text that does not parse as a date leaves the stored StartDate
                            ' unchanged; the same holds for EndDate below.
                            If IsDate(txtStartDate.Text) Then .StartDate = CDate(txtStartDate.Text)
                            ' CInt(True) is -1 in Visual Basic, so Abs turns the checked state
                            ' into 1 for option index 1 and 0 otherwise.
                            .EndDateType = System.Math.Abs(CInt(optEndDateType(1).Checked))
                            If IsDate(txtEndDate.Text) Then .EndDate = CDate(txtEndDate.Text)
                            If txtNumberOfBaselineDays.Enabled Then
                                ' Val then CInt rounds the text to a whole number, for example
                                ' "30.6" becomes 31. Zero, negative or unreadable input gives 365.
                                .NumberOfBaselineDays = CInt(Val(txtNumberOfBaselineDays.Text))
                                If .NumberOfBaselineDays <= 0 Then .NumberOfBaselineDays = 365
                            End If
                            ' Maximum cluster length is read the same way, with 7 as the fallback
                            ' for zero, negative or unreadable input.
                            .MaxClusterLength = CInt(Val(txtMaximumClusterLength.Text))
                            If .MaxClusterLength <= 0 Then .MaxClusterLength = 7
                            ' Taken from the combo box text, which the Load handler fills with 999
                            ' or 9999.
                            .NumMonteCarloSimulations = CInt(Val(cboNumMonteCarloSimulations.Text))

                            With g_AnalysisClusterDetectionOptions
                                .GeoFileType = cboLocationInformation.SelectedIndex
                                sGeoFile = txtGeoFile.Text
                                ' Splits the typed path into a folder and a file name, passing
                                ' g_ApplicationDataPathCurrent as an extra argument; only the name
                                ' result decides whether a location file is kept.
                                ExtractFileNamePath(sGeoFile, sGeoDir, sGeoName, g_ApplicationDataPathCurrent)
                                If (sGeoName = String.Empty) Then .GeoFileType = 0
                                Select Case .GeoFileType
                                    Case 1 'Latitude + longitude
                                        .GeoFileLatitudeLongitudeFilePath = sGeoDir
                                        .GeoFileLatitudeLongitudeFileName = sGeoName
                                    Case 2 'Code groups
                                        ' For code groups, the neighbors type is set to 0 and the
                                        ' meta-location type to 1, the meta-location fields are
                                        ' cleared, and then the split folder and name are stored.
                                        .GeoFileNeighborsType = 0
                                        .GeoFileMetaLocationsFilePath = String.Empty
                                        .GeoFileMetaLocationsFileName = String.Empty
                                        .GeoFileMetaLocationsType = 1
                                        .GeoFileMetaLocationsFilePath = sGeoDir
                                        .GeoFileMetaLocationsFileName = sGeoName
                                End Select
                            End With
                        End With
                End Select

			' Cancel writes nothing to the shared options; it only marks the form so
			' RetrieveFormOptions leaves the caller's value alone.
			Case 1	'Cancel
				m_CancelForm = True

		End Select

        ' Both buttons close the form; changes made by OK are already in
        ' g_AnalysisClusterDetectionOptions at this point.
        Me.Close()

	End Sub

	'
	'=========================================================================
	' SUB: cmdBrowse_Click
	'=========================================================================
	'
	Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
		' The Using block disposes the dialog when the handler ends.
		Using CommonDialogBoxOpen As New System.Windows.Forms.OpenFileDialog

			CommonDialogBoxOpen.Filter = String.Format("{0}(*.txt)|*.txt|{1}(*.*)|*.*", ivDictTranslate("Text files"), ivDictTranslate("All files"))
			' Starts the dialog at the file already typed, if there is one.
			If (Not String.IsNullOrEmpty(txtGeoFile.Text)) Then CommonDialogBoxOpen.FileName = txtGeoFile.Text
			' The file box changes only when the user confirms a file; cancelling the dialog keeps
			' the old text.
			If (CommonDialogBoxOpen.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
				txtGeoFile.Text = CommonDialogBoxOpen.FileName
			End If
		End Using

	End Sub

	'
	'=========================================================================
	' SUB: frmClusterAlertType_Load
	'=========================================================================
	'
    Private Sub frmClusterAlertType_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim nCtr As Integer, sSummary As String

        ' Populate drop-down boxes
        With cboClusterAlgorithm
            ' UBound is inclusive, so every entry of g_ClusterDetectionAlgorithms is listed in
            ' order and its position is the algorithm index used elsewhere.
            For nCtr = 0 To UBound(g_ClusterDetectionAlgorithms)
                .Items.Add(ivDictTranslate(g_ClusterDetectionAlgorithms(nCtr)))
            Next nCtr
            ' Setting the index raises SelectedIndexChanged, which fills the date-format list and
            ' runs AdjustAlertOptions before any analysis-type option below has been restored.
            .SelectedIndex = m_ClusterAlgorithm
        End With
        With g_AnalysisClusterDetectionOptions
            Select Case .AnalysisType
                Case 0 'Retrospective
                    ' Checking an option raises CheckedChanged when its state changes, so
                    ' AdjustAlertOptions runs again with the restored analysis type.
                    optAnalysisType(0).Checked = True
                Case 1 'Prospective
                    optAnalysisType(1).Checked = True
                Case 2 'Simulated prospective
                    optAnalysisType(2).Checked = True
            End Select
        End With
        With cboNumMonteCarloSimulations
            ' Only two Monte Carlo counts are offered; the stored count is mapped onto one of them
            ' below.
            .Items.Add("999")
            .Items.Add("9999")
        End With

        ' Initialize common options
        With g_AnalysisClusterDetectionOptions
            ' Dates
            If (.StartDate.ToString = String.Empty) Then .StartDate = DateSerial(System.DateTime.Now.Year, 1, 1)
            If (.EndDate.ToString = String.Empty) Then .EndDate = DateSerial(System.DateTime.Now.Year, 12, 31)
            ' StartDateType and EndDateType are used directly as option indexes, so they must be 0
            ' or 1.
            optStartDateType(.StartDateType).Checked = True
            ' Dates are shown as day, abbreviated month and four-digit year, the same format the
            ' Leave handlers apply.
            txtStartDate.Text = VB6.Format(.StartDate, "D-MMM-YYYY")
            txtNumberOfBaselineDays.Text = .NumberOfBaselineDays
            optEndDateType(.EndDateType).Checked = True
            txtEndDate.Text = VB6.Format(.EndDate, "D-MMM-YYYY")

            ' Cluster options
            txtMaximumClusterLength.Text = .MaxClusterLength
            txtNumberOfBaselineDays.Text = .NumberOfBaselineDays
            ' Counts from 1 to 1000 select 999. Any other value, including 0 or 5000, selects
            ' 9999.
            Select Case .NumMonteCarloSimulations
                Case 1 To 1000
                    cboNumMonteCarloSimulations.SelectedIndex = 0
                Case Else
                    cboNumMonteCarloSimulations.SelectedIndex = 1
            End Select
        End With

        ' Set location information
        With g_Analysis
            ' Builds a caption naming the field(s) that locations are grouped by, depending on the
            ' calling format button.
            Select Case m_AnalysisFormatButton
                Case 0
                    ' Drill-down table
                    sSummary = ivFieldDictTranslate(g_LabDataFields(.ListingSummaryRowVariable1).Description)
                    ' Second and third row variables are added with " + " only when they are above
                    ' 0. For example, variables 3, 0 and 5 give "<desc 3> + <desc 5>".
                    If (.ListingSummaryRowVariable2 > 0) Then sSummary = sSummary & " + " & ivFieldDictTranslate(g_LabDataFields(.ListingSummaryRowVariable2).Description)
                    If (.ListingSummaryRowVariable3 > 0) Then sSummary = sSummary & " + " & ivFieldDictTranslate(g_LabDataFields(.ListingSummaryRowVariable3).Description)
                    lblLocationField.Text = sSummary
                Case 4
                    ' Resistance profiles
                    lblLocationField.Text = ivDictTranslate("Resistance profile")
                Case 6
                    ' Cluster analysis
                    If (.ClusterAlertsRowVariable1 = -1) Then
                        sSummary = ivFieldDictTranslate("Resistance profile")
                    Else
                        sSummary = ivFieldDictTranslate(g_LabDataFields(.ClusterAlertsRowVariable1).Description)
                    End If
                    If (.ClusterAlertsRowVariable2 > 0) Then sSummary = sSummary & " + " & ivFieldDictTranslate(g_LabDataFields(.ClusterAlertsRowVariable2).Description)
                    If (.ClusterAlertsRowVariable3 > 0) Then sSummary = sSummary & " + " & ivFieldDictTranslate(g_LabDataFields(.ClusterAlertsRowVariable3).Description)
                    lblLocationField.Text = sSummary
            End Select
        End With
        ' Cleared before the index is set, so the SelectedIndexChanged handler starts from an
        ' empty box and fills it only from a stored file name.
        txtGeoFile.Text = String.Empty
        With cboLocationInformation
            .Items.Add(ivDictTranslate("None"))
            .Items.Add(ivDictTranslate("Latitude") & " + " & ivDictTranslate("Longitude"))
            .Items.Add(ivDictTranslate("Code groups"))
            ' Setting the stored type raises cboLocationInformation_SelectedIndexChanged, which
            ' sets the Browse and file box enabled states.
            .SelectedIndex = g_AnalysisClusterDetectionOptions.GeoFileType
        End With
    End Sub

	'
	'=========================================================================
	' SUB: optAnalysisType_CheckedChanged
	'=========================================================================
	'
    Private Sub optAnalysisType_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optAnalysisType.CheckedChanged
        ' Set controls based on selected program options
        Dim Index As Integer

        ' Changing the selection raises this event for the option being unchecked as well; only
        ' the newly checked option triggers the update.
        If eventSender.Checked Then
            Index = optAnalysisType.GetIndex(eventSender)
            AdjustAlertOptions()
        End If

    End Sub

	'
	'=========================================================================
	' SUB: txtEndDate_Leave
	'=========================================================================
	'
    Private Sub txtEndDate_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtEndDate.Leave
        ' Check for valid date value

        If (Not IsDate(txtEndDate.Text)) Then
            ' An invalid date is reported, but focus still moves on and the text stays; the OK
            ' path then ignores it and keeps the stored date.
            MsgBox(ivDictTranslate("You have not entered a valid date."), MsgBoxStyle.Exclamation, My.Application.Info.Title)
        Else
            ' Valid input is rewritten in the form's display format, so for example 3/4 becomes a
            ' full day-month-year string.
            txtEndDate.Text = VB6.Format(txtEndDate.Text, "D-MMM-YYYY")
        End If
	End Sub

	'
	'=========================================================================
	' SUB: txtMaximumClusterLength_Enter
	'=========================================================================
	'
    Private Sub txtMaximumClusterLength_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMaximumClusterLength.Enter
        ' Select all text when control gets focus
        HighLightTextBox(txtMaximumClusterLength)
    End Sub

	'
	'=========================================================================
	' SUB: optStartDateType_CheckedChanged
	'=========================================================================
	'
    Private Sub optStartDateType_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optStartDateType.CheckedChanged
        ' Set controls based on selected program options
        Dim nIndex As Integer

        If eventSender.Checked Then
            nIndex = optStartDateType.GetIndex(eventSender)
            ' Only the Custom option (index 1) enables manual start-date entry.
            txtStartDate.Enabled = (nIndex = 1) 'Custom
        End If
	End Sub

	'
	'=========================================================================
	' SUB: txtStartDate_Leave
	'=========================================================================
	'
    Private Sub txtStartDate_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStartDate.Leave
        ' Check for valid date value

        If (Not IsDate(txtStartDate.Text)) Then
            MsgBox(ivDictTranslate("You have not entered a valid date."), MsgBoxStyle.Exclamation, My.Application.Info.Title)
        Else
            ' Valid start dates are normalized to the same display format used when the form
            ' loads.
            txtStartDate.Text = VB6.Format(txtStartDate.Text, "D-MMM-YYYY")
        End If
	End Sub

	'
	'=========================================================================
	' SUB: txtThresholdValue_Enter
	'=========================================================================
	'
    Private Sub txtThresholdValue_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtThresholdValue.Enter
        ' Select all text when control gets focus
        HighLightTextBox(txtThresholdValue)
    End Sub

	'
	'=========================================================================
	' SUB: optEndDateType_CheckedChanged
	'=========================================================================
	'
    Private Sub optEndDateType_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optEndDateType.CheckedChanged
        ' Set controls based on selected program options
        Dim nIndex As Integer

        If eventSender.Checked Then
            nIndex = optEndDateType.GetIndex(eventSender)
            ' Only the Custom end-date option (index 1) enables manual end-date entry.
            txtEndDate.Enabled = (nIndex = 1) 'Custom
        End If
	End Sub

	'
	'=========================================================================
	' SUB: txtEndDate_Enter
	'=========================================================================
	'
    Private Sub txtEndDate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtEndDate.Enter
        ' Select all text when control gets focus
        HighLightTextBox(txtEndDate)
    End Sub

	'
	'=========================================================================
	' SUB: txtNumberOfBaselineDays_Enter
	'=========================================================================
	'
    Private Sub txtNumberOfBaselineDays_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtNumberOfBaselineDays.Enter
        ' Select all text when control gets focus
        HighLightTextBox(txtNumberOfBaselineDays)
    End Sub

	'
	'=========================================================================
	' SUB: txtStartDate_Enter
	'=========================================================================
	'
    Private Sub txtStartDate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStartDate.Enter
        ' Select all text when control gets focus
        HighLightTextBox(txtStartDate)
    End Sub

	'
	'=========================================================================
	' FUNCTION: RetrieveFormOptions
	'=========================================================================
	'
    Public Sub RetrieveFormOptions(ByRef ClusterAlgorithm As Integer)
        ' ClusterAlgorithm is ByRef and changes only when the form was not cancelled. After
        ' Cancel, the caller keeps its own value; after OK, it gets the final combo box index.
        If Not m_CancelForm Then ClusterAlgorithm = m_ClusterAlgorithm
    End Sub

End Class
End Namespace
