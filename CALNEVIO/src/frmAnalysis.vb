' Runs the data-analysis window: it gathers the study type, organisms, data files, isolate
' criteria and output destination into shared global settings, shows them in list boxes, and
' starts or cancels the analysis. Each button opens a modal dialog that edits the globals, and
' afterwards the matching Display routine rebuilds its list from those globals. Changes of study
' or destination go through FinishAnalysisTypeSetup and AdjustExportFileBoxes, which keep the
' export-file boxes and counts consistent. Start validates the settings in a fixed order before
' calling BeginAnalysis, and the stop button only raises the shared g_CancelAnalysis flag.
' Progress arrives through the ReportProgress event, which is subscribed on load and removed when
' the form closes.
Option Explicit On
Option Strict Off

#Region "Imports Statements"

Imports System.Globalization.CultureInfo
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports System.IO
Imports ADODB

#End Region

Namespace CALNEVIO
Friend Class frmAnalysis
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    ''' <summary>
    ''' Passed to errMsg by every handler so reported errors name this form.
    ''' </summary>
    Private Const MODULE_NAME As String = "frmAnalysis"
    ''' <summary>
    ''' Default folder for the data-file browser; the browser dialog receives it and hands it back,
    ''' so the last folder used is kept between browses.
    ''' </summary>
    Private m_DefaultDataFilePath As String
    ''' <summary>
    ''' Macro path and name are passed into the macro dialog and read back after it closes, so the
    ''' previous choice is offered again the next time.
    ''' </summary>
    Private m_MacroFilePath As String
    Private m_MacroFileName As String
    ''' <summary>
    ''' Set True on load and cleared after the first BeginAnalysis call, so only the first run in
    ''' this window's lifetime is flagged as the first.
    ''' </summary>
    Private m_FirstAnalysisOfSession As Boolean

#End Region

#Region "Form Load and Resize Events"


    ''' <summary>
    ''' Listens for progress from the analysis routines; the matching RemoveHandler in FormClosed
    ''' stops the module event from holding a closed form.
    ''' </summary>
    Private Sub LoadHandler(ByVal s As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Subscribe to the ReportProgress event
        AddHandler modAnalysisRoutines.ReportProgress, AddressOf HandleProgress
    End Sub

    ''' <summary>
    ''' Derives how many export files the current study writes and shows, hides or relabels the
    ''' file-name boxes to match. It is called after the study or the destination changes.
    ''' </summary>
    Private Sub AdjustExportFileBoxes()

        ' Only export to a file needs file names; screen and printer output fall through and set
        ' the count to zero.
        If g_Analysis.OutputChoice = AnalysisOutputChoices.OutputToExportFile Then
            Me.picExportFilenames.Visible = True
            Select Case g_Analysis.Study
                Case AnalysisTypes.OrganismProfile
                    ' Profile option 3 means listing plus summary, and each of them goes to its
                    ' own file.
                    If g_Analysis.ProfileListingAndSummaryOption = 3 Then
                        ' Listing and summarizing
                        g_AnalysisExportFiles.NumExportFiles = 2
                    Else
                        g_AnalysisExportFiles.NumExportFiles = 1
                    End If
                Case AnalysisTypes.RestrictedIsolates
                    If g_Analysis.MultiSuscAndRis Then
                        ' Separate output files are always needed for two different file formats
                        g_AnalysisExportFiles.NumExportFiles = 2
                    Else
                        g_AnalysisExportFiles.NumExportFiles = 1
                    End If
                Case AnalysisTypes.SelectiveReporting
                    ' A line listing with a summary is written as two outputs, so two names are
                    ' needed.
                    If g_Analysis.LineListingAndSummary Then
                        g_AnalysisExportFiles.NumExportFiles = 2
                    Else
                        g_AnalysisExportFiles.NumExportFiles = 1
                    End If
                Case Else
                    g_AnalysisExportFiles.NumExportFiles = 1
            End Select

            With Me.txtFirstExportFile
                ' Cluster detection uses a fixed file name set in FinishAnalysisTypeSetup, so the
                ' box is greyed to the parent's colour and cannot be edited.
                If g_Analysis.Study = AnalysisTypes.ClusterDetection Then
                    .Enabled = False
                    .BackColor = Me.txtFirstExportFile.Parent.BackColor
                Else
                    .Enabled = True
                    .BackColor = System.Drawing.SystemColors.Window
                End If
            End With

            Dim i As Integer
            ' Combo index k shows g_OutputFormats(k+1), because the formats are 1-based while the
            ' combo is 0-based. Assigning SelectedIndex raises SelectedIndexChanged only when the
            ' index changes, and that handler calls back into this method with the index already
            ' matching.
            For i = 1 To UBound(g_OutputFormats)
                If g_AnalysisExportFiles.OutputFileFormat = g_OutputFormats(i).Name Then
                    Me.cmbOutputDestinations.SelectedIndex = i - 1
                    Exit For
                End If
            Next i

        Else
            g_AnalysisExportFiles.NumExportFiles = 0
        End If

        ' Define the labels for the export files
        Select Case g_AnalysisExportFiles.NumExportFiles
            ' Zero files: the whole file-name panel is hidden.
            Case 0
                Me.picExportFilenames.Visible = False
            ' One file gets a plain "File name" label and the second box is hidden. Two files
            ' relabel the first box "File 1" and show the second.
            Case 1
                Me.lblFirstExportFile.Text = ivDictTranslate("&File name")
                Me.lblSecondExportFile.Visible = False
                Me.txtSecondExportFile.Visible = False
            Case 2
                Me.lblFirstExportFile.Text = ivDictTranslate("File &1")
                Me.lblSecondExportFile.Visible = True
                Me.txtSecondExportFile.Visible = True
        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds the data-file list from g_AnalysisFiles, which is 1-based with slot 0 unused, so an
    ''' upper bound of 0 means no files.
    ''' </summary>
    Private Sub DisplayDataFileSelections()

        Dim i As Integer

        Me.lstAnalysisFiles.Items.Clear()
        ' Each item is a pair of display name and file name, and DisplayMember "Key" makes the
        ' list show the display name.
        lstAnalysisFiles.DisplayMember = "Key"

        For i = 1 To UBound(g_AnalysisFiles)
            Dim currFile As New KeyValuePair(Of String, String)(g_AnalysisFiles(i).DisplayName, g_AnalysisFiles(i).FileName)
            Me.lstAnalysisFiles.Items.Add(currFile)
        Next i

        ' The label marks that each file will be analysed separately.
        Me.lblSeparateAnalyses.Visible = g_Analysis.SeparateFileUser

    End Sub

    ''' <summary>
    ''' Lists both the field criteria and the antibiotic criteria in one box, one line each, in the
    ''' form "Description:   value", followed by the exclude label when the criterion removes
    ''' isolates.
    ''' </summary>
    Private Sub DisplayIsolateSelections()

        Dim i As Integer
        Dim itemString As String

        Me.lstIsolatesCriteria.Items.Clear()

        For i = 1 To UBound(g_Criteria)
            With g_Criteria(i)
                ' Hospital day is a criterion type, not an index into g_LabDataFields, so it gets
                ' a fixed label.
                If .VariableFieldNumber <> CriteriaVariableType.HospitalDay Then
                    itemString = ivDictTranslate(g_LabDataFields(.VariableFieldNumber).Description) & ":   "
                Else
                    itemString = ivDictTranslate("Hospital day") & ":   "
                End If
                itemString = itemString & .DisplayText
                If .ExcludeIsolate Then
                    ' Entry 1 of g_IncludeExclude is used as the exclude label.
                    itemString = itemString & "  (" & ivDictTranslate(g_IncludeExclude(1)) & ")"
                End If
                Me.lstIsolatesCriteria.Items.Add(itemString)
            End With
        Next i

        ' Drug criteria are labelled with the antibiotic's full drug code and not a field
        ' description.
        For i = 1 To UBound(g_DrugCriteria)
            With g_DrugCriteria(i)
                itemString = g_LabDrugs(.AntibioticNumber).DrugCodeComplete & ":   "
                itemString = itemString & .DisplayText
                If .ExcludeIsolate Then
                    itemString = itemString & "  (" & ivDictTranslate(g_IncludeExclude(1)) & ")"
                End If
                Me.lstIsolatesCriteria.Items.Add(itemString)
            End With
        Next i

    End Sub

    ''' <summary>
    ''' Shows each chosen organism as its code and translated name, separated by a tab character.
    ''' </summary>
    Private Sub DisplayOrganismSelections()

        Dim i As Integer

        Me.lstAnalysisOrganisms.Items.Clear()

        For i = 1 To UBound(g_AnalysisOrganisms)
            Me.lstAnalysisOrganisms.Items.Add(g_AnalysisOrganisms(i).Code & Chr(9) & ivOrganismDictTranslate(g_AnalysisOrganisms(i).Name))
        Next i

        Me.lblGroupOrganismsUser.Visible = g_Analysis.GroupOrganismsUser

    End Sub

    ''' <summary>
    ''' Sets the destination combo to match g_Analysis.OutputChoice, for example after a macro has
    ''' changed the settings. Index 0 is screen and index 1 is printer; export formats start at
    ''' index 2.
    ''' </summary>
    Private Sub DisplayOutputDestination()

        Dim i As Integer
        Dim TheFileFormat As Boolean

        With Me.cmbOutputDestinations
            Select Case g_Analysis.OutputChoice
                Case AnalysisOutputChoices.OutputToPrinter
                    .SelectedIndex = 1
                Case AnalysisOutputChoices.OutputToExportFile
                    ' Selects the combo entry whose format name matches the stored export format,
                    ' using the same i-1 offset as AdjustExportFileBoxes.
                    For i = 1 To UBound(g_OutputFormats)
                        If g_AnalysisExportFiles.OutputFileFormat = g_OutputFormats(i).Name Then
                            TheFileFormat = True
                            Me.cmbOutputDestinations.SelectedIndex = i - 1
                            Exit For
                        End If
                    Next i
                    If Not TheFileFormat Then
                        ' With no matching format, the first export entry (index 2) is selected.
                        .SelectedIndex = 2
                    End If
                Case AnalysisOutputChoices.OutputToScreen
                    .SelectedIndex = 0
            End Select
        End With

    End Sub

