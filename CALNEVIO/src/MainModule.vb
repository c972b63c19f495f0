' Acts as the program's entry point and holds the process-wide state that other modules read and
' write: code-table recordsets, lookup lists, paths, language flags and analysis settings. Main
' resolves paths from defaults, the INI file and an optional institutions file, then loops until
' the code database opens. It then fills the fixed lookup lists and either shows the main window
' or runs one batch job. A batch job is either ENCRYPT, which calls the data-file hashing routine,
' or a macro or report file named on the command line. Temporary file names all come from one
' per-process GUID, and CloseApplication saves settings, deletes session files and ends the
' process.
Option Strict Off
Option Explicit On

Imports System.Globalization
Imports Microsoft.VisualBasic.FileIO

Imports System.Security.Cryptography
Imports System.IO
Imports System.Reflection
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace CALNEVIO
Module MainModule

    ''' <summary>
    ''' Passed to errMsg so error reports name this module as their source.
    ''' </summary>
    Private Const MODULE_NAME As String = "MainModule"

    ''' <summary>
    ''' File and table names inside the code database. ReadCodeFiles opens each of the tables listed
    ''' below as a whole-table recordset.
    ''' </summary>
    Friend Const g_CalnevioSpecimenFile As String = "SPCLISTE.TXT"
    Friend Const g_CalnevioHL7AURSpecFile As String = "HL7AURSpec.mdb"
    Friend Const g_CalnevioCodeDBFile As String = "CalnevioCodes.mdb"
    Friend Const g_CalnevioCountryTable As String = "COUNTRY"
    Friend Const g_CalnevioOrganismTable As String = "ORGLIST"
    Friend Const g_CalnevioAntibioticTable As String = "DRGLST"
    Friend Const g_CalnevioAntibioticSpecialBreakpointsTable As String = "DRGLST1"
    Friend Const g_CalnevioQCRangesTable As String = "QCRANGE"
    Friend Const g_CalnevioDataFieldTable As String = "FIELDLST"

    ''' <summary>
    ''' Used as an upper bound in ReDim, so the method arrays get three slots, 0 to 2.
    ''' </summary>
    Friend Const NumTestMethods As Integer = 2

    Friend Const OldNumDrugsExperimentalMax As Integer = 4
    Friend Const NumPanelsMax As Integer = 20
    Friend Const NumProfilesMax As Integer = 30
    Friend Const NumInstitutionsMax As Integer = 100
    Friend Const NumLocationsMax As Integer = 500
    Friend Const NumDepartmentsMax As Integer = 500
    Friend Const NumSpeciesBreakpointsMax As Integer = 2000
    Friend Const NumFieldsMicrosoftMax As Integer = 255
    Friend Const NumOtherValuesMax As Integer = 200
    Friend Const MakeRisDictionary As Boolean = True
    Friend Const MakeProfileDictionary As Boolean = True
    Friend Const g_NumIsolateListingSummaryMax As Integer = 200
    Friend Const g_NumIsolateListingSummaryDayMax As Integer = 10000
    Friend Const g_NumAlertFields As Integer = 15

    'General constants
    Friend Const vbLeftJustifyOld = 0
    Friend Const vbRightJustifyOld = 1
    Friend Const vbCenterOld = 2
    Friend Const DoubleQuote As String = """"
    Friend Const g_DefaultDateFormatText = "d-MMM-yyyy"

    ''' <summary>
    ''' Win32 OEM/ANSI conversions bound to their ANSI entry points. The destination string must
    ''' already be at least as long as the source, because the call writes into the buffer that is
    ''' passed.
    ''' </summary>
    Public Declare Function OemToChar Lib "user32.dll" _
    Alias "OemToCharA" _
      (ByVal lpszSrc As String, _
       ByVal lpszDst As String) As Boolean
    Public Declare Function CharToOem Lib "user32.dll" _
    Alias "CharToOemA" _
      (ByVal lpszSrc As String, _
       ByVal lpszDst As String) As Boolean

    ''' <summary>
    ''' Writes the short form of a path into a caller-sized buffer of cchBuffer characters and
    ''' returns the length written. A value larger than cchBuffer means the buffer was too small.
    ''' </summary>
    Public Declare Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer

    'Global records
    Friend g_TempFiles As New Dictionary(Of String, String)
    Friend g_Hashing As New Hashing("")
    Friend g_UseADO As Boolean
    Friend g_OriginalCursor As Integer
    Friend g_CalnevioSection As String
    Friend g_AnalysisRunning As Boolean
    Friend g_QuickAnalysisRunning As Boolean
    Friend g_GLASSExportRunning As Boolean
    Friend g_BatchMode As Boolean
    Friend g_BatchLogFileNumber As Integer
    Friend g_CountryCodes() As String 'String()
    Friend g_AntibioticCodes As String 'String()
    Friend g_TestMethodText() As String
    Friend g_TestMethodTextShort() As String
    Friend g_BacTrackFlags() As String
    Friend g_ExpertRulePriorityText() As String
    Friend g_QualityControlAlerts() As String
    Friend g_MonthNames() As String
    Friend g_ClusterDetectionAlgorithms() As String
    Friend g_SaTScanClusterCount As Integer

    ''' <summary>
    ''' Sized to 0..2 by SetGlobalVariables.
    ''' </summary>
    Friend MIC() As Integer
    Friend MicUsualValues() As String
    Friend g_IncludeExclude() As String
    Friend g_BreakpointReferences() As Guideline
    Friend g_CommonOrganisms() As Organism
    Friend g_OrganismTypes() As Organism
    Friend g_OutputFormats() As OutputFormat

    'Database records
    Friend g_CalnevioCodesConnectionADO As ADODB.Connection
    Friend dbOrganismFile As DAO.Database
    Friend rstOrganismFile As DAO.Recordset
    Friend g_rstCountryTable As ADODB.Recordset
    Friend g_rstDataFieldsTable As ADODB.Recordset
    Friend g_rstOrganismTable As ADODB.Recordset
    Friend g_rstAntibioticsTable As ADODB.Recordset
    Friend g_rstBreakpointsSpeciesSpecific As ADODB.Recordset
    Friend g_rstQCRangesTable As ADODB.Recordset
    Friend g_NumCommonOrganisms As Integer
    ''' <summary>
    ''' Backing field for the lazily created DAO engine. It stays Nothing until the property below
    ''' is first read.
    ''' </summary>
    Private p_myDAODBEngine_definst As DAO.DBEngine
    Public ReadOnly Property myDAODBEngine_definst() As DAO.DBEngine
        Get
            ' Creates the engine on first access. Later reads reuse the same instance, so every
            ' DAO workspace in the process comes from one engine.
            If p_myDAODBEngine_definst Is Nothing Then p_myDAODBEngine_definst = New DAO.DBEngineClass()
            Return p_myDAODBEngine_definst
        End Get
    End Property

    'Create old equivalent variables
    Friend OldDepartments() As CodeText

    'Temporary files
    Private my_ApplicationPath As String
    ''' <summary>
    ''' Folder for the session's temporary databases and text files. It is combined with the session
    ''' file names by plain concatenation, so it must end with a path separator.
    ''' </summary>
    Friend g_TemporaryFilesPath As String
    Friend ReadOnly Property g_ApplicationPath As String
        Get
            Return my_ApplicationPath
        End Get
    End Property
    ''' <summary>
    ''' Builds the path by direct concatenation, so g_ApplicationPath must already end with a
    ''' separator. GetFullPath then normalises the result, for example collapsing ".." segments.
    ''' </summary>
    Friend ReadOnly Property g_ApplicationMacroTemplatePath As String
        Get
            Return System.IO.Path.GetFullPath(String.Format("{0}MacroTemplates\", g_ApplicationPath))
        End Get
    End Property
    ''' <summary>
    ''' Active folders for data, output and macros. Main copies the defaults into them, then
    ''' replaces them with the selected institution's folders when an institutions file exists.
    ''' </summary>
    Friend g_ApplicationOutputPathCurrent As String = String.Empty
    Friend g_ApplicationDataPathCurrent As String = String.Empty
    Friend g_ApplicationMacroPathCurrent As String = String.Empty

    ''' <summary>
    ''' One GUID is drawn per process and reused by every session file name below, so all of a run's
    ''' temporary files share one prefix. Two instances started side by side get different names,
    ''' for example "&lt;guid&gt;_CALNEVIO.mdb".
    ''' </summary>
    Private ReadOnly Property SessionKey As String = String.Concat(Guid.NewGuid().ToString())
    Friend ReadOnly Property g_CalnevioBatchLogFileSession() As String
        Get
            Return String.Format("{0}_BatchLog.txt", SessionKey)
        End Get
    End Property
    ''' <summary>
    ''' In batch mode, Main deletes any existing file with this name before CreateAccessFile builds
    ''' a fresh one.
    ''' </summary>
    Friend ReadOnly Property g_TempFileCalnevioSession() As String
        Get
            Return String.Format("{0}_CALNEVIO.mdb", SessionKey)
        End Get
    End Property
    ''' <summary>
    ''' Recreated on every MakeTempSpecimenFile call.
    ''' </summary>
    Friend ReadOnly Property g_TempFileSpecimenSortingSession() As String
        Get
            Return String.Format("{0}_Specimens.mdb", SessionKey)
        End Get
    End Property
    Friend ReadOnly Property g_TempFileTranslationsSession() As String
        Get
            Return String.Format("{0}_Translations.mdb", SessionKey)
        End Get
    End Property
    Friend ReadOnly Property g_TempFileQuickAnalysisBacTrackSession() As String
        Get
            Return String.Format("{0}_QuickAnalysisBacTrack.mdb", SessionKey)
        End Get
    End Property
    Friend ReadOnly Property g_TempFileDataEntryCopyDBFSession() As String
        Get
            Return String.Format("{0}_DataEntryCopy.dbf", SessionKey)
        End Get
    End Property
    Friend ReadOnly Property g_TempFileSampleReportDataSession() As String
        Get
            Return String.Format("{0}_SampleClinicalReport.dbf", SessionKey)
        End Get
    End Property
    ''' <summary>
    ''' Deleted by CloseApplication when the process ends.
    ''' </summary>
    Friend ReadOnly Property g_TempFileValidEntriesSession() As String
        Get
            Return String.Format("{0}_ValidEntries.txt", SessionKey)
        End Get
    End Property
    Friend ReadOnly Property g_TempFileSaTScanCasesSession() As String
        Get
            Return String.Format("{0}_SaTScan.cas", SessionKey)
        End Get
    End Property
    Friend ReadOnly Property g_TempFileTwoByteTestSession() As String
        Get
            Return String.Format("{0}_TwoByteTest.txt", SessionKey)
        End Get
    End Property
    Friend ReadOnly Property g_TempFileTranslationDictionarySession() As String
        Get
            Return String.Format("{0}_TranslationDictionary.txt", SessionKey)
        End Get
    End Property
    Friend ReadOnly Property g_TempFileQuickAnalysisSession() As String
        Get
            Return String.Format("{0}_QuickAnalysis.txt", SessionKey)
        End Get
    End Property
    ''' <summary>
    ''' Main deletes this log at startup, before any analysis can write to it.
    ''' </summary>
    Friend ReadOnly Property g_TempSaTScanLogSession() As String
        Get
            Return String.Format("{0}_SaTScanLog.txt", SessionKey)
        End Get
    End Property

    'Culture
    Private my_StaticCulture As New System.Globalization.CultureInfo("en-US")
    ''' <summary>
    ''' Returns the same en-US culture instance on every call, whatever the machine's regional
    ''' settings. Formatting and parsing that go through it therefore behave the same on every
    ''' machine.
    ''' </summary>
    Friend ReadOnly Property UserCulture As CultureInfo
        Get
            Return my_StaticCulture
        End Get
    End Property

    'Configuration Paths
    Friend g_ApplicationCodePath As String
    Friend g_ApplicationExpertRulePath As String
    Friend g_ApplicationLanguagePath As String
    Friend g_ApplicationDocumentPath As String
    Friend g_ApplicationConfigPath As String
    Friend g_ApplicationOutputPathDefault As String
    Friend g_ApplicationDataPathDefault As String
    Friend g_ApplicationMacroPathDefault As String

    'Language variables
    Friend g_ProgramLanguage As Language
    Friend g_LanguageCharacterSet As Integer
    Friend g_TwoByteSystem As Boolean
    Friend g_ArabicSystem As Boolean
    Friend g_UsingTwoByteLanguage As Boolean
    Friend g_UsingBidirectionalLanguage As Boolean

    'Other variables
    Friend g_CommonDialogPath As String
    Friend g_LastConfigFile As String
    Friend g_PreviousDataFilePaths() As String
    Friend g_PreviousDataFileNames() As String
    Friend g_DataFilesMoved As String
    Friend g_PrinterAnalysisFont As FontInfo
    Friend g_ScreenFont As FontInfo
    Friend g_PrinterReportFont As FontInfo

    Friend IniFile As String
    Friend g_UseInstitutionINIFile As Boolean
    Friend g_InstitutionPaths() As InstitutionPaths
    Friend g_CurrentInstitutionIndex As Integer

    Friend Specimens() As Specimen
    Friend SpecimenTypeNumberListPositions() As Integer

    Friend Laboratory As Laboratory
    Friend Locations() As Location
    Friend LocationTypes() As CodeText
    Friend PatientTypes() As CodeText
    Friend Institutions() As CodeText
    Friend Departments() As CodeText
    Friend DepartmentsDefault() As CodeText
    Friend g_LabDataFields() As DataField
    Friend g_NumLabDataFields_WithoutAbx As Integer
    Friend g_ClinicalReportFormat As ClinicalReportFormat
    Friend g_ClinicalReportFormatTemporary As ClinicalReportFormat
    Friend g_NarmsLab As Boolean
    Friend g_LabDrugs() As Drug
    Friend g_AnalysisName As String
    Friend g_AnalysisCurrentLabDrugs() As CurrentDrug
    Friend g_SpeciesBreakpoint() As SpecialBreakpoint
    Friend g_AnalysisCurrentDrugAdditionalBreakpoints() As CurrentDrug
    Friend g_NumPanels As Integer
    Friend g_NumProfileDrugsPrimary() As Integer
    Friend g_NumProfileDrugsTotal() As Integer
    Friend g_ProfileNames() As String

    Friend g_ExpertRulesUserDefined() As ExpertRule
    Friend g_ExpertRulesPreDefined() As ExpertRule
    Friend g_ExpertRulesAlertCombined() As ExpertRule
    Friend g_ExpertRulesAlertCombinedDataEntry() As ExpertRule
    Friend g_ExpertRuleUserDefinedTemp As ExpertRule  'Used to temporarily store the definition of the rule being edited
    Friend g_IfUseExpertRulesDataEntry As Boolean
    Friend g_DisabledPredefinedExpertRulesSource() As String
    Friend g_DisabledPredefinedExpertRulesDescriptionShort() As String
    Friend g_ExpertRulesAbxReporting() As ExpertRule
    Friend g_ExpertRulesAbxReportingDataEntry() As ExpertRule
    Friend g_ExpertRulesAbxReportingTemp As ExpertRule
    Friend g_ExpertRulesAbxPanels() As ExpertAbxSelectivePanels   'Can select a new addon panel depending on difference between base and selective panel
    Friend g_ExpertRulesAbxInterpretation() As ExpertRule
    Friend g_ExpertRulesAbxInterpretationDataEntry() As ExpertRule
    Friend g_ExpertRuleModifyAbxInterpretationInsufficientInfo() As Boolean  'Not enough information to apply - do not apply rule

    Friend OldNumSpeciesBreakpoints() As Integer
    Friend DataEntryFileInfo As FileName
    Friend g_CurrentProfileNumber As Integer
    Friend g_CurrentPanelNumber As Integer

    Friend g_BacTrackPerctSusceptible_Lookup() As Single
    Friend g_BactrackComment() As Integer
    Friend g_RisDictionaryExists As Boolean
    Friend g_ProfileDictionaryExists As Boolean
    Friend g_NumTestedByDrug() As Integer
    Friend g_NumTestedByDrug_Lookup() As Integer
    Friend g_NumIsolatesByOrganism_Lookup As Integer
    Friend g_NumPatientsByOrganism_Lookup As Integer
    Friend g_NumIsolatesByOrganismRIS_Lookup As Integer
    Friend g_NumIsolatesByMonth() As Integer
    Friend g_NumIsolatesByMonth_Lookup() As Integer
    Friend g_NumPatientsByColumn() As Integer
    Friend g_NumPatientsByColumn_Lookup() As Integer
    Friend g_NumIsolatesByColumn() As Integer
    Friend g_NumIsolatesByColumn_Lookup() As Integer
    Friend g_NumPatientsByProfileByMonth_Lookup() As Integer
    Friend g_NumPatientsByProfile_Lookup As Integer
    Friend g_NumIsolatesByProfile_Lookup As Integer
    Friend g_SaTScan As Boolean

    Friend g_Analysis As Analysis
    Friend g_AnalysisOptions As AnalysisOptions
    Friend g_AnalysisAlerts As AnalysisAlerts
    Friend g_AnalysisExportFiles As AnalysisExportFiles
    Friend g_AnalysisClusterDetectionOptions As ClusterAlertOptions
    Friend g_AnalysisOrganisms() As Organism
    Friend g_AnalysisFiles() As FileName
    Friend g_Criteria() As Criteria
    Friend g_DrugCriteria() As Criteria
    Friend g_DrugCriteriaAbridged() As Criteria

    Friend g_CancelAnalysis As Boolean
    Friend g_QuickAnalysisStandardOptions As QuickAnalysisStandardOptions

    Friend OldDataDrugStartColumn As Integer
    ''' <summary>
    ''' Declared with zero upper bounds, so each starts as a one-element array. UBound calls succeed
    ''' before the array is resized.
    ''' </summary>
    Friend OldBreakPoint0(0, 0, 0) As Single
    Friend OldSpecialSpecies(0, 0) As String
    Friend OldSpeciesDrugNum(0, 0) As Integer
    Friend OldSpeciesBreakpoint(0, 0, 0) As Single
    ''' <summary>
    ''' New Integer(0, 0) {} makes a 1-by-1 array, so bound checks on these panel and profile tables
    ''' work before they are filled.
    ''' </summary>
    Friend g_DrugPanels As Integer(,) = New Integer(0, 0) {}  'Can be redefined as a smaller array if not all panels are used
    Friend g_DrugPanelsSelective As Integer(,) = New Integer(0, 0) {}
    Friend g_ProfileDrugs As Integer(,) = New Integer(0, 0) {}

#Region "Session"
    ''' <summary>
    ''' Created when the module is first initialised. Main shows it only for interactive starts and
    ''' closes it before the main window opens.
    ''' </summary>
    Private SplashScreen As frmAbout = New frmAbout()


    ''' <summary>
    ''' Returns a new 1280 by 720 size on every read, so callers cannot change the shared default.
    ''' </summary>
    Friend ReadOnly Property DefaultFormSize As Size
        Get
            Dim FormSize As New System.Drawing.Size(1280, 720)
            Return FormSize
        End Get
    End Property

    ''' <summary>
    ''' On Error Resume Next lets shutdown continue even if the cleanup of analysis files raises an
    ''' error.
    ''' </summary>
    Private Sub SessionCloseCalnevioSession()
        On Error Resume Next 'Handles exception if closed accidentally

        FileHelper.CleanUpTemporaryAnalysisFiles()

    End Sub

    ''' <summary>
    ''' Inserts a session number before the extension and swaps the "~Temp_" prefix for the assembly
    ''' name. For example, "~Temp_data.mdb" with session 3 becomes "~Temp_data_3.mdb" and then
    ''' "~&lt;AssemblyName&gt;_data_3.mdb". The name is expected to contain a dot.
    ''' </summary>
    Private Function SessionGetTempFileName(ByRef TheTempFileName As String,
                                                ByRef TheSessionNumber As Integer) As String

        Dim Ln As Integer
        Dim LnStart As Integer
        Dim fFirstPartTempFile As String
        Dim fSecondPartTempFile As String

        Ln = Len(TheTempFileName)

        ' Scans from the end, so the last dot marks the extension. For "a.b.mdb" the split is
        ' "a.b" and "mdb".
        For i = Ln To 1 Step -1
            If Mid(TheTempFileName, i, 1) = "." Then
                LnStart = i
                Exit For
            End If
        Next i

        fFirstPartTempFile = Left(TheTempFileName, LnStart - 1)
        fSecondPartTempFile = Mid(TheTempFileName, LnStart + 1)

        SessionGetTempFileName = fFirstPartTempFile & "_" & CStr(TheSessionNumber) & "." & fSecondPartTempFile


        ' Replace acts on every occurrence, and a name without "~Temp_" passes through unchanged.
        SessionGetTempFileName = Replace(SessionGetTempFileName, "~Temp_", "~" & My.Application.Info.AssemblyName & "_")

    End Function

    ''' <summary>
    ''' Fills the fixed, language-independent lookup lists and resets the analysis and expert-rule
    ''' arrays to single empty slots. Main calls it once, after the code database is open and before
    ''' the language dictionaries are set.
    ''' </summary>
    Private Sub SetGlobalVariables()
        Dim RefDateFormat As String


        'Load MIC ranges for dilution test interpretation
        g_TwoByteSystem = TwoByteCharacterSystem()
        ' VB6 format "d/mmm/y" gives the day, the abbreviated month and the day of the year, so
        ' with an English month this is "1/Jan/1". The flag is set when position 4, which falls
        ' inside the month abbreviation when the separator is one character, comes out as a
        ' question mark.
        RefDateFormat = VB6.Format(#1/1/1980#, "d/mmm/y")
        g_ArabicSystem = (Asc(Mid(RefDateFormat, 4, 1)) = &H3F)  '&H3F = "?"

        ' Three entries, indices 0 to 2, set to 0, 1 and 1.
        ReDim MIC(2)
        MIC(0) = 0
        MIC(1) = 1
        MIC(2) = 1


        ' Index order is the test-method number used elsewhere: 0 is disk diffusion, 1 is MIC and
        ' 2 is Etest. The full and short arrays must stay aligned index by index.
        ReDim g_TestMethodText(NumTestMethods)
        ReDim g_TestMethodTextShort(NumTestMethods)
        g_TestMethodText(0) = "Disk diffusion"
        g_TestMethodTextShort(0) = "Disk"
        g_TestMethodText(1) = "MIC"
        g_TestMethodTextShort(1) = "MIC"
        g_TestMethodText(2) = "Etest"
        g_TestMethodTextShort(2) = "Etest"

        'Show BacTrack scale.
        ReDim g_BacTrackFlags(6)
        ' Slot 0 is left unset, so flag levels run from 1 to 6.
        g_BacTrackFlags(1) = "~"
        g_BacTrackFlags(2) = "+"
        g_BacTrackFlags(3) = "*"
        g_BacTrackFlags(4) = "#"
        g_BacTrackFlags(5) = "@"
        g_BacTrackFlags(6) = "!"

        ' Indexed by priority 1 to 3. Slot 0 has no text.
        ReDim g_ExpertRulePriorityText(3)
        g_ExpertRulePriorityText(1) = "Low priority"
        g_ExpertRulePriorityText(2) = "Medium priority"
        g_ExpertRulePriorityText(3) = "High priority"

        ' Five alert texts at indices 0 to 4. Code that stores these by index depends on this
        ' order.
        ReDim g_QualityControlAlerts(4)
        g_QualityControlAlerts(0) = "Susceptible strains are rare"
        g_QualityControlAlerts(1) = "Resistant strains are rare"
        g_QualityControlAlerts(2) = "The resistance pattern Is rare"
        g_QualityControlAlerts(3) = "Disk diffusion Is Not recommended for this organism And antibiotic"
        g_QualityControlAlerts(4) = "Other problem"

        ' Slot 0 holds "Unknown", so a month number 1 to 12 indexes its name directly and 0 stands
        ' for a missing month.
        ReDim g_MonthNames(12)
        g_MonthNames(0) = "Unknown"
        g_MonthNames(1) = "January"
        g_MonthNames(2) = "February"
        g_MonthNames(3) = "March"
        g_MonthNames(4) = "April"
        g_MonthNames(5) = "May"
        g_MonthNames(6) = "June"
        g_MonthNames(7) = "July"
        g_MonthNames(8) = "August"
        g_MonthNames(9) = "September"
        g_MonthNames(10) = "October"
        g_MonthNames(11) = "November"
        g_MonthNames(12) = "December"

        ' Single empty slot. The laboratory's drug list is loaded into this later.
        ReDim g_LabDrugs(0)


        SetProfileNames()

        ' Sized to 0..13, but the loop fills only 0 to 12, so slot 13 keeps its default values.
        ReDim OldDepartments(13)
        ReDim DepartmentsDefault(0)
        ReDim Departments(0)

        For i = 0 To 12
            With OldDepartments(i)
                Select Case i
                    Case 0
                        ' Entry 0 is the blank department: a three-space code with empty text.
                        .Code = "   "
                        .Text = ""
                    Case 1
                        .Code = "med"
                        .Text = "Medicine"
                    Case 2
                        .Code = "sur"
                        .Text = "Surgery"
                    Case 3
                        .Code = "icu"
                        .Text = "Intensive care unit"
                    Case 4
                        .Code = "obg"
                        .Text = "Obstetrics/Gynecology"
                    Case 5
                        .Code = "ped"
                        .Text = "Pediatrics"
                    Case 6
                        .Code = "neo"
                        .Text = "Neonatology"
                    Case 7
                        .Code = "eme"
                        .Text = "Emergency"
                    Case 8
                        .Code = "out"
                        .Text = "Outpatient"
                    Case 9
                        .Code = "com"
                        .Text = "Community"
                    Case 10
                        .Code = "mix"
                        .Text = "Mixed"
                    Case 11
                        .Code = "oth"
                        .Text = "Other"
                    Case 12
                        .Code = "pic"
                        .Text = "Pediatric ICU"
                End Select
            End With
        Next i

        'Default departments
        DefineDefaultDepartments(DepartmentsDefault)


        'Location types
        ReDim LocationTypes(20)
        ' The loop starts at 1, so slot 0 is left at its default and the 20 location types occupy
        ' 1 to 20.
        For i = 1 To UBound(LocationTypes)
            With LocationTypes(i)
                Select Case i
                    Case 1
                        .Code = "out"
                        .Text = "Outpatient"
                    Case 2
                        .Code = "in"
                        .Text = "Inpatient"
                    Case 3
                        .Code = "inx"
                        .Text = "Inpatient (non-ICU)"
                    Case 4
                        .Code = "icu"
                        .Text = "Intensive care unit"
                    Case 5
                        .Code = "int"
                        .Text = "Intermediate care unit"
                    Case 6
                        .Code = "eme"
                        .Text = "Emergency"
                    Case 7
                        .Code = "nur"
                        .Text = "Nursing home"
                    Case 8
                        .Code = "com"
                        .Text = "Community"
                    Case 9
                        .Code = "hos"
                        .Text = "Other hospital"
                    Case 10
                        .Code = "lab"
                        .Text = "Laboratory"
                    Case 11
                        .Code = "aba"
                        .Text = "Abattoir"
                    Case 12
                        .Code = "vet"
                        .Text = "Veterinary clinic"
                    Case 13
                        .Code = "far"
                        .Text = "Farm"
                    Case 14
                        .Code = "fie"
                        .Text = "Field"
                    Case 15
                        .Code = "sto"
                        .Text = "Store/Market"
                    Case 16
                        .Code = "res"
                        .Text = "Restaurant"
                    Case 17
                        .Code = "zoo"
                        .Text = "Zoo"
                    Case 18
                        .Code = "mix"
                        .Text = "Mixed"
                    Case 19
                        .Code = "unk"
                        .Text = "Unknown"
                    Case 20
                        .Code = "oth"
                        .Text = "Other"
                End Select
            End With
        Next i

        'Patient types
        ReDim PatientTypes(7)
        ' As with location types, slot 0 is unused and the seven patient types fill 1 to 7.
        For i = 1 To UBound(PatientTypes)
            With PatientTypes(i)
                Select Case i
                    Case 1
                        .Code = "adu"
                        .Text = "Adult"
                    Case 2
                        .Code = "ped"
                        .Text = "Pediatric"
                    Case 3
                        .Code = "new"
                        .Text = "Newborn"
                    Case 4
                        .Code = "ger"
                        .Text = "Geriatric"
                    Case 5
                        .Code = "mix"
                        .Text = "Mixed"
                    Case 6
                        .Code = "unk"
                        .Text = "Unknown"
                    Case 7
                        .Code = "oth"
                        .Text = "Other"
                End Select
            End With
        Next i

        ' Index 0 means include, shown as blank text, and index 1 means exclude.
        ReDim g_IncludeExclude(1)
        g_IncludeExclude(0) = String.Empty
        g_IncludeExclude(1) = "Exclude"

        ' Seven algorithm names at indices 0 to 6. The index is the algorithm choice, so the order
        ' is significant.
        ReDim g_ClusterDetectionAlgorithms(6)
        g_ClusterDetectionAlgorithms(0) = "Space-Time Permutation"
        g_ClusterDetectionAlgorithms(1) = "Temporal Poisson"
        g_ClusterDetectionAlgorithms(2) = "CUSUM-Mild"
        g_ClusterDetectionAlgorithms(3) = "CUSUM-Medium"
        g_ClusterDetectionAlgorithms(4) = "CUSUM-Ultra"
        g_ClusterDetectionAlgorithms(5) = "Moving average"
        g_ClusterDetectionAlgorithms(6) = "Exponential weighted moving average"

        ' Reset to a single slot each, so criteria and rule lists start empty on every startup.
        ReDim g_Criteria(0)
        ReDim g_DrugCriteria(0)
        ReDim g_DrugCriteriaAbridged(0)

        'Initialize expert rules
        ReDim g_ExpertRulesAlertCombined(0)
        ReDim g_ExpertRulesUserDefined(0)
        ReDim g_ExpertRulesPreDefined(0)
        ReDim g_ExpertRulesAbxReporting(0)
        ReDim g_ExpertRulesAbxInterpretation(0)

        'Organism Types
        Dim Code As String  'Used in filter by organism macro
        Dim TypeString As String  'Used in expression builder
        Dim Description As String

        ' Eight organism types, 0 to 7. Each entry's TypeValue equals its index, so
        ' g_OrganismTypes(t).TypeValue = t for every t.
        ReDim g_OrganismTypes(7)

        ' Cleared before the loop. Each Case assigns all three values, and every index from 0 to 7
        ' has a Case, so no entry inherits values from the previous one.
        Code = String.Empty
        TypeString = String.Empty
        Description = String.Empty
        For i = 0 To 7
            g_OrganismTypes(i).TypeValue = i
            Select Case i
                Case 0
                    Code = "GM+"
                    TypeString = "+"
                    Description = "Gram positive organisms"
                Case 1
                    Code = "GM-"
                    TypeString = "-"
                    Description = "Gram negative organisms"
                Case 2
                    Code = "ANA"
                    TypeString = "a"
                    Description = "Anaerobes"
                Case 3
                    Code = "MYC"
                    TypeString = "m"
                    Description = "Mycobacteria"
                Case 4
                    Code = "FUN"
                    TypeString = "f"
                    Description = "Fungi"
                Case 5
                    Code = "PAR"
                    TypeString = "w"
                    Description = "Parasites"
                Case 6
                    Code = "BAC"
                    TypeString = "b"
                    Description = "Other bacteria"
                Case 7
                    Code = "OTH"
                    TypeString = "o"
                    Description = "Other organisms"
            End Select
            With g_OrganismTypes(i)
                .Code = Code
                .TypeString = TypeString
                .Name = Description
            End With
        Next i

        ' Leaves before the Err1 label, so normal completion never reaches the handler code.
        Exit Sub

Err1:
        errMsg(Err, "SetGlobalVariables", MODULE_NAME, False, False)
        Resume


    End Sub

    ''' <summary>
    ''' Builds a fresh DAO database for the session's sorted specimen list and returns it through
    ''' dbLanguage, with one empty "Specimens" table. The database's collation decides the order in
    ''' which text fields sort, so the choice of locale string here fixes the specimen sort order.
    ''' </summary>
    Private Sub MakeTempSpecimenFile(ByVal UseLanguageSortOrder As Boolean,
                                         ByRef l_MaxSpecimenNameLength As Integer,
                                         ByRef dbLanguage As DAO.Database,
                                         ByRef dbLanguageOpen As Boolean)
        'dbLanguage:  Relates to temporary database used to translate valid values, sort specimens.
        '             Can use for other files if need be.

        Dim strLCID As String = String.Empty
        Dim tdf As DAO.TableDef
        Dim fld As DAO.Field
        Dim tmpExists As Boolean

        'Temporary specimen file.  Translated during sort.
        If modDatabaseTools.FileExists(g_TemporaryFilesPath, g_TempFileSpecimenSortingSession, False, tmpExists) Then
            ' Any copy left from an earlier call is removed first, because CreateDatabase fails
            ' when the target file already exists.
            System.IO.File.Delete(g_TemporaryFilesPath & g_TempFileSpecimenSortingSession)
        End If

        If UseLanguageSortOrder = True Then
            ' GetLanguageParameter fills strLCID with the current language's locale string.
            ' Passing it to CreateDatabase makes text comparisons in this database follow that
            ' language.
            GetLanguageParameter(strLCID)  'Sort specimens in current language's order.
            ' Workspaces(0) is the engine's default workspace.
            dbLanguage = myDAODBEngine_definst.Workspaces(0).CreateDatabase(g_TemporaryFilesPath &
                                                                    g_TempFileSpecimenSortingSession,
                                                                    strLCID)
        Else
            'Specimen file is temporary file.  No need to worry about installing new codes and languages
            'as with the specimen file.
            dbLanguage = myDAODBEngine_definst.Workspaces(0).CreateDatabase(g_TemporaryFilesPath &
                                                                g_TempFileSpecimenSortingSession,
                                                                ";LANGID=0x0409;CP=1252;COUNTRY=0")
        End If
        ' Set as soon as the database exists, so the caller knows it has an open database to close
        ' even if building the table fails afterwards.
        dbLanguageOpen = True
        ' Fields are appended to the TableDef before the TableDef itself is appended, because DAO
        ' rejects appending a table that has no fields.
        tdf = dbLanguage.CreateTableDef("Specimens")

        ' Returned to the caller as the specimen name limit of 60. The Name columns are created
        ' with twice this size, 120 characters.
        l_MaxSpecimenNameLength = 60
        With tdf
            'Category fields
            fld = .CreateField("Human", DAO.DataTypeEnum.dbBoolean, 1)
            .Fields.Append(fld)
            fld = .CreateField("Animal", DAO.DataTypeEnum.dbBoolean, 1)
            .Fields.Append(fld)
            fld = .CreateField("Food", DAO.DataTypeEnum.dbBoolean, 1)
            .Fields.Append(fld)
            fld = .CreateField("Feed", DAO.DataTypeEnum.dbBoolean, 1)
            .Fields.Append(fld)
            fld = .CreateField("Plant", DAO.DataTypeEnum.dbBoolean, 1)
            .Fields.Append(fld)
            fld = .CreateField("Environment", DAO.DataTypeEnum.dbBoolean, 1)
            .Fields.Append(fld)

            'Name/code fields
            fld = .CreateField("Numeric", DAO.DataTypeEnum.dbText, 3)
            fld.AllowZeroLength = True
            .Fields.Append(fld)
            ' Both code columns are sized from g_NumAlertFields, which gives 15 characters.
            fld = .CreateField("Code", DAO.DataTypeEnum.dbText, g_NumAlertFields)
            fld.AllowZeroLength = True
            .Fields.Append(fld)
            fld = .CreateField("Name", DAO.DataTypeEnum.dbText, l_MaxSpecimenNameLength * 2)
            fld.AllowZeroLength = True
            .Fields.Append(fld)
            'Fields that allow conversion of code/name back to English code.
            'This technique allows the program to work in multiple languages
            fld = .CreateField("CodeEnglish", DAO.DataTypeEnum.dbText, g_NumAlertFields)
            fld.AllowZeroLength = True
            .Fields.Append(fld)
            fld = .CreateField("NameEnglish", DAO.DataTypeEnum.dbText, l_MaxSpecimenNameLength * 2)
            fld.AllowZeroLength = True
            .Fields.Append(fld)


            ' Size 0 is passed for a Boolean, whose storage size DAO fixes regardless of this
            ' argument.
            fld = .CreateField("ShortList", DAO.DataTypeEnum.dbBoolean, 0)
            .Fields.Append(fld)
        End With
        ' The table becomes part of the database only here. A failure before this point leaves the
        ' database with no Specimens table.
        dbLanguage.TableDefs.Append(tdf)

    End Sub

    ''' <summary>
    ''' Opens the code database over ADO and keeps one keyset, optimistic-lock recordset per code
    ''' table in the module's globals. Returns True only when every step succeeds. FileNotFound is
    ''' set to True only when the database file cannot be found; every other failure returns False
    ''' and leaves FileNotFound as it was, which is why Main clears it before each call.
    ''' </summary>
    Private Function ReadCodeFiles(ByRef FileNotFound As Boolean) As Boolean
#If Not DEBUG Then
        ' The handler is armed only in non-DEBUG builds. In debug builds a runtime error
        ' propagates to the caller instead of being turned into a False result.
        On Error GoTo Err1
#End If

        Dim tmpExists As Boolean


        ' FindFilePath returns the configured code folder when the file is there and the
        ' application folder otherwise. This check then decides whether the file exists in
        ' whichever folder was chosen.
        tmpExists = FileExists(FindFilePath(g_ApplicationCodePath, g_CalnevioCodeDBFile),
            g_CalnevioCodeDBFile, True, tmpExists)
        If tmpExists = False Then
            FileNotFound = True
            ReadCodeFiles = False
            Exit Function
        End If

        ' The connection is stored in the global so the recordsets opened next share it, and so
        ' Main can close it before a retry.
        If OpenAccessConnectionADO(g_CalnevioCodesConnectionADO, FindFilePath(g_ApplicationCodePath, g_CalnevioCodeDBFile), g_CalnevioCodeDBFile) = False Then
            ReadCodeFiles = False
            Exit Function
        End If

        ' Only the organism table is opened sorted, on its ORGANISM field. Every other table is
        ' opened with an empty sort argument.
        If (OpenAccessRecordsetADO(g_CalnevioCodesConnectionADO, g_rstOrganismTable,
            g_CalnevioOrganismTable, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdTable, "ORGANISM")) = False Then 'ORGANISM = sort field
            ReadCodeFiles = False
            Exit Function
        Else
            ' At least one common organism must load. A zero or negative count is treated as an
            ' unreadable code database.
            g_NumCommonOrganisms = LoadCommonOrganisms()
            If g_NumCommonOrganisms < 1 Then
                ReadCodeFiles = False
                Exit Function
            End If
        End If
        ' An early return leaves any recordsets opened before it in place. Main closes the
        ' connection before the next attempt.
        If (OpenAccessRecordsetADO(g_CalnevioCodesConnectionADO, g_rstCountryTable,
            g_CalnevioCountryTable, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdTable, "")) = False Then
            ReadCodeFiles = False
            Exit Function
        End If
        If (OpenAccessRecordsetADO(g_CalnevioCodesConnectionADO,
                g_rstDataFieldsTable, g_CalnevioDataFieldTable, ADODB.CursorTypeEnum.adOpenKeyset,
                ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdTable, "")) = False Then
            ReadCodeFiles = False
            Exit Function
        End If
        If (OpenAccessRecordsetADO(g_CalnevioCodesConnectionADO,
                g_rstAntibioticsTable, g_CalnevioAntibioticTable, ADODB.CursorTypeEnum.adOpenKeyset,
                ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdTable, "")) = False Then
            ReadCodeFiles = False
            Exit Function
        End If
        If OpenAccessRecordsetADO(g_CalnevioCodesConnectionADO,
                g_rstBreakpointsSpeciesSpecific, g_CalnevioAntibioticSpecialBreakpointsTable,
                ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdTable, "") = False Then
            ReadCodeFiles = False
            Exit Function
        End If
        If OpenAccessRecordsetADO(g_CalnevioCodesConnectionADO,
                g_rstQCRangesTable, g_CalnevioQCRangesTable,
                ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdTable, "") = False Then
            ReadCodeFiles = False
            Exit Function
        End If

        ' Runs only after all six tables are open.
        RetrieveBreakpointReferences()

        ReadCodeFiles = True

' Both the success path and the error handler leave through this label.
ExitFunction:
        Exit Function
Err1:
        ' Reports the error, forces a False result and resumes at ExitFunction, so the caller sees
        ' a normal failure return.
        errMsg(Err, "ReadCodeFiles", MODULE_NAME, False, False)
        ReadCodeFiles = False
        Resume ExitFunction
        Resume

    End Function
#End Region


    ''' <summary>
    ''' Startup sequence. Main resolves paths and settings, decides between interactive and batch
    ''' mode from the command line, opens the code database with user-assisted retries, fills the
    ''' global lookup lists, then either shows the main window modally or runs one batch job and
    ''' ends the process. Any code path that reaches CloseApplication ends the process there.
    ''' </summary>
    Public Sub Main()

        Dim FoundOrganismCodeFiles As Boolean
        Dim FileNotFound As Boolean
        Dim IniFileFound As Boolean
        Dim j As Integer
        Dim BatchRecord As String
        Dim TempString As String
        Dim BatchArguments() As String
        Dim DataFilePath As String
        Dim DataFileName As String
        Dim CurrentDataFilePath As String
        Dim CurrentDataFileName As String
        Dim OutputFileName As String
        Dim DataFiles() As FileName = {}
        Dim ExportFiles As New AnalysisExportFiles
        Dim AlertFilters() As Criteria = {}
        Dim ReportOptions() As ReportComponent
        Dim ReportComponentsPrint() As Boolean
        Dim QuickAnalysisOK As Boolean 'Quick analysis ok (indicates problems running SaTScan unrelated to program's code)
        Dim RunOK As Boolean

        ' GetCommandLineArgs includes the executable path as its first element, so a count below 2
        ' means no arguments were given and this is an interactive start.
        If Environment.GetCommandLineArgs().Count < 2 Then
            'Show splash screen when running program normally, not for macros or reports
            SplashScreen.Show()
        End If

        ' Created before anything else so later steps can rely on a non-null laboratory record.
        Laboratory = New Laboratory

        g_SaTScan = True

        If g_UseADO = True Then
            g_UseADO = True
        Else
            g_UseADO = False
        End If


        '-------------------------------------------------------------------------------------------------------------
        'Initialize application data
        '------------------------------------------------------------------------------------------------------------
        'Application path
        my_ApplicationPath = FixPathName(My.Application.Info.DirectoryPath)

        'Delete the session's SaTScan log file
        If modDatabaseTools.FileExists(g_TemporaryFilesPath, g_TempSaTScanLogSession, False, False) = True Then
            System.IO.File.Delete(g_TemporaryFilesPath & g_TempSaTScanLogSession)
        End If


        'Initialize application
        IniFileFound = SetIniFileName()
        ' Defaults are applied first, so values read from the INI file override them and settings
        ' missing from the file keep their defaults.
        SetDefaultApplicationOptions()
        If IniFileFound = True Then
            If ReadAppVars() = False Then
                CloseApplication("Could Not open INI file")
            End If
        End If
        ' The current folders start as the defaults. An institutions file, if present, replaces
        ' them below.
        g_ApplicationDataPathCurrent = g_ApplicationDataPathDefault
        g_ApplicationOutputPathCurrent = g_ApplicationOutputPathDefault
        g_ApplicationMacroPathCurrent = g_ApplicationMacroPathDefault

        'Read institution ini file
        TempString = "Institutions.INI"
        ' Single slot, so UBound is 0 unless the institutions file adds entries.
        ReDim g_InstitutionPaths(0)
        If FileExists(g_ApplicationPath, TempString, False, False) Then
            'Institutions.ini file automatically checks. Indicates whether institution file exists.
            ReadInstitutionINIFile(TempString)
            ' The flag becomes True only when the file added at least one entry beyond slot 0.
            g_UseInstitutionINIFile = UBound(g_InstitutionPaths) > 0
            ' Takes data, output and macro folders from the currently selected institution. With
            ' no extra entries this reads slot 0.
            With g_InstitutionPaths(g_CurrentInstitutionIndex)
                g_ApplicationDataPathCurrent = .DataPath
                g_ApplicationOutputPathCurrent = .OutputPath
                g_ApplicationMacroPathCurrent = .MacrosPath
            End With
        End If


        'Determine whether program should run as a batch file.

        BatchRecord = Trim(Command())
        ' Argument 1 is the first token. j receives the token count used later by the ENCRYPT
        ' branch.
        ReDim BatchArguments(0)
        DataFilePath = String.Empty
        DataFileName = String.Empty

        If BatchRecord <> String.Empty Then
            ' The space delimiter splits the command line into tokens. For example, "ENCRYPT
            ' in.dat out.dat" yields three tokens, with BatchArguments(1) = "ENCRYPT".
            ParseDelimitedLine(BatchRecord, " ", True, j, BatchArguments, 0, True)
            ' ENCRYPT switches to batch mode straight away and skips the file check that follows.
            Select Case UCase(BatchArguments(1)) 'If the string passed by the command line is not ENCRYPT, assume it is the name of a macro file.
                Case "ENCRYPT"
                    g_BatchMode = True
                    GoTo EndOfIf1
                Case Else
            End Select


            ' Any first argument other than ENCRYPT is treated as a path. Quotes are stripped and
            ' the result is resolved against the default macro folder when no usable folder is
            ' given.
            BatchArguments(1) = Replace(BatchArguments(1), DoubleQuote, "")
            ExtractFileNamePath(BatchArguments(1), DataFilePath, DataFileName, UsePath(g_ApplicationMacroPathDefault))
            ' Batch mode is entered only when the named file exists. Otherwise the program starts
            ' interactively and ignores the argument.
            g_BatchMode = FileExists(DataFilePath, DataFileName, False, False)
EndOfIf1:
        End If

        ' Leaves only when the code database has been read. Each failure either asks the user for
        ' the file location and retries, or ends the process through CloseApplication, which never
        ' returns.
        While True
            'Search and open code files
            If g_CalnevioCodesConnectionADO IsNot Nothing AndAlso g_CalnevioCodesConnectionADO.State <> ADODB.ObjectStateEnum.adStateClosed Then
                ' Closes the connection left open by an earlier failed pass, so ReadCodeFiles can
                ' open it again.
                g_CalnevioCodesConnectionADO.Close()
            End If
            ' Cleared on each pass because ReadCodeFiles sets it but never resets it.
            FileNotFound = False
            FoundOrganismCodeFiles = ReadCodeFiles(FileNotFound) 'Read code database files
            ' FileNotFound is set only when the file is missing and is reset at the start of
            ' each pass.
            If FoundOrganismCodeFiles = True Then Exit While 'codes successfully read in - proceed
            If FileNotFound = True Then
                ' The file name is shown untranslated, followed by the translated question.
                TempString = "CalnevioCodes.mdb" & vbCr & ivDictTranslate("Do you want to indicate the location of the code files?")
                Select Case MsgBox(TempString, MsgBoxStyle.YesNo)
                    Case vbYes
                        ' After the location form closes, the loop retries with whatever paths the
                        ' user chose.
                        Using SelectFileLocations As New frmSelectFileLocations
                            FormHelper.ShowModalChild(MDICalnevio, SelectFileLocations)
                        End Using
                    Case vbNo
                        warningMsg(ivDictTranslate("The program cannot run without the code files."))
                        CloseApplication("")
                End Select
            Else
                ' The file was found but could not be opened or read, so the user is not offered
                ' another location.
                warningMsg(ivDictTranslate("The program cannot run without the code files."))
                CloseApplication("")
            End If
        End While


        ' Lets the splash screen repaint before the initialisation below, which can take some
        ' time.
        If g_BatchMode = False Then Application.DoEvents()

        ' The order matters: the fixed lookups are filled first, then the language dictionaries,
        ' then the variables that depend on the language.
        SetGlobalVariables()
        SetLanguageDictionaries()
        SetGlobalVariablesWithLanguage()
        ' Interactive start. ShowDialog blocks until the main window closes.
        If g_BatchMode = False Then
            If SplashScreen IsNot Nothing Then
                SplashScreen.Close()
            End If
            MDICalnevio.ShowDialog()
        Else
            'Run in macro mode
            'Delete existing temporary files
            If modDatabaseTools.FileExists(g_TemporaryFilesPath,
                g_TempFileCalnevioSession, True, RunOK) Then
                ' Removes a leftover session database so that CreateAccessFile can create an empty
                ' one.
                Kill(g_TemporaryFilesPath & g_TempFileCalnevioSession)
            End If
            ' The batch log for this session is started afresh.
            If modDatabaseTools.FileExists(g_TemporaryFilesPath,
                g_CalnevioBatchLogFileSession, False, RunOK) Then
                Kill(g_TemporaryFilesPath & g_CalnevioBatchLogFileSession)
            End If

            ' Puts the shared analysis structures into their initial state before any macro or
            ' report uses them.
            InitializeAnalysis(g_Analysis,
                g_AnalysisOptions,
                g_AnalysisAlerts,
                g_AnalysisExportFiles,
                g_AnalysisClusterDetectionOptions)

            ' Any batch job needs the temporary Access database. If it cannot be created, Main
            ' returns without running the job.
            RunOK = CreateAccessFile(g_TemporaryFilesPath,
                                     g_TempFileCalnevioSession,
                                     False)
            If RunOK = False Then Exit Sub

            ' ENCRYPT form: ENCRYPT [input [output]]. The input and output are resolved against
            ' the default data folder, and the hashing routine is chosen by g_UseADO.
            If UCase(BatchArguments(1)) = "ENCRYPT" Then
                'Password not needed.  Use Unicode.
                TempString = String.Empty

                DataFileName = String.Empty
                DataFilePath = String.Empty
                OutputFileName = String.Empty
                CurrentDataFilePath = String.Empty
                CurrentDataFileName = String.Empty

                ' j is the token count. With 1 (ENCRYPT alone) input and output stay empty. With
                ' 2, the output name is derived from the input by AddDollarSign. With 3 or more,
                ' the third token is the output.
                Select Case j
                    Case 1
                    Case 2
                        TempString = BatchArguments(2)
                        OutputFileName = AddDollarSign(TempString)
                    Case Else
                        TempString = BatchArguments(2)
                        OutputFileName = BatchArguments(3)
                End Select
                ' Splits each argument into folder and file name, falling back to the default data
                ' folder.
                ExtractFileNamePath(TempString, DataFilePath, DataFileName, UsePath(g_ApplicationDataPathDefault))
                ExtractFileNamePath(OutputFileName,
                                    CurrentDataFilePath,
                                    CurrentDataFileName,
                                    UsePath(g_ApplicationDataPathDefault))

                TempString = String.Empty
                If g_UseADO = True Then
                    HashDataFileADO(DataFilePath, DataFileName, CurrentDataFilePath, CurrentDataFileName,
                        False, 0, TempString, Nothing)
                Else
                    HashDataFile(DataFilePath, DataFileName, CurrentDataFilePath, CurrentDataFileName,
                        False, 0, TempString, Nothing)
                End If
                ' ENCRYPT jobs end the process here and never reach the macro or report handling.
                CloseApplication("")
            Else
                ' Resets the cluster count so a batch run starts from zero.
                g_SaTScanClusterCount = 0
                ' These controls are created only to satisfy the parameters of the macro and
                ' report routines. They are not placed on any form here.
                Dim picSaveToImage As New PictureBox
                Dim cmdEmailReport As New Button

                ' The job type comes from the last four characters of the file name, compared in
                ' upper case. ".mcr" runs as a macro and ".rpt" as a report. Any other extension
                ' does nothing before the process closes.
                Select Case Right(UCase(DataFileName), 4)
                    ' "BATCH_MODE" is passed as the caller identifier. The -1 and 0 arguments are
                    ' passed through unchanged.
                    Case ".MCR"
                        'Try to run MACROS
                        ReadRunMacro("BATCH_MODE",
                                     DataFilePath,
                                     DataFileName,
                                     False,
                                     String.Empty,
                                     String.Empty,
                                     cmdEmailReport,
                                     0,
                                     False,
                                     True,
                                     DataFiles,
                                     AlertFilters,
                                     0,
                                     ExportFiles,
                                     QuickAnalysisOK,
                                     -1)

                    Case ".RPT"

                        'Try running REPORTS
                        ReDim ReportOptions(1)
                        ' Both arrays are sized to 0..1 and only index 1 is filled, so the report
                        ' runs a single component, the file named on the command line.
                        ReDim ReportComponentsPrint(1)


                        ReportOptions(1).ComponentFilePath = DataFilePath
                        ReportOptions(1).ComponentFileName = DataFileName
                        ReportComponentsPrint(1) = True
                        ReadRunReport("BATCH_MODE",
                                      DataFilePath,
                                      DataFileName,
                                      ReportOptions,
                                      ReportComponentsPrint,
                                      DataFiles,
                                      AlertFilters,
                                      0,
                                      ExportFiles,
                                      True,
                                      True,
                                      picSaveToImage,
                                      cmdEmailReport,
                                      0,
                                      -1)

                        'Delete temporary Access file
                        If modDatabaseTools.FileExists(g_TemporaryFilesPath,
                            g_TempFileCalnevioSession, True, False) Then
                            ' Only the report branch deletes the session database here. Other
                            ' paths leave it to the cleanup in CloseApplication.
                            Kill(g_TemporaryFilesPath & g_TempFileCalnevioSession)
                        End If

                    Case Else

                End Select
                ' Every batch run, including one with an unknown extension, ends the process here.
                CloseApplication("")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Shuts the program down. It saves settings, releases the DAO organism file, closes file
    ''' handles and deletes the valid-entries file. It shows TheMessage in interactive mode only,
    ''' cleans up analysis files and then terminates the process with End, so it never returns to
    ''' its caller.
    ''' </summary>
    Friend Sub CloseApplication(ByRef TheMessage As String)

        ' Each cleanup step runs even when an earlier one fails. For example, if the organism
        ' recordset was never opened, its Close raises an error that is skipped and the remaining
        ' steps still run.
        On Error Resume Next 'Handles exception if closed accidentally
        ' Settings are written first, while the rest of the state is still intact.
        WriteAppVars()  'Saves application variables


        ' The recordset is closed before its database.
        rstOrganismFile.Close()
        dbOrganismFile.Close()
        rstOrganismFile = Nothing
        dbOrganismFile = Nothing

        ' FileClose with no arguments closes every file opened through the Visual Basic FileOpen
        ' routine.
        FileClose()

        ' The valid-entries file is removed only if it exists, so a session that never created it
        ' shuts down the same way.
        If FileExists(g_TemporaryFilesPath, g_TempFileValidEntriesSession, True, False) = True Then
            System.IO.File.Delete(g_TemporaryFilesPath & g_TempFileValidEntriesSession)
        End If

        ' Batch runs never show a message box, because no one is there to dismiss it. Blank or
        ' whitespace-only messages are skipped as well.
        If Not g_BatchMode Then
            If String.IsNullOrWhiteSpace(TheMessage) = False Then
                MsgBox(TheMessage)
            End If
        End If

        ' End follows this call, ending the process at once. No Finally blocks or code after this
        ' point run.
        SessionCloseCalnevioSession()

        End

    End Sub

    ''' <summary>
    ''' Returns the search folder when the code file is there and the application folder otherwise.
    ''' The fallback folder is not checked, so callers still verify the file exists.
    ''' </summary>
    Friend Function FindFilePath(ByRef TheSearchPath As String, ByRef TheCodeFile As String) As String


        'Find file path of Codes file (but not Translation and Access file)
        If FileExists(TheSearchPath, TheCodeFile, True, False) Then
            FindFilePath = TheSearchPath
        Else
            FindFilePath = g_ApplicationPath
        End If

    End Function

    ''' <summary>
    ''' Returns TheSearchPath when it names an existing directory and the application folder
    ''' otherwise. If an error occurs, errMsg reports it and the result is left as Nothing.
    ''' </summary>
    Friend Function UsePath(ByRef TheSearchPath As String) As String
        ' The handler catches errors raised by IsDirectory, for example on an invalid path string.
        On Error GoTo Err1

        If IsDirectory(TheSearchPath) = True Then
            UsePath = TheSearchPath
        Else
            UsePath = g_ApplicationPath
        End If

        Exit Function
Err1:
        errMsg(Err, "UsePath", MODULE_NAME, False, False)

    End Function

    ''' <summary>
    ''' Returns the assembly's title attribute. The assembly must carry an AssemblyTitleAttribute,
    ''' because element 0 of the attribute array is read without a length check.
    ''' </summary>
    Friend Function GetSoftwareTitle() As String
        ' The inherit flag is False, so only attributes declared on this assembly are returned.
        Dim t As AssemblyTitleAttribute = DirectCast(System.Reflection.Assembly.GetExecutingAssembly().GetCustomAttributes(GetType(AssemblyTitleAttribute), False)(0), AssemblyTitleAttribute)
        Return t.Title
    End Function


End Module
End Namespace
