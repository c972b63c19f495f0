' Handles the main window's menu commands: startup (language settings and lab selection), a
' four-entry recent data file list, opening or creating data files for data entry, and launching
' laboratory configuration, analysis and utility forms as modal children. The recent list lives in
' the 1-based shared arrays g_PreviousDataFilePaths and g_PreviousDataFileNames;
' IncludeRecentDataFile reorders them, and DisplayRecentDataFiles prunes missing files and redraws
' the menu. An opened data file flows from GetDataEntryFile or a recent-file item into
' DataEntryFileInfo. It then passes through CheckDataFileForDataEntry and
' CompareDataFileConfigFile before frmDataEntry is shown, and it moves to the top of the recent
' list only after that form closes. SetMenuVisibility(False) hides the top menus before some task
' forms open, and SetMenuVisibility(True) restores them, showing configuration-dependent items
' only when Laboratory.ConfigurationFile is set.
Option Explicit On

Imports System.IO

Namespace CALNEVIO
Partial Friend Class MDICalnevio
    Inherits System.Windows.Forms.Form

#Region "Recent Data Files"
    ''' <summary>
    ''' Rebuilds the recent-file menu from the shared 1-based lists, keeping only files that still
    ''' exist and compacting them to the front. For example, if slots 1 and 3 exist and slot 2 is
    ''' gone, the menu shows "&amp;1 &lt;slot1&gt;" and "&amp;2 &lt;slot3&gt;", and the globals
    ''' become slot1, slot3, then two unset entries.
    ''' </summary>
    Private Sub DisplayRecentDataFiles()
        Dim I As Integer
        Dim Count As Integer
        ' Index 0 of these arrays is unused so that they line up with the 1-based global lists;
        ' unfilled slots stay Nothing, which Len treats as zero length.
        Dim TempPaths(4) As String
        Dim TempNames(4) As String

        'Show only the recent data files that still exist
        For I = 1 To 4
            ' Every menu slot is hidden first, so slots left over from a longer earlier list do
            ' not stay visible.
            mnuRecentData(CShort(I - 1)).Visible = False
            If 0 < Len(g_PreviousDataFileNames(I)) Then
                If FileExists(g_PreviousDataFilePaths(I), g_PreviousDataFileNames(I), False) Then
                    Count = Count + 1
                    TempPaths(Count) = g_PreviousDataFilePaths(I)
                    TempNames(Count) = g_PreviousDataFileNames(I)
                    ' The item caption is numbered by the compacted position, not the original
                    ' slot, and "&" makes that digit the keyboard accelerator.
                    mnuRecentData(CShort(Count - 1)).Text = "&" & CStr(Count) & " " & TempPaths(Count) & TempNames(Count)
                    mnuRecentData(CShort(Count - 1)).Visible = True
                    mnuSepRecentDataFile.Visible = True
                End If
            End If
        Next I

        ' Writing the compacted list back makes the globals match the menu order, so
        ' mnuRecentData_Click can map a menu index to global index + 1.
        For I = 1 To 4
            g_PreviousDataFilePaths(I) = TempPaths(I)
            g_PreviousDataFileNames(I) = TempNames(I)
        Next I

        ' This final assignment decides the separator's visibility, so the separator is hidden
        ' when no listed file exists.
        mnuSepRecentDataFile.Visible = Count > 0
    End Sub

    ''' <summary>
    ''' Fills TheCodeArray with the distinct non-blank values of one column, sorted, with each Code,
    ''' Text and TextDisplay all set to the raw value. Entries start at index 1 and stop once
    ''' TheNumCodesMax codes are stored. For example, with a max of 3 and values "", A, B, C, D, the
    ''' array ends up with A, B and C at indexes 1 to 3.
    ''' </summary>
    Private Sub GetCodesFromDataFile(ByRef TheDatabase As DAO.Database, ByRef TheRecordsetName As String, ByRef TheVariable As String, ByRef TheCodeArray() As CodeText, ByRef TheNumCodesMax As Integer)
        Dim NumCodes As Integer

        On Error GoTo ErrorHandler

        Dim rs As DAO.Recordset
        ' Closing square brackets are stripped so each name cannot end its [ ] delimiter early and
        ' change the SQL text.
        Dim SafeVariable As String = Replace(TheVariable, "]", "")
        Dim SafeRecordsetName As String = Replace(TheRecordsetName, "]", "")
        Dim SQL As String = String.Format("SELECT DISTINCT [{0}] FROM [{1}] ORDER BY [{2}]", SafeVariable, SafeRecordsetName, SafeVariable)
        rs = TheDatabase.OpenRecordset(SQL, DAO.RecordsetTypeEnum.dbOpenDynaset)

        With rs
            ' The array is first sized to the maximum (indexes 0 to max) and trimmed to the real
            ' count at the end; with no usable values it ends with only element 0.
            ReDim TheCodeArray(TheNumCodesMax)
            If .RecordCount > 0 Then
                ' Moving to the last record and back forces the recordset to be fully traversed
                ' before the loop starts at the first record.
                .MoveLast()
                .MoveFirst()
                Do While Not .EOF
                    ' Formatting the field through String.Format turns a Null value into an empty
                    ' string, so Null and whitespace-only values are both skipped.
                    If Trim(String.Format("{0}", .Fields(TheVariable).Value)) <> String.Empty Then
                        NumCodes = NumCodes + 1
                        TheCodeArray(NumCodes).Code = String.Format("{0}", .Fields(TheVariable).Value)
                        TheCodeArray(NumCodes).Text = TheCodeArray(NumCodes).Code
                        TheCodeArray(NumCodes).TextDisplay = TheCodeArray(NumCodes).Code
                        ' The check runs after storing, so the loop leaves as soon as the array
                        ' holds exactly TheNumCodesMax codes.
                        If Not (NumCodes < TheNumCodesMax) Then Exit Do
                    End If
                    .MoveNext()
                Loop
            End If
            ReDim Preserve TheCodeArray(NumCodes)
        End With
        rs.Close()
        Exit Sub