#End Region

#Region "Analysis Parameters"

    ''' <summary>
    ''' Applies the consequences of a study choice. ThePreviousAnalysis is the study that was active
    ''' before the change, so that leaving cluster detection can undo the fixed settings it imposed.
    ''' It ends by refreshing the study list and the export boxes.
    ''' </summary>
    Private Sub FinishAnalysisTypeSetup(ByRef ThePreviousAnalysis As Integer)

        On Error GoTo errHandler

        ' Cluster detection always runs on every organism with no criteria and writes one export
        ' file. Those globals are overwritten here and the destination controls are hidden.
        If g_Analysis.Study = AnalysisTypes.ClusterDetection Then

            ' A single pseudo-organism "ALL" with TypeValue -1 replaces whatever list was there.
            ReDim g_AnalysisOrganisms(1)
            With g_AnalysisOrganisms(1)
                .Code = "ALL"
                .Name = ivDictTranslate("All organisms")
                .GenusCode = String.Empty
                .GenusName = String.Empty
                .Group = String.Empty
                .TypeValue = -1
            End With
            Me.lstAnalysisOrganisms.Items.Clear()
            Me.lstAnalysisOrganisms.Items.Add(g_AnalysisOrganisms(1).Code & Chr(9) & ivOrganismDictTranslate(g_AnalysisOrganisms(1).Name))

            ' ReDim to 0 leaves only the unused slot 0, which empties the 1-based criteria arrays.
            ReDim g_Criteria(0)
            ReDim g_DrugCriteria(0)
            ReDim g_DrugCriteriaAbridged(0)
            ' Don't ask for criteria, since any criteria would come from the output of that analysis
            Me.lstIsolatesCriteria.Items.Clear()
            g_Analysis.ExcludeQC = True
            g_Analysis.ExcludeScreening = True

            g_Analysis.OutputChoice = AnalysisOutputChoices.OutputToExportFile

            With g_AnalysisExportFiles
                .NumExportFiles = 1
                .FirstExportFilePath = g_ApplicationPath
                ' The file name is "BacTrack." followed by the laboratory code in lower case,
                ' written to the application folder.
                .FirstExportFileName = "BacTrack." & LCase(Laboratory.LaboratoryCode)
                .SecondExportFilePath = String.Empty
                .SecondExportFileName = String.Empty
            End With
            Me.cmbOutputDestinations.Visible = False
            Me.lblOutputDestinations.Visible = False

        Else

            Me.cmbOutputDestinations.Visible = True
            Me.lblOutputDestinations.Visible = True

            ' Coming back from cluster detection, its forced export is reset to screen output and
            ' its fixed file names are cleared, so they do not carry into the new study.
            If ThePreviousAnalysis = AnalysisTypes.ClusterDetection Then
                Me.cmbOutputDestinations.SelectedIndex = 0
                g_Analysis.OutputChoice = AnalysisOutputChoices.OutputToScreen
                With g_AnalysisExportFiles
                    Me.txtFirstExportFile.Text = String.Empty
                    .FirstExportFileName = String.Empty
                    .FirstExportFilePath = String.Empty
                    Me.txtSecondExportFile.Text = String.Empty
                    .SecondExportFileName = String.Empty
                    .SecondExportFilePath = String.Empty
                End With
            End If

        End If

        With g_AnalysisExportFiles

            If Not .FirstExportFileName = String.Empty Then
                ' The folder is left out of the box when it equals the current output folder
                ' (compared ignoring case). For example, a path of "C:\OUT\" with a current output
                ' path of "c:\out\" shows only the file name.
                Me.txtFirstExportFile.Text = IIf(UCase(.FirstExportFilePath) = UCase(g_ApplicationOutputPathCurrent), String.Empty, .FirstExportFilePath) & .FirstExportFileName
            Else
                Me.txtFirstExportFile.Text = String.Empty
            End If

            If Not .SecondExportFilePath = String.Empty Then
                Me.txtSecondExportFile.Text = IIf(UCase(.SecondExportFilePath) = UCase(g_ApplicationOutputPathCurrent), String.Empty, .SecondExportFilePath) & .SecondExportFileName
            Else
                Me.txtSecondExportFile.Text = String.Empty
            End If

        End With

        Call DisplayAnalysisSelection()
        Call AdjustExportFileBoxes()

        Exit Sub

errHandler:
        errMsg(Err, " FinishAnalysisTypeSetup", MODULE_NAME, False, False)

    End Sub

#End Region

#Region "Screen Control Click Events"

    ''' <summary>
    ''' Maps the combo position back to an output choice. Position 0 is screen and 1 is printer,
    ''' each with no file format. Any other position k is an export whose format is
    ''' g_OutputFormats(k+1).Name, so position 2 is the first export format.
    ''' </summary>
    Private Sub cmbOutputDestinations_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmbOutputDestinations.SelectedIndexChanged

        On Error GoTo errHandler

        Select Case cmbOutputDestinations.SelectedIndex
            Case 0
                g_Analysis.OutputChoice = AnalysisOutputChoices.OutputToScreen
                g_AnalysisExportFiles.OutputFileFormat = String.Empty
            Case 1
                g_Analysis.OutputChoice = AnalysisOutputChoices.OutputToPrinter
                g_AnalysisExportFiles.OutputFileFormat = String.Empty
            Case Else
                g_Analysis.OutputChoice = AnalysisOutputChoices.OutputToExportFile
                g_AnalysisExportFiles.OutputFileFormat = g_OutputFormats(cmbOutputDestinations.SelectedIndex + 1).Name
        End Select

        ' Recomputes the export-file count and boxes for the new destination.
        Call AdjustExportFileBoxes()

        Exit Sub

