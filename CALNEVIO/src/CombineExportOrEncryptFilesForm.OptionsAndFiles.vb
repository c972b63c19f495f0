' Sets up the option controls and handles the buttons of the form that combines, exports or
' encrypts data files. The PrilaLia year, representativeness and surveillance-program dropdowns
' feed GetDefaultPrilaLia_FileName through PrilaLia_OptionChanged, which rewrites the output path
' while Model A or B is the selected combine format. BrowseFilesButton_Click reads the selected
' combine format as a KeyValuePair(Of String, String) and stores its value in m_CombineFileFormat,
' which SelectFilesButton_Click later reads to set the file-selection dialog's CALNEVIO flag.
' ToggleControls switches the form between its idle and running states.
Imports System.IO
Imports TorroTec
Imports TorroTec.TorroTec_Resources
Imports CALNEVIO.CumulativeAntibiogramFileCreation
Imports CALNEVIO.GLASS.Library

Namespace CALNEVIO
Partial Friend Class CombineExportOrEncryptFilesForm
    Inherits TorroTec.FormTemplate

    ''' <summary>
    ''' Fills the year list newest first and binds two dropdowns to lists of (display text, code)
    ''' tuples. For example, in 2025 the list holds eleven entries, 2025 down to 2015, and index 0
    ''' selects the current year.
    ''' </summary>
    Private Sub SetupPrilaLia_Options()

        'Year from 2015-current year
        For YearIndex As Integer = DateTime.Now.Year To 2015 Step -1
            PrilaLia_DataYear.Items.Add(YearIndex)
        Next
        PrilaLia_DataYear.SelectedIndex = 0

        'Setup the Data Representativeness dropdown
        Dim dataRepresentativeness_DataSource As New List(Of Tuple(Of String, String))
        dataRepresentativeness_DataSource.Add(New Tuple(Of String, String)(Resources.LocalPilotSurveillance, TelviRen.Constants.DataRepresentativeness.LocalPilot))
        dataRepresentativeness_DataSource.Add(New Tuple(Of String, String)(Resources.NationalPilotSurveillance, TelviRen.Constants.DataRepresentativeness.NationalPilot))
        dataRepresentativeness_DataSource.Add(New Tuple(Of String, String)(Resources.SystematicSurveillance, TelviRen.Constants.DataRepresentativeness.Systematic))

        Dim blankSelection As New Tuple(Of String, String)(String.Empty, String.Empty)

        ' DisplayMember and ValueMember are set before DataSource, so the binding shows Item1 and
        ' returns the Item2 code as SelectedValue. That code is what goes into the default file
        ' name. Assigning DataSource or SelectedIndex can raise SelectedValueChanged, which runs
        ' PrilaLia_OptionChanged.
        PrilaLia_DataRepresentativenessDropDown.DisplayMember = "Item1"
        PrilaLia_DataRepresentativenessDropDown.ValueMember = "Item2"

        PrilaLia_DataRepresentativenessDropDown.DataSource = dataRepresentativeness_DataSource
        PrilaLia_DataRepresentativenessDropDown.SelectedIndex = 0


        'Setup the surveillance program dropdown
        Dim surveillanceProgram_DataSource As New List(Of Tuple(Of String, String))
        ' Only the display text goes through DynamicTranslator.CodeList. The value stays the
        ' constant code, so the generated file name does not depend on the interface language.
        surveillanceProgram_DataSource.Add(New Tuple(Of String, String)(DynamicTranslator.CodeList("Healthy terrestrial animals and their environment"), TelviRen.Constants.SurveillanceProgram.HealthyTerrestrialAnimals_ANIMPH))
        surveillanceProgram_DataSource.Add(New Tuple(Of String, String)(DynamicTranslator.CodeList("Diseased terrestrial animals"), TelviRen.Constants.SurveillanceProgram.DiseasedTerrestrialAnimals_ANIMAH))
        surveillanceProgram_DataSource.Add(New Tuple(Of String, String)(DynamicTranslator.CodeList("Healthy aquatic animals and their environment"), TelviRen.Constants.SurveillanceProgram.HealthyAquaticAnimals_AQUAPH))
        surveillanceProgram_DataSource.Add(New Tuple(Of String, String)(DynamicTranslator.CodeList("Diseased aquatic animals"), TelviRen.Constants.SurveillanceProgram.DiseasedAquaticAnimals_AQUAAH))
        surveillanceProgram_DataSource.Add(New Tuple(Of String, String)(DynamicTranslator.CodeList("Food commodities"), TelviRen.Constants.SurveillanceProgram.FoodCommodities_FOODPH))


        PrilaLia_SurveillanceProgramDropDown.DisplayMember = "Item1"
        PrilaLia_SurveillanceProgramDropDown.ValueMember = "Item2"

        PrilaLia_SurveillanceProgramDropDown.DataSource = surveillanceProgram_DataSource
        PrilaLia_SurveillanceProgramDropDown.SelectedIndex = 0


    End Sub

    ''' <summary>
    ''' If nothing is selected, nothing happens. With Model A selected, the output box gets a name
    ''' ending in _OPTA.csv; with Model B, one ending in _OPTB.csv.
    ''' </summary>
    Private Sub PrilaLia_OptionChanged(s As Object, e As EventArgs) Handles PrilaLia_DataRepresentativenessDropDown.SelectedValueChanged,
                                                                          PrilaLia_DataYear.SelectedIndexChanged,
                                                                          PrilaLia_SurveillanceProgramDropDown.SelectedValueChanged,
                                                                          CombineFileFormatComboBox.SelectedIndexChanged

        Dim fileType = CombineFileFormatComboBox.SelectedItem

        If fileType IsNot Nothing Then
            ' DirectCast requires the format combo's items to be KeyValuePair(Of String, String);
            ' any other item type throws here.
            Dim selectedPair As KeyValuePair(Of String, String) = DirectCast(fileType, KeyValuePair(Of String, String))
            ' This handler serves four controls but only rewrites the output path for PrilaLia Model
            ' A or B. Any change to year, representativeness, program or format overwrites a name
            ' the user typed or browsed.
            If {DataFileFormats.TelviRen_Model_A, DataFileFormats.TelviRen_Model_B}.Contains(selectedPair.Value) = False Then
                Exit Sub
            End If

            ' Only Model A or Model B can reach this point, so False here means Model B.
            Dim selectedA_B As Boolean = selectedPair.Value = DataFileFormats.TelviRen_Model_A
            OutputFile1TextBox.Text = GetDefaultPrilaLia_FileName(selectedA_B)

        End If
    End Sub

    ''' <summary>
    ''' Builds the path by plain concatenation, so ApplicationOutputPathCurrent must already end
    ''' with a directory separator. For example, with output path C:\Out\, country XX, year 2024,
    ''' representativeness code R, program code P and modelA True, the result is
    ''' C:\Out\XX_2024_R_P_OPTA.csv. A Nothing SelectedValue leaves an empty segment between
    ''' underscores. GetFullPath normalizes the path and throws on invalid path characters.
    ''' </summary>
    Private Function GetDefaultPrilaLia_FileName(modelA As Boolean) As String

        Return Path.GetFullPath($"{ApplicationOutputPathCurrent}{Laboratory.CountryCode}_{PrilaLia_DataYear.SelectedItem}_{PrilaLia_DataRepresentativenessDropDown.SelectedValue}_{PrilaLia_SurveillanceProgramDropDown.SelectedValue}_OPT{IIf(modelA, "A", "B")}.csv")

    End Function

    ''' <summary>
    ''' Lists 56 years in ascending order, from 50 years before today to 5 years after. The previous
    ''' year is preselected: in 2025 the list runs from 1975 to 2030 and 2024 is selected.
    ''' SelectedItem matches because the items and creationDate.Year - 1 are both Integer.
    ''' </summary>
    Private Sub SetupWelveTecOptions()

        'Setup the Data Year dropdown
        Dim creationDate = DateAndTime.Today
        For YearIndex As Integer = -50 To 5
            WelveTecs_DataYearSelection.Items.Add(creationDate.AddYears(YearIndex).Year)
        Next
        WelveTecs_DataYearSelection.SelectedItem = creationDate.Year - 1

    End Sub

    ''' <summary>
    ''' Shared and free of form state. It passes the input files and a fixed list of eight
    ''' sample-type templates to MacroPreparation.CreateReportAndMacros and returns that result
    ''' unchanged.
    ''' </summary>
    Private Shared Function WelveTec_Individual_SamplesMacros(inputDataFiles As FileName()) As MacroPreparation.AnalysisFiles
        'For GLASS LineListings: Separate results by sample type
        Dim GLASS_SampleTypes As New List(Of String) From {
                        MacroTemplates.GLASS_Samples_Anorectal,
                        MacroTemplates.GLASS_Samples_Blood,
                        MacroTemplates.GLASS_Samples_CerebrospinalFluid,
                        MacroTemplates.GLASS_Samples_LowerRespiratoryTract,
                        MacroTemplates.GLASS_Samples_Pharyngeal,
                        MacroTemplates.GLASS_Samples_Stool,
                        MacroTemplates.GLASS_Samples_Urine,
                        MacroTemplates.GLASS_Samples_Urogenital
                        }

        'No unknown sample types allowed
        Return MacroPreparation.CreateReportAndMacros(inputDataFiles, GLASS_SampleTypes)
    End Function

    ''' <summary>
    ''' Works the same way as the individual-samples variant, but with a single blood template.
    ''' </summary>
    Private Shared Function WelveTec_Fungal_SamplesMacros(inputDataFiles As FileName()) As MacroPreparation.AnalysisFiles
        Dim GLASS_SampleTypes As New List(Of String) From {MacroTemplates.Fungal_Samples_Blood}

        'No unknown sample types allowed
        Return MacroPreparation.CreateReportAndMacros(inputDataFiles, GLASS_SampleTypes)
    End Function

    Private Sub ExportOptions_OrganismsButton_Click(sender As Object, e As EventArgs) Handles ExportOptions_OrganismsButton.Click

        ' The organism array is used from index 1. A selection made only of the single code "ALL"
        ' at index 1 is cleared to an empty array (UBound 0) before the selector opens. ReDim
        ' without Preserve discards the old contents.
        If UBound(AnalysisOrganisms) = 1 AndAlso AnalysisOrganisms(1).Code = "ALL" Then
            ReDim AnalysisOrganisms(0)
        End If

        Using frmOrganisms As New SelectOrganismsForm
            frmOrganisms.GetOrganisms()
            FormHelper.ShowModalChild(Me, frmOrganisms, False, FormStartPosition.CenterParent)
        End Using

    End Sub

    Private Sub ExportOptions_IsolatesButton_Click(sender As Object, e As EventArgs) Handles ExportOptions_IsolatesButton.Click
        ' The export field names, types, lengths and descriptions are passed to the dialog before
        ' it is shown.
        Using frmIsolates = New IsolateCriteriaList
            frmIsolates.GetIsolateCriteria(ExportLabFieldNames, ExportFieldTypes, ExportFieldLengths, ExportFieldDescriptions)

            FormHelper.ShowModalChild(Me, frmIsolates, False, FormStartPosition.CenterParent)

        End Using
        ' Runs after the dialog closes, whatever its result, so DrugCriteriaAbridged is always
        ' rebuilt from DrugCriteria.
        Call ParseDrugCriteriaAbridged(DrugCriteria, DrugCriteriaAbridged)
    End Sub


    ''' <summary>
    ''' Chooses a default extension from the combine format, builds the dialog filter to match, and
    ''' writes the chosen full path into OutputFile1TextBox.
    ''' </summary>
    Private Sub BrowseFilesButton_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles BrowseFilesButton.Click
        ' NOTE: File comment format is second part of fiLE TYPE SETTING = AFTER BAR |, e.g. "LUMINEX|Luminex" => "Luminex" is the comment type in File Selection form
        Dim pair As KeyValuePair(Of String, String) = CType(CombineFileFormatComboBox.SelectedItem, KeyValuePair(Of String, String))
        ' Stored in the field so SelectFilesButton_Click can read it later.
        m_CombineFileFormat = pair.Value

        Dim strPath As String = String.Empty
        Dim strFileName As String = String.Empty
        Dim strDefaultFileExtension As String = String.Empty

        Select Case m_CombineFileFormat
            Case DataFileFormats.EARSNetCAESAR, DataFileFormats.WHO_IndividualStudy
                strDefaultFileExtension = "csv"

            Case DataFileFormats.GLASS_Fungi, DataFileFormats.PAHO_BloodCultureStudy, DataFileFormats.Text, DataFileFormats.EARSVet
                'NOTE: File filter for Calnevio in Window flavour doesn't allow for this to be set here
                strDefaultFileExtension = "txt"
            Case DataFileFormats.CALNEVIO, DataFileFormats.CAPTURA
                ' For CALNEVIO and CAPTURA, the extension comes from the output-type combo's value
                ' with dots removed, so a value such as ".dbf" becomes "dbf".
                strDefaultFileExtension = CType(OutputFileTypeComboBox.SelectedItem, KeyValuePair(Of String, String)).Value.Replace(".", String.Empty)
            Case DataFileFormats.CALTELIO_Study
                strDefaultFileExtension = "xlsx"

        End Select

        Try
            Cursor = Cursors.WaitCursor

            Using dlgFileChooser = GenerateDefaultSaveFileDialog()

                'Disable prompt from windows at this level - We prompt in code at a higher level
                dlgFileChooser.OverwritePrompt = False

                ' A format not matched above leaves the extension empty, and the dialog keeps its
                ' default text filter.
                If Not String.IsNullOrEmpty(strDefaultFileExtension) AndAlso Not String.IsNullOrEmpty(m_CombineFileFormat) Then
                    If m_CombineFileFormat = DataFileFormats.CALNEVIO OrElse m_CombineFileFormat = DataFileFormats.CAPTURA Then
                        'Handle special use case of sqlite & access
                        dlgFileChooser.Filter = $"{TorroTec_Resources.NonTranslatedResources.CALNEVIO} {TorroTec_Resources.NonTranslatedResources.SQLite} (*.sqlite)|*.sqlite|{TorroTec_Resources.NonTranslatedResources.CALNEVIO} {TorroTec_Resources.NonTranslatedResources.dBASE} (*.dbf)|*.dbf|{ TorroTec_Resources.NonTranslatedResources.Access} (*.accdb)|*.accdb|{dlgFileChooser.Filter}"
                        Select Case strDefaultFileExtension
                            Case "sqlite"
                                'Set the filechoose Filter index so that it indicates the appropriate default file type
                                dlgFileChooser.FilterIndex = 1
                            Case "dbf"
                                dlgFileChooser.FilterIndex = 2
                            Case "accdb"
                                dlgFileChooser.FilterIndex = 3
                            Case Else
                                dlgFileChooser.FilterIndex = 4
                        End Select
                    ElseIf m_CombineFileFormat = DataFileFormats.CALTELIO_Study Then
                        'EGASP study - can only enter xlsx/excel files (1.xx format depreciated)
                        dlgFileChooser.Filter = $"{m_CombineFileFormat}|*.{strDefaultFileExtension}"
                    Else
                        'Just use the combine file type selected
                        'E.g. HL7, PAHO, THEIR
                        dlgFileChooser.Filter = $"{m_CombineFileFormat}|*.{strDefaultFileExtension}|{dlgFileChooser.Filter}"
                    End If

                    dlgFileChooser.DefaultExt = strDefaultFileExtension
                End If

                If dlgFileChooser.ShowDialog() = DialogResult.OK Then
                    strPath = Path.GetDirectoryName(dlgFileChooser.FileName)
                    strFileName = Path.GetFileName(dlgFileChooser.FileName)
                    ' Splitting and rejoining the chosen name yields a normalized full path.
                    If strPath & strFileName <> String.Empty Then
                        OutputFile1TextBox.Text = Path.GetFullPath($"{strPath}\{strFileName}")
                    End If

                    'Update CALNEVIO output type filter if required.
                    If m_CombineFileFormat = DataFileFormats.CALNEVIO OrElse m_CombineFileFormat = DataFileFormats.CAPTURA Then
                        ' Filter indices 1 to 4 map to combo indices 0 to 3, which assumes the
                        ' combo lists its types in the same order as the filter. Index 5, all
                        ' files, leaves the combo unchanged.
                        If dlgFileChooser.FilterIndex < 5 Then
                            OutputFileTypeComboBox.SelectedIndex = dlgFileChooser.FilterIndex - 1
                        End If
                    End If
                End If

            End Using

        Finally
            ' Runs even if the dialog throws, so the wait cursor never stays on.
            Cursor = Cursors.Arrow
        End Try
    End Sub

    ''' <summary>
    ''' Any runtime error jumps to ErrorHandler. The dialog receives the current file array and a
    ''' flag that is True only when the stored combine format is CALNEVIO. It writes back the files,
    ''' last path and favorites only on OK.
    ''' </summary>
    Private Sub SelectFilesButton_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles SelectFilesButton.Click

        On Error GoTo ErrorHandler
        Dim currentSelectedFormat = CType(CombineFileFormatComboBox.SelectedItem, KeyValuePair(Of String, String))

        Using dlgFileSelection As New FileSelection(m_CombineDataFiles, m_InputDataFileFormat, SessionLastPath, Laboratory.LaboratoryName, Laboratory.LaboratoryCode, False, False, m_CombineFileFormat = DataFileFormats.CALNEVIO, DataFileFavorites)
            If FormHelper.ShowModalChild(Me, dlgFileSelection, False, FormStartPosition.CenterParent) = Windows.Forms.DialogResult.OK Then
                dlgFileSelection.RetrieveFormOptions(m_CombineDataFiles, SessionLastPath, False, DataFileFavorites)
            End If
        End Using

        lstInputFiles.Items.Clear()
        lstInputFiles.DisplayMember = "Key"
        ' The file array is used from index 1, so element 0 is never listed. The list is rebuilt
        ' even when the dialog was cancelled.
        For intIndex As Integer = 1 To UBound(m_CombineDataFiles)
            Dim kvp As KeyValuePair(Of String, String) = New KeyValuePair(Of String, String)(m_CombineDataFiles(intIndex).FileName, m_CombineDataFiles(intIndex).FileName)
            lstInputFiles.Items.Add(kvp)
        Next
        ' Merging is offered only when at least one input file is listed.
        MergeDataFilesButton.Enabled = lstInputFiles.Items.Count > 0

        Exit Sub