ErrorHandler:
        ' Error 3061 is dropped without a message; any other error is reported, and in both cases
        ' the recordset is closed if it was opened.
        If Err.Number <> 3061 Then
            errMsg(Err, "GetCodesFromDataFile", MODULE_NAME)
        End If
        If rs IsNot Nothing Then rs.Close()
        Exit Sub
        Resume
    End Sub

    ''' <summary>
    ''' Puts the given file at the top of the recent list, shifts the other entries down, removes a
    ''' case-insensitive duplicate of it and caps the list at four, then redraws the menu. For
    ''' example, with A, B, C, D in the list, opening C gives C, A, B, D, and opening a new file E
    ''' gives E, A, B, C.
    ''' </summary>
    Public Sub IncludeRecentDataFile(ByRef TheRecentPath As String, ByRef TheRecentFile As String)
        Dim I As Integer
        Dim TempPaths(4) As String
        Dim TempNames(4) As String

        'The most recent file goes first
        TempPaths(1) = TheRecentPath
        TempNames(1) = TheRecentFile
        Dim Count As Integer = 1

        For I = 1 To 4
            ' Empty slots are skipped, so gaps in the global list are closed up as entries move
            ' down.
            If g_PreviousDataFilePaths(I) & g_PreviousDataFileNames(I) <> String.Empty Then
                ' Path and name are joined before comparing, so the same file name in another
                ' folder counts as a different entry.
                If StrComp(TheRecentPath & TheRecentFile, g_PreviousDataFilePaths(I) & g_PreviousDataFileNames(I), CompareMethod.Text) <> 0 Then
                    Count = Count + 1
                    TempPaths(Count) = g_PreviousDataFilePaths(I)
                    TempNames(Count) = g_PreviousDataFileNames(I)
                    ' The count includes the new file at slot 1, so at most three older entries
                    ' are kept.
                    If Count = 4 Then Exit For
                End If
            End If
        Next I

        For I = 1 To 4
            g_PreviousDataFilePaths(I) = TempPaths(I)
            g_PreviousDataFileNames(I) = TempNames(I)
        Next I

        ' Files that no longer exist are pruned here, so the stored list can become shorter than
        ' four.
        DisplayRecentDataFiles()
    End Sub
#End Region