errHandler:
        errMsg(Err, "cmbOutputDestinations_Click", MODULE_NAME, False, False)

    End Sub

    ''' <summary>
    ''' The browse dialog receives the current file list and default folder and hands back the
    ''' edited list and folder after closing. The list box is then rebuilt from g_AnalysisFiles.
    ''' </summary>
    Private Sub cmdAnalysisFiles_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdAnalysisFiles.Click

        On Error GoTo errHandler

        Using analysisFilesForm As New frmBrowseFiles()

            analysisFilesForm.LoadBrowseFiles("ANALYSIS", DataFileFormats.CALNEVIO, g_AnalysisFiles, m_DefaultDataFilePath)
            FormHelper.ShowModalChild(Me, analysisFilesForm)
            analysisFilesForm.RetrieveFormOptions(g_AnalysisFiles, m_DefaultDataFilePath)

        End Using

        Call DisplayDataFileSelections()

        Exit Sub

errHandler:
        errMsg(Err, "cmdAnalysisFiles_Click", MODULE_NAME, False, False)

    End Sub

    Private Sub cmdAnalysisOrganisms_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdAnalysisOrganisms.Click

        Try
            ' The organism dialog is given this form's position. After it closes, the list is
            ' rebuilt from g_AnalysisOrganisms. Errors here are shown in a message box rather than
            ' through errMsg.
            Using browseOrganisms As New frmBrowseOrganisms()

                browseOrganisms.GetOrganisms(Me.Top, Me.Left)
                FormHelper.ShowModalChild(Me, browseOrganisms)

            End Using

            Me.DisplayOrganismSelections()
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message.ToString & System.Environment.NewLine & "Source:  " & ex.Source.ToString)
            Exit Sub
        End Try
    End Sub

    Private Sub cmdAnalysisType_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdAnalysisType.Click

        On Error GoTo errHandler

        Dim previousAnalysis As Integer

        ' The study is captured before the dialog can change it, because FinishAnalysisTypeSetup
        ' needs the old value to detect leaving cluster detection.
        previousAnalysis = g_Analysis.Study

        Using analysisTypeForm As New frmAnalysisSelect()

            FormHelper.ShowModalChild(Me, analysisTypeForm)

        End Using

        Call FinishAnalysisTypeSetup(previousAnalysis)

        Exit Sub

