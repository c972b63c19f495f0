' Lets the user pick several laboratory data files and either merge them into one file or convert
' them into another surveillance format, showing progress on the form. The combine button handler
' checks the chosen options and then calls one of two merge routines. For CALNEVIO input, that
' routine drives the shared analysis engine, runs the GLASS report pipeline, or copies records
' field by field into a dBase, text or temporary Access output. For EARSS input, the other routine
' rewrites tab-delimited lines as a comma-separated TESSy file. Form fields carry the selected
' files, target format, output path and the cancel and abort flags between the handlers and the
' merge routines, and LoadForm must set the input format before the form loads.
Imports CALNEVIO.GLASS.Library
Imports CALNEVIO.GLASS.Output
Imports CALNEVIO.GLASS.Validation

Namespace CALNEVIO
''' <summary>
''' Holds the state shared across the handlers. Most of its module-level arrays are 1-based with
''' slot 0 left unused, so an upper bound of 0 means an empty list.
''' </summary>
Friend Class frmDataFilesCombine
    Private Const MODULE_NAME As String = "frmDataFilesCombine"

    ''' <summary>
    ''' Input files chosen through the browse form, filled by cmdSelectFiles_Click. Index 0 is an
    ''' unused placeholder created in Load, so the real files occupy 1 to UBound.
    ''' </summary>
    Dim m_CombineDataFiles() As FileName
    ''' <summary>
    ''' True only while a merge runs. While it is set the cancel and stop buttons ask for
    ''' confirmation; otherwise they close the form.
    ''' </summary>
    Dim m_ConversionRunning As Boolean
    ''' <summary>
    ''' Set by the cancel or stop button and polled inside the record loops, which finish the
    ''' current record and then leave both the record loop and the file loop.
    ''' </summary>
    Dim m_UserCancel As Boolean
    ''' <summary>
    ''' Parallel to m_CombineDataFiles: entry i holds the detected format of file i and decides
    ''' whether that file is read as text lines or as a dBase table.
    ''' </summary>
    Dim m_FileFormat() As String
    ''' <summary>
    ''' Set by any failure or validation stop. The combine handler uses it to skip the success
    ''' message and the TESSy file scan.
    ''' </summary>
    Dim m_ABORT As Boolean
    ''' <summary>
    ''' Target format key plus the output folder and file name. The folder is joined to the name by
    ''' plain concatenation, so it is expected to end with a path separator.
    ''' </summary>
    Dim m_CombineFileFormat, m_OutputFilePath, m_OutputFileName As String
    ''' <summary>
    ''' Chosen in LoadForm. It decides which formats Load offers and which merge routine the combine
    ''' button runs.
    ''' </summary>
    Dim m_InputDataFileFormat As String
    ''' <summary>
    ''' Macro templates selected in the enabled RIS and Samples panels. They are captured when
    ''' Combine is clicked, so the GLASS run does not read the check boxes while it works.
    ''' </summary>
    Private glassSelectedMacroList As New List(Of String)
    ''' <summary>
    ''' Reporting year for the GLASS run; it stays -1 until Combine captures the DataYear selection.
    ''' </summary>
    Private glassSelectedYear As Integer = -1
    ''' <summary>
    ''' Paths of the RIS and Samples outputs and a data-set tag of the form DS1 to DS5, all captured
    ''' together with the other GLASS options.
    ''' </summary>
    Private glassRisFile, glassSampleFile, glassDataSetValue As String

    ''' <summary>
    ''' Must be called before the form loads, because Load builds the format list from
    ''' m_InputDataFileFormat. Each call adds another handler to the shared progress event, which the
    ''' form removes when it closes.
    ''' </summary>
    Public Sub LoadForm(ByRef Index As Integer)
        ' if Index = 0 then the combine is called from the main menu; if Index = 1 then it is called
        '   from Import EARSS (in this case it will call the conversion routine for EARSS data

        ' capture events emitted by the export and import process, to be able to display
        ' progress to the user
        AddHandler modAnalysisRoutines.ReportProgress, New modAnalysisRoutines.ReportProgressEventHandler(AddressOf HandleAnalysisProgress)

        ' Only 0 and 1 are accepted. The chosen format later drives both the format list built in
        ' Load and the merge routine picked by the combine button.
        If Index = 0 Then
            ' Assign CALNEVIO as the default input format
            m_InputDataFileFormat = DataFileFormats.CALNEVIO
        ElseIf Index = 1 Then
            ' Assign EARSS as input format
            m_InputDataFileFormat = DataFileFormats.EARSS
        Else
            Throw New ArgumentOutOfRangeException("Unknown input format requested.")
        End If
    End Sub

    ''' <summary>
    ''' Runs whenever the form closes, whatever closed it, so neither the progress subscription nor
    ''' the temporary analysis files outlive the form.
    ''' </summary>
    Private Sub CleanupTempFiles(ByVal s As Object, ByVal e As EventArgs) Handles Me.Closing
        ' A new delegate instance works here because delegates compare equal when they target the
        ' same method on the same object, so this detaches the handler attached in LoadForm.
        RemoveHandler modAnalysisRoutines.ReportProgress, New modAnalysisRoutines.ReportProgressEventHandler(AddressOf HandleAnalysisProgress)
        FileHelper.CleanUpTemporaryAnalysisFiles()
    End Sub

    ''' <summary>
    ''' Raised from the merge loops on the UI thread and handled by HandleProgress, which rewrites
    ''' the isolate count label.
    ''' </summary>
    Private Event ReportProgress(ByVal progressCount As Long)

    ''' <summary>
    ''' Combines the selected CALNEVIO-input files according to m_CombineFileFormat. Analysis-based
    ''' formats set the global analysis settings and let BeginAnalysis do the export. GLASS builds a
    ''' run report and macros, replays the report in batch mode and writes GLASS output. Every other
    ''' format first merges the field layouts of all inputs, then copies every record into one
    ''' output. SuppressSuccessMessage is ByRef so that the GLASS branch can stop the caller's
    ''' generic success message. Failures set m_ABORT and end at NormalExit or ErrorHandler.
    ''' </summary>
    Private Sub MergeCalnevioDataFiles(ByRef TheEncryptPatientInformation As Boolean, ByRef SuppressSuccessMessage As Boolean)
        ' File number of the text output. It stays 0 unless CALNEVIO4 output is opened, which lets
        ' the error handler skip closing it.
        Dim outputFile As Integer = 0
        ' Filled by UpdateAsciiRecord for each text line and handed on to ConvertOldDataStructure
        ' so that call can read that same line.
        Dim asciiFormat As Integer = 0
        Dim specCodeField As Integer = 0
        Dim myCount As Integer = 0
        Dim i, j, k As Integer
        Dim myFile As Integer
        Dim txtLine As String = String.Empty

        Dim DBase As DAO.Database = Nothing
        Dim RS As DAO.Recordset = Nothing
        Dim CalnevioDB As DAO.Database = Nothing
        Dim CalnevioRS As DAO.Recordset = Nothing
        ' Accumulated field layout of the inputs processed so far, starting as an empty 1-based
        ' array. MergeFieldDefinitions combines it with each file's own layout.
        Dim TempFieldDefinitions() As DataField = {}
        Dim CalnevioFields() As DataField = {}
        ' WorkFileFields receives each merge result. WorkFileFields2 is the adjusted layout
        ' actually used to create the output table.
        Dim WorkFileFields() As DataField = {}
        Dim WorkFileFields2() As DataField = {}
        ' For each input field, whether the output recordset has a field with the same validated
        ' name.
        Dim FieldsMatch() As Boolean = {}
        Dim TempTable As String = String.Empty
        Dim ComponentOuputFiles() As String = {}
        Dim CalnevioFieldNames() As String = {}
        Dim AllFieldsMatch As Boolean

        Dim runFiles() As FileName = {}
        Dim runExportFiles As AnalysisExportFiles = Nothing
        Dim dataCriteria() As Criteria = {}
        Dim reportComponents() As ReportComponent = {}
        Dim reportFolderComponents() As Boolean = {} 'true for items that reside in the output folder.
        Dim ComponentFolderPath As String = String.Empty
        Dim ComponentFileName As String = String.Empty
        ' Never added to the form. They only satisfy the progress-control parameters of
        ' ReadRunReport in the GLASS branch.
        Dim dummyProgressBar As New PictureBox
        Dim dummyProgressCancel As New Button

        ' From here on any runtime error jumps to ErrorHandler. The handler closes whatever DAO
        ' objects and file numbers are open and marks the run aborted.
        On Error GoTo ErrorHandler

        ' Find out how many data files need to be combined or exported to another format
        If UBound(m_CombineDataFiles) = 0 Then Exit Sub

        ' Initialize the analysis options
        InitializeAnalysis(g_Analysis, g_AnalysisOptions, g_AnalysisAlerts, _
            g_AnalysisExportFiles, g_AnalysisClusterDetectionOptions)

        ' Starts the merge with no accumulated fields, so the first file's layout is merged
        ' against an empty set.
        ReDim TempFieldDefinitions(0)

        ' determine the format of each data file
        ReDim m_FileFormat(UBound(m_CombineDataFiles))
        ' m_FileFormat(i) is passed so the check can record the format detected for file i. Both
        ' later loops switch on it, and the record-copy loop skips a file whose format is neither
        ' ASCII nor DBASE.
        For i = 1 To UBound(m_CombineDataFiles)
            With m_CombineDataFiles(i)
                CheckValidDataFile(.FilePath, .FileName, m_FileFormat(i))
            End With
        Next i

        ' Formats in the first Case are produced by the shared analysis engine. GLASS has its own
        ' report pipeline, and every other format is merged record by record here.
        Select Case m_CombineFileFormat
            Case DataFileFormats.EARSS, DataFileFormats.TESSY_CSV, DataFileFormats.TESSY_XML, DataFileFormats.CALSAZA, DataFileFormats.CDC_HL7_AUR_V2, DataFileFormats.CDC_HL7_ELR_V251, DataFileFormats.CDC_CDA_MDRO

                ' Configure the display
                lblDataFileName.Visible = False
                lblRecordCount.Visible = False
                ' BoundsSpecified.Location means only the position changes: the zero width and
                ' height are ignored, so the message box takes the file-name label's place.
                picMessages.SetBounds(lblDataFileName.Left, lblDataFileName.Top, 0, 0, BoundsSpecified.Location)
                picMessages.Visible = False
                cmdCancel.Visible = False
                ' The stop button takes the hidden cancel button's place. During the analysis,
                ' cancelling therefore goes through cmdStopAnalysis_Click, which sets m_UserCancel
                ' but not g_CancelAnalysis.
                cmdStopAnalysis.SetBounds(cmdCancel.Left, cmdCancel.Top, 0, 0, BoundsSpecified.Location)

                ' Resets the global analysis settings again just before this branch overwrites
                ' selected fields, so nothing left in those globals from an earlier run carries
                ' into this export.
                InitializeAnalysis(g_Analysis, g_AnalysisOptions, g_AnalysisAlerts, _
                    g_AnalysisExportFiles, g_AnalysisClusterDetectionOptions)

                ' Configure the analysis options
                With g_Analysis
                    .Study = 9 ' number of isolates per species per specimen type per etiology
                    .LineListingAndSummary = False
                    .OutputChoice = 2 ' microsoft excel
                    .ListingSummaryColumnVariable = LineListingAndSummaryParameters.None
                    .ProfileSummaryColumnVariable = LineListingAndSummaryParameters.None
                End With

                ' Settings depend on the target. The EARSS and TESSy formats limit organisms and
                ' specimens and honour the encryption choice, while CALSAZA, CDC_HL7_AUR_V2 and
                ' CDC_HL7_ELR_V251 keep the single ALL organism entry.
                With g_AnalysisOptions
                    Select Case m_CombineFileFormat
                        Case DataFileFormats.EARSS, DataFileFormats.TESSY_CSV, DataFileFormats.TESSY_XML
                            .AnalysisDuplicateUnit = DuplicateOptions.StatLevelDefinedDuplicates
                            .OnePerPatientOption = PatientUnitDefinitions.SingleUnitDefinedInAnalysisOptions
                            ' Taken from the checkbox. cmbCombineFileFormat_SelectedIndexChanged
                            ' shows that checkbox for EARSS, and for the TESSy formats only when
                            ' the laboratory country code is SVN; a hidden checkbox still passes
                            ' its last state.
                            .EncryptPatientInfo = TheEncryptPatientInformation

                            ' keep only commensal flora and usual pathogens
                            ReDim g_AnalysisOrganisms(8)
                            ' Slot 0 stays unused; the eight codes fill slots 1 to 8 of the array
                            ' sized just above.
                            g_AnalysisOrganisms(1).Code = "sau"
                            g_AnalysisOrganisms(2).Code = "spn"
                            g_AnalysisOrganisms(3).Code = "eco"
                            g_AnalysisOrganisms(4).Code = "efa"
                            g_AnalysisOrganisms(5).Code = "efm"
                            g_AnalysisOrganisms(6).Code = "kpn"
                            g_AnalysisOrganisms(7).Code = "pae"
                            g_AnalysisOrganisms(8).Code = "AC-"

                            ' A single criterion in slot 1. It is filled only when the lab field
                            ' list has a SPEC_CODE field; otherwise slot 1 keeps its default
                            ' values.
                            ReDim g_Criteria(1)
                            For i = 1 To UBound(g_LabDataFields)
                                ' Linear search for the first field named SPEC_CODE; specCodeField
                                ' stays 0 when there is none.
                                If g_LabDataFields(i).dbName = "SPEC_CODE" Then
                                    specCodeField = i
                                    Exit For
                                End If
                            Next
                            If specCodeField > 0 Then
                                With g_Criteria(1)
                                    .VariableFieldNumber = specCodeField
                                    ' The values are tab-delimited with a tab at both ends, so
                                    ' every code is enclosed by tabs. Adding a value means
                                    ' appending the code followed by one more tab.
                                    .TextValues = vbTab & "12" & vbTab & "13" & vbTab
                                End With
                            End If

                        Case DataFileFormats.CALSAZA
                            ReDim g_AnalysisOrganisms(1)
                            g_AnalysisOrganisms(1).Code = "ALL"

                        Case DataFileFormats.CDC_HL7_AUR_V2
                            ReDim g_AnalysisOrganisms(1)
                            g_AnalysisOrganisms(1).Code = "ALL"

                        Case DataFileFormats.CDC_HL7_ELR_V251
                            ReDim g_AnalysisOrganisms(1)
                            g_AnalysisOrganisms(1).Code = "ALL"

                        Case DataFileFormats.CDC_CDA_MDRO
                            ReDim g_AnalysisOrganisms(1)
                            g_AnalysisOrganisms(1).Code = "ALL"
                            .EncryptPatientInfo = TheEncryptPatientInformation

                            ReDim g_AnalysisOrganisms(1)
                            g_AnalysisOrganisms(1).Code = "sau"
                            ReDim g_DrugCriteria(0)
                    End Select
                End With

                ' copy paths and filenames to analysis files
                ReDim g_AnalysisFiles(UBound(m_CombineDataFiles))
                ' g_AnalysisFiles is given the same upper bound, so the 1-based file slots line up
                ' one to one.
                For j = 1 To UBound(g_AnalysisFiles)
                    g_AnalysisFiles(j) = m_CombineDataFiles(j)
                Next j

                ' specify an export file
                With g_AnalysisExportFiles
                    ' Exactly one export file is described, named from the user's output path and
                    ' file name.
                    .OutputFileFormat = m_CombineFileFormat
                    .NumExportFiles = 1
                    .FirstExportFilePath = m_OutputFilePath
                    .FirstExportFileName = m_OutputFileName
                End With

                ' MinValue is passed for every format except CALSAZA.
                Dim selectedDate As DateTime = DateTime.MinValue

                If m_CombineFileFormat = DataFileFormats.CALSAZA Then
                    ' CALSAZA uses the first day of the chosen month and year.
                    selectedDate = ExtractDateFromCALSAZAOptions()
                End If

                ' Start the analysis
                BeginAnalysis(cmdStopAnalysis, myCount, False, False, False, False, False, False, selectedDate)

                ' Reports the count BeginAnalysis returned through myCount, so the label shows the
                ' final figure once the analysis finishes.
                RaiseEvent ReportProgress(myCount)

                Me.Refresh()

                ' Restores the display changed at the start of this branch, so the form is ready
                ' for another run.
                picMessages.Visible = False

                lblRecordCount.Visible = True
                lblDataFileName.Visible = True
                cmdCancel.Visible = True

            Case DataFileFormats.GLASS
                ' This argument is the caller's cancelGlassExport flag, so setting it here
                ' suppresses the generic success message. This branch asks its own question
                ' further down instead.
                SuppressSuccessMessage = True
                ' Returns the path of the generated run report and of the Access database the run
                ' is expected to fill; both are used below.
                Dim glassAnalysisFiles = MacroPreparation.CreateReportAndMacros(m_CombineDataFiles, glassSelectedMacroList)

                ' A trailing backslash is added because folders in this code are joined to file
                ' names by plain concatenation.
                ComponentFolderPath = $"{IO.Path.GetDirectoryName(glassAnalysisFiles.AnalysisReportFile)}\"

                ComponentFileName = IO.Path.GetFileName(glassAnalysisFiles.AnalysisReportFile)

                ' Two-slot arrays, so the single report component sits in slot 1 under the 1-based
                ' convention and slot 0 stays unused.
                reportComponents = New ReportComponent(1) {}
                reportFolderComponents = New Boolean(1) {}

                'the analysis run report is in the application output folder. 
                reportComponents(1).ComponentFilePath = ComponentFolderPath
                reportComponents(1).ComponentFileName = ComponentFileName
                reportFolderComponents(1) = True

                ' Set only for the length of the batch run. ErrorHandler also clears it, so an
                ' error does not leave it set.
                g_GLASSExportRunning = True

                'populate the criteria 
                ReadRunReport("BATCH_MODE", ComponentFolderPath, ComponentFileName, reportComponents, reportFolderComponents, runFiles, dataCriteria, 0, runExportFiles, True, True, dummyProgressBar, dummyProgressCancel, 0, glassSelectedYear)

                g_GLASSExportRunning = False

                ' The temporary session database left by the batch run is deleted here, so a later
                ' run starts without it.
                If FileExists(g_TemporaryFilesPath, g_TempFileCalnevioSession, True, False) Then
                    Kill(g_TemporaryFilesPath & g_TempFileCalnevioSession)
                End If

                ' An existing database means the run produced data. Otherwise the user is told,
                ' and g_CancelAnalysis is set, which also skips the validation prompt below.
                If IO.File.Exists(glassAnalysisFiles.AccessDatabase) Then
                    GenerateGlassOutput(glassAnalysisFiles.AccessDatabase, glassSelectedYear, glassRisFile, glassSampleFile, glassDataSetValue)
                Else
                    MessageBox.Show(ivDictTranslate("Please verify your data, as well as the selected options."), ivDictTranslate("The analysis produced no results."), MessageBoxButtons.OK)
                    g_CancelAnalysis = True
                End If

                ' g_CancelAnalysis can also have been set by the cancel button while the batch run
                ' was going.
                If Not g_CancelAnalysis Then
                    If System.Windows.Forms.MessageBox.Show("The files were successfully combined. Show validation form?", "Success", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                        ' The validation form is opened modally over this one and disposed when
                        ' the user closes it.
                        Using form As New ValidationForm(glassAnalysisFiles.AccessDatabase, glassRisFile, glassSampleFile)
                            FormHelper.ShowModalChild(Me, form)
                        End Using
                    End If
                End If

            Case Else

                ' First pass: collect each file's field layout and merge it into one combined
                ' layout, so the output can hold the fields of all inputs.
                For i = 1 To UBound(m_CombineDataFiles)
                    Select Case m_FileFormat(i)
                        Case DataFileFormats.ASCII

                            ' Text files carry no layout of their own, so the program's lab field
                            ' list serves as the layout of each ASCII file.
                            ReDim CalnevioFields(UBound(g_LabDataFields))
                            For j = 1 To UBound(g_LabDataFields)
                                With CalnevioFields(j)
                                    .dbName = g_LabDataFields(j).dbName
                                    .dbType = g_LabDataFields(j).dbType
                                    .dbLength = g_LabDataFields(j).dbLength
                                End With
                            Next j

                        ' DAO fields are 0-based while CalnevioFields is 1-based, hence the j - 1.
                        Case DataFileFormats.DBASE
                            If Not OpenDatabaseFile(DBase, RS, 1, m_CombineDataFiles(i).FilePath, _
                                                    m_CombineDataFiles(i).FileName, DataFileFormats.DBASEIII, False) Then
                                ' A dBase file that cannot be opened ends this pass. The layout
                                ' gathered from the earlier files is still used to build the
                                ' output.
                                Exit For
                            End If

                            ReDim CalnevioFields(RS.Fields.Count)
                            For j = 1 To RS.Fields.Count
                                With CalnevioFields(j)
                                    .dbName = ValidateDBaseFieldName(RS.Fields(j - 1).Name)
                                    .dbType = CStr(RS.Fields(j - 1).Type)
                                    .dbLength = RS.Fields(j - 1).Size
                                End With
                            Next j
                            RS.Close()

                    End Select

                    ' combine and verify dbase data file design is consistent
                    If Not MergeFieldDefinitions(TempFieldDefinitions, CalnevioFields, WorkFileFields) Then
                        ' Incompatible layouts stop the whole merge before any output file is
                        ' created.
                        m_ABORT = True
                        GoTo NormalExit
                    Else
                        ' The merged result becomes the accumulated layout, so file i+1 is merged
                        ' against what files 1 to i produced.
                        ReDim TempFieldDefinitions(UBound(WorkFileFields))
                        For j = 1 To UBound(TempFieldDefinitions)
                            TempFieldDefinitions(j) = WorkFileFields(j)
                        Next j
                    End If

                Next i

                ' Chooses where the records go. CALNEVIO4 is a plain text file written line by
                ' line, CALNEVIO and DBASE get a dBase III file, and any other format is staged in
                ' a table of a temporary Access database and exported at the end.
                Select Case m_CombineFileFormat
                    Case DataFileFormats.CALNEVIO4
                        outputFile = FreeFile()
                        FileOpen(outputFile, m_OutputFilePath & m_OutputFileName, OpenMode.Output)
                    Case DataFileFormats.CALNEVIO, DataFileFormats.DBASE
                        ' define the dBase file
                        ' create original structure, then create additional fields
                        AdjustNumberOfFields(WorkFileFields, WorkFileFields2)
                        ' Creates the output from WorkFileFields2, the adjusted form of the merged
                        ' layout, then reopens it as CalnevioRS so records can be appended.
                        If Not CreateDatabaseFile( _
                            m_OutputFilePath, m_OutputFileName, DataFileFormats.DBASEIII, WorkFileFields2, True) Then
                            m_ABORT = True
                            GoTo NormalExit
                        End If

                        If Not OpenDatabaseFile( _
                            CalnevioDB, CalnevioRS, 1, m_OutputFilePath, m_OutputFileName, DataFileFormats.DBASEIII, False) Then
                            m_ABORT = True
                            GoTo NormalExit
                        End If
                    Case Else
                        ' define the access database in the temporary directory in prep for import
                        TempTable = AdjustOutputRecordsetName("IsolateListing", 1, 1)

                        ' The staging database lives in the temporary folder under the session
                        ' file name and holds one table, named by AdjustOutputRecordsetName.
                        If Not CreateAccessFile(g_TemporaryFilesPath, g_TempFileCalnevioSession, False) Then
                            m_ABORT = True
                            GoTo NormalExit
                        End If

                        If Not OpenAccessFile(g_TemporaryFilesPath, g_TempFileCalnevioSession, CalnevioDB, False) Then
                            m_ABORT = True
                            GoTo NormalExit
                        End If

                        AdjustNumberOfFields(WorkFileFields, WorkFileFields2)
                        If Not CreateAccessTableDef(CalnevioDB, TempTable, WorkFileFields2) Then
                            m_ABORT = True
                            GoTo NormalExit
                        End If

                        If Not OpenAccessRecordset(CalnevioDB, CalnevioRS, TempTable, 1) Then
                            m_ABORT = True
                            GoTo NormalExit
                        End If

                End Select

                ' Second pass: copy the records of every input into the opened output, counting
                ' them across all files.
                myCount = 0
                lblRecordCount.Text = String.Empty
                For i = 1 To UBound(m_CombineDataFiles)

                    lblDataFileName.Text = ivDictTranslate("Data file") & "  " & m_CombineDataFiles(i).FileName
                    ' DoEvents lets the label repaint and lets a click on Cancel reach
                    ' cmdCancel_Click while this loop runs. The combine handler's static busy flag
                    ' keeps a second click on Combine from starting another merge.
                    System.Windows.Forms.Application.DoEvents()

                    Select Case m_FileFormat(i)
                        Case DataFileFormats.ASCII
                            myFile = FreeFile()
                            FileOpen(myFile, m_CombineDataFiles(i).FilePath & m_CombineDataFiles(i).FileName, OpenMode.Input)
                            Do While Not EOF(myFile)
                                ' For CALNEVIO4 the line is copied unchanged. For every other
                                ' target it is parsed into a new record of the output recordset.
                                txtLine = LineInput(myFile)
                                Select Case m_CombineFileFormat
                                    Case DataFileFormats.CALNEVIO4
                                        PrintLine(outputFile, txtLine)
                                    Case Else
                                        ' asciiFormat is handed from this call to
                                        ' ConvertOldDataStructure, so the two calls must stay in
                                        ' this order.
                                        UpdateAsciiRecord(txtLine, asciiFormat)

                                        CalnevioRS.AddNew()
                                        ' update calnevio data record
                                        ConvertOldDataStructure(CalnevioRS, txtLine, asciiFormat)
                                        CalnevioRS.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)

                                        myCount = myCount + 1
                                        ' Progress fires every 100 records, for example at 100,
                                        ' 200 and 300, which keeps label updates cheap. NormalExit
                                        ' then reports the exact final count.
                                        If myCount Mod 100 = 0 Then
                                            RaiseEvent ReportProgress(myCount)
                                        End If
                                End Select

                                If m_UserCancel Then Exit Do
                            Loop

                            ' The count shown is the running total over all files read so far, not
                            ' just this file.
                            lblRecordCount.Text = ivDictTranslate("Number of isolates") & " = " & myCount

                            Me.Refresh()

                            FileClose(myFile)

                        Case DataFileFormats.DBASE
                            If Not OpenDatabaseFile( _
                                DBase, RS, 1, m_CombineDataFiles(i).FilePath, m_CombineDataFiles(i).FileName, DataFileFormats.DBASEIII, False) Then
                                Exit For
                            End If

                            ' Validated names of the input fields, indexed from 0 like the DAO
                            ' Fields collection, so index j names RS.Fields(j).
                            ReDim CalnevioFieldNames(RS.Fields.Count - 1)
                            For j = 0 To UBound(CalnevioFieldNames)
                                CalnevioFieldNames(j) = ValidateDBaseFieldName(RS.Fields(j).Name)
                            Next j

                            ' compare directly against the recordset field names
                            With RS
                                ' A field is copied only if its validated name from
                                ' CalnevioFieldNames exists in the output recordset. The write then
                                ' addresses the output field by that name. The array has one slot
                                ' more than needed; only 0 to Count-1 are used.
                                ReDim FieldsMatch(RS.Fields.Count)
                                ' Compares each validated input name with every output field name,
                                ' so output fields are matched by name, not by position.
                                For j = 0 To .Fields.Count - 1
                                    For k = 0 To CalnevioRS.Fields.Count - 1
                                        If CalnevioFieldNames(j) = CalnevioRS.Fields(k).Name Then FieldsMatch(j) = True : Exit For
                                    Next k
                                Next j

                                ' An empty table adds no rows but is still closed below.
                                If .RecordCount > 0 Then
                                    .MoveFirst()

                                    Do While Not .EOF
                                        ' A new output row is added for every input row, even when
                                        ' none of its fields match, so the output gets as many
                                        ' rows as the input.
                                        CalnevioRS.AddNew()

                                        AllFieldsMatch = True

                                        If AllFieldsMatch Then
                                            For j = 0 To .Fields.Count - 1
                                                If FieldsMatch(j) AndAlso Not IsDBNull(.Fields(j).Value) Then
                                                    ' Three cases. A date output field is filled only
                                                    ' when the value parses as a date. A date input
                                                    ' going into a non-date output is stored as text cut
                                                    ' to the output field size, with Date.MinValue
                                                    ' skipped. Otherwise the value is copied as is. For
                                                    ' example, with a 10-character text target, a date
                                                    ' whose text form is longer keeps only its first 10
                                                    ' characters.
                                                    If CalnevioRS.Fields(CalnevioFieldNames(j)).Type = DAO.DataTypeEnum.dbDate Then
                                                        If IsDate(.Fields(j).Value) Then _
                                                           CalnevioRS.Fields(CalnevioFieldNames(j)).Value = .Fields(j).Value
                                                    Else
                                                        If .Fields(j).Type = DAO.DataTypeEnum.dbDate Then
                                                            If IsDate(.Fields(j).Value) Then
                                                                If CDate(.Fields(j).Value) <> Date.MinValue Then
                                                                    CalnevioRS.Fields(CalnevioFieldNames(j)).Value = Strings.Left(CStr(.Fields(j).Value), CalnevioRS.Fields(CalnevioFieldNames(j)).Size)
                                                                End If
                                                            End If
                                                        Else
                                                            CalnevioRS.Fields(CalnevioFieldNames(j)).Value = .Fields(j).Value
                                                        End If
                                                    End If
                                                End If
                                            Next j
                                        End If

                                        ' Each row is saved before moving on, so a cancel or an
                                        ' error keeps the rows already written.
                                        CalnevioRS.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                                        myCount = myCount + 1
                                        If myCount Mod 100 = 0 Then
                                            RaiseEvent ReportProgress(myCount)
                                        End If

                                        ' MoveNext comes before the cancel check, so a cancelled
                                        ' file still has its last copied row saved and the loop
                                        ' ends cleanly.
                                        .MoveNext()
                                        If m_UserCancel Then Exit Do
                                    Loop
                                End If
                                ' The recordset and its database are closed after each file,
                                ' because DBase and RS are opened again for the next dBase input.
                                .Close()
                                DBase.Close()
                            End With
                    End Select

                    ' A cancel skips the remaining files, but the output is still closed below and
                    ' keeps the rows written so far.
                    If m_UserCancel Then Exit For

                Next i

                ' close the appropriate output file/database
                Select Case m_CombineFileFormat
                    ' The output is closed according to the same target choice made before the
                    ' copy loop.
                    Case DataFileFormats.CALNEVIO4
                        FileClose(outputFile)

                    Case DataFileFormats.CALNEVIO, DataFileFormats.DBASE
                        CalnevioRS.Close()
                        CalnevioDB.Close()

                    Case Else
                        ' need to export to the final format
                        Dim OutputFields(CalnevioRS.Fields.Count) As DataField
                        ' Arrays sized one past the field count so fields can be addressed 1 to
                        ' Count. No values are filled in here before they go to
                        ' SaveRecordsetToFile.
                        Dim OutputFieldInfo(CalnevioRS.Fields.Count) As DataFieldOtherInfo
                        Dim OutputFieldsMatch(CalnevioRS.Fields.Count) As Boolean

                        ReDim ComponentOuputFiles(0)

                        ' The staging table must be closed before SaveRecordsetToFile reads it
                        ' back by path, file name and table name.
                        CalnevioRS.Close()
                        CalnevioDB.Close()

                        lblRecordCount.Text = ivDictTranslate("Creating output file")

                        ' Reads the staged table from the temporary database and writes it to the
                        ' user's output file in the chosen format.
                        Call SaveRecordsetToFile( _
                        g_TemporaryFilesPath, g_TempFileCalnevioSession, TempTable, _
                        m_OutputFilePath, m_OutputFileName, m_CombineFileFormat, _
                        OutputFields, OutputFieldInfo, OutputFieldsMatch, 0, "", _
                        0, 0, 0, 0, 0, _
                        ComponentOuputFiles, 0, 0, 0, 0, 0, 0, False, "", "", "", "", _
                        True, False, Date.MinValue)
                End Select

        End Select