#Region "Program Initialization"
    ''' <summary>
    ''' Startup sequence: maximize the window, show the recent files, set the initial menus, load
    ''' the language settings from the INI file, then open the laboratory selection form as a modal
    ''' child.
    ''' </summary>
    Private Sub MDICalnevio_Load( _
    ByVal eventSender As System.Object, _
    ByVal eventArgs As System.EventArgs) _
    Handles MyBase.Load

        On Error GoTo ErrorHandler

        WindowState = System.Windows.Forms.FormWindowState.Maximized

        ' Enabled is set to True just above, so on this path the language numbers are always
        ' looked up by name.
        g_ProgramLanguage.Enabled = True
        mnuSelectLanguage.Enabled = g_ProgramLanguage.Enabled

        'Display recent data files in the File menu
        DisplayRecentDataFiles()

        SetMenuVisibility(True)

        'Establish Program Language
        With g_ProgramLanguage
            .Messages = GetProfileValue("Language", "Messages", String.Empty, IniFile)
            .Specimens = GetProfileValue("Language", "Specimens", String.Empty, IniFile)
            .Antibiotics = GetProfileValue("Language", "Antibiotics", String.Empty, IniFile)
            .Fields = GetProfileValue("Language", "Fields", String.Empty, IniFile)
            .Country = GetProfileValue("Language", "Countries", String.Empty, IniFile)
            ' Organisms and ExpertRules default to the Messages language when their INI keys are
            ' absent.
            .Organisms = GetProfileValue("Language", "Organisms", .Messages, IniFile)
            .ExpertRules = GetProfileValue("Language", "ExpertRules", .Messages, IniFile)

            If g_ProgramLanguage.Enabled Then
                .MessagesNumber = GetLanguageNumber(.Messages)
                .SpecimensNumber = GetLanguageNumber(.Specimens)
                .AntibioticsNumber = GetLanguageNumber(.Antibiotics)
                .FieldsNumber = GetLanguageNumber(.Fields)
                .CountryNumber = GetLanguageNumber(.Country)
                .OrganismsNumber = GetLanguageNumber(.Organisms)
                ' Expert rules take the Messages language number, not the number for their own
                ' ExpertRules setting.
                .ExpertRulesNumber = .MessagesNumber
            Else 'default (English)
                .MessagesNumber = 0
                .SpecimensNumber = 0
                .AntibioticsNumber = 0
                .FieldsNumber = 0
                .CountryNumber = 0
                .OrganismsNumber = 0
                .ExpertRulesNumber = 0
            End If
        End With

        ' The selection form runs before Load finishes; error 1000 raised during it is resumed
        ' past, so startup carries on after that form closes.
        Using LabSelectionForm As New frmLaboratorySelection
            FormHelper.ShowModalChild(Me, LabSelectionForm)
        End Using

        Exit Sub

ErrorHandler:
        Select Case Err.Number
            Case 1000
                Resume Next 'This is triggered by frmLaboratorySelection when it must be closed
            Case Else
                errMsg(Err, "MDIForm_Load", MODULE_NAME, False)
        End Select
        Exit Sub

        Resume
    End Sub
    ''' <summary>
    ''' Closing the window and the Exit menu both end in CloseApplication.
    ''' </summary>
    Private Sub MDICalnevio_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closing
        CloseApplication()
    End Sub
#End Region

#Region "Main Menu"
    Public Sub mnuAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAbout.Click
        Using AboutForm As New frmAbout
            FormHelper.ShowModalChild(Me, AboutForm)
        End Using
    End Sub
    Public Sub mnuAnalysis_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAnalysis.Click

        On Error GoTo ErrorHandler

        ' g_CalnevioSection is set before the analysis form opens, and the top menus are hidden
        ' while it is open.
        g_CalnevioSection = "DATA ANALYSIS"
        SetMenuVisibility(False)
        Using AnalysisForm As New frmAnalysis
            FormHelper.ShowModalChild(Me, AnalysisForm)
        End Using
        Exit Sub

ErrorHandler:
        errMsg(Err, "mnuAnalysis", MODULE_NAME)
        Exit Sub

        Resume
    End Sub
    Public Sub mnuModifyDataFileStructure_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuModifyDataFileStructure.Click

        On Error GoTo ErrorHandler

        ' UsePath turns the current data folder into the starting folder for the file dialog; the
        ' selected path and name come back through the ByRef arguments.
        Dim TheDataPath As String = UsePath(g_ApplicationDataPathCurrent)
        Dim TheDataFile As String = String.Empty

        If (GetDataEntryFile(TheDataPath, TheDataFile)) Then
            Using EditStructureForm As New frmDataFileEditStructure
                EditStructureForm.LoadDataFileEditStructure( _
                    TheDataPath, _
                    TheDataFile)
                FormHelper.ShowModalChild(Me, EditStructureForm)
            End Using
        End If

        Exit Sub