errHandler:
        errMsg(Err, "cmdAnalysisType_Click", MODULE_NAME, False, False)
        Exit Sub
        Resume

    End Sub

    ''' <summary>
    ''' Fills the study box with one line naming the study and then study-specific detail lines. A
    ''' study of 0 means none chosen, and the box is left empty.
    ''' </summary>
    Private Sub DisplayAnalysisSelection()

        Dim i As Integer
        Dim AnalysisSelection As String
        Dim useShortDescription As Boolean

        ' Get a short description of the analysis
        useShortDescription = True
        Call GetAnalysisDescription(useShortDescription)

        With Me.lstAnalysisType

            .Items.Clear()
            If g_Analysis.Study > 0 Then

                .Items.Add(ivDictTranslate("Study") & " = " & ivDictTranslate(GetAnalysisDescription(True)))

                Select Case g_Analysis.Study

                    ' These studies list their antibiotics, either as "All antibiotics" or as a
                    ' comma-separated list of drug display codes.
                    Case AnalysisTypes.Histograms, AnalysisTypes.TimeTrends, AnalysisTypes.RestrictedIsolates, AnalysisTypes.IsolateListing

                        If g_Analysis.AllAntibiotics Then

                            .Items.Add(ivDictTranslate("All antibiotics"))

                        Else

                            AnalysisSelection = ivDictTranslate("Antibiotics") & " = "
                            ' A separator is added after every entry except the last. For example,
                            ' three antibiotics give "Antibiotics = A, B, C".
                            For i = 1 To UBound(g_Analysis.HistogramAntibiotics)
                                AnalysisSelection = AnalysisSelection & g_LabDrugs(g_Analysis.HistogramAntibiotics(i)).DrugCodeDisplay
                                If i <> UBound(g_Analysis.HistogramAntibiotics) Then
                                    AnalysisSelection = AnalysisSelection & ", "
                                End If
                            Next i
                            .Items.Add(AnalysisSelection)

                        End If

                    ' Two-axis studies show the drug and short test-method text for each axis.
                    Case AnalysisTypes.RisVsConventional, AnalysisTypes.CompareTwoGroups
                        .Items.Add(ivDictTranslate("X-Axis") & " = " & g_LabDrugs(g_Analysis.XAxisAntibioticNum).DrugName & " (" & g_TestMethodTextShort(g_LabDrugs(g_Analysis.XAxisAntibioticNum).TestMethod) & ")")
                        .Items.Add(ivDictTranslate("Y-Axis") & " = " & g_LabDrugs(g_Analysis.YAxisAntibioticNum).DrugName & " (" & g_TestMethodTextShort(g_LabDrugs(g_Analysis.YAxisAntibioticNum).TestMethod) & ")")

                    Case AnalysisTypes.OrganismProfile

                        ' Profile selection 0 means the profile antibiotics are chosen
                        ' automatically; any other value indexes g_ProfileNames.
                        If g_Analysis.ProfileSelectionNumber = 0 Then
                            .Items.Add(ivDictTranslate("Profile antibiotics") & " = " & ivDictTranslate("Automatic"))
                        Else
                            .Items.Add(ivDictTranslate("Profile antibiotics") & " = " & ivOrganismDictTranslate(g_ProfileNames(g_Analysis.ProfileSelectionNumber)))
                        End If

                    Case AnalysisTypes.SelectiveReporting, AnalysisTypes.PotentiallySpuriousSIR
                        ' Rows and columns apply to selective reporting only when it has a listing
                        ' with a summary, and always apply to potentially spurious results.
                        If (g_Analysis.Study = AnalysisTypes.SelectiveReporting And g_Analysis.LineListingAndSummary) Or g_Analysis.Study = AnalysisTypes.PotentiallySpuriousSIR Then
                            With g_Analysis
                                AnalysisSelection = ivDictTranslate("Rows") & " = "
                                AnalysisSelection += ivFieldDictTranslate(g_LabDataFields(.ListingSummaryRowVariable1).Description)
                                ' The second and third row variables are optional, and a value of
                                ' 0 or less means unused. For example, fields A and B give "Rows =
                                ' A + B".
                                If .ListingSummaryRowVariable2 > 0 Then
                                    AnalysisSelection += " + " & ivFieldDictTranslate(g_LabDataFields(.ListingSummaryRowVariable2).Description)
                                End If
                                If .ListingSummaryRowVariable3 > 0 Then
                                    AnalysisSelection += " + " & ivFieldDictTranslate(g_LabDataFields(.ListingSummaryRowVariable3).Description)
                                End If
                                Me.lstAnalysisType.Items.Add(AnalysisSelection)
                            End With
                            .Items.Add(ivDictTranslate("Columns") & " = " & ivFieldDictTranslate(g_LabDataFields(g_Analysis.ListingSummaryColumnVariable).Description))

                        End If

                End Select

            End If

        End With

    End Sub