' Reached on success and after each abort that jumps here, so the label ends with the last count
' reached.
NormalExit:
        RaiseEvent ReportProgress(myCount)
        Me.Refresh()

        Exit Sub
' Clears the GLASS flag, marks the run aborted, reports the error, then closes the input and
' output handles. Control goes back to the caller without passing NormalExit.
ErrorHandler:
        g_GLASSExportRunning = False
        m_ABORT = True
        errMsg(Err, "MergeCalnevioDataFiles", MODULE_NAME, False, False)
        ' Input objects first, then output objects. Each call tolerates objects that were never
        ' opened, which are Nothing or file number 0 here.
        CloseMergeResourcesQuietly(RS, DBase, myFile)
        CloseMergeResourcesQuietly(CalnevioRS, CalnevioDB, outputFile)
        Exit Sub
        Resume
    End Sub

    ''' <summary>
    ''' Closes a recordset, its database and a file number, each in its own Try, so one failing
    ''' close does not skip the others and no exception reaches the error handler that calls this.
    ''' </summary>
    Private Sub CloseMergeResourcesQuietly(ByVal rs As DAO.Recordset, ByVal db As DAO.Database, ByVal fileNumber As Integer)
        Try
            If rs IsNot Nothing Then rs.Close()
        Catch
        End Try
        Try
            If db IsNot Nothing Then db.Close()
        Catch
        End Try
        Try
            ' File numbers from FreeFile start at 1, so 0 marks a file that was never opened.
            If fileNumber > 0 Then FileClose(fileNumber)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Converts the EARSS input files into one comma-separated TESSy file at the chosen output
    ''' path. A header row is written first. Each tab-delimited input line then becomes one output
    ''' row whose columns come from fixed input positions, with TheTESSyDataSource filling the
    ''' DataSource column. The isolate count shown to the user treats consecutive rows whose
    ''' RecordID matches except for the last three characters as one isolate.
    ''' </summary>
    Private Sub MergeEarssDataFiles(ByRef TheTESSyDataSource As String)
        Dim k, defFile, myFile, inputFile, tempFile As Integer
        Dim txtLine As String = String.Empty
        Dim myCount As Integer
        Dim LineArray() As String = {}
        Dim separator As String
        Dim defsFile As String = String.Empty
        Dim convertedDefFile As String = String.Empty
        Dim isolate_id As String = String.Empty
        Dim reporting_country As String = String.Empty
        Dim record_id As String = String.Empty
        Dim laboratory_code As String = String.Empty
        Dim specimen_type As String = String.Empty
        Dim birth_month As String = String.Empty
        Dim patient_id As String = String.Empty
        Dim statistics_date As String = String.Empty
        Dim gender_code As String = String.Empty
        Dim birth_year As String = String.Empty
        Dim patient_type_code As String = String.Empty
        Dim column11 As String = String.Empty
        Dim column10 As String = String.Empty
        Dim hospital_code As String = String.Empty
        Dim hospital_department As String = String.Empty
        Dim susc_interpretation As String = String.Empty
        Dim pcr_mec_code As String = String.Empty
        Dim organism_code As String = String.Empty
        Dim antibiotic_code As String = String.Empty
        Dim zone_sign As String = String.Empty
        Dim etest_sign As String = String.Empty
        Dim mic_sign As String = String.Empty
        Dim zone_result As String = String.Empty
        Dim mic_result As String = String.Empty
        Dim etest_result As String = String.Empty
        Dim pbp2a_code As String = String.Empty
        Dim esbl_code As String = String.Empty
        Dim admission_date As String = String.Empty
        Dim disk_load As String = String.Empty
        Dim serotype_code As String = String.Empty
        Dim ReportingCountry As String = String.Empty
        Dim RecordType As String = String.Empty
        Dim RecordID As String = String.Empty
        Dim RecordTypeVersion As String = String.Empty
        Dim Status As String = String.Empty
        Dim DateUsedForStatistics As String = String.Empty
        Dim Subject As String = String.Empty
        Dim DataSource As String = String.Empty
        Dim DiskLoad As String = String.Empty
        Dim Age As String = String.Empty
        Dim Antibiotic As String = String.Empty
        Dim DateOfHospitalisation As String = String.Empty
        Dim ESBL As String = String.Empty
        Dim HospitalID As String = String.Empty
        Dim Gender As String = String.Empty
        Dim HospitalUnitType As String = String.Empty
        Dim PatientCounter As String = String.Empty
        Dim LaboratoryCode As String = String.Empty
        Dim IsolateID As String = String.Empty
        Dim Pathogen As String = String.Empty
        Dim PatientType As String = String.Empty
        Dim ResultEtestSIR As String = String.Empty
        Dim ResultCarbapenemases As String = String.Empty
        Dim ResultEtestSign As String = String.Empty
        Dim ResultEtestValue As String = String.Empty
        Dim ResultPbp2aAggl As String = String.Empty
        Dim ResultMICSIR As String = String.Empty
        Dim ResultMICSign As String = String.Empty
        Dim ResultMICValue As String = String.Empty
        Dim ResultPCRMec As String = String.Empty
        Dim SIR As String = String.Empty
        Dim ResultZoneValue As String = String.Empty
        Dim ResultZoneSign As String = String.Empty
        Dim ResultZoneSIR As String = String.Empty
        Dim Serotype As String = String.Empty
        Dim Specimen As String = String.Empty
        ' The values 1, 2 and 4 mark whether zone, MIC and Etest results are present; their sum
        ' chooses which column receives the overall interpretation.
        Dim micFlag, resultFlags, zoneFlag, etestFlag As Integer
        Dim StatisticsDate, BirthDate As Date
        ' RecordID of the previous row without its last three characters, compared with the
        ' current one to count isolates.
        Dim CurrentIsolate As String = String.Empty
        Dim PreviousIsolate As String = String.Empty
        Dim hasCRLF As Boolean
        Dim inputPath As String = String.Empty
        Dim inputName As String = String.Empty

        On Error GoTo ErrorHandler

        ' Find out how many data files need to be combined or exported to another format
        If UBound(m_CombineDataFiles) = 0 Then Exit Sub
        myCount = 0
        lblRecordCount.Text = String.Empty

        ' Every column, in the header and in the rows, is followed by a comma and a space, except
        ' the last one.
        separator = ", "

        ' These four values are the same on every row written.
        RecordType = "AMRTEST"
        Subject = "AMR"
        RecordTypeVersion = "1"
        Status = "New/UPDATE"
        DataSource = TheTESSyDataSource

        reporting_country = UCase(Strings.Left(reporting_country, 2))
        ResultCarbapenemases = String.Empty

        myFile = FreeFile()
        FileOpen(myFile, m_OutputFilePath & m_OutputFileName, OpenMode.Output)
        ' The header is built from several Print calls that add no line break and ends with
        ' PrintLine. Its column order must match the row writes further down, column for column.
        Print(myFile, "RecordID" & separator & "RecordType" & separator & "RecordTypeVersion" & separator & _
                    "ReportingCountry" & separator & "Status" & separator)
        Print(myFile, "Subject" & separator & "DateUsedForStatistics" & separator & "DataSource" & separator)
        Print(myFile, "Antibiotic" & separator & "Age" & separator & "DateOfHospitalisation" & separator & _
                    "DiskLoad" & separator & "ESBL" & separator)
        Print(myFile, "Gender" & separator & "HospitalID" & separator & "HospitalUnitType" & separator)
        Print(myFile, "IsolateID" & separator & "LaboratoryCode" & separator & "Pathogen" & separator & _
                                    "PatientCounter" & separator & "PatientType" & separator)
        Print(myFile, "ResultCarbapenemases" & separator & "ResultEtestSign" & separator & "ResultEtestSIR" & separator & _
                                    "ResultEtestValue" & separator)
        Print(myFile, "ResultMICSign" & separator & "ResultMICSIR" & separator & "ResultMICValue" & separator & _
                                    "ResultPbp2aAggl" & separator & "ResultPCRMec" & separator)
        PrintLine(myFile, "ResultZoneSign" & separator & "ResultZoneSIR" & separator & "ResultZoneValue" & separator & _
                                    "Serotype" & separator & "SIR" & separator & "Specimen")

        ' Each selected file is read in turn and appended to the single output opened above.
        For k = 1 To UBound(m_CombineDataFiles)
            lblDataFileName.Text = ivDictTranslate("Data file") & "  " & m_CombineDataFiles(k).FileName
            System.Windows.Forms.Application.DoEvents()

            defFile = FreeFile()
            FileOpen(defFile, m_CombineDataFiles(k).FilePath & m_CombineDataFiles(k).FileName, OpenMode.Input)
            ' Only the first line is read here, to decide whether the file needs its line breaks
            ' rewritten. The file is then opened again for the actual read.
            txtLine = LineInput(defFile)

            hasCRLF = InStr(txtLine, vbLf) = 0
            FileClose(defFile)

            ' When the first line read still holds an LF, its text goes to a temporary file, which
            ' is converted and then read in place of the original.
            If Not hasCRLF Then
                tempFile = FreeFile()
                ' Fixed names in the application folder: the first line goes to defsFile and the
                ' converted copy to convertedDefFile. The converted copy is deleted after this
                ' input is read.
                defsFile = "~TempDefsFile.txt"
                convertedDefFile = "~TempDefsFile1.txt"
                FileOpen(tempFile, g_ApplicationPath & defsFile, OpenMode.Output)
                PrintLine(tempFile, txtLine)
                FileClose(tempFile)

                ' Rewrites each LF as CRLF; the converted copy is then read in place of the
                ' original.
                Call ConvertFile_CarriageReturns(g_ApplicationPath, defsFile, g_ApplicationPath, convertedDefFile)

                inputPath = g_ApplicationPath
                inputName = convertedDefFile
            Else
                inputPath = m_CombineDataFiles(k).FilePath
                inputName = m_CombineDataFiles(k).FileName
            End If

            inputFile = FreeFile()
            FileOpen(inputFile, inputPath & inputName, OpenMode.Input)

            Do While Not EOF(defFile)
                txtLine = LineInput(inputFile)
                ' Reset so that ParseDelimitedLine starts from an empty array on every line.
                ReDim LineArray(0)

                'Retain the first 300 characters of the line, just in case if any extraneous 
                'characters are read in.
                txtLine = Strings.Left(txtLine, 300)

                ' Fields are read from index 1 on, so LineArray(1) is the first field of the
                ' tab-delimited line.
                ParseDelimitedLine(txtLine, vbTab, False, 0, LineArray, 0, True)
                ' Padding to index 27 lets the fixed reads below run on short lines, with missing
                ' trailing fields left as Nothing. Fields 28 and 29 are read only when present.
                If Not UBound(LineArray) > 27 Then
                    ReDim Preserve LineArray(27)
                End If

                ' Every field is cleared for each line, so nothing from the previous line leaks
                ' into this row when a field or mapping is missing.
                record_id = String.Empty
                reporting_country = String.Empty
                laboratory_code = String.Empty
                isolate_id = String.Empty
                specimen_type = String.Empty
                statistics_date = String.Empty
                patient_id = String.Empty
                gender_code = String.Empty
                birth_month = String.Empty
                birth_year = String.Empty
                column10 = String.Empty
                column11 = String.Empty
                hospital_code = String.Empty
                patient_type_code = String.Empty
                hospital_department = String.Empty
                organism_code = String.Empty
                pcr_mec_code = String.Empty
                antibiotic_code = String.Empty
                susc_interpretation = String.Empty
                zone_sign = String.Empty
                zone_result = String.Empty
                mic_sign = String.Empty
                mic_result = String.Empty
                etest_sign = String.Empty
                etest_result = String.Empty
                admission_date = String.Empty
                esbl_code = String.Empty
                disk_load = String.Empty
                pbp2a_code = String.Empty
                serotype_code = String.Empty
                etestFlag = 0
                micFlag = 0
                zoneFlag = 0
                RecordID = String.Empty
                ReportingCountry = String.Empty
                DateUsedForStatistics = String.Empty
                Antibiotic = String.Empty
                Age = String.Empty
                DateOfHospitalisation = String.Empty
                DiskLoad = String.Empty
                ESBL = String.Empty
                Gender = String.Empty
                HospitalID = String.Empty
                HospitalUnitType = String.Empty
                IsolateID = String.Empty
                LaboratoryCode = String.Empty
                Pathogen = String.Empty
                PatientCounter = String.Empty
                PatientType = String.Empty
                ResultEtestSign = String.Empty
                ResultEtestSIR = String.Empty
                ResultEtestValue = String.Empty
                ResultMICSign = String.Empty
                ResultMICSIR = String.Empty
                ResultMICValue = String.Empty
                ResultPbp2aAggl = String.Empty
                ResultPCRMec = String.Empty
                ResultZoneSign = String.Empty
                ResultZoneSIR = String.Empty
                ResultZoneValue = String.Empty
                Serotype = String.Empty
                SIR = String.Empty
                Specimen = String.Empty

                record_id = LineArray(1)
                ' The country is taken as the first two characters of the laboratory code field,
                ' which is also kept whole as the laboratory code.
                reporting_country = Strings.Left(LineArray(2), 2)
                laboratory_code = LineArray(2)
                isolate_id = LineArray(3)
                specimen_type = LineArray(4)
                statistics_date = LineArray(5)
                patient_id = LineArray(6)
                gender_code = LineArray(7)
                birth_month = LineArray(8)
                birth_year = LineArray(9)
                column10 = LineArray(10)
                column11 = LineArray(11)
                hospital_code = LineArray(12)
                patient_type_code = LineArray(13)
                hospital_department = LineArray(14)
                organism_code = LineArray(15)
                pcr_mec_code = LineArray(16)
                antibiotic_code = LineArray(17)
                susc_interpretation = LineArray(18)
                zone_sign = LineArray(19)
                zone_result = LineArray(20)
                mic_sign = LineArray(21)
                mic_result = LineArray(22)
                etest_sign = LineArray(23)
                etest_result = LineArray(24)
                admission_date = LineArray(25)
                esbl_code = LineArray(26)
                disk_load = LineArray(27)
                If Not UBound(LineArray) < 28 Then
                    pbp2a_code = LineArray(28)
                End If
                If Not UBound(LineArray) < 29 Then
                    serotype_code = LineArray(29)
                End If

                SIR = susc_interpretation

                ' An 8-character value in the form YYYYMMDD becomes YYYY-MM-DD, using only its
                ' first eight characters. Shorter or empty values leave the column empty.
                If Not String.IsNullOrEmpty(statistics_date) AndAlso Not statistics_date.Length < 8 Then DateUsedForStatistics = String.Format("{0}-{1}-{2}", Strings.Left(statistics_date, 4), Mid(statistics_date, 5, 2), Mid(statistics_date, 7, 2))

                If Not String.IsNullOrEmpty(admission_date) AndAlso Not admission_date.Length < 8 Then DateOfHospitalisation = String.Format("{0}-{1}-{2}", Strings.Left(admission_date, 4), Mid(admission_date, 5, 2), Mid(admission_date, 7, 2))

                ReportingCountry = reporting_country
                LaboratoryCode = laboratory_code
                DiskLoad = disk_load
                HospitalID = hospital_code
                IsolateID = isolate_id
                ' Rows are never written with an empty isolate ID; UNKNOWN is used instead.
                If String.IsNullOrEmpty(IsolateID) Then IsolateID = "UNKNOWN"
                Antibiotic = antibiotic_code
                ResultEtestSIR = String.Empty
                ResultMICSIR = String.Empty
                ResultZoneSIR = String.Empty
                ResultEtestSign = etest_sign
                ResultMICSign = mic_sign
                ResultZoneSign = zone_sign

                ' flag which test results are present
                If Trim(zone_result) <> String.Empty Then zoneFlag = 1
                If Trim(mic_result) <> String.Empty Then micFlag = 2
                If Trim(etest_result) <> String.Empty Then etestFlag = 4

                Select Case UCase(etest_result)
                    Case "R", "I", "S"
                        ResultEtestSIR = etest_result.ToUpperInvariant()
                        etest_result = String.Empty
                    Case Else
                        ResultEtestValue = etest_result.ToUpperInvariant()
                End Select
                ' A leading dot gets a zero in front, so .5 becomes 0.5. The zone value gets no
                ' such change.
                If ResultEtestValue.StartsWith(".") Then ResultEtestValue = String.Format("0{0}", ResultEtestValue)

                Select Case UCase(mic_result)
                    Case "R", "I", "S"
                        ResultMICSIR = mic_result.ToUpperInvariant()
                        mic_result = String.Empty
                    Case Else
                        ResultMICValue = mic_result.ToUpperInvariant()
                End Select
                If ResultMICValue.StartsWith(".") Then ResultMICValue = String.Format("0{0}", ResultMICValue)

                Select Case UCase(zone_result)
                    Case "R", "I", "S"
                        ResultZoneSIR = zone_result.ToUpperInvariant()
                        zone_result = String.Empty
                    Case Else
                        ResultZoneValue = zone_result.ToUpperInvariant()
                End Select

                If ResultMICValue = String.Empty Then ResultMICValue = mic_result
                If ResultZoneValue = String.Empty Then ResultZoneValue = zone_result
                Serotype = serotype_code

                ' Sum of the presence flags. Zone and MIC present give 1 + 2 = 3, so the overall
                ' SIR fills the MIC SIR column if it is still empty. Any sum from 4 to 7 includes
                ' Etest and fills the Etest column, and 0 leaves all three empty, so at most one
                ' column receives the overall SIR.
                resultFlags = zoneFlag + micFlag + etestFlag
                Select Case resultFlags
                    Case 0
                    Case 1
                        If ResultZoneSIR = String.Empty Then ResultZoneSIR = SIR
                    Case 2
                        If ResultMICSIR = String.Empty Then ResultMICSIR = SIR
                    Case 3
                        If ResultMICSIR = String.Empty Then ResultMICSIR = SIR
                    Case 4
                        If ResultEtestSIR = String.Empty Then ResultEtestSIR = SIR
                    Case 5
                        If ResultEtestSIR = String.Empty Then ResultEtestSIR = SIR
                    Case 6
                        If ResultEtestSIR = String.Empty Then ResultEtestSIR = SIR
                    Case 7
                        If ResultEtestSIR = String.Empty Then ResultEtestSIR = SIR
                End Select

                ' Codes not listed leave PatientType empty in the output row.
                Select Case patient_type_code
                    Case "1"
                        PatientType = "INPAT"
                    Case "2"
                        PatientType = "OUTPAT"
                    Case "8"
                        PatientType = "O"
                    Case "9"
                        PatientType = "UNK"
                End Select

                ' Department codes are matched regardless of case; a code not listed leaves
                ' HospitalUnitType empty.
                Select Case LCase(hospital_department)
                    Case "med", "intmed" : HospitalUnitType = "INTMED"
                    Case "pdn", "ped", "peds" : HospitalUnitType = "PEDS"
                    Case "pni", "neo", "pic", "pedsicu" : HospitalUnitType = "PEDSICU"
                    Case "sur", "surg" : HospitalUnitType = "SURG"
                    Case "hao", "ho", "oncol" : HospitalUnitType = "ONCOL"
                    Case "obg", "obgyn" : HospitalUnitType = "OBGYN"
                    Case "icu", "int" : HospitalUnitType = "ICU"
                    Case "eme", "ed" : HospitalUnitType = "ED"
                    Case "uro" : HospitalUnitType = "URO"
                    Case "inf", "infect" : HospitalUnitType = "INFECT"
                    Case "oth", "o" : HospitalUnitType = "O"
                    Case "xxx", "unk" : HospitalUnitType = "UNK"
                End Select

                ' age at the date used for statistics
                If Not String.IsNullOrEmpty(statistics_date) AndAlso Not String.IsNullOrEmpty(birth_year) AndAlso Not String.IsNullOrEmpty(birth_month) Then
                    ' The parts of the statistics date go through CInt, so a non-numeric date
                    ' raises an error; ErrorHandler then closes all files and aborts the whole
                    ' conversion. The birth date always uses day 1 of the given month.
                    StatisticsDate = DateSerial(CInt(Strings.Left(statistics_date, 4)), CInt(Mid(statistics_date, 5, 2)), CInt(Mid(statistics_date, 7, 2)))
                    ' Val reads the leading numeric part of the birth year and month text.
                    BirthDate = DateSerial(CInt(Val(birth_year)), CInt(Val(birth_month)), 1)
                    Age = CalculateAge(BirthDate, StatisticsDate, False)
                    ' When CalculateAge returns a value ending in m, d or w, the age column gets
                    ' 0.
                    Select Case Strings.Right(Age, 1)
                        Case "m", "d", "w"
                            Age = "0"
                    End Select
                End If
                ' A missing statistics date, birth year or birth month gives UNK.
                If Age = String.Empty Then
                    Age = "UNK"
                End If

                Select Case gender_code
                    Case "1" : Gender = "M"
                    Case "2" : Gender = "F"
                    Case "9" : Gender = "UNK"
                End Select

                ' Organism codes are matched regardless of case. Any other code leaves Pathogen
                ' empty, but the row is still written.
                Select Case LCase(organism_code)
                    Case "sau" : Pathogen = "STAAUR"
                    Case "spn" : Pathogen = "STRPNE"
                    Case "efa" : Pathogen = "ENCFAE"
                    Case "efm" : Pathogen = "ENCFAI"
                    Case "eco" : Pathogen = "ESCCOL"
                    Case "kpn" : Pathogen = "KLEPNE"
                    Case "pae" : Pathogen = "PSEAER"
                    Case "aan", "aba", "aca", "alw", "abx", "aha", "ajo", "aju", "ac-" : Pathogen = "ACISPP"
                    Case Else : Pathogen = String.Empty
                End Select

                Select Case esbl_code
                    Case "1" : ESBL = "POS"
                    Case "2" : ESBL = "NEG"
                    Case "9" : ESBL = "UNK"
                End Select

                Select Case pcr_mec_code
                    Case "1" : ResultPCRMec = "POS"
                    Case "2" : ResultPCRMec = "NEG"
                    Case "9" : ResultPCRMec = "UNK"
                End Select

                Select Case pbp2a_code
                    Case "1" : ResultPbp2aAggl = "POS"
                    Case "2" : ResultPbp2aAggl = "NEG"
                    Case "9" : ResultPbp2aAggl = "UNK"
                End Select

                Select Case LCase(specimen_type)
                    Case "bl" : Specimen = "BLOOD"
                    Case "sf" : Specimen = "CSF"
                End Select

                ' Underscores are removed and at most 8 characters kept; for example AB_12345_678
                ' becomes AB12345678 and then AB123456.
                PatientCounter = Strings.Left(Replace(patient_id, "_", ""), 8)

                ' Joins the raw country, laboratory code and statistics date with the mapped
                ' patient counter, gender, pathogen and specimen, and puts the antibiotic code
                ' last. The isolate count below depends on that last position.
                RecordID = reporting_country & laboratory_code & PatientCounter & Gender & _
                            Pathogen & Specimen & statistics_date & Antibiotic
                ' Column order must match the header written before the loop.
                Print(myFile, RecordID & separator & RecordType & separator & RecordTypeVersion & separator & _
                    ReportingCountry & separator & Status & separator)
                Print(myFile, Subject & separator & DateUsedForStatistics & separator & DataSource & separator)
                Print(myFile, Antibiotic & separator & Age & separator & DateOfHospitalisation & separator & _
                    DiskLoad & separator & ESBL & separator)
                Print(myFile, Gender & separator & HospitalID & separator & HospitalUnitType & separator)
                Print(myFile, IsolateID & separator & LaboratoryCode & separator & Pathogen & separator & _
                    PatientCounter & separator & PatientType & separator)
                Print(myFile, ResultCarbapenemases & separator & ResultEtestSign & separator & ResultEtestSIR & separator & _
                    ResultEtestValue & separator)
                Print(myFile, ResultMICSign & separator & ResultMICSIR & separator & ResultMICValue & separator & _
                    ResultPbp2aAggl & separator & ResultPCRMec & separator)
                PrintLine(myFile, ResultZoneSign & separator & ResultZoneSIR & separator & ResultZoneValue & separator & _
                    Serotype & separator & SIR & separator & Specimen)

                ' count isolates with new record_id
                CurrentIsolate = Strings.Left(RecordID, Len(RecordID) - 3)
                ' Only adjacent rows are compared. With a three-character antibiotic code,
                ' consecutive rows for the same isolate count once, but the same isolate appearing
                ' again after a different one is counted again.
                If CurrentIsolate <> PreviousIsolate Then myCount = myCount + 1
                PreviousIsolate = CurrentIsolate

                If m_UserCancel Then Exit Do
            Loop
            ' The converted temporary copy is removed once read; the original input file is left
            ' untouched.
            FileClose(inputFile)
            If Not hasCRLF Then
                If FileExists(g_ApplicationPath, convertedDefFile, False, False) Then
                    Kill(g_ApplicationPath & convertedDefFile)
                End If
            End If

            ' Shows the running total after each file.
            lblRecordCount.Text = $"{ivDictTranslate("Number of isolates")} = {myCount}"
            Me.Refresh()

            FileClose(defFile)

            ' A cancel skips further files, but the output file is still closed below with the
            ' rows written so far.
            If m_UserCancel Then Exit For
        Next k

        FileClose(myFile)

        lblRecordCount.Text = ivDictTranslate("Number of isolates") & " = " & myCount
        Me.Refresh()

        Exit Sub

' FileClose with no argument closes every file opened with FileOpen, covering the output and any
' input or temporary file still open.
ErrorHandler:
        FileClose()
        m_ABORT = True
        errMsg(Err, "MergeEarssDataFiles", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub

    ''' <summary>
    ''' Copies a text file line by line, giving every line CRLF line ends. Returns True on success,
    ''' or False after showing the error.
    ''' </summary>
    Private Function ConvertFile_CarriageReturns(ByRef OriginalFilePath As String, ByRef OriginalFileName As String, ByRef NewFilePath As String, ByRef NewFileName As String) As Boolean
        On Error GoTo ErrorHandler

        Dim FN As Object = FreeFile()
        Dim myFile As Integer

        FileOpen(FN, OriginalFilePath & OriginalFileName, OpenMode.Input)

        myFile = FreeFile()
        ' The target is deleted first because Binary mode does not shorten an existing file, so
        ' bytes beyond the new content would otherwise remain.
        If IO.File.Exists(NewFilePath & NewFileName) Then IO.File.Delete(NewFilePath & NewFileName)
        ' Binary mode lets FilePut write each string as raw characters without a length prefix.
        FileOpen(myFile, NewFilePath & NewFileName, OpenMode.Binary)
        Do While Not EOF(FN)
            Dim txtLine As String = LineInput(FN)
            ' Any LF still inside the line becomes CRLF, and a CRLF ends the line. For example, a
            ' line holding a and b separated by LF is written as a, CRLF, b, CRLF.
            txtLine = Replace(txtLine, vbLf, vbCrLf) & vbCrLf
            FilePut(myFile, txtLine)
        Loop
        FileClose(myFile)
        FileClose(CInt(FN))

        ConvertFile_CarriageReturns = True
ExitFunction:
        Exit Function
ErrorHandler:
        ' Errors show a message box, and Resume ExitFunction makes the function return False.
        MsgBox("Error:  " & Err.Description & vbCrLf & "Number: " & Err.Number)
        ConvertFile_CarriageReturns = False
        Resume ExitFunction
        Resume
    End Function

    ''' <summary>
    ''' Resets every panel to its default, then shows the options for the chosen format. GLASS and
    ''' CALSAZA enable Combine even before files are chosen; the click handler then checks the file
    ''' list.
    ''' </summary>
    Private Sub cmbCombineFileFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbCombineFileFormat.SelectedIndexChanged
        ' Match decides at the end whether the encryption checkbox is shown.
        Dim Match, EncryptButtonVisible As Boolean
        Dim DataSource As String = String.Empty

        Match = False
        EncryptButtonVisible = False
        DataSource = String.Empty
        ' the options controls that effect analysis
        Me.GlassOptionsPanel.Visible = False
        ' These defaults are set before the Select, so switching away from GLASS or CALSAZA brings
        ' back the output file controls and hides their panels.
        Me.browseFiles1.Visible = True
        Me.OutputFile1TextBox.Visible = True
        Me.NewDataFileLabel.Visible = True
        Me.CALSAZA_Panel.Visible = False

        Select Case CType(cmbCombineFileFormat.SelectedItem, KeyValuePair(Of String, String)).Value
            Case DataFileFormats.EARSS
                Match = True
                EncryptButtonVisible = True
                DataSource = ivDictTranslate("TESSy DataSource")
            Case DataFileFormats.TESSY_CSV, DataFileFormats.TESSY_XML
                EncryptButtonVisible = True
                DataSource = ivDictTranslate("TESSy DataSource")
                ' For the TESSy formats the encryption option is shown only for this country code.
                If Laboratory.CountryCode = "SVN" Then
                    Match = True
                End If
            Case DataFileFormats.GLASS
                OutputFile1TextBox.Visible = False
                browseFiles1.Visible = False
                NewDataFileLabel.Visible = False
                Me.GlassOptionsPanel.Visible = True

                ' Defaults are filled in only when the boxes are empty, so names the user typed
                ' survive a format switch.
                If String.IsNullOrEmpty(SamplesFileNameTextBox.Text) Then SamplesFileNameTextBox.Text = GetDefaultSampleFileName()
                If String.IsNullOrEmpty(RISFileNameTextBox.Text) Then RISFileNameTextBox.Text = GetDefaultRisFileName()
                ' Enabled even without a file list; cmdMergeDataFiles_Click rejects an empty list.
                Me.cmdMergeDataFiles.Enabled = True
            Case DataFileFormats.CALSAZA
                Me.CALSAZA_Panel.Visible = True
                CALSAZA_Panel.Enabled = True
                ' activate combine button
                Me.cmdMergeDataFiles.Enabled = True

        End Select

        Me.chkEncryptPatientInformation.Visible = Match
    End Sub

    ''' <summary>
    ''' Opens a save dialog that starts from the current samples path, or from the default name when
    ''' the box is empty, and stores the chosen path only if the user confirms.
    ''' </summary>
    Private Sub BrowseForSamplesFile(s As Object, e As EventArgs) Handles BrowseSamplesFile.Click
        Using sd = GenerateDefaultSaveFileDialog()

            ' file name
            If Not String.IsNullOrEmpty(SamplesFileNameTextBox.Text) Then
                sd.FileName = SamplesFileNameTextBox.Text
            Else
                sd.FileName = GetDefaultSampleFileName()
            End If

            If sd.ShowDialog = Windows.Forms.DialogResult.OK Then
                SamplesFileNameTextBox.Text = sd.FileName
            End If
        End Using
    End Sub

    Private Sub ToggleSamplesPanel(s As Object, e As EventArgs) Handles EnableSampleStatisticsCheckbox.CheckedChanged
        ' Disabling the panel also drops its macros from GetSelectedMacros and skips its overwrite
        ' check in the combine handler.
        SamplesPanel.Enabled = EnableSampleStatisticsCheckbox.Checked
    End Sub

    Private Sub BrowseForRisFile(s As Object, e As EventArgs) Handles BrowseRISFile.Click
        Using sd = GenerateDefaultSaveFileDialog()

            ' file name 
            If Not String.IsNullOrEmpty(RISFileNameTextBox.Text) Then
                sd.FileName = RISFileNameTextBox.Text
            Else
                sd.FileName = GetDefaultRisFileName()
            End If

            If sd.ShowDialog = Windows.Forms.DialogResult.OK Then
                RISFileNameTextBox.Text = sd.FileName
            End If
        End Using
    End Sub

    Private Sub ToggleRISPanel(s As Object, e As EventArgs) Handles EnableRISCheckbox.CheckedChanged
        ' Disabling the panel also drops the RIS macros from GetSelectedMacros and skips the RIS
        ' overwrite check.
        RISPanel.Enabled = EnableRISCheckbox.Checked
    End Sub

    ''' <summary>
    ''' Lets the user pick the output file for the non-GLASS formats. It only fills
    ''' OutputFile1TextBox; the combine handler splits that text into path and name later.
    ''' </summary>
    Private Sub cmdBrowseFiles_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles browseFiles1.Click

        Dim TESSyFormats As KeyValuePair(Of String, String) = cmbCombineFileFormat.SelectedItem

        ' Caches the chosen format; the combine handler reads it from the combo again before using
        ' it.
        m_CombineFileFormat = TESSyFormats.Value

        Dim path As String = String.Empty
        Dim filename As String = String.Empty
        Dim extension As String = String.Empty

        Select Case m_CombineFileFormat
            Case DataFileFormats.EARSS
                extension = "*.txt"
            Case DataFileFormats.TESSY_CSV
                extension = "*.csv"
            Case DataFileFormats.TESSY_XML
                extension = "*.xml"
        End Select


        Using sd = GenerateDefaultSaveFileDialog()
            ' For EARSS and the TESSy formats the matching extension is put first in the filter
            ' list, labelled with the format value, unless the filter already contains it.
            If Not String.IsNullOrEmpty(extension) AndAlso Not String.IsNullOrEmpty(m_CombineFileFormat) Then
                If Not sd.Filter.Contains(extension) Then
                    sd.Filter = $"{m_CombineFileFormat}|{extension}|{sd.Filter}"
                End If
                sd.DefaultExt = extension
            End If

            If sd.ShowDialog = Windows.Forms.DialogResult.OK Then
                path = IO.Path.GetDirectoryName(sd.FileName)
                filename = IO.Path.GetFileName(sd.FileName)
                ' & binds tighter than = and Not applies to the comparison, so this tests that the
                ' joined path and name are not empty.
                If Not path & filename = String.Empty Then
                    OutputFile1TextBox.Text = IO.Path.GetFullPath($"{path}\{filename}")
                End If
            End If
        End Using


    End Sub

    ''' <summary>
    ''' During a conversion, confirming sets both the flag polled by the merge loops and the global
    ''' g_CancelAnalysis. When no conversion runs, the button acts as Exit.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error GoTo ErrorHandler

        If m_ConversionRunning Then
            If MsgBox("Do you want to cancel the conversion?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                m_UserCancel = True
                g_CancelAnalysis = True
            End If
        Else
            Me.Close()
        End If

        Exit Sub
ErrorHandler:
        errMsg(Err, "cmdCancel_Click", MODULE_NAME, False, False)
    End Sub

    Private Sub cmdMergeDataFiles_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMergeDataFiles.Click
        ' Static so it survives between clicks. DoEvents in the merge loops can deliver another
        ' Combine click while a merge runs, and this flag makes that click return at once.
        Static buzyProcessingStatus As Boolean

        Dim abortExport As Boolean
        Dim encryptPatientInfo As Boolean
        Dim tessyCode As String = String.Empty
        Dim outputFilter As String = String.Empty
        If buzyProcessingStatus = True Then
            Exit Sub
        End If
        buzyProcessingStatus = True
        Dim g_original_data_path As String = String.Empty
        Dim cancelGlassExport As Boolean = False

        On Error GoTo ErrorHandler
        m_ABORT = False

        ' A count of 1 means only the unused slot 0 exists, so no files were chosen.
        If m_CombineDataFiles.Count() = 1 Then
            System.Windows.Forms.MessageBox.Show("No data files have been selected.")
            buzyProcessingStatus = False
        Else
            'populate the file path and name
            g_original_data_path = OutputFile1TextBox.Text
            ' Splits the text box entry into m_OutputFilePath and m_OutputFileName, which the
            ' merge routines join again by concatenation.
            ExtractFileNamePath(g_original_data_path, m_OutputFilePath, m_OutputFileName, UsePath(g_ApplicationDataPathCurrent))

            ' Deactivate browse Access file and combine button
            browseFiles1.Enabled = False
            cmdSelectFiles.Enabled = False
            cmdMergeDataFiles.Enabled = False

            Select Case m_InputDataFileFormat
                Case DataFileFormats.CALNEVIO
                    m_CombineFileFormat = CType(cmbCombineFileFormat.SelectedItem, KeyValuePair(Of String, String)).Value

                    encryptPatientInfo = (chkEncryptPatientInformation.CheckState = CheckState.Checked)

                    ' A CALNEVIO target whose name has no dot gets .DBF; for example COMBINED
                    ' becomes COMBINED.DBF.
                    If InStr(m_OutputFileName, ".") = 0 And m_CombineFileFormat = DataFileFormats.CALNEVIO Then
                        m_OutputFileName = m_OutputFileName & ".DBF"
                    End If
                Case DataFileFormats.EARSS
                    ' EARSS input always converts to TESSy CSV, whatever the combo shows.
                    m_CombineFileFormat = DataFileFormats.TESSY_CSV
            End Select

            ' This extension is appended below when the output name has none; for example a name
            ' of out with the TESSy CSV target becomes out.csv.
            Select Case m_CombineFileFormat
                Case DataFileFormats.EARSS
                    outputFilter = ".txt"
                Case DataFileFormats.TESSY_CSV
                    outputFilter = ".csv"
                Case DataFileFormats.TESSY_XML
                    outputFilter = ".xml"
                Case DataFileFormats.GLASS
                    outputFilter = ".txt"
            End Select

            If Not m_CombineFileFormat = DataFileFormats.GLASS Then
                ' Non-GLASS targets need an output name. Without one the run stops at NormalExit
                ' with m_ABORT set, which suppresses the success message.
                If String.IsNullOrEmpty(m_OutputFileName) Then
                    m_ABORT = True
                    GoTo NormalExit
                End If
                If Not m_OutputFileName.Contains(".") Then m_OutputFileName = $"{m_OutputFileName}{outputFilter}"
                'populate the textbox.
                OutputFile1TextBox.Text = $"{m_OutputFilePath}{m_OutputFileName}"
                'refresh the screen.
                Refresh()

                ' Test if the output file already exists
                If FileExists(m_OutputFilePath, m_OutputFileName, True, abortExport) Then

                    ' An existing file must be confirmed for replacement, and refusing aborts the
                    ' run. FileExists can also set abortExport, which is checked next.
                    If Not ReplaceFile(m_OutputFilePath, m_OutputFileName, True) Then
                        m_ABORT = True
                        GoTo NormalExit
                    End If
                End If


                If abortExport Then
                    m_ABORT = True
                    GoTo NormalExit
                End If

            Else
                'specify GLASS file options.
                glassSelectedMacroList = GetSelectedMacros()
                ' The GLASS options are copied into the form fields here, before validation and
                ' before MergeCalnevioDataFiles reads them.
                glassSelectedYear = GetSelectedYear()
                glassRisFile = RISFileNameTextBox.Text
                glassSampleFile = SamplesFileNameTextBox.Text
                ' SelectedIndex 0 to 4 gives DS1 to DS5, the same tag used in the default file
                ' names.
                glassDataSetValue = $"DS{GLASSDataSet.SelectedIndex + 1}"

                ' Failing this check, or declining an overwrite below, sets cancelGlassExport.
                ' That suppresses the success message at NormalExit without marking an abort.
                If Not CheckGlassOptionValidity() Then
                    System.Windows.Forms.MessageBox.Show(ivDictTranslate("One or more GLASS options are not correctly configured."))
                    cancelGlassExport = True
                    GoTo NormalExit
                End If

                If RISPanel.Enabled Then
                    If System.IO.File.Exists(glassRisFile) Then
                        If System.Windows.Forms.MessageBox.Show("Confirm overwrite of RIS file.", "File exists", MessageBoxButtons.YesNo) = DialogResult.No Then
                            cancelGlassExport = True
                            GoTo NormalExit
                        End If
                    End If
                End If

                If SamplesPanel.Enabled Then
                    If System.IO.File.Exists(glassSampleFile) Then
                        If System.Windows.Forms.MessageBox.Show("Confirm overwrite of Sample file.", "File exists", System.Windows.Forms.MessageBoxButtons.YesNo) = DialogResult.No Then
                            cancelGlassExport = True
                            GoTo NormalExit
                        End If
                    End If
                End If

                ' The panel stays disabled during the run and is enabled again after the merge
                ' routine returns.
                GlassOptionsPanel.Enabled = False
            End If

            ' From here on the cancel buttons ask to cancel the conversion instead of closing the
            ' form.
            m_ConversionRunning = True
            m_UserCancel = False

            ' Set Options
            cmbCombineFileFormat.Enabled = False
            cmdCancel.Text = ivDictTranslate("&Cancel")

            Cursor = Cursors.WaitCursor

            ' run the conversion routine
            Select Case m_InputDataFileFormat
                Case DataFileFormats.EARSS
                    tessyCode = txtTESSyDataSource.Text

                    ' The text of the TESSy data source box fills the DataSource column of every
                    ' output row.
                    MergeEarssDataFiles(tessyCode)

                    ' Sets the format again so that the TESSy scan after NormalExit runs on the
                    ' file just written.
                    m_CombineFileFormat = DataFileFormats.TESSY_CSV

                Case DataFileFormats.CALNEVIO
                    ' cancelGlassExport goes in as SuppressSuccessMessage, which lets the GLASS
                    ' branch replace the generic success message with its own prompt.
                    MergeCalnevioDataFiles(encryptPatientInfo, cancelGlassExport)

            End Select

            GlassOptionsPanel.Enabled = True

            Cursor = Cursors.Arrow
        End If

' Reached after success, validation stops and errors alike, so the controls disabled above are
' enabled again.
NormalExit:
        cmbCombineFileFormat.Enabled = True

        ' Activate browse Access file and combine button
        browseFiles1.Enabled = True
        cmdSelectFiles.Enabled = True
        cmdMergeDataFiles.Enabled = True

        buzyProcessingStatus = False

        ' The generic message appears only when there was no cancel, no abort and no suppression;
        ' a cancel or abort clears the progress labels instead.
        If Not m_UserCancel And Not m_ABORT Then
            If Not cancelGlassExport Then
                MsgBox(ivDictTranslate("The files were successfully combined."))
            End If
        Else
            lblRecordCount.Text = String.Empty
            lblDataFileName.Text = String.Empty
        End If

        cmdCancel.Text = ivDictTranslate("E&xit")
        m_ConversionRunning = False

        ' Only TESSy CSV output is scanned afterwards; a missing output file means nothing was
        ' written.
        If Not m_ABORT Then
            Select Case m_CombineFileFormat
                Case DataFileFormats.TESSY_CSV
                    If Not FileExists(m_OutputFilePath, m_OutputFileName, False, False) Then
                        MsgBox(ivDictTranslate("No records were found."))
                    Else
                        ' The scan fills the DataFields form with its results for the output file;
                        ' the form is then shown modally and disposed.
                        Using ff As New DataFields
                            ' integer and scientific fields can be validated; datetime not
                            ScanTessyDataFile(Me, ff, m_OutputFilePath, m_OutputFileName, 3, "", "", True, True, _
                                              True, True, True, True, True, True)
                            FormHelper.ShowModalChild(Me, ff)
                        End Using
                    End If
            End Select
        End If

        Exit Sub
ErrorHandler:
        errMsg(Err, "cmdMergeDbaseFiles", MODULE_NAME, False, False)
        m_ABORT = True

        ' Resume NormalExit clears the error and runs the same restore code as a normal finish.
        Resume NormalExit
        Resume
    End Sub

    Private Sub cmdSelectFiles_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectFiles.Click
        On Error GoTo ErrorHandler

        ' The browse form receives the current list and, once the user closes it, writes the final
        ' selection back into m_CombineDataFiles.
        Using form = New frmBrowseFiles
            form.LoadBrowseFiles("COMBINE", m_InputDataFileFormat, m_CombineDataFiles, String.Empty)
            FormHelper.ShowModalChild(Me, form)
            form.RetrieveFormOptions(m_CombineDataFiles, String.Empty)
        End Using

        ' Update combine files data file list 
        lstInputFiles.Items.Clear()
        ' Items are key/value pairs: the display name is shown and the file name is kept as the
        ' value.
        lstInputFiles.DisplayMember = "Key"
        For i = 1 To UBound(m_CombineDataFiles)
            Dim newItem As New KeyValuePair(Of String, String)(m_CombineDataFiles(i).DisplayName, m_CombineDataFiles(i).FileName)
            lstInputFiles.Items.Add(newItem)
        Next
        ' Combine is enabled only while at least one file is listed.
        cmdMergeDataFiles.Enabled = lstInputFiles.Items.Count > 0

        Exit Sub
ErrorHandler:
        errMsg(Err, "cmdSelectFiles_Click", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub

    ''' <summary>
    ''' Works like cmdCancel_Click but sets only m_UserCancel. It stands in for the cancel button
    ''' while an analysis-based export runs.
    ''' </summary>
    Private Sub cmdStopAnalysis_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStopAnalysis.Click
        On Error GoTo ErrorHandler

        ' cancel requested by user...
        If m_ConversionRunning Then
            Select Case MsgBox("Do you want to cancel the conversion?", MsgBoxStyle.YesNo)
                Case MsgBoxResult.Yes
                    m_UserCancel = True
                Case MsgBoxResult.No
            End Select
        Else
            Me.Close()
        End If

        Exit Sub
ErrorHandler:
        errMsg(Err, "cmdStopAnalysis_Click", MODULE_NAME, False, False)
    End Sub

    ''' <summary>
    ''' Relies on m_InputDataFileFormat from LoadForm. GLASS and CALSAZA lists are filled before any
    ''' format is selected, so GlassOptionChanged leaves the file names alone during setup.
    ''' </summary>
    Private Sub frmDataFilesCombine_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        OutputFile1TextBox.Text = String.Empty
        RISFileNameTextBox.Text = String.Empty
        ' Creates only the unused slot 0, so the file list starts empty.
        ReDim m_CombineDataFiles(0)

        ' set Glass options initial values.
        SetupGlassOptions()

        ' set calsaZa options initial values.
        SetupCALSAZAOptions()

        ' Each item pairs a display text with a format key; handlers read the key through
        ' SelectedItem.Value.
        cmbCombineFileFormat.DisplayMember = "Key"
        cmbCombineFileFormat.ValueMember = "Value"
        With cmbCombineFileFormat.Items
            Select Case m_InputDataFileFormat
                ' EARSS input offers only TESSy CSV.
                Case DataFileFormats.EARSS
                    Dim tesseEntry As New KeyValuePair(Of String, String)("TESSy (CSV)", DataFileFormats.TESSY_CSV)
                    .Add(tesseEntry)
                    Me.Text = ivDictTranslate("Convert EARSS data to EARS-Net data")
                Case DataFileFormats.CALNEVIO
                    Dim calnevioEntry As New KeyValuePair(Of String, String)(DataFileFormats.CALNEVIO, DataFileFormats.CALNEVIO)
                    Dim earssEntry As New KeyValuePair(Of String, String)(DataFileFormats.EARSS, DataFileFormats.EARSS)
                    Dim tesseEntry As New KeyValuePair(Of String, String)("TESSy (CSV)", DataFileFormats.TESSY_CSV)
                    Dim glassEntry As New KeyValuePair(Of String, String)(DataFileFormats.GLASS, DataFileFormats.GLASS)
                    Dim calsazaEntry As New KeyValuePair(Of String, String)(DataFileFormats.CALSAZA, DataFileFormats.CALSAZA)
                    Dim cdcEntry As New KeyValuePair(Of String, String)("CDC ELR - CALNEVIO", DataFileFormats.CDC_HL7_ELR_V251)

                    .Add(calnevioEntry)
                    .Add(earssEntry)
                    .Add(tesseEntry)
                    .Add(glassEntry)
                    .Add(calsazaEntry)
                    .Add(cdcEntry)
            End Select
        End With
        ' Setting the index raises SelectedIndexChanged, which sets up the panels for the first
        ' format.
        cmbCombineFileFormat.SelectedIndex = 0
        lblDataFileName.Text = String.Empty
        lblRecordCount.Text = String.Empty
        lblTESSyDataSource.Text = String.Empty
        txtTESSyDataSource.Text = String.Empty
        cmdCancel.Text = ivDictTranslate("E&xit")
        ' Combine stays disabled until files are selected or GLASS or CALSAZA is chosen.
        cmdMergeDataFiles.Enabled = False

        With txtTESSyDataSource
            ' The data source default depends on the laboratory's country code; a code not listed
            ' gets Surveillance.
            Select Case Laboratory.CountryCode
                Case "AUT" : .Text = "AT-EARSS"
                Case "BEL" : .Text = "BE-NSIH_AMR"
                Case "BGR" : .Text = "BG-AMR"
                Case "CYP" : .Text = "CY-EARSS"
                Case "CZE" : .Text = "CZ-EARS"
                Case "DEU" : .Text = "DE-ARS"
                Case "DNK" : .Text = "DK-AMR"
                Case "EST" : .Text = "EE-AMR"
                Case "ESP" : .Text = "ES-AMR"
                Case "FIN" : .Text = "FI-FINRES"
                Case "FRA" : .Text = "FR-ONERBA"
                Case "GRC" : .Text = "GR-AMR"
                Case "HUN" : .Text = "HU-ANTIBIOTIC_RESISTANCE"
                Case "HRV" : .Text = "HR-AMR"
                Case "IRL" : .Text = "IE-EARS-Net"
                Case "ISL" : .Text = "IS-AMR"
                Case "ITA" : .Text = "IT-ARISS"
                Case "LTU" : .Text = "LT-National_Laboratory"
                Case "LUX" : .Text = "LU-AMR"
                Case "LVA" : .Text = "LV-AMR"
                Case "MLT" : .Text = "MT-MDH-ICU"
                Case "NLD" : .Text = "NL-AMR"
                Case "NOR" : .Text = "NO-NORM"
                Case "POL" : .Text = "PL-AMR"
                Case "PRT" : .Text = "PT-AMR"
                Case "ROU" : .Text = "RO-RNSSy"
                Case "SWE" : .Text = "SE-SMI-AMR"
                Case "SVN" : .Text = "SI-AMR"
                Case "GBR", "GRB" : .Text = "UK-AMR"
                Case Else : .Text = "Surveillance"
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Fills the GLASS year list and the five data sets. With current year Y, the list runs from
    ''' Y-50 to Y+5, 56 entries, and Y-1 is selected.
    ''' </summary>
    Private Sub SetupGlassOptions()
        Dim jCurrentDate = DateTime.Now

        DataYear.Items.Clear()
        Const yearBack As Integer = -50
        Const yearForward As Integer = 5
        Const threshold As Integer = -1

        For y = jCurrentDate.AddYears(yearBack).Year To jCurrentDate.AddYears(yearForward).Year
            DataYear.Items.Add(y)
        Next

        DataYear.SelectedItem = jCurrentDate.AddYears(threshold).Year


        GLASSDataSet.Items.Clear()
        For x As Integer = 1 To 5
            ' Items read Data set 1 to Data set 5 in the user's language; the selected index later
            ' becomes the DS tag.
            GLASSDataSet.Items.Add($"{ivDictTranslate("Data set")} {x}")
        Next
        GLASSDataSet.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Binds the month and year lists to small tables of display text and numeric value and
    ''' preselects the previous month, so in January this selects December of the previous year.
    ''' </summary>
    Private Sub SetupCALSAZAOptions()
        Dim jCurrentDate = DateTime.Now
        Dim templateDate = jCurrentDate.AddMonths(-1)

        CALSAZA_Month.Items.Clear()

        ' Create ComboBox values for month
        ' First, create DataTable
        Dim calsazaDataTable As New DataTable

        ' Add columns to DataTable
        calsazaDataTable.Columns.Add(New DataColumn("Text"))
        ' The untyped columns hold strings, so ExtractDateFromCALSAZAOptions converts the selected
        ' values with CType.
        calsazaDataTable.Columns.Add(New DataColumn("Value"))

        ' Iterate over months. We use 2015 only as a reference year
        For mn As Integer = 1 To 12
            ' Any year would do here, since only the localized name of the month is used.
            Dim dt As New DateTime(2015, mn, 1)
            calsazaDataTable.Rows.Add(dt.ToString("MMMM", UserCulture), mn)
        Next

        ' Set the combo box and add the DataTable as its source
        CALSAZA_Month.DataSource = calsazaDataTable
        CALSAZA_Month.DisplayMember = "Text"
        CALSAZA_Month.ValueMember = "Value"
        CALSAZA_Month.SelectedValue = templateDate.Month


        CALSAZA_Year.Items.Clear()

        ' Create DataSource for year; then, clear the ComboBox and add
        ' DataSource to it
        Dim calsazaYearDataTable As New DataTable
        calsazaYearDataTable.Columns.Add("Text")
        calsazaYearDataTable.Columns.Add("Value")

        ' With current year Y, the years run from Y-50 to Y+2, 53 entries.
        For yr As Integer = -50 To 2
            Dim nDate As New DateTime(jCurrentDate.AddYears(yr).Year, 1, 1)
            calsazaYearDataTable.Rows.Add(nDate.ToString("yyyy"), nDate.Year)
        Next

        CALSAZA_Year.DataSource = calsazaYearDataTable
        CALSAZA_Year.DisplayMember = "Text"
        CALSAZA_Year.ValueMember = "Value"
        CALSAZA_Year.SelectedValue = templateDate.Year

    End Sub

    ''' <summary>
    ''' Builds the first day of the selected month and year from the combo values.
    ''' </summary>
    Private Function ExtractDateFromCALSAZAOptions() As DateTime
        'retrieve month and year from CALSAZA options
        Dim value As New DateTime(CType(CALSAZA_Year.SelectedValue, Integer), CType(CALSAZA_Month.SelectedValue, Integer), 1)
        Return value
    End Function

    Private Function GetDefaultRisFileName() As String
        ' The name joins the output folder, the country code, the selected year and the DS tag,
        ' giving a name such as GLASS-code-year-DS1-RIS.txt.
        Return IO.Path.GetFullPath($"{g_ApplicationOutputPathCurrent}GLASS-{Laboratory.CountryCode}-{DataYear.SelectedItem}-DS{GLASSDataSet.SelectedIndex + 1}-RIS.txt")
    End Function

    Private Function GetDefaultSampleFileName() As String
        Return IO.Path.GetFullPath($"{g_ApplicationOutputPathCurrent}GLASS-{Laboratory.CountryCode}-{DataYear.SelectedItem}-DS{GLASSDataSet.SelectedIndex + 1}-Sample.txt")
    End Function

    ''' <summary>
    ''' Each save dialog here starts in the current output folder, offers text files and asks before
    ''' overwriting. Callers adjust the filter and file name and dispose the dialog with Using.
    ''' </summary>
    Private Function GenerateDefaultSaveFileDialog() As SaveFileDialog
        Dim dialog As New SaveFileDialog

        With dialog
            .DefaultExt = ".txt"
            .Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
            .OverwritePrompt = True
            .ValidateNames = True
            .InitialDirectory = g_ApplicationOutputPathCurrent
        End With

        Return dialog
    End Function

    ''' <summary>
    ''' Templates are gathered only from enabled panels, so a checked box in a disabled panel is
    ''' ignored.
    ''' </summary>
    Private Function GetSelectedMacros() As List(Of String)
        Dim collection As New List(Of String)

        With collection
            'Add RIS shortcodes.
            If RISPanel.Enabled Then
                If RIS_Blood.Checked Then .Add(MacroTemplates.GLASS_RIS_Blood)
                If RIS_Genital.Checked Then .Add(MacroTemplates.GLASS_RIS_Genital)
                If RIS_Stool.Checked Then .Add(MacroTemplates.GLASS_RIS_Stool)
                If RIS_Urine.Checked Then .Add(MacroTemplates.GLASS_RIS_Urine)
            End If

            'Add Samples shortcodes
            If SamplesPanel.Enabled Then
                If SampleBlood.Checked Then .Add(MacroTemplates.GLASS_Samples_Blood)
                If SampleGenital.Checked Then .Add(MacroTemplates.GLASS_Samples_Genital)
                If SampleStool.Checked Then .Add(MacroTemplates.GLASS_Samples_Stool)
                If SampleUrine.Checked Then .Add(MacroTemplates.GLASS_Samples_Urine)
            End If
        End With

        Return collection
    End Function

    Private Function GetSelectedYear() As Integer
        ' The items are boxed Integers added in SetupGlassOptions, so DirectCast unboxes them.
        Return DirectCast(DataYear.SelectedItem, Integer)
    End Function

    ''' <summary>
    ''' Returns False when no macros are chosen. Each enabled panel needs at least one of its own
    ''' macros and a non-empty file name. For example, RIS enabled with Blood checked and a RIS file
    ''' given, with Samples disabled, is valid; Samples enabled with nothing checked fails.
    ''' </summary>
    Private Function CheckGlassOptionValidity()
        If glassSelectedMacroList IsNot Nothing AndAlso glassSelectedMacroList.Count > 0 Then
            Dim isValid As Boolean = False
            'check risk factors options.
            If RISPanel.Enabled Then
                If glassSelectedMacroList.Exists(Function(m) m = MacroTemplates.GLASS_RIS_Blood OrElse m = MacroTemplates.GLASS_RIS_Genital OrElse m = MacroTemplates.GLASS_RIS_Stool OrElse m = MacroTemplates.GLASS_RIS_Urine) Then
                    If String.IsNullOrEmpty(glassRisFile) Then Return False
                    isValid = True
                Else
                    Return False
                End If
            End If

            'check samples options.
            If SamplesPanel.Enabled Then
                If glassSelectedMacroList.Exists(Function(m) m = MacroTemplates.GLASS_Samples_Blood OrElse m = MacroTemplates.GLASS_Samples_Genital OrElse m = MacroTemplates.GLASS_Samples_Stool OrElse m = MacroTemplates.GLASS_Samples_Urine) Then
                    If String.IsNullOrEmpty(glassSampleFile) Then Return False
                    isValid = True
                Else
                    Return False
                End If
            End If

            Return isValid
        End If

        Return False
    End Function

    ''' <summary>
    ''' Keeps the default file names in step with the year and data set, but only while GLASS is the
    ''' selected format. Names typed by the user are replaced.
    ''' </summary>
    Private Sub GlassOptionChanged(s As Object, e As EventArgs) Handles DataYear.SelectedValueChanged, GLASSDataSet.SelectedValueChanged

        Dim TESSyFormats As KeyValuePair(Of String, String) = cmbCombineFileFormat.SelectedItem
        If TESSyFormats.Value = DataFileFormats.GLASS Then
            RISFileNameTextBox.Text = GetDefaultRisFileName()
            SamplesFileNameTextBox.Text = GetDefaultSampleFileName()
        End If
    End Sub

    ''' <summary>
    ''' Handles this form's own ReportProgress event, raised by the merge loops.
    ''' </summary>
    Private Sub HandleProgress(ByVal progressCount As Long) Handles Me.ReportProgress
        lblRecordCount.Text = $"{ivDictTranslate("Number of isolates")} = {progressCount}"
    End Sub

    ''' <summary>
    ''' Handler for the analysis module's progress event attached in LoadForm. It tells the analysis
    ''' phase apart from file reading, then shows the count the same way HandleProgress does.
    ''' </summary>
    Private Sub HandleAnalysisProgress(ByVal analyzingData As Boolean, ByVal fileName As String, ByVal progressCount As Long)
        If analyzingData Then
            lblDataFileName.Text = ivDictTranslate("Analysis in progress")
        Else
            lblDataFileName.Text = $"{ivDictTranslate("Reading file")} '{fileName}'"
        End If
        Me.HandleProgress(progressCount)
    End Sub
End Class
End Namespace