ErrorHandler:
        errMsg(Err, "mnuModifyDataFileStructure_Click", MODULE_NAME)
    End Sub
    Public Sub mnuModifyReportFormat_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuModifyReportFormat.Click
        Using ReportFormatForm As New frmDataEntryReportFormat
            FormHelper.ShowModalChild(Me, ReportFormatForm)
        End Using
    End Sub

    ''' <summary>
    ''' Creates or updates the configuration for one of the special laboratory types. The
    ''' configuration form opens only if CreateNewLabSpecial reports that a lab was created, and the
    ''' menus are restored in either case so that configuration-dependent items follow the current
    ''' state.
    ''' </summary>
    Private Sub CreateSpecialLab(ByVal labType As String, ByVal update As Boolean)
        '' This function is used to create laboratory configurations for
        '' "special cases"
        Dim LabCreated As Boolean = False

        'Create/update the configuration information for the selected lab
        CreateNewLabSpecial(labType, update, LabCreated)
        If LabCreated Then
            Using ConfigurationForm As New frmLaboratoryConfiguration
                FormHelper.ShowModalChild(Me, ConfigurationForm)
            End Using
        End If

        SetMenuVisibility(True)
    End Sub


    Private Sub LabFromDataMenuOption_Click(sender As System.Object, e As System.EventArgs) Handles LabFromDataMenuOption.Click
        ' Each special-lab menu item passes its lab type, with False for a new lab and True for an
        ' update.
        CreateSpecialLab(SpecialLabTypes.LabFromData, False)
    End Sub

    Private Sub NewLaboratoryToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles NewLaboratoryToolStripMenuItem1.Click
        CreateSpecialLab(SpecialLabTypes.TessyLab, False)
    End Sub


    Private Sub UpdateLaboratoryToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles UpdateLaboratoryToolStripMenuItem1.Click
        CreateSpecialLab(SpecialLabTypes.TessyLab, True)
    End Sub
    Private Sub NewLaboratoryToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles NewLaboratoryToolStripMenuItem2.Click
        CreateSpecialLab(SpecialLabTypes.ElretiaLab, False)
    End Sub


    Private Sub UpdateLaboratoryToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles UpdateLaboratoryToolStripMenuItem2.Click
        CreateSpecialLab(SpecialLabTypes.ElretiaLab, True)
    End Sub

    Private Sub _mnuUpdateLabEUCAST_5_Click(sender As Object, e As EventArgs) Handles _mnuUpdateLabEUCAST_5.Click
        CreateSpecialLab(SpecialLabTypes.EucastLab, True)
    End Sub

    Private Sub NewLaboratoryToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles NewLaboratoryToolStripMenuItem.Click
        CreateSpecialLab(SpecialLabTypes.GlassLab, False)
    End Sub

    Private Sub UpdateLaboratoryToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles UpdateLaboratoryToolStripMenuItem.Click
        CreateSpecialLab(SpecialLabTypes.GlassLab, True)
    End Sub
    Public Sub mnuDataFilesCombine_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDataFilesCombine.Click
        ' The index of the clicked item in the menu control array tells the combine form which
        ' variant to load.
        Dim Index As Integer = mnuDataFilesCombine.GetIndex(CType(eventSender, System.Windows.Forms.ToolStripMenuItem))
        Using CombineForm As New frmDataFilesCombine
            CombineForm.LoadForm(Index)
            FormHelper.ShowModalChild(Me, CombineForm)
        End Using
    End Sub
    Public Sub mnuExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExit.Click
        CloseApplication()
    End Sub
    Public Sub mnuFileConvertOptions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileConvertOptions.Click
        Dim Index As Integer = mnuFileConvertOptions.GetIndex(CType(eventSender, System.Windows.Forms.ToolStripMenuItem))
        Using ConvertForm As New frmDataFilesConvert
            ConvertForm.LoadConvertDataFile(Index)
            FormHelper.ShowModalChild(Me, ConvertForm)
        End Using
    End Sub
    Public Sub mnuFileLocations_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileLocations.Click
        Using FileLocationsForm As New frmSelectFileLocations
            FormHelper.ShowModalChild(Me, FileLocationsForm)
        End Using
    End Sub
    Public Sub mnuFonts_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFonts.Click
        Using FontForm As New frmFontSelection
            FormHelper.ShowModalChild(Me, FontForm)
        End Using
    End Sub
    ''' <summary>
    ''' Index 0 creates a default lab and then configures it; index 1 only shows the lab selection
    ''' form; index 2 goes straight to the configuration form for the current lab. SetMenuVisibility
    ''' shows index 2 only when a configuration file is defined.
    ''' </summary>
    Public Sub mnuLaboratoryAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuLaboratoryAction.Click
        Dim Index As Integer = mnuLaboratoryAction.GetIndex(CType(eventSender, System.Windows.Forms.ToolStripMenuItem))
        Dim ConfigureLab As Boolean = True
        Select Case Index
            Case 0 'Create an abbreviated lab with defaults
                CreateNewLabDefault(False)
            Case 1 'create a full laboratory
                ConfigureLab = False
                Using LabSelectionForm As New frmLaboratorySelection
                    FormHelper.ShowModalChild(Me, LabSelectionForm)
                End Using

            Case 2 'update a laboratory
                '   Leave the code alone, it is handled in the lab configurator
        End Select

        If ConfigureLab Then
            Using ConfigurationForm As New frmLaboratoryConfiguration
                FormHelper.ShowModalChild(Me, ConfigurationForm)
            End Using
        End If
        SetMenuVisibility(True)
    End Sub
    ''' <summary>
    ''' Asks the user for a new data file name and creates an empty dBASE III file from the lab's
    ''' field list, then opens the data entry form on it. The cancel path and the error path both
    ''' end at ProcedureExit, which restores the menus and clears the re-entry guard.
    ''' </summary>
    Public Sub mnuNewData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuNewData.Click

        '''Purpose: This code contains all the relevant components for creating a data file
        '''Method:  Get the data file name from the save file dialog
        '''         call the data file creator function
        '''Returns: A new dBASE data file

        'To prevent double click causing a new window to be opened
        Static GettingNewDataFile As Boolean
        ' The Static flag survives between calls, so a second click while the dialog or data entry
        ' form is open returns at once.
        If GettingNewDataFile = True Then Exit Sub
        GettingNewDataFile = True

        On Error GoTo ErrorHandler

        ' DataEntryFileInfo is reset, so a cancelled dialog leaves FileName empty and takes the
        ' cancel branch below.
        DataEntryFileInfo = New FileName()

        ' The suggested name is "W" followed by the current year and the lab's country code. The
        ' first filter entry uses the lab code as the file extension; for example, code XYZ gives
        ' "Name (*.XYZ)|*.XYZ", followed by DBF and all-files entries.
        Using SaveDialog As New SaveFileDialog With {
            .InitialDirectory = g_ApplicationDataPathCurrent,
            .FileName = String.Format("W{0}{1}", DateTime.Now.Year, Laboratory.CountryCode),
            .Filter = String.Format("{0} " & "(*." & "{1}" & ")|*." & "{1}" & "|DBase (*.DBF)|*.DBF|{2} (*.*)|*.*", _
                Laboratory.LaboratoryName, Laboratory.LaboratoryCode, ivDictTranslate("All files")),
            .DefaultExt = Laboratory.LaboratoryCode}

            If SaveDialog.ShowDialog() = DialogResult.OK Then
                ' The directory gets a trailing backslash because the rest of the code joins path
                ' and file name by plain concatenation.
                DataEntryFileInfo.FilePath = Path.GetDirectoryName(SaveDialog.FileName) & "\"
                DataEntryFileInfo.FileName = Path.GetFileName(SaveDialog.FileName)
            End If
        End Using

        'Proceed to create/open data file
        If String.IsNullOrEmpty(DataEntryFileInfo.FileName) Then 'Canceled out
            DataEntryFileInfo.FilePath = String.Empty
            DataEntryFileInfo.FilePath = String.Empty
            GoTo ProcedureExit
        Else
            'Determine the file path and name
            DataEntryFileInfo = FileHelper.CreateDbfFileMapping(DataEntryFileInfo, True)

            'Dimension an array of fields
            Dim TempLabDataFields(0) As DataField

            'Make sure the array is big enough to hold all the data fields
            'from g_LabDataFields
            AdjustNumberOfFields(g_LabDataFields, TempLabDataFields)

            If CreateDatabaseFile(DataEntryFileInfo.FilePath, DataEntryFileInfo.FileName, DataFileFormats.DBASEIII, TempLabDataFields, False) Then
                SetMenuVisibility(False)
                'Shows empty form, ready for data entry
                Using DataEntryForm As New frmDataEntry(False, False, False, True)
                    FormHelper.ShowModalChild(Me, DataEntryForm)
                End Using
            End If
        End If