#End Region

#Region "Analysis Menu"

#Region "Screen Control Click Events"

    ''' <summary>
    ''' Runs while the form is closing, before FormClosed, and removes the temporary analysis files.
    ''' </summary>
    Private Sub CleanupTempFilesOnExit(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closing

        FileHelper.CleanUpTemporaryAnalysisFiles()


    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdClose.Click
        Me.Close()

    End Sub
#End Region

    ''' <summary>
    ''' Opens the options dialog after it loads the current analysis options.
    ''' </summary>
    Private Sub cmdAnalysisOptions_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdAnalysisOptions.Click

        On Error GoTo errHandler

        Using analysisOptionsForm As New frmAnalysisOptions()

            analysisOptionsForm.GetAnalysisOptions()
            FormHelper.ShowModalChild(Me, analysisOptionsForm)

        End Using

        Exit Sub

errHandler:
        errMsg(Err, "cmdAnalysisOptions_Click", MODULE_NAME, False, False)

    End Sub

    ''' <summary>
    ''' The criteria dialog needs the lab field descriptions as parallel arrays, so
    ''' PutDataFieldInfoInArrays fills them from g_LabDataFields. The arrays start with one element
    ''' and are filled by that call.
    ''' </summary>
    Private Sub cmdIsolatesSelective_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdIsolatesSelective.Click

        On Error GoTo errHandler

        Dim columnNames(0) As String
        Dim fieldNames(0) As String
        Dim fieldValueTypes(0) As Integer
        Dim tableNames(0) As String

        PutDataFieldInfoInArrays(g_LabDataFields, columnNames, fieldNames, fieldValueTypes, tableNames)

        Using acceptCriteria As New frmCriteriaList()

            acceptCriteria.GetIsolateCriteria(columnNames, fieldNames, fieldValueTypes, tableNames)
            FormHelper.ShowModalChild(Me, acceptCriteria)

        End Using

        ' The abridged drug criteria are rebuilt from the full list after every edit, so the two
        ' stay in step before anything is displayed.
        Call ParseDrugCriteriaAbridged(g_DrugCriteria, g_DrugCriteriaAbridged)
        Call DisplayIsolateSelections()

        Exit Sub

errHandler:
        errMsg(Err, "cmdIsolatesSelective_Click", MODULE_NAME, False, False)

    End Sub

    Private Sub cmdOnePerPatient_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdOnePerPatient.Click

        ' A Static flag blocks a second click while the dialog is still open. It is cleared on
        ' both the normal and the error path through exitHandler.
        Static cmdOnePerPatientBusy As Boolean

        If cmdOnePerPatientBusy Then Exit Sub
        cmdOnePerPatientBusy = True

        On Error GoTo errHandler

        Using uniquePatient As New frmOnePerPatient()

            FormHelper.ShowModalChild(Me, uniquePatient)

        End Using

exitHandler:
        cmdOnePerPatientBusy = False
        Exit Sub

errHandler:
        errMsg(Err, "cmdOnePerPatient_Click", MODULE_NAME, False, False)
        Resume exitHandler
        Resume

    End Sub

#End Region

#Region "Run Macro"

    ''' <summary>
    ''' Lets the user pick and run a saved macro. When a macro has run, every display is rebuilt
    ''' from the globals so the screen shows the settings as they stand afterwards.
    ''' </summary>
    Private Sub cmdMacros_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdMacros.Click

        Static cmdMacrosBusy As Boolean

        ' Bounds of -1 make empty arrays, which are passed to ReadRunMacro together with an empty
        ' export-files object.
        Dim macroFiles(-1) As FileName
        Dim groupCriteria(-1) As Criteria
        Dim allExportFiles As New AnalysisExportFiles
        Dim runMacro As Boolean
        Dim previousAnalysis As Integer
        Dim htmlReport As Boolean

        If cmdMacrosBusy Then
            Exit Sub
        End If

        cmdMacrosBusy = True

        On Error GoTo errHandler

        ' Captured before the macro runs so FinishAnalysisTypeSetup can compare the old study with
        ' whatever study the globals hold afterwards.
        previousAnalysis = g_Analysis.Study

        Using macroMain As New CALNEVIO.frmMacroMain()

            ' runMacro is set by the dialog and read back by RetrieveFormOptions. Only a True
            ' value runs anything.
            macroMain.LoadMacroMain(runMacro, m_MacroFilePath, m_MacroFileName)

            FormHelper.ShowModalChild(Me, macroMain)

            macroMain.RetrieveFormOptions(runMacro, m_MacroFilePath, m_MacroFileName)

        End Using

        If runMacro Then

            ' The stop button is passed in so the macro run can use it, and the height of "W" in
            ' the default font is supplied as a text-height measure.
            Call ReadRunMacro("DATA_ANALYSIS", m_MacroFilePath, m_MacroFileName, False, "", "", Me.cmdStopAnalysis, TextHeight("W", DefaultFont), False, False, macroFiles, groupCriteria, 0, allExportFiles, htmlReport, -1)

            Me.Text = ivDictTranslate("Data analysis") & ":  " & Laboratory.LaboratoryName
            Call FinishAnalysisTypeSetup(previousAnalysis)
            Call DisplayOrganismSelections()
            Call DisplayDataFileSelections()
            ' The abridged drug criteria are rebuilt before the isolate list is redrawn, in the
            ' same order as after editing criteria by hand.
            Call ParseDrugCriteriaAbridged(g_DrugCriteria, g_DrugCriteriaAbridged)
            Call DisplayIsolateSelections()
            Call DisplayOutputDestination()
            Me.Refresh()

        End If

exitHandler:
        cmdMacrosBusy = False
        Exit Sub

errHandler:
        errMsg(Err, "cmdMacros", MODULE_NAME, False, False)
        Resume exitHandler
        Resume

    End Sub

#End Region

#Region "Start and Stop Analysis"

    ''' <summary>
    ''' Replaces the message-box text with a line break, a tab and "Number of isolates = n". For
    ''' example, a count of 250 shows "Number of isolates = 250" on the second line.
    ''' </summary>
    Private Sub HandleProgress(ByVal analyzingData As Boolean, ByVal fileName As String, ByVal progressCount As Long)
        Me.picMessageBox.Text = String.Format("{0}" & vbTab & "{1} = {2}", vbCrLf, ivDictTranslate("Number of isolates"), progressCount)
    End Sub

    ''' <summary>
    ''' Checks the settings in order: study chosen, organisms present, data files present, export
    ''' names valid and distinct, graph destinations allowed, and each data file valid. Only then
    ''' does it show the progress view and run the analysis. Every exit passes through exitHandler,
    ''' which restores the controls and clears the busy flag.
    ''' </summary>
    Private Sub cmdStartAnalysis_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdStartAnalysis.Click

        Static cmdStartAnalysisBusy As Boolean

        Dim warnAboutGraphicsOutput As Boolean
        Dim outputFileError As Boolean

        ' Just to avoid too frequently firing this event
        If cmdStartAnalysisBusy Then Exit Sub
        cmdStartAnalysisBusy = True

        On Error GoTo errHandler

        ' Each failed check puts focus on the control that fixes it, shows a message, and leaves
        ' through exitHandler.
        If g_Analysis.Study = 0 Then
            Me.cmdAnalysisType.Focus()
            MsgBox(ivDictTranslate("You have not entered an analysis to perform."), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
            GoTo exitHandler
        End If

        ' The global arrays are 1-based, so an upper bound of 0 means nothing has been chosen.
        If UBound(g_AnalysisOrganisms) = 0 Then
            Me.cmdAnalysisOrganisms.Focus()
            MsgBox(ivDictTranslate("You have not entered any organisms to analyze."), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
            GoTo exitHandler
        End If

        If UBound(g_AnalysisFiles) = 0 Then
            Me.cmdAnalysisFiles.Focus()
            MsgBox(ivDictTranslate("You have not entered any data files to analyze."), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
            GoTo exitHandler
        End If

        If g_Analysis.OutputChoice = AnalysisOutputChoices.OutputToExportFile Then
            If g_AnalysisExportFiles.FirstExportFileName = String.Empty Then
                MsgBox(ivDictTranslate("You have not indicated the name of the output file."), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                Me.txtFirstExportFile.Focus()
                GoTo exitHandler
            Else
                ' An existing output file must be confirmed for replacement, and declining cancels
                ' the start. outputFileError is set by FileExists when the check itself fails, and
                ' that also cancels.
                If FileExists(g_AnalysisExportFiles.FirstExportFilePath, g_AnalysisExportFiles.FirstExportFileName, True, outputFileError) Then
                    If Not ReplaceFile(g_AnalysisExportFiles.FirstExportFilePath, g_AnalysisExportFiles.FirstExportFileName, True) Then
                        GoTo exitHandler
                    End If
                End If
                If outputFileError Then GoTo exitHandler
            End If
            ' The second box is visible only when AdjustExportFileBoxes set two export files, so
            ' its visibility decides whether a second name is required.
            If Me.txtSecondExportFile.Visible Then
                If g_AnalysisExportFiles.SecondExportFileName = String.Empty Then
                    MsgBox(ivDictTranslate("You have not indicated the name of the second output file."), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                    Me.txtSecondExportFile.Focus()
                    GoTo exitHandler
                Else
                    If FileExists(g_AnalysisExportFiles.SecondExportFilePath, g_AnalysisExportFiles.SecondExportFileName, True, outputFileError) Then
                        If Not ReplaceFile(g_AnalysisExportFiles.SecondExportFilePath, g_AnalysisExportFiles.SecondExportFileName, True) Then
                            GoTo exitHandler
                        End If
                    End If
                    If outputFileError Then GoTo exitHandler
                    ' Both full paths are compared ignoring case, and identical paths stop the run
                    ' because one output would overwrite the other.
                    If Not UCase(g_AnalysisExportFiles.FirstExportFilePath & g_AnalysisExportFiles.FirstExportFileName) <> UCase(g_AnalysisExportFiles.SecondExportFilePath & g_AnalysisExportFiles.SecondExportFileName) Then
                        MsgBox(g_AnalysisExportFiles.FirstExportFilePath & g_AnalysisExportFiles.FirstExportFileName & vbCr & vbCr & ivDictTranslate("You cannot give the same name to both files."), MsgBoxStyle.OkOnly)
                        GoTo exitHandler
                    End If
                    Me.txtSecondExportFile.Text = g_AnalysisExportFiles.SecondExportFilePath & g_AnalysisExportFiles.SecondExportFileName
                End If
            End If
            ' The boxes are rewritten with the full path so the user sees exactly where output
            ' will go.
            Me.txtFirstExportFile.Text = g_AnalysisExportFiles.FirstExportFilePath & g_AnalysisExportFiles.FirstExportFileName
        End If

        If g_Analysis.OutputChoice = AnalysisOutputChoices.OutputToPrinter Or g_Analysis.OutputChoice = AnalysisOutputChoices.OutputToExportFile Then
            Select Case g_Analysis.Study
                Case AnalysisTypes.Histograms
                    If g_Analysis.RisShowGraphs Then
                        ' The graph page can only be printed or saved to a file
                        ' if the output destination is "screen"
                        If g_Analysis.OutputChoice = AnalysisOutputChoices.OutputToPrinter Or g_AnalysisExportFiles.OutputFileFormat <> DataFileFormats.Excel Then
                            warnAboutGraphicsOutput = True
                        End If
                    End If
                Case AnalysisTypes.RisVsConventional, AnalysisTypes.CompareTwoGroups
                    ' All information is printed on the chart; it is not written to the database
                    warnAboutGraphicsOutput = True
            End Select
            If warnAboutGraphicsOutput Then
                MsgBox(ivDictTranslate("At the present time, graphs must be viewed on the screen before printing or saving."), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information)
                ' After the warning the destination is switched to screen, which through the
                ' change handler also sets the output choice and hides the file boxes.
                Me.cmbOutputDestinations.SelectedIndex = 0
                GoTo exitHandler
            End If
        End If

        ' With separate analyses per file, exporting to a file only shows a notice, and the start
        ' continues.
        If g_Analysis.SeparateFileUser Then
            If g_Analysis.OutputChoice = AnalysisOutputChoices.OutputToExportFile Then
                MsgBox(ivDictTranslate("At the present time, it is not possible to export directly to a file if you choose the 'Separate analysis for each file' option.") & vbCr & vbCr & ivDictTranslate("Review the results on the screen first or run each analysis separately."), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information)
            End If
        End If

        ' The cancel flag is cleared before the file checks, and it is reused to leave the loop
        ' when an invalid data file is found.
        g_CancelAnalysis = False

        Dim i As Integer
        For i = 1 To UBound(g_AnalysisFiles)
            If Not CheckValidDataFile(g_AnalysisFiles(i).FilePath, g_AnalysisFiles(i).FileName, "") Then
                MsgBox(g_AnalysisFiles(i).FileName & ":  " & ivDictTranslate("This is not a valid CALNEVIO data file.") & "  " & ivDictTranslate("Please re-enter."), MsgBoxStyle.OkOnly)
                g_CancelAnalysis = True
                Exit For
            End If
        Next i
        If g_CancelAnalysis Then GoTo exitHandler

        ' Hides the settings frames and shows the stop button and progress box during the run.
        Call AnalysisInProgress(True)

        ' BeginAnalysis is called for every study except SaTScan, and only the first call in this
        ' window is told it is the first of the session.
        If g_Analysis.Study <> AnalysisTypes.SaTScan Then
            BeginAnalysis(Me.cmdStopAnalysis, 0, True, True, True, True, m_FirstAnalysisOfSession, False, Nothing)
            m_FirstAnalysisOfSession = False
        End If

exitHandler:
        Call AnalysisInProgress(False)
        cmdStartAnalysisBusy = False
        Exit Sub
errHandler:
        errMsg(Err, "cmdStartAnalysis_Click", MODULE_NAME, False, False)
        Resume exitHandler
        Resume

    End Sub

    ''' <summary>
    ''' Only raises the shared flag, which the running analysis reads through g_CancelAnalysis.
    ''' </summary>
    Private Sub cmdStopAnalysis_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdStopAnalysis.Click
        g_CancelAnalysis = True
    End Sub

