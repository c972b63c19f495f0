' Holds the module-wide state for an import conversion: events for reporting to subscribers,
' limits, dictionary entry arrays, code lists and lookups, result-code tables and import criteria,
' all shared by the routines of this partial module. Two helpers work on that state before rows
' are read. One turns an "NHSN Locations" ward criterion into an explicit list of ward codes taken
' from the ward dictionary, so that entries must be loaded first. The other rewrites one
' instrument format's header line so its localized column titles become English names.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports TorroTec

Namespace BacLink
Partial Module modImportRoutines
	Private Const MODULE_NAME As String = "modImportRoutines"

	''' <summary>
	''' Public events that report conversion messages, new codes, progress, row counts, initial
	''' isolate display and wait-cursor state; because this is a module, handlers attach to the
	''' module itself.
	''' </summary>
	Public Event ConversionMessage As ConversionMessageEventHandler
	Public Event NewCode As NewCodeEventHandler
	Public Event ShowConversionProgressFormEvent As ShowConversionProgressFormEventEventHandler
	Public Event ConversionProgressUpdate As ConversionProgressUpdateEventHandler
	Public Event ConversionRowCountUpdate As ConversionRowCountUpdateEventHandler
	Public Event ConversionInitialIsolateDisplay As ConversionInitialIsolateDisplayEventHandler
	Public Event ConversionShowWaitCursor As ConversionShowWaitCursorEventHandler

	Private ConversionSampleDataTable As DataTable
	Private ConversionSampleAntibioticDataTable As DataTable

	''' <summary>
	''' Upper limits on ward, organism, specimen and antibiotic entries, public so other code can
	''' size or check against them.
	''' </summary>
	Public Const g_NumWardMax As Integer = 100000
	Public Const g_NumOrgMax As Integer = 1000000
	Public Const g_NumSpecMax As Integer = 100000
	Public Const g_NumAbxMax As Integer = 100000
	''' <summary>
	''' Number of core fields in an export record.
	''' </summary>
	Private Const g_NumCoreExportFields As Integer = 37

	Private m_OutputFileFormat As String
	Private m_MakeTempFile As Boolean
	Private m_ExportVariableAntibioticSequence As Boolean
	''' <summary>
	''' Public integer file handle, so code outside this module can use the same log file.
	''' </summary>
	Public m_LogFileHandle As Integer

	Private m_ImportAntibioticResults() As Type_AntibioticResults
	Private m_ExportAntibioticResults() As Type_AntibioticResults
	''' <summary>
	''' Dictionary entry arrays are walked from index 1 to UBound (see CriteriaExpandNHSNLocations),
	''' so index 0 holds no entry.
	''' </summary>
	Private m_WardDictionaryEntries() As DictionaryInfoEntry
	Private m_OrganismDictionaryEntries() As DictionaryInfoEntry
	Private m_MasterOrganismDictionaryEntries() As DictionaryInfoEntry
	Private m_SpecimenDictionaryEntries() As DictionaryInfoEntry
	Private m_MasterSpecimenDictionaryEntries() As DictionaryInfoEntry
	Private m_AntibioticDictionaryEntries() As DictionaryInfoEntry
	Private m_MasterAntibioticDictionaryEntries() As DictionaryInfoEntry
	Private m_NewSpecimensFromMasterDictionary() As DictionaryInfoEntry
	Private m_NewOrganismsFromMasterDictionary() As DictionaryInfoEntry
	Private m_NewAntibioticsFromMasterDictionary() As DictionaryInfoEntry

	''' <summary>
	''' ReadOnly fixes only the reference; the lists inside are added and changed freely during a
	''' run.
	''' </summary>
	Private ReadOnly m_CodeLists As New Dictionary(Of String, List(Of DictionaryInfoEntry))

	''' <summary>
	''' Two levels of lookup: an outer string key selects a dictionary, and the inner dictionary
	''' maps a code string to its entry.
	''' </summary>
	Private ReadOnly m_CodeDictionaries As New Dictionary(Of String, Dictionary(Of String, DictionaryInfoEntry))

	''' <summary>
	''' Declared with bound -1 so these start as empty arrays rather than Nothing; UBound returns -1
	''' and loops over them run zero times until they are grown.
	''' </summary>
	Private m_UnmatchedCodesAllFields(-1)() As Object
	Private m_UnmatchedCodesAllFieldsPatientNumbers(-1)() As Object
	Private m_UnmatchedCodesAllFieldsSpecimenNumbers(-1)() As Object
	Private m_UnmatchedCodesAllFieldsNumberOfIsolates(-1)() As Object

	''' <summary>
	''' Left unsized, so these stay Nothing until assigned; code that calls UBound on them needs
	''' them filled first.
	''' </summary>
	Private m_BETACODES() As String
	Private m_ESBLCODES() As String
	Private m_InducibleClindamycinCodes() As String
	Private m_CarbapenemaseCodes() As String
	Private m_DISKCODES() As String
	Private m_MICCODES() As String
	Private m_ETESTCODES() As String
	Private m_RESISTANTCODES() As String
	Private m_INTERMEDIATECODES() As String
	Private m_SUSCEPTIBLECODES() As String
	Private m_BetaPositiveCodes() As String
	Private m_BetaNegativeCodes() As String
	''' <summary>
	''' Sized (0), so each starts with one empty-string element and UBound 0, unlike
	''' m_IGNORED_BETA_LACTAMASE_CODES, which starts with no elements.
	''' </summary>
	Private m_MALECODES(0) As String
	Private m_FEMALECODES(0) As String
	Private m_OTHERSEXCODES(0) As String
	Private m_UNKNOWNSEXCODES(0) As String
	Private m_IGNORED_SEX_CODES(0) As String
	Private m_IGNORED_TEST_METHODS(0) As String
	Private m_IGNORED_INTERPRETATION_CODES(0) As String
	Private m_IGNORED_BETA_LACTAMASE_CODES(-1) As String
	''' <summary>
	''' Patient and specimen number of the row currently being processed, kept across calls.
	''' </summary>
	Private m_CurrentSpecimenNumber As String
	Private m_CurrentPatientNumber As String
	Private m_NumTestMethods As Integer
	Private m_SingleTestMethod As Integer
	Private m_AgeStartValue As Single
	Private m_AgeEndValue As Single

	''' <summary>
	''' Walked from index 1, so element 0 is not used as a criterion.
	''' </summary>
	Private m_ImportCriteria() As Criteria

	''' <summary>
	''' Stays 0 unless changed, which makes 0 the default batch-mode exit code.
	''' </summary>
	Friend g_BatchModeExitCode As Integer = 0

	Private ImportedIsolateCount As Long = 0

	Public ReadOnly Property TempOutputTableName As String = "ExportFile"

	''' <summary>
	''' Filled once, when the module is initialized, by InitializeLocalValueTemplate.
	''' </summary>
	Private ReadOnly LocalValueTempate As String() = InitializeLocalValueTemplate()

	''' <summary>
	''' Field names that are always present in this set; HashSet uses its default case-sensitive
	''' comparer here.
	''' </summary>
	Private Property RequiredFields As New HashSet(Of String) From {
		CommonFields.Microbiology.LocalOrganismCode,
		CommonFields.Specimen.LocalSpecimenCode
	}

	''' <summary>
	''' Each map takes a string key to an integer.
	''' </summary>
	Private Property MasterOrganismLookup As Dictionary(Of String, Integer)
	Private Property MasterAntibioticLookup As Dictionary(Of String, Integer)
	Private Property MasterSpecimenTypeLookup As Dictionary(Of String, Integer)

	' Indicates the file formats that utilize the "standard" File Processing approach, where data is read
	' from the input source and directly output/written to the export file in sequence.  This contrasts
	' from the pre-2023 19 format that utilized a more complex cache approach.
	Private ReadOnly StandardProcessingFormats As New HashSet(Of String)(StringComparer.InvariantCultureIgnoreCase) From {
	 BacLinkInputFileFormats.TextDelimited,
	 BacLinkInputFileFormats.TextFixedColumns,
	 BacLinkInputFileFormats.dBASE,
	 BacLinkInputFileFormats.Access,
	 BacLinkInputFileFormats.Excel,
	 "CROATIA-MIKRA-MDB",
	 "CROATIA-MIKRA-TXT",
	 BacLinkInputFileFormats.NARMS,
	 BacLinkInputFileFormats.Vitek_Observa,
	 BacLinkInputFileFormats.Copernico,
	 BacLinkInputFileFormats.MICLIS,
	 BacLinkInputFileFormats.Cerner_Millennium,
	 BacLinkInputFileFormats.Sunquest,
	 BacLinkInputFileFormats.MEDITECH,
	 BacLinkInputFileFormats.SIRscan,
	 "MICROSCAN (KENTAI)",
	 "MICROSCAN (MAE)",
	 BacLinkInputFileFormats.SensititreExport,
	 BacLinkInputFileFormats.MicroscanLabPro,
	 "MIC 2000",
	 BacLinkInputFileFormats.Vitek_Compact,
	 BacLinkInputFileFormats.BD_Epicenter,
		BacLinkInputFileFormats.QUARIVAN_Excel,
		BacLinkInputFileFormats.HISP_India_DHIS2,
		BacLinkInputFileFormats.SILAB,
		BacLinkInputFileFormats.DisaLab,
		BacLinkInputFileFormats.LabBook,
		BacLinkInputFileFormats.BLIS,
		BacLinkInputFileFormats.SENAITE,
		BacLinkInputFileFormats.ALIS,
		BacLinkInputFileFormats.PrilaLia_Text,
		BacLinkInputFileFormats.PrilaLia_Excel,
		BacLinkInputFileFormats.DalmeRix_CSV
 	}

	''' <summary>
	''' Matches a whole column name of INT_ plus exactly three letters in any case: "int_abc"
	''' matches, while "INT_ABCD" and "XINT_ABC" do not. Compiled because one instance is reused for
	''' every column.
	''' </summary>
	Private ReadOnly PrilaLia_InterpretationColumnRegex As New Regex("^INT_[A-Z]{3}$", RegexOptions.IgnoreCase Or RegexOptions.Compiled)

	''' <summary>
	''' Rewrites ward criteria in m_ImportCriteria in place and reads m_WardDictionaryEntries, so it
	''' must run after both are loaded and before rows are tested. Example: wards A and C flagged, B
	''' not, gives vbTab &amp; "A" &amp; vbTab &amp; "C" &amp; vbTab. If no ward is flagged, the
	''' criterion ends up as an empty string.
	''' </summary>
	Private Sub CriteriaExpandNHSNLocations()
		Dim CriteriaIndex As Integer
		Dim ValueIndex As Integer
		Dim NewTextString As String

		'Used to speed up import processing.  If a list of NHSN locations is requested, the selected locations
		'from that list can be incorporated into a criteria value to be compared against ward codes,
		'instead of checking a flag for each code after it has been identified in one of the dictionaries.
		NewTextString = String.Empty

		' Starts at 1 to match the 1-based layout of m_ImportCriteria.
		For CriteriaIndex = 1 To UBound(m_ImportCriteria)
			With m_ImportCriteria(CriteriaIndex)
				' The criterion's field is found through g_BacLinkFields, using
				' VariableFieldNumber as the index, and compared by its export database name.
				Select Case g_BacLinkFields(.VariableFieldNumber).ExportField.dbName
					Case CommonFields.Location.Ward
						'If it's a code list, fill it with matching codes
						If m_ImportCriteria(CriteriaIndex).TextValues = "" & vbTab & "NHSN Locations" & vbTab & "" Then
							' Every ward entry from index 1 is checked; only entries whose
							' DictNhsnSendToCDC flag is set contribute their code.
							For ValueIndex = 1 To UBound(m_WardDictionaryEntries)
								With m_WardDictionaryEntries(ValueIndex)
									If .DictNhsnSendToCDC Then
										' Puts a leading tab before the first code, so every code
										' ends up tab-wrapped on both sides, the same shape as the
										' marker it replaces.
										If NewTextString = String.Empty Then NewTextString = vbTab
										NewTextString = NewTextString & .DictCalnevioCode & vbTab
									End If
								End With
							Next
							' Overwrites the marker with the built list.
							m_ImportCriteria(CriteriaIndex).TextValues = NewTextString
						End If
					' Criteria on any other field are left untouched.
					Case Else
				End Select
			End With
		Next
	End Sub

	''' <summary>
	''' Rewrites the header line in place (ByRef), replacing known localized column titles with
	''' English names. Each title is matched only with a field delimiter on both sides, so text
	''' inside a longer title is not touched. A title at the very start or end of the line, with no
	''' delimiter on that side, is not matched.
	''' </summary>
	Private Sub FixMicroscanLabProHeader(ByRef TheHeading As String)
		' Empty array passed to every MakeDoubleByteString call below.
		Dim ByteArray(-1) As Integer
		Dim TempString As String
		Dim FieldDelimiter As String

		' Read once from the configuration and used as both boundaries of every title match.
		FieldDelimiter = g_BaclinkConfig.ImportFile.FieldDelimiter

		' String.Replace compares ordinally and case-sensitively, so a title must match exactly in
		' case, and every delimited occurrence is replaced.
		TheHeading = TheHeading.Replace(FieldDelimiter & "Apellido" & FieldDelimiter, FieldDelimiter & "Last Name" & FieldDelimiter)
		TheHeading = TheHeading.Replace(FieldDelimiter & "Nombre" & FieldDelimiter, FieldDelimiter & "First Name" & FieldDelimiter)
		TheHeading = TheHeading.Replace(FieldDelimiter & "ID del paciente" & FieldDelimiter, FieldDelimiter & "Patient ID" & FieldDelimiter)
		TheHeading = TheHeading.Replace(FieldDelimiter & "Fecha de muestra" & FieldDelimiter, FieldDelimiter & "Collect Date" & FieldDelimiter)
		TheHeading = TheHeading.Replace(FieldDelimiter & "Muestra" & FieldDelimiter, FieldDelimiter & "Source" & FieldDelimiter)
		TheHeading = TheHeading.Replace(FieldDelimiter & "Sexo" & FieldDelimiter, FieldDelimiter & "Gender" & FieldDelimiter)
		TheHeading = TheHeading.Replace(FieldDelimiter & "Fecha de nacimiento" & FieldDelimiter, FieldDelimiter & "Date of Birth" & FieldDelimiter)
		TheHeading = TheHeading.Replace(FieldDelimiter & "Institución" & FieldDelimiter, FieldDelimiter & "Institution" & FieldDelimiter)
		TheHeading = TheHeading.Replace(FieldDelimiter & "Servicio del aislamiento" & FieldDelimiter, FieldDelimiter & "Service" & FieldDelimiter)
		TheHeading = TheHeading.Replace(FieldDelimiter & "Origen" & FieldDelimiter, FieldDelimiter & "Specimen" & FieldDelimiter)
		TheHeading = TheHeading.Replace(FieldDelimiter & "Microorganismo" & FieldDelimiter, FieldDelimiter & "Organism" & FieldDelimiter)
		TheHeading = TheHeading.Replace(FieldDelimiter & "Beta-Lactamasa Espectro Ampliado" & FieldDelimiter, FieldDelimiter & "Extended Spectrum Beta-Lactamase" & FieldDelimiter)
		TheHeading = TheHeading.Replace(FieldDelimiter & "Beta-lactamasa" & FieldDelimiter, FieldDelimiter & "Beta-Lactamase" & FieldDelimiter)
		' Picks how the alternate titles are matched: as literal strings when g_DoubleByteSystem
		' is False, or as strings built by MakeDoubleByteString from number lists when it is True.
		If g_DoubleByteSystem = False Then
			'Last Name
			TheHeading = Replace(TheHeading, FieldDelimiter & "ﾉｬ" & FieldDelimiter, FieldDelimiter & "Last Name" & FieldDelimiter)
			'First Name
			TheHeading = Replace(TheHeading, FieldDelimiter & "・" & FieldDelimiter, FieldDelimiter & "First Name" & FieldDelimiter)
			'Patient ID
			TheHeading = Replace(TheHeading, FieldDelimiter & "隕ﾄ-ID" & FieldDelimiter, FieldDelimiter & "Patient ID" & FieldDelimiter)
			'Source
			TheHeading = Replace(TheHeading, FieldDelimiter & "・・" & FieldDelimiter, FieldDelimiter & "Source" & FieldDelimiter)
			'Gender
			TheHeading = Replace(TheHeading, FieldDelimiter & "ﾉｽ・" & FieldDelimiter, FieldDelimiter & "Gender" & FieldDelimiter)
			'Date of Birth
			TheHeading = Replace(TheHeading, FieldDelimiter & "ﾉｦ" & ChrW(58486) & "鍗" & ChrW(58214) & FieldDelimiter, FieldDelimiter & "Date of Birth" & FieldDelimiter)
			'Service
			TheHeading = Replace(TheHeading, FieldDelimiter & "・" & ChrW(59203) & "鈐" & FieldDelimiter, FieldDelimiter & "Service" & FieldDelimiter)
			'Collect Date
			TheHeading = Replace(TheHeading, FieldDelimiter & "・" & ChrW(59203) & ChrW(58214) & FieldDelimiter, FieldDelimiter & "Collect Date" & FieldDelimiter)
			'Specimen
			TheHeading = Replace(TheHeading, FieldDelimiter & "蘒讎" & FieldDelimiter, FieldDelimiter & "Specimen" & FieldDelimiter)
			'Organism
			TheHeading = Replace(TheHeading, FieldDelimiter & "・・" & FieldDelimiter, FieldDelimiter & "Organism" & FieldDelimiter)
			'Beta-Lactamase
			TheHeading = Replace(TheHeading, FieldDelimiter & "・-粱祚秧竈・禺" & FieldDelimiter, FieldDelimiter & "Beta-Lactamase" & FieldDelimiter)
			'ESBL
			TheHeading = Replace(TheHeading, FieldDelimiter & "ESBL" & FieldDelimiter, FieldDelimiter & "Extended Spectrum Beta-Lactamase" & FieldDelimiter)
		Else
			'last name
			TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, New Object() {0, 211, 89})
			' TempString is rebuilt before each replacement, so each Replace uses only the title
			' built directly above it.
			TheHeading = TheHeading.Replace(FieldDelimiter & TempString & FieldDelimiter, FieldDelimiter & "Last Name" & FieldDelimiter)
			'first name
			TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, New Object() {0, 13, 84})
			TheHeading = TheHeading.Replace(FieldDelimiter & TempString & FieldDelimiter, FieldDelimiter & "First Name" & FieldDelimiter)
			'Patient ID
			TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, New Object() {0, 163, 96, 5, 128, 73, 0, 68, 0})
			TheHeading = TheHeading.Replace(FieldDelimiter & TempString & FieldDelimiter, FieldDelimiter & "Patient ID" & FieldDelimiter)
			'Source
			TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, New Object() {0, 80, 103, 153, 101})
			TheHeading = TheHeading.Replace(FieldDelimiter & TempString & FieldDelimiter, FieldDelimiter & "Source" & FieldDelimiter)
			'Gender
			TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, New Object() {0, 39, 96, 37, 82})
			TheHeading = TheHeading.Replace(FieldDelimiter & TempString & FieldDelimiter, FieldDelimiter & "Gender" & FieldDelimiter)
			'Date of Birth
			TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, New Object() {0, 31, 117, 116, 94, 8, 103, 229, 101})
			TheHeading = TheHeading.Replace(FieldDelimiter & TempString & FieldDelimiter, FieldDelimiter & "Date of Birth" & FieldDelimiter)
			'Service
			TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, New Object() {0, 157, 79, 60, 152, 67, 81})
			TheHeading = TheHeading.Replace(FieldDelimiter & TempString & FieldDelimiter, FieldDelimiter & "Service" & FieldDelimiter)
			'Collect Date
			TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, New Object() {0, 161, 99, 214, 83, 229, 101})
			TheHeading = TheHeading.Replace(FieldDelimiter & TempString & FieldDelimiter, FieldDelimiter & "Collect Date" & FieldDelimiter)
			'Specimen
			TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, New Object() {0, 28, 105, 83, 79})
			TheHeading = TheHeading.Replace(FieldDelimiter & TempString & FieldDelimiter, FieldDelimiter & "Specimen" & FieldDelimiter)
			'Organism
			TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, New Object() {0, 204, 131, 13, 84})
			TheHeading = TheHeading.Replace(FieldDelimiter & TempString & FieldDelimiter, FieldDelimiter & "Organism" & FieldDelimiter)
			'Beta-Lactamase
			TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, New Object() {0, 178, 3, 45, 0, 233, 48, 175, 48, 191, 48, 222, 48, 252, 48, 188, 48})
			TheHeading = TheHeading.Replace(FieldDelimiter & TempString & FieldDelimiter, FieldDelimiter & "Beta-Lactamase" & FieldDelimiter)
			'ESBL
			TempString = MakeDoubleByteString("CONCATENATEBYTES", "", ByteArray, New Object() {0, 69, 0, 83, 0, 66, 0, 76, 0})
			' Last replacement; the heading now carries English names wherever a listed title was
			' found between delimiters.
			TheHeading = TheHeading.Replace(FieldDelimiter & TempString & FieldDelimiter, FieldDelimiter & "Extended Spectrum Beta-Lactamase" & FieldDelimiter)
		End If
	End Sub
End Module
End Namespace