ProcedureExit:
        SetMenuVisibility(True)

        GettingNewDataFile = False
        Exit Sub

ErrorHandler:
        errMsg(Err, "mnuNewData", MODULE_NAME, False)
        Resume ProcedureExit
        Resume
    End Sub
    ''' <summary>
    ''' Lets the user pick an existing data file, validates it against the current lab
    ''' configuration, then opens it for data entry. The file joins the recent list only after a
    ''' successful check, and only once the data entry form has closed.
    ''' </summary>
    Public Sub mnuOpenData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOpenData.Click

        'This code contains all the relevant components for updating a data file
        'Method: Get the data file name from the open file dialog
        '        Check validity of the file and verify the lab configuration of the
        '           data file against the current lab configuration file
        '        Show the data entry form if successful

        Dim DifferencesFound As Boolean
        Dim SameFileSequence As Boolean
        Dim BacTrackFileOutOfDate As Boolean

        'To prevent double click causing a new window to be opened
        Static GettingRecentAccessFile As Boolean
        ' This Static re-entry guard works like the one in mnuNewData_Click; the error handler
        ' also resumes at ProcedureExit, so the flag is reset there.
        If GettingRecentAccessFile = True Then Exit Sub
        GettingRecentAccessFile = True

        On Error GoTo ErrorHandler

        DataEntryFileInfo.FilePath = UsePath(g_ApplicationDataPathCurrent)

        If GetDataEntryFile(DataEntryFileInfo.FilePath, DataEntryFileInfo.FileName) Then
            If CheckDataFileForDataEntry(DifferencesFound, SameFileSequence, BacTrackFileOutOfDate) Then

                Using DataEntryForm As New frmDataEntry(BacTrackFileOutOfDate, True, DifferencesFound, SameFileSequence)
                    FormHelper.ShowModalChild(Me, DataEntryForm)
                End Using

                'Update order of recent files display in the File menu
                IncludeRecentDataFile(DataEntryFileInfo.FilePath, DataEntryFileInfo.FileName)
            End If
        End If ' A file was selected

ProcedureExit:
        GettingRecentAccessFile = False
        Exit Sub

ErrorHandler:
        errMsg(Err, "mnuOpenData", MODULE_NAME)
        Resume ProcedureExit
    End Sub

    ''' <summary>
    ''' Returns True only for a valid data file in dBASE format that CompareDataFileConfigFile
    ''' accepts. A file in the older ASCII format gets an explanatory message and False, and any
    ''' other format falls through to False. The three ByRef flags are filled only on the dBASE
    ''' path.
    ''' </summary>
    Private Function CheckDataFileForDataEntry(ByRef DifferencesFound As Boolean, ByRef SameSequence As Boolean, ByRef BacTrackFileOutOfDate As Boolean) As Boolean
        Dim DataFileFormat As Object = String.Empty

        'Check that the file is a valid data file and get its format

        DataEntryFileInfo = FileHelper.CreateDbfFileMapping(DataEntryFileInfo, False)

        If Not CheckValidDataFile(DataEntryFileInfo.FilePath, DataEntryFileInfo.FileName, DataFileFormat) Then
            ' Messages are suppressed in batch mode, so the caller sees only the False result.
            If Not g_BatchMode Then
                MsgBox( _
                    ivDictTranslate("File name") & " = " & DataEntryFileInfo.FileName & vbCrLf & vbCrLf _
                     & ivDictTranslate("This Is Not a valid CALNEVIO data file.") & vbCrLf _
                     & ivDictTranslate("Please re-enter."))
            End If
        Else
            Select Case DataFileFormat
                Case DataFileFormats.ASCII
                    Dim Message As String = String.Empty
                    Message = DataEntryFileInfo.FileName & ":   " & ivDictTranslate("This file has the CALNEVIO for DOS data structure.") & vbCrLf
                    Message = Message & ivDictTranslate("You can use this file in Data Analysis, but to edit the file in Data Entry, you must convert the file to the CALNEVIO data structure.") & vbCrLf & vbCrLf
                    If Not g_BatchMode Then
                        MsgBox(Message, MsgBoxStyle.OkOnly, ivDictTranslate("CALNEVIO for DOS data file"))
                    End If

                Case DataFileFormats.DBASE
                    If CompareDataFileConfigFile(DataEntryFileInfo.FilePath, DataEntryFileInfo.FileName, DifferencesFound, SameSequence, BacTrackFileOutOfDate) Then
                        Return True
                    Else
                        'The data and configuration files are incompatible and the user
                        'decided not to update the data file to match the config file.
                        'The data file will not be used.
                    End If
            End Select
        End If

        'Some error: incompatible file, file not found, etc.
        Return False
    End Function

    Public Sub mnuQuickAnalysis_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuQuickAnalysis.Click
        On Error GoTo ErrorHandler
        Using QuickAnalysisForm As New frmQuickAnalysis
            FormHelper.ShowModalChild(Me, QuickAnalysisForm)
        End Using
        Exit Sub
ErrorHandler:
        errMsg(Err, "mnuAnalysis", MODULE_NAME)
        Exit Sub
        Resume
    End Sub
    ''' <summary>
    ''' Opens a recent data file using the same checks and data entry form as mnuOpenData_Click. The
    ''' menu index is 0-based while the global lists start at 1, hence Index + 1.
    ''' </summary>
    Public Sub mnuRecentData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRecentData.Click

        Dim Index As Integer = mnuRecentData.GetIndex(CType(eventSender, System.Windows.Forms.ToolStripMenuItem))
        DataEntryFileInfo.FilePath = UsePath(g_PreviousDataFilePaths(Index + 1))
        DataEntryFileInfo.FileName = g_PreviousDataFileNames(Index + 1)
        ' A slot emptied by pruning has no file name, so clicking it does nothing.
        If DataEntryFileInfo.FileName = String.Empty Then Exit Sub

        If FileExists(DataEntryFileInfo.FilePath, DataEntryFileInfo.FileName, True) = False Then
            MsgBox(DataEntryFileInfo.FilePath & DataEntryFileInfo.FileName & vbCrLf & _
                   ivDictTranslate("The file was not found."), MsgBoxStyle.Exclamation)
        Else
            Dim DifferencesFound As Boolean
            Dim SameFileSequence As Boolean
            Dim BacTrackFileOutOfDate As Boolean

            If CheckDataFileForDataEntry(DifferencesFound, SameFileSequence, BacTrackFileOutOfDate) Then
                ' The menus are hidden before the data entry form opens.
                SetMenuVisibility(False)

                Using de As New frmDataEntry(BacTrackFileOutOfDate, True, DifferencesFound, SameFileSequence)

                    FormHelper.ShowModalChild(Me, de)
                End Using

                'update order of recent files display in the File menu
                IncludeRecentDataFile(DataEntryFileInfo.FilePath, DataEntryFileInfo.FileName)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Compares the data file's structure with the current lab field list and, when they differ,
    ''' lets the user choose to compare the fields, update, or cancel. A True result means the file
    ''' may be used. On False, the caller's path and name are cleared, so a rejected file is not
    ''' used.
    ''' </summary>
    Private Function CompareDataFileConfigFile(ByRef DBaseFilePath As String, ByRef DBaseFileName As String, ByRef IfDifferencesFound As Boolean, ByRef SameSequence As Boolean, ByRef BacTrackFileOutOfDate As Boolean) As Boolean

        'Determine whether the data file in use is different from the current
        'laboratory configuration. If so, give user the choice of modifying the
        'data file or canceling the action.

        On Error GoTo ErrorHandler

        'Structures with differences
        Dim ModField() As DataField
        Dim ModFieldNumber(0) As Integer
        ReDim ModField(0)
        Dim StructWithDiff() As Integer
        ' These arrays start minimal and are passed ByRef to FindFileDifferences, which fills them
        ' with the differences it finds.
        Dim ModDifferences(0, 0) As Integer
        ReDim StructWithDiff(0)

        ' Integrity check
        IfDifferencesFound = FindFileDifferences(g_LabDataFields, DBaseFilePath, DBaseFileName, ModField, ModFieldNumber, StructWithDiff, ModDifferences, SameSequence)

        If IfDifferencesFound = True Then
            ' The file is marked out of date whenever differences are found, whichever option the
            ' user then picks.
            BacTrackFileOutOfDate = True

            ' Response starts at -1, so if the warning form leaves it unchanged no case matches
            ' and the function returns its default, False.
            Dim Response As Integer = -1
            Using mbox As frmFileStructureWarning = New frmFileStructureWarning()
                mbox.FormAction()
                FormHelper.ShowModalChild(Me, mbox)
                mbox.RetrieveFormOptions(Response)
            End Using

            Select Case Response
                ' After viewing the field comparison, the user's choice on that form becomes the
                ' result.
                Case 0 'Compare the field definitions
                    Dim DialogResult As Boolean = False
                    Using FieldDefForm As frmCompareFieldDefinitions = New frmCompareFieldDefinitions()
                        FieldDefForm.LoadCompareFieldDefinitions(DBaseFilePath, DBaseFileName)
                        FormHelper.ShowModalChild(Me, FieldDefForm)
                        FieldDefForm.RetrieveFormOptions(DialogResult)
                    End Using

                    If DialogResult = True Then CompareDataFileConfigFile = True Else CompareDataFileConfigFile = False

                Case 1 'Update
                    CompareDataFileConfigFile = True

                Case 2 'Cancel
                    CompareDataFileConfigFile = False
            End Select
        Else
            BacTrackFileOutOfDate = False
            ' Integrity check passed
            CompareDataFileConfigFile = True
        End If

        ' A Function's default value is False, so this also covers the case where no option was
        ' chosen.
        If Not CompareDataFileConfigFile Then
            DBaseFilePath = String.Empty
            DBaseFileName = String.Empty
        End If

        Exit Function

ErrorHandler:
        errMsg(Err, "CompareDataFileConfigFile", MODULE_NAME)
        ' Only the file name is cleared on error, and the function returns False.
        DBaseFileName = String.Empty
    End Function

    'Opens the last used laboratory configuration file
    Public Sub mnuRecentLab_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRecentLab.Click
        'Method:  set lab.ConfigurationFile equal to the last configuration file
        '         call the regular open config routine to open the file

        'Set the name of the laboratory configuration file and read it
        Laboratory.ConfigurationFile = g_LastConfigFile
        ' The last-used configuration file is read into Laboratory, and the menus are then
        ' refreshed so the caption and configuration-dependent items match the loaded lab.
        ReadConfigurationFile()
        'change menu options according to whether we are in or out of data entry or analysis
        SetMenuVisibility(True)
    End Sub
    Public Sub mnuSelectAntibioticCodes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSelectAntibioticCodes.Click
        ' The form edits the shared antibiotic code list and writes it back through
        ' RetrieveFormOptions; the drug information is rebuilt afterwards so that g_LabDrugs
        ' reflects the new selection.
        Using GetDetailForm As frmGetConfigurationDetail = New frmGetConfigurationDetail()
            GetDetailForm.LoadForm("ANTIBIOTIC CODES", g_AntibioticCodes)
            FormHelper.ShowModalChild(Me, GetDetailForm)
            GetDetailForm.RetrieveFormOptions(g_AntibioticCodes)
        End Using
        GetDrugInformation(g_LabDrugs)
    End Sub
    Public Sub mnuSelectLanguage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSelectLanguage.Click

        Using LanguageForm As New frmLanguageSelection
            FormHelper.ShowModalChild(Me, LanguageForm)
        End Using
    End Sub
    ''' <summary>
    ''' With False, all four top menus (indexes 0 to 3) are hidden. With True, menus 0 and 3 are
    ''' shown, while menus 1 and 2 and the update-lab items are shown only when a configuration file
    ''' is set. The caption is set in both cases.
    ''' </summary>
    Public Sub SetMenuVisibility(ByRef TurnMenusOn As Boolean)

        On Error GoTo ErrorHandler

        Dim I As Integer

        'if no configuration file selected, no menu items are displayed
        Dim ConfigFileDefined As Boolean = Not String.IsNullOrEmpty(Laboratory.ConfigurationFile)

        'Display or remove menus as necessary
        If TurnMenusOn = False Then
            For I = 0 To 3
                mnuMain(CShort(I)).Visible = False
            Next I
        Else 'restore the original menu display
            mnuMain(0S).Visible = True
            mnuMain(1S).Visible = ConfigFileDefined
            mnuMain(2S).Visible = ConfigFileDefined
            mnuMain(3S).Visible = True

            UpdateLaboratoryToolStripMenuItem1.Visible = ConfigFileDefined
            UpdateLaboratoryToolStripMenuItem2.Visible = ConfigFileDefined
            UpdateLaboratoryToolStripMenuItem.Visible = ConfigFileDefined
            mnuLaboratoryAction(2S).Visible = ConfigFileDefined
            _mnuUpdateLabEUCAST_5.Visible = ConfigFileDefined
        End If

        'Display the program title and current laboratory in the Form caption
        If ConfigFileDefined Then
            ' The caption reads "<software title> - <lab name>" when a lab is loaded, and only the
            ' title otherwise.
            Dim tempf As String = String.Format("{0} - {1}", GetSoftwareTitle(), Laboratory.LaboratoryName)
            Me.Text = tempf
        Else ' Display only the program title
            Me.Text = GetSoftwareTitle()
        End If

        Exit Sub