#End Region

#Region "FORM LOAD AND UNLOAD"

    ''' <summary>
    ''' Fills the destination combo from g_OutputFormats, so combo positions line up with format
    ''' indexes minus one. It then resets the analysis globals and shows the idle layout.
    ''' </summary>
    Private Sub frmAnalysis_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        On Error GoTo errHandler

        Me.WindowState = FormWindowState.Normal

        Me.Text = ivDictTranslate("Data analysis") & ":  " & Laboratory.LaboratoryName

        Dim i As Integer

        For i = 1 To UBound(g_OutputFormats)
            Me.cmbOutputDestinations.Items.Add(ivDictTranslate(g_OutputFormats(i).DisplayName))
        Next i

        ' Selecting position 0 raises SelectedIndexChanged, which sets the output choice to screen
        ' before InitializeAnalysis runs.
        Me.cmbOutputDestinations.SelectedIndex = 0

        Me.txtFirstExportFile.Text = String.Empty
        Me.txtSecondExportFile.Text = String.Empty

        m_FirstAnalysisOfSession = True
        Call InitializeAnalysis(g_Analysis, g_AnalysisOptions, g_AnalysisAlerts, g_AnalysisExportFiles, g_AnalysisClusterDetectionOptions)
        Call AnalysisInProgress(False)

        ' The designer size is reduced to 78% of its width and 93% of its height. For example,
        ' 1000 by 800 becomes 780 by 744.
        Me.Width = Me.Width * 0.78
        Me.Height = Me.Height * 0.93

        Exit Sub