ErrorHandler:
        ' Reports the error number and description through SystemErrorHandler, then leaves the
        ' method.
        SystemErrorHandler(Err.Number, Err.Description, "cmdSelectFiles_Click", MODULE_NAME, False, False, False)
        Exit Sub
        Resume
    End Sub

    ''' <summary>
    ''' True restores the idle state; False locks the option groups, shows progress and the stop
    ''' button, and sets the wait cursor.
    ''' </summary>
    Private Sub ToggleControls(enabled As Boolean)

        SummaryProgressMessageLabel.Text = String.Empty
        NumberOfRecordsLabel.Text = String.Empty

        DataFilesGroupBox.Enabled = enabled
        MainOpitonsGroupBox.Enabled = enabled

        ' BoundsSpecified.Location applies only the position, so the zero width and height are
        ' ignored and the stop button sits exactly over Cancel_Button.
        StopAnalysisButton.SetBounds(Cancel_Button.Left, Cancel_Button.Top, 0, 0, BoundsSpecified.Location)

        StopAnalysisButton.Visible = Not enabled
        NumberOfRecordsLabel.Visible = Not enabled
        SummaryProgressMessageLabel.Visible = Not enabled
        MergeDataFilesButton.Enabled = enabled AndAlso lstInputFiles.Items.Count > 0

        ' Cancel_Button reads Exit when idle and Cancel while running, and stays enabled in both
        ' states so the user can always press it.
        If enabled Then Cancel_Button.Text = Resources.Exit1 Else Cancel_Button.Text = Resources.Cancel1

        Cancel_Button.Enabled = True

        If enabled Then
            Cursor = Cursors.Arrow
        Else
            Cursor = Cursors.WaitCursor
        End If
    End Sub

    ''' <summary>
    ''' Supplies the two-entry text filter that BrowseFilesButton_Click appends after its own
    ''' entries. The overwrite prompt enabled here is turned off there, because overwriting is
    ''' confirmed elsewhere.
    ''' </summary>
    Private Function GenerateDefaultSaveFileDialog() As SaveFileDialog
        Return New SaveFileDialog With {
            .DefaultExt = FileExtensions.Text,
            .Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*",
            .OverwritePrompt = True,
            .ValidateNames = True,
            .InitialDirectory = ApplicationDataPathCurrent}
    End Function

    ''' <summary>
    ''' Not wired by a Handles clause in this file. While the sending CheckBox is checked, the
    ''' output name, browse button and output type are disabled; unchecking enables them again.
    ''' </summary>
    Private Sub DHIS2Export_ExportToDHIS2Checkbox_CheckedChanged(sender As Object, e As EventArgs)
        Dim sendingCheckbox = CType(sender, CheckBox)
        OutputFile1TextBox.Enabled = Not sendingCheckbox.Checked
        BrowseFilesButton.Enabled = Not sendingCheckbox.Checked
        OutputFileTypeComboBox.Enabled = Not sendingCheckbox.Checked
    End Sub

    ''' <summary>
    ''' Carries a Long count of progress for reporting.
    ''' </summary>
    Private Delegate Sub CombineReportProgressEventHandler(progressCount As Long)
End Class
End Namespace