ErrorHandler:

        errMsg(Err, "SetMenuVisibility", MODULE_NAME)
        Exit Sub
        Resume
    End Sub

    ''' <summary>
    ''' Shows the open dialog, with a filter built from the lab code, starting in TheDataPath. It
    ''' splits the chosen file into a path ending in a backslash and a file name. It returns True
    ''' only when both parts are non-empty; on cancel it clears both ByRef arguments and returns
    ''' False.
    ''' </summary>
    Function GetDataEntryFile(ByRef TheDataPath As String, ByRef TheDataFile As String) As Boolean

        'Purpose: Get a data file name and path from the user that will be used for editing/updating
        'Returns: True if a file was selected. The data file name is returned in ByRef TheDataFile parameter,
        '                  path in TheDataPath (path ends in backslash)
        Dim NoError As Boolean

        On Error GoTo ErrorHandler

        Dim SelectedFile As String

        With CommonDialogBoxOpen
            .FileName = String.Empty

            If Not String.IsNullOrEmpty(Laboratory.LaboratoryCode) Then
                ' For lab code XYZ the filter becomes "XYZ files (*.XYZ)|*.XYZ|DBase
                ' (*.DBF)|*.DBF|All files (*.*)|*.*", with the labels passed through
                ' ivDictTranslate.
                .Filter = Laboratory.LaboratoryCode & " " & ivDictTranslate("files") & " (*." & Laboratory.LaboratoryCode & ")|*." & Laboratory.LaboratoryCode & "|DBase (*.DBF)|*.DBF|" & ivDictTranslate("All files") & " (*.*)|*.*"

            Else
                ' In this case the dialog will only display unrecognizable files
                .Filter = ivDictTranslate("All files") & " (*.*)|*.*"
            End If
            .DefaultExt = Laboratory.LaboratoryCode
            .InitialDirectory = TheDataPath

            If (.ShowDialog() = DialogResult.OK) Then
                If (NoError = False) Then
                    SelectedFile = .FileName
                    ' split the selected file into TheDataPath & TheDataFile
                    ExtractFileNamePath(SelectedFile, TheDataPath, TheDataFile, UsePath(g_ApplicationDataPathCurrent))
                    Return (Not String.IsNullOrEmpty(TheDataPath)) AndAlso (Not String.IsNullOrEmpty(TheDataFile))
                End If
            End If

            TheDataPath = String.Empty
            TheDataFile = String.Empty
            Return False
        End With
        Exit Function

ErrorHandler:
        ' Error 2 is absorbed without a message: NoError is set and execution resumes after the
        ' failing statement, and with NoError set the selected file is not read. Any other error
        ' is reported, and the function returns its default, False.
        Select Case Err.Number
            Case 2
                NoError = True
                Resume Next
            Case Else
                errMsg(Err, "GetDataEntryFile", MODULE_NAME)
        End Select
        Exit Function
        Resume
    End Function

    Public Sub mnuUpdateLabEUCAST_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuUpdateLabEUCAST.Click
        ' The lab update uses the application configuration folder and the currently loaded lab
        ' configuration file.
        UpdateLabEUCAST(g_ApplicationConfigPath, Laboratory.ConfigurationFile)
    End Sub

#End Region
End Class
End Namespace