errHandler:
        errMsg(Err, "Form_Load", MODULE_NAME, False, False)
        Exit Sub
        Resume

    End Sub

    ''' <summary>
    ''' Switches between the settings view and the running view. The frames, Close, Start and Macros
    ''' are hidden while running, and the Stop button takes Start's place.
    ''' </summary>
    Public Sub AnalysisInProgress(ByVal analysisIsRunning As Boolean)

        Dim frameName As System.Windows.Forms.GroupBox

        On Error GoTo errHandler

        For Each frameName In fraItem
            frameName.Visible = Not analysisIsRunning
        Next

        Me.cmdClose.Visible = Not analysisIsRunning
        Me.cmdStartAnalysis.Visible = Not analysisIsRunning
        Me.cmdStopAnalysis.Top = Me.cmdStartAnalysis.Top
        Me.cmdStopAnalysis.Visible = analysisIsRunning
        Me.cmdMacros.Visible = Not analysisIsRunning

        ' The progress box keeps 5% margins and covers 90% of the form width. For example, a
        ' 1000-wide form gives left 50 and width 900.
        With Me.picMessageBox
            .Left = Me.Width * 0.05
            .Top = Me.Height * 0.05
            .Width = Me.Width * 0.9
            .Visible = analysisIsRunning
        End With

        Exit Sub

errHandler:
        errMsg(Err, "AnalysisInProgress", MODULE_NAME, False, False)
        Exit Sub
        Resume

    End Sub

    ''' <summary>
    ''' Errors are ignored so each cleanup step still runs. These steps unsubscribe from progress,
    ''' delete the session temporary file, restore the main menus and clear the current section
    ''' name.
    ''' </summary>
    Private Sub frmAnalysis_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next

        RemoveHandler modAnalysisRoutines.ReportProgress, AddressOf HandleProgress

        If FileExists(g_TemporaryFilesPath, g_TempFileCalnevioSession, True, False) Then
            Kill(g_TemporaryFilesPath & g_TempFileCalnevioSession)
        End If

        MDICalnevio.SetMenuVisibility(True)
        g_CalnevioSection = String.Empty

    End Sub

#End Region

#Region "Screen Controls"

    Private Sub txtFirstExportFile_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFirstExportFile.KeyPress

        ' Enter (code 13) commits the typed name in the same way as leaving the box. The key is
        ' written back unchanged, and it is marked handled only when its code is 0.
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            With txtFirstExportFile
                Call AdjustOutputFilename(txtFirstExportFile, g_AnalysisExportFiles.FirstExportFilePath, g_AnalysisExportFiles.FirstExportFileName)
            End With
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Leaving the box normalises the typed name into the stored path and name.
    ''' </summary>
    Private Sub txtFirstExportFile_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtFirstExportFile.Leave

        With txtFirstExportFile
            Call AdjustOutputFilename(Me.txtFirstExportFile, g_AnalysisExportFiles.FirstExportFilePath, g_AnalysisExportFiles.FirstExportFileName)
        End With

    End Sub

    ''' <summary>
    ''' Splits the trimmed text into path and name through ExtractFileNamePath, which writes to the
    ''' ByRef globals passed in. It then adds an extension when the name has no dot and shows the
    ''' combined path and name back in the box.
    ''' </summary>
    Private Sub AdjustOutputFilename(ByRef TheTextBox As TextBox, ByRef TheFilePath As String, ByRef TheFileName As String)

        Dim checkPOSExtension As String
        Dim fileExtension As String

        checkPOSExtension = Trim(TheTextBox.Text)
        fileExtension = String.Empty

        Call ExtractFileNamePath(checkPOSExtension, TheFilePath, TheFileName, g_ApplicationOutputPathCurrent)

        ' Ensure that the file has an extension
        If InStr(TheFileName, ".") = 0 Then
            Select Case g_AnalysisExportFiles.OutputFileFormat
                Case DataFileFormats.DBASE
                    fileExtension = Laboratory.LaboratoryCode
                Case DataFileFormats.Excel, DataFileFormats.XCELSIUS
                    fileExtension = "xls"
                Case DataFileFormats.Text
                    fileExtension = "txt"
                Case DataFileFormats.Access
                    fileExtension = "mdb"
                Case DataFileFormats.SaTScan
                    fileExtension = "cas"
            End Select
            TheFileName = TheFileName & "." & fileExtension
        End If

        TheTextBox.Text = TheFilePath & TheFileName

    End Sub

    ''' <summary>
    ''' Same Enter handling as the first box, but it updates the second export path and name.
    ''' </summary>
    Private Sub txtSecondExportFile_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtSecondExportFile.KeyPress

        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            With txtSecondExportFile
                Call AdjustOutputFilename(txtSecondExportFile, g_AnalysisExportFiles.SecondExportFilePath, g_AnalysisExportFiles.SecondExportFileName)
            End With
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Leaving the second box normalises its name into the second export path and name.
    ''' </summary>
    Private Sub txtSecondExportFile_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtSecondExportFile.Leave

        With txtSecondExportFile
            Call AdjustOutputFilename(txtSecondExportFile, g_AnalysisExportFiles.SecondExportFilePath, g_AnalysisExportFiles.SecondExportFileName)
        End With

    End Sub

#End Region

End Class
End Namespace
