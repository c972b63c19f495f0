Imports System.IO
Imports TorroTec

Namespace BacLink
Partial Module modImportRoutines

    '**************************************************************************
    'PARAMETERS.    NoMessages = TRUE if called from batch file.
    '
    'RETURNS.       TRUE if successful, otherwise FALSE
    '
    'PURPOSE.       Reads configuration file.
    '
    'REVISION HISTORY
    '   04/08/06    Histogram of MIC codes was not finished.
    '   06/05/09    Allow for drug=op numeric codes
    '   06/30/09    Read only ANTIBIOTIC WARD LIST at the beginning of a table
    '   11/04/09    Supply a default location dictionary path if the old
    '               path is invalid
    '   02/08/10    Fix problem with Optima ANTIBIOTIC WARD LIST
    '   05/30/10    Rewrote method for comparing config file to expected formats
    '   06/13/10    Antibiotic results method was not working correctly
    '   06/18/10    Added function to convert decimal potency to decimal
    '               value from cm to mm
    '   09/06/10    Export filter is now read from a config file
    '   09/24/10    Test methods was not read correctly. Some code lists
    '               necessary for field extraction into dbf files were not
    '               being read and were therefore being lost during an open
    '               and save of a configuration file
    '   11/05/10    Rewrote the procedure for locating the antibiotic secion
    '               of the config file and reading it
    '   01/05/11    EXPORT filter was not being read; needed Exit Do at end of reading
    '               the EXPORT FILTER
    '   01/31/11    Errors were displayed if the EXPORT FILTER specified multiple 
    '               values
    '   05/08/11    Added configuration capabilities for the Remel MicroScan input file.
    '               All of the fields differ between versions, so rather than try to anticipate
    '               all possible configurations, made the code so the user is totally in charge
    '               of deriving the correct configuration. All of the fields given in the
    '               config file and not recognized as importable fields from other systems
    '               are assumed to be the fields from this file which we find useful.
    '               User supplies these fields within quotes. The user must dictate the test
    '               method per drug so we can import the interpretations.
    '   05/10/11    Used CountryCode to avoid the ClinicalBreakpointEditor going up in the
    '               backgroud when running BACLINK 
    '   09/30/11    The NoMessages option was not used, which meant that a
    '               message to the user occurred even when the command line
    '               option to suppress messages was given. Now, the message is
    '               suppressed.
    '   10/11/11    Added GetVersionAndLabName option and got rid of the global
    '               variable for the configured BacLink version
    '   04/23/12    A blank line indicated the end of reading the configuration
    '               file. Fixed it so that ALL information is read. The code list
    '               section was assuming that a blank line was a signal to add a
    '               carriage return to the output file, so I fixed that to add the
    '               carriage return after processing a blank line. This effort was
    '               so the EpiInfo input file code could be correctly read.
    '   04/15/13    Changed default date formats if calling area is from importing
    '               a database file
    '   05/18/13    Fixed error relating to import file date format if the format
    '               in the config file is M/d/yyyy and the code was assigning a date
    '               format to the output field based on the length of the field. So
    '               DeriveImportDateFormat was called if the length is 10, not 8.
    '               Corrected problem with field list: we were missing the fields
    '               associated with Siemens date3, bacteria1 and antibiotic1, so everything
    '               was being skewed. The global constant siemensFields was zero-based,
    '               so I added a constant for a number one greater and the error was
    '               moved up by one group of fields. Also, on import, BACLINK was encoding
    '               text as ANSI, which disallowed decoding the file as UTF8.
    '               So a new variable for the original file format is created if the
    '               specimen date field has been read.
    '   02/17/15    Was using field name constants rather than strings to obtain
    '               values for OutputField objects from the configuration file.
    '               Corrected language.
    '   02/14/16    All output file fields are now given ExportField property values.
    '            Modified code to use the ExportField property
    '   02/15/16  New file format on output is the number of tests for each antibiotic.
    '             New field lists must also contain test numbers. If we open an older
    '             configuration file that lists the test result field but not an
    '             accompanying test number, then we need to determine if there is
    '             just one test method and therefore one test field in which case the
    '             test number then will be the test number of the only method tested,
    '             or there are more than one test method tested in which case we can't
    '             deduce the test number, so we set it to -1 which will allow us to
    '             ask for it later. SingleTestMethod is the test number if only one
    '             method was tested. If more than one test method was tested, then
    '             SingleTestMethod is equal to -1.
    '   09/14/16  Converted Hashtable object to Dictionary object
    '   08/11/17  Added ability to read the User Manual guidelines
    '   08/20/17  Added the option of a VACUUM command at BACLINK exit
    '   09/28/17  Added VACUUM just after the configuration file was completely read.
    '   09/29/17  Added extra check for the ginknown bug in dBASE.dll. We verify
    '             the format and get asked every time if there was a problem.
    '             Error was not corrected.
    '   10/16/17  Cleaned up the invalid configuration file message.
    '   11/09/17  Added table name field for exported table
    '   11/10/17  Cleaned and reformatted the listing of parameters
    '   11/13/17  Was reading the EXPORT FILTER from BacLink and not from Box1
    '   11/14/17  Added the IncludeInDisplay and IncludeInExport fields. Also, .Text
    '             is a required field for the Filemaker FDML export format
    '   11/15/17  Used the remaining properites of type ExportFieldDefinitionProps 
    '             to define the IncludeinDisplay and IncludeinExport fields
    '   03/02/19  All warnings concerning an incorrect NCCLS version are changed
    '             to refer to the Clinical Laboratory Standards Institute (CLSI)
    '   10/16/20  Changed the program version and created the option of reading
    '             the guidelines variable as a text string. The effort is to
    '             transition to text string storage for the guildelines, which
    '             would allow any number of guideline types. Currently (10/2020),
    '             reading the text string into global constants (except for No_Breakpoints)
    '             is just code documentation
    '   11/04/20  Configuration file is now read via the CALNEVIO.DLL configuration
    '             library object. We use all of the configuration information with
    '             the exception of the "Data" structure. Deleted everthing concerning
    '             BacLink data and replaced it with configuration information. However,
    '             we must retain the EXPORT FILTER information. When complete, we
    '             can add the element definitions to the DB scripts and then parse them
    '             as if reading a text file, so we would retain everything and not
    '             lose anything.
    '   11/09/20  Rewrote configuration file creation to use only values from the 
    '             BacLink Configuration object
    '   03/19/23  Removed the German, Spanish, Greek, and French versions.
    '             Made version 11 the only one available with text test method
    '             indicators and text guidelines
    '   03/24/23  Used new code in Main to determine if the dBASE ginknown bug
    '             can be corrected
    '   07/05/23  Added constraint that the program stops if there is an error
    '             reading the desired section of the Alphanumeric file.
    '   10/23/23  Cleaned up reading the KEY codes in STATUS and RESISTANCE commands
    '             and included the option of using the TEXT descriptors along with
    '             the numeric code in antibiotic commands
    '   11/13/23  Fixed bug in matching KEY codes

    Public Function ReadBaclinkConfigurationFile(ByRef NoMessages As Boolean, ByRef GetVersionAndLabName As Boolean,
                                                 ByRef CallingArea As String) As Boolean

        Try
            ' The flag is cleared first so a cancel left over from an earlier call cannot make a
            ' version B read return False.
            g_SystemCancelConversion = False
            ' Without a file name there is nothing to read. Defaults are loaded and the conversion
            ' is flagged as cancelled.
            If g_BaclinkConfig.ConfigurationFileName = "" Then
                g_SystemCancelConversion = True
                InitializeConfiguration()
                Return False
            End If

            If Not FileExists(g_BaclinkConfig.ConfigurationFilePath, g_BaclinkConfig.ConfigurationFileName) Then
                ' Only batch mode hides this message; NoMessages is not checked here.
                If Not g_BatchMode Then _
                    MsgBox(g_BaclinkConfig.ConfigurationFilePath & g_BaclinkConfig.ConfigurationFileName & vbCr &
                           vbCr & TorroTec_Resources.Resources.TheFileWasNotFound)
                InitializeConfiguration()
                Return False
            End If

            ' The upgrade dialog appears only in interactive use, never in batch mode, with
            ' NoMessages, or when only the version and name are wanted.
            If Not g_BatchMode AndAlso Not NoMessages AndAlso Not GetVersionAndLabName Then
                If UpgradeRequired(g_BaclinkConfig.ConfigurationFilePath & g_BaclinkConfig.ConfigurationFileName) Then
                    Using upgrade As New ConfigurationFileUpgrade(
                                       g_BaclinkConfig.ConfigurationFilePath & g_BaclinkConfig.ConfigurationFileName _
                               , WindowsSystemDefaultOemEncoding(g_BaclinkConfig.CountryCode),
                                      WindowsSystemDefaultAnsiEncoding(g_BaclinkConfig.CountryCode))
                        ' Declining the upgrade returns before InitializeConfiguration, so the
                        ' configuration already in memory is left as it is.
                        If ShowModalChild(MainBacLinkForm, upgrade) <> DialogResult.OK Then Return False
                    End Using
                End If
            End If

            'Initialize the configuration
            InitializeConfiguration()

            'Configure the string argument variables
            Dim startPosition As Integer
            Dim straString As String
            Dim matchNumberStart As Integer
            Dim matchNumberEnd As Integer

            'Initialize the strings
            Dim configLine As String = String.Empty
            Dim firstListItem As String = ""
            Dim codeText As String = ""
            Dim newListNumber As String = ""

            Dim completePotency As String = String.Empty
            Dim firstMinusPosition As Integer
            Dim testMethodsText As String = String.Empty
            Dim dictionaryPath As String = String.Empty
            Dim locationDictionaryPath As String = String.Empty
            Dim localName As String = String.Empty
            Dim assumeCodeList As String = String.Empty
            Dim codeLists(-1) As String
            Dim originalCursor As Cursor = Cursors.Arrow
            Dim isCodeField As Boolean
            Dim methodIndex As Integer

            Dim assign2 As String
            Dim hasCodeList As Boolean
            Dim fieldName As String = String.Empty
            Dim fieldType As String = String.Empty
            Dim dateFormat As String = String.Empty
            Dim displayOption As String = String.Empty
            Dim exportOption As String = String.Empty

            Dim length As Integer
            Dim fieldLength As Integer

            Dim baclinkFieldNumber As Integer
            Dim metricString As String

            ' Initialize the message string variable
            Dim configurationMessage As String = String.Empty

            Dim haveLabName As Boolean
            Dim haveVersion As Boolean
            Dim fVersionString As Boolean
            Dim fLaboratoryName As Boolean
            Dim testMethodFound As Integer
            Dim drugNumberWorking As Integer
            Dim interpretationField As Integer

            ' The path and name are joined directly, so ConfigurationFilePath must end with a
            ' separator. The temp file opened inside is rewritten on every call.
            Using baclinkConfigurationFileStream As New StreamReader(g_BaclinkConfig.ConfigurationFilePath & g_BaclinkConfig.ConfigurationFileName) 'open the config file

                'Open a new temp file with just the valid entries in the configuration file
                ' This file is used to determine if the B1 or B2 version of BacLink is being 
                ' used because B2 has a very different configuration file.
                Using validEntriesStream As New StreamWriter(g_TemporaryFilesPath & g_ValidEntriesTempFile)

                    Dim workingCodeField As Integer = 0
                    ' This flag makes DefineStandardImportFields run once, on the first standard
                    ' field mapping.
                    Dim defineStandardFields As Boolean = True

                    'Read the configuration file
                    While baclinkConfigurationFileStream.EndOfStream = False 'read a line

                        'Read and evaluate the first/next line from the configuration file
                        configLine = baclinkConfigurationFileStream.ReadLine.Trim

                        If Not String.IsNullOrWhiteSpace(configLine) Then

                            ' Only the key is reset for each line; codeText changes only on lines
                            ' that contain "=".
                            firstListItem = ""

                            'Change all reference to "Error checking" to "Code List" in order to
                            ' maintain backward compatibility
                            configLine = configLine.Replace("Error Checking", "Code list")

                            ' The line is split only at the first "=", so a value may itself
                            ' contain "=". For example "Laboratory name = A=B" gives the key
                            ' "Laboratory name" and the value "A=B".
                            Dim pos1 As Integer = InStr(configLine, "=")
                            Dim aParsedString(2) As String

                            If (pos1 > 0) Then
                                aParsedString(1) = Trim(Left(configLine, pos1 - 1))
                                aParsedString(2) = Trim(Mid(configLine, pos1 + 1))

                                firstListItem = aParsedString(1)
                                codeText = aParsedString(2)
                            Else
                                aParsedString(1) = configLine
                                aParsedString(2) = ""
                            End If

                            ' "NONE" and "<NONE>", in any case, both mean an empty value.
                            If UCase(codeText) = "NONE" OrElse UCase(codeText) = "<NONE>" Then
                                codeText = ""
                            End If

                            ' Determine if this is a section header
                            If Left(configLine, 1) = "[" Then
                                ' A section name is the text before the first ":" plus "]". For
                                ' example "[Code list: Sex]" becomes "[CODE LIST]". Any other
                                ' header clears the section, so the lines after it are read as
                                ' ordinary keys. The section lasts until the next header.
                                length = InStr(configLine, ":")
                                If length <> 0 Then
                                    newListNumber = UCase(Trim(Left(configLine, length - 1))) & "]"
                                Else
                                    newListNumber = UCase(configLine)
                                End If

                                If newListNumber <> "[CODE LIST]" AndAlso
                                   newListNumber <> "[CODE DICTIONARY]" AndAlso
                                   newListNumber <> "[EXPORT FILTER]" Then
                                    newListNumber = ""
                                End If
                            End If

                            'If Char 1 is [ , then this box is a code list to speed up the
                            'Error checking. Do NOT import it into BacLink.

                            'Start assing the strings associated with each level to the variables
                            'that represent them by first setting the counter to 1
                            startPosition = 1
                            straString = "("
                            ' A key may carry a parenthesised list, as in "Name (A,B,C)". The list
                            ' goes to assumeCodeList in upper case and the key keeps only the text
                            ' before "(", unquoted.
                            matchNumberStart = SmartInstr(startPosition, firstListItem, straString)
                            ' Keyword lines handled in the Select below leave this False, so they
                            ' never reach the field definition code after it.
                            hasCodeList = False

                            'Was it found?
                            If matchNumberStart <> 0 Then ' yes--get the number
                                startPosition = 1
                                straString = ")"
                                'Find the next value of a closing ")"
                                matchNumberEnd = SmartInstr(startPosition, firstListItem, straString)
                                'If the end of the match is found after the start of the match
                                'then there is a string to parse
                                If matchNumberEnd <> 0 Then
                                    If matchNumberStart < matchNumberEnd Then _
                                        assumeCodeList = Trim(UCase(Mid(firstListItem, matchNumberStart + 1,
                                                                        matchNumberEnd - matchNumberStart - 1)))
                                End If
                                firstListItem = Unquote(Trim(Left(firstListItem, matchNumberStart - 1)))
                            Else
                                assumeCodeList = ""
                            End If

                            ' The split list is 1-based as used below: item 1 is the field name,
                            ' item 2 the type, item 3 the length or date format, and items 4 and 5
                            ' the display and export options.
                            ParseDelimitedLine(assumeCodeList, ",", True, 0, codeLists, 0, True)

                            codeText = Unquote(codeText)

                            With g_BaclinkConfig
                                ' Keywords match regardless of case. A key not listed here falls
                                ' to Case Else and is handled by the current section.
                                Select Case firstListItem.ToUpperInvariant
                                    Case "BACLINK VERSION"
                                        ' The version is upper-cased here and must be "A" or "B"
                                        ' for the check after the loop to accept the file.
                                        .Version = UCase(codeText)
                                        fVersionString = True
                                        haveVersion = True

                                    ' This key is accepted and ignored, so the line is consumed
                                    ' here and not treated as a field line below.
                                    Case UTF8EncodingPropertyName.ToUpperInvariant
                                        'Do nothing at this time
                                        'This code is maintained for backward compatibility To earlier
                                        ' configuration files that may have had this code
                                        'code is unnecessary because this code is recognized by the new
                                        ' OpenAsUTF8 parameter in the data file definition.
                                        'Configuration files are only converted to the default storage;
                                        ' that is, all existing code is maintained during the conversion
                                        ' and additional code is added

                                    Case "SUPPLEMENTAL DATA FIELD LIST"
                                        .SupplementalDataFieldList = codeText

                                    Case "LABORATORY NAME"
                                        .LaboratoryName = codeText
                                        fLaboratoryName = True
                                        haveLabName = True

                                    Case "LABORATORY CODE"
                                        ' The laboratory code is cut to 10 characters and the
                                        ' country code to 3.
                                        .LaboratoryCode = SmartUpperCase(Left(codeText, 10))

                                    Case "COUNTRY CODE"
                                        .CountryCode = SmartUpperCase(Left(codeText, 3))

                                    Case "NHSN LABORATORY"
                                        Dim isNHSNlab As String = UCase(codeText)
                                        .NhsnLaboratory = (isNHSNlab = "YES")

                                    Case "SPECIMEN DATE FORMAT"
                                        DefineDateFormat(codeText, .SpecimenDate, True)

                                    Case "DATE OF BIRTH FORMAT"
                                        DefineDateFormat(codeText, .BirthDate, False)

                                    Case "MALE CODE"
                                        .MaleCodes = codeText
                                        ' Each code list is kept twice: as raw text so it can be
                                        ' saved back unchanged, and as a parsed array used for
                                        ' matching.
                                        ParseDelimitedLine(.MaleCodes, ",", False, 0, m_MALECODES, 0, True)
                                    Case "FEMALE CODE"
                                        .FemaleCodes = codeText
                                        ParseDelimitedLine(.FemaleCodes, ",", False, 0, m_FEMALECODES, 0, True)
                                    Case "OTHER SEX CODES"
                                        .OtherSexCodes = codeText
                                        ParseDelimitedLine(.OtherSexCodes, ",", False, 0, m_OTHERSEXCODES, 0, True)
                                    Case "UNKNOWN SEX CODES"
                                        .UnknownSexCodes = codeText
                                        ParseDelimitedLine(.UnknownSexCodes, ",", False, 0, m_UNKNOWNSEXCODES, 0, True)
                                    Case "IGNORED SEX CODES"
                                        .IgnoredSexCodes = codeText
                                        ParseDelimitedLine(.IgnoredSexCodes, ",", False, 0, m_IGNORED_SEX_CODES,
                                                           0, True)

                                    Case "ANTIBIOTIC RESULTS"
                                        Dim hasAntibiotics As String = UCase(codeText)
                                        ' Only "NO" turns antibiotic results off; an empty or any
                                        ' other value means the file has results.
                                        If hasAntibiotics = "NO" Then
                                            .ImportFile.HasAntibioticResults = False
                                        Else
                                            .ImportFile.HasAntibioticResults = True
                                        End If

                                    Case "ANTIBIOTIC GUIDELINES"
                                        .ImportFile.TestGuidelines = codeText.ToUpperInvariant

                                    Case "ANTIBIOTIC SUSCEPTIBILITY TEST METHODS", "ANTIBIOTIC TEST METHODS"
                                        Dim methods(3) As String
                                        testMethodsText = codeText.ToUpperInvariant
                                        ' Both the English names and the localised resource names
                                        ' are accepted. Unrecognised method names are skipped.
                                        ParseDelimitedLine(testMethodsText, ",", False, 0, methods, 3, True)
                                        testMethodFound = UBound(methods)

                                        'Find out which was selected and set the value accordingly
                                        For methodIndex = 1 To testMethodFound
                                            assign2 = methods(methodIndex).ToUpperInvariant
                                            Select Case assign2
                                                Case "DISK", TorroTec_Resources.Resources.Disk.ToUpperInvariant
                                                    .ImportFile.MethodTested(0) = True
                                                Case "MIC", TorroTec_Resources.Resources.MIC.ToUpperInvariant
                                                    .ImportFile.MethodTested(1) = True
                                                Case "ETEST", TorroTec_Resources.Resources.Etest.ToUpperInvariant
                                                    .ImportFile.MethodTested(2) = True
                                            End Select
                                        Next

                                        'Get the number of antibiotic test methods
                                        m_NumTestMethods = 0
                                        m_SingleTestMethod = -1

                                        For methodIndex = 0 To 2
                                            ' In VB, CInt(True) is -1 and CInt(False) is 0, so
                                            ' Math.Abs turns each tested flag into 1. With Disk
                                            ' and MIC ticked the count is 2; with only MIC it is
                                            ' 1.
                                            m_NumTestMethods += Math.Abs(CInt(.ImportFile.MethodTested(methodIndex)))
                                            If .ImportFile.MethodTested(methodIndex) Then m_SingleTestMethod = methodIndex
                                        Next
                                        ' m_SingleTestMethod holds the index of the last tested
                                        ' method (0 disk, 1 MIC, 2 Etest). It stays valid only
                                        ' when exactly one method is tested; with none or several
                                        ' it is -1.
                                        If m_NumTestMethods <> 1 Then m_SingleTestMethod = -1

                                    Case "MULTIPLE TEST METHODS PER LINE"
                                        Dim assignText As String = codeText.ToUpperInvariant
                                        ' Only "YES" switches this on; any other value, empty
                                        ' included, switches it off.
                                        If assignText = "YES" Then
                                            .ImportFile.MultipleMethodsPerLine = True
                                        Else
                                            .ImportFile.MultipleMethodsPerLine = False
                                        End If

                                    Case "DISK DIFFUSION CODES"
                                        .DiskCodes = codeText
                                        ParseDelimitedLine(.DiskCodes, ",", False, 0, m_DISKCODES, 0, True)
                                    Case "MIC CODES"
                                        .MicCodes = codeText
                                        ParseDelimitedLine(.MicCodes, ",", False, 0, m_MICCODES, 0, True)
                                    Case "E-TEST CODES", "ETEST CODES"
                                        .ETestCodes = codeText
                                        ParseDelimitedLine(.ETestCodes, ",", False, 0, m_ETESTCODES, 0, True)
                                    Case "IGNORED TEST METHODS"
                                        .IgnoredTestMethods = codeText
                                        ParseDelimitedLine(.IgnoredTestMethods, ",", False, 0, m_IGNORED_TEST_METHODS,
                                                           0, True)
                                    Case "RESISTANT CODE"
                                        .ResistantCodes = codeText
                                        ParseDelimitedLine(.ResistantCodes, ",", False, 0, m_RESISTANTCODES, 0,
                                                           True)
                                    Case "INTERMEDIATE CODE"
                                        .IntermediateCodes = codeText
                                        ParseDelimitedLine(.IntermediateCodes, ",", False, 0, m_INTERMEDIATECODES,
                                                           0, True)
                                    Case "SUSCEPTIBLE CODE"
                                        .SusceptibleCodes = codeText
                                        ParseDelimitedLine(.SusceptibleCodes, ",", False, 0, m_SUSCEPTIBLECODES, 0,
                                                           True)

                                    Case "IGNORED INTERPRETATION CODES"
                                        .IgnoredInterpretationCodes = codeText
                                        ParseDelimitedLine(.IgnoredInterpretationCodes, ",", False, 0,
                                                           m_IGNORED_INTERPRETATION_CODES, 0, True)
                                    Case "BETA-LACTAMASE POSITIVE"
                                        .BetaPositiveCodes = codeText
                                        ParseDelimitedLine(.BetaPositiveCodes, ",", False, 0, m_BetaPositiveCodes, 0,
                                                           True)
                                    Case "BETA-LACTAMASE NEGATIVE"
                                        .BetaNegativeCodes = codeText
                                        ParseDelimitedLine(.BetaNegativeCodes, ",", False, 0, m_BetaNegativeCodes, 0,
                                                           True)
                                    Case "IGNORED BETA-LACTAMASE CODES"
                                        .IgnoredBetaLactamaseCodes = codeText
                                        ParseDelimitedLine(.IgnoredBetaLactamaseCodes, ",", False, 0,
                                                           m_IGNORED_BETA_LACTAMASE_CODES, 0, True)

                                    Case "DISK 0 EQUALS 6 MM"
                                        Dim assignText As String = codeText.ToUpperInvariant
                                        ' Only "YES" switches this on; any other value switches it
                                        ' off.
                                        If assignText = "YES" Then
                                            .DiskZeroIsSixMM = True
                                        Else
                                            .DiskZeroIsSixMM = False
                                        End If

                                    ' Accepted and ignored, so the line does not fall through to
                                    ' the field handling below.
                                    Case "DISK 0 EQUALS NOT TESTED"
                                        'Do nothing at this time

                                    Case "DICTIONARY FILE ORIGIN"
                                        .DictionaryFileOrigin = codeText

                                    Case "DICTIONARY FILE CODEPAGE"
                                        .DictionaryFileCodePage = codeText.ToInvariantInt

                                    Case "WARD DICTIONARY", "LOCATION DICTIONARY"
                                        ' The same path variable serves all four dictionaries. The
                                        ' configuration folder is passed along with it, and the
                                        ' split file name and path are stored in the dictionary
                                        ' entry.
                                        locationDictionaryPath = codeText

                                        ExtractFileNamePath(locationDictionaryPath, dictionaryPath, localName,
                                                            g_BaclinkConfig.ConfigurationFilePath)

                                        With .LocationDictionary
                                            .DictFieldName = CommonFields.Location.Ward
                                            .DictListType = "FILE"
                                            .DictFileName = localName 'obtain the lab name & filename field
                                            .DictFilePath = dictionaryPath 'obtain the filepath
                                        End With

                                        'look for pos.1 to be a code list
                                        FindTextCodeFields(locationDictionaryPath, .LocationDictionary)

                                    Case "SPECIMEN DICTIONARY"
                                        locationDictionaryPath = codeText
                                        ExtractFileNamePath(locationDictionaryPath, dictionaryPath, localName,
                                                            g_BaclinkConfig.ConfigurationFilePath)

                                        With .SpecimenDictionary
                                            .DictFieldName = CommonFields.Specimen.SpecimenType
                                            .DictListType = "FILE"
                                            .DictFileName = localName 'obtain the lab name & filename field
                                            .DictFilePath = dictionaryPath 'obtain the filepath
                                        End With

                                        'look for pos.1 to be a code list
                                        FindTextCodeFields(locationDictionaryPath, .SpecimenDictionary)

                                    Case "ORGANISM DICTIONARY"
                                        locationDictionaryPath = codeText
                                        ExtractFileNamePath(locationDictionaryPath, dictionaryPath, localName,
                                                            g_BaclinkConfig.ConfigurationFilePath)

                                        With .OrganismDictionary
                                            .DictFieldName = CommonFields.Microbiology.Organism
                                            .DictListType = "FILE"
                                            .DictFileName = localName 'obtain the lab name & filename field
                                            .DictFilePath = dictionaryPath 'obtain the filepath
                                        End With

                                        'look for pos.1 to be a code list
                                        FindTextCodeFields(locationDictionaryPath, .OrganismDictionary)

                                    Case "ANTIBIOTIC DICTIONARY"
                                        locationDictionaryPath = codeText
                                        ExtractFileNamePath(locationDictionaryPath, dictionaryPath, localName,
                                                            g_BaclinkConfig.ConfigurationFilePath)

                                        With .AntibioticDictionary
                                            .DictFieldName = "ANTIBIOTIC"
                                            .DictListType = "FILE"
                                            .DictFileName = localName 'obtain the lab name & filename field
                                            .DictFilePath = dictionaryPath 'obtain the filepath
                                        End With

                                        'look for pos.1 to be a code list
                                        FindTextCodeFields(locationDictionaryPath, .AntibioticDictionary)

                                    Case "DATA FILE FORMAT"
                                        .ImportFile.FileFormat = UCase(codeText)
                                        ' Keys are applied in file order, so a DATA SINGLE LINES
                                        ' line later in the file overwrites whatever SingleRows
                                        ' holds after this call.
                                        FixFileFormatName(.ImportFile.FileFormat, .ImportFile.SingleRows)

                                    Case "DATA FILE LOCATION"
                                        .ImportFile.DataFileLocation = FixPath(codeText)

                                    Case "DATA FILE NAME", "DATA FILE NAME PATTERN"
                                        .ImportFile.DataFileName = codeText

                                    Case "DATA TABLE NAME"
                                        .ImportFile.DataTableName = codeText

                                    Case "EXCEL START COLUMN"
                                        .ImportFile.ExcelStartColumn = codeText

                                    Case "EXCEL START ROW"
                                        .ImportFile.ExcelStartRow = codeText.ToInvariantInt

                                    Case "DATA FILE ORIGIN"
                                        .ImportFile.FileOrigin = UCase(codeText)

                                    Case "DATA FILE CODEPAGE"
                                        .ImportFile.CodePage = codeText.ToInvariantInt

                                    Case "OUTPUT FILE FORMAT"
                                        .ExportFile.FileFormat = UCase(codeText)
                                        FixFileFormatName(.ExportFile.FileFormat, False)

                                    Case "OUTPUT FILE LOCATION"
                                        .ExportFile.DataFileLocation = FixPath(codeText)

                                    Case "OUTPUT FILE NAME"
                                        .ExportFile.DataFileName = codeText

                                    Case "OUTPUT TABLE NAME"
                                        .ExportFile.DataTableName = codeText

                                    Case "DATA SINGLE LINES"
                                        Dim assignText As String = UCase(codeText)
                                        If assignText = "YES" Then
                                            .ImportFile.SingleRows = True
                                        Else
                                            .ImportFile.SingleRows = False
                                        End If

                                    Case "DATA FIELD DELIMITER"
                                        ' The word "TAB", in any case, stands for a tab character,
                                        ' since a literal tab would be lost when the line is
                                        ' trimmed.
                                        If UCase(codeText) = "TAB" Then
                                            .ImportFile.FieldDelimiter = vbTab
                                        Else
                                            .ImportFile.FieldDelimiter = codeText
                                        End If
                                        ' Osiris files always use "=" as the delimiter, whatever
                                        ' is configured. This holds only if DATA FILE FORMAT
                                        ' appeared earlier in the file, because the format is
                                        ' checked at the moment this line is read.
                                        Select Case .ImportFile.FileFormat
                                            Case BacLinkInputFileFormats.Osiris
                                                .ImportFile.FieldDelimiter = "="
                                        End Select

                                    Case "DATA FILE HEADER"
                                        ' Only "YES" marks the data file as having a header row.
                                        .ImportFile.Header = (UCase(codeText) = "YES")

                                    Case "ANTIBIOTIC SEQUENCE"
                                        Dim assignText As String = UCase(codeText)
                                        ' Only "VARIABLE" marks the antibiotic order as varying
                                        ' between records.
                                        If assignText = "VARIABLE" Then
                                            .ImportFile.VariableSequence = True
                                        Else
                                            .ImportFile.VariableSequence = False
                                        End If

                                    ' Accepted and ignored, so the line does not fall through to
                                    ' the field handling below.
                                    Case "BETA-LACTAMASE CODE"
                                        'Do nothing at this time

                                    Case "ANTIBIOTIC NAME"
                                        ' Each name line claims the next drug slot and grows the
                                        ' array by one as needed. The slot index is the running
                                        ' count of name lines, so the first name goes to index 1.
                                        drugNumberWorking += 1
                                        If drugNumberWorking > UBound(g_ImportFileDrugs) Then _
                                            ReDim Preserve g_ImportFileDrugs(drugNumberWorking)
                                        g_ImportFileDrugs(drugNumberWorking).DrugNameField = codeText

                                    Case "ANTIBIOTIC RESULT"
                                        ' A result line always fills the last drug slot. It grows
                                        ' the array only when the result count exceeds its bound.
                                        ' For example, NAME then RESULT puts drug 1 and result 1
                                        ' in slot 1; a second RESULT with no second NAME adds a
                                        ' new slot.
                                        interpretationField += 1

                                        If interpretationField > UBound(g_ImportFileDrugs) Then _
                                            ReDim Preserve g_ImportFileDrugs(UBound(g_ImportFileDrugs) + 1)

                                        With g_ImportFileDrugs(UBound(g_ImportFileDrugs))
                                            .DrugResultField = codeText
                                            ' This relies on m_NumTestMethods from the test
                                            ' methods line. That line must come before the first
                                            ' ANTIBIOTIC RESULT line, or the earlier result lines
                                            ' get the MICLIS or -1 fallback.
                                            If m_NumTestMethods = 1 Then
                                                .DrugTestMethod = m_SingleTestMethod
                                            Else
                                                'We cannot properly assign the metric value
                                                ' because the information is not in the
                                                ' latest config file, so we must infer
                                                ' the test method from the fields
                                                ' Assume that if a file has more than one antibiotic
                                                ' result field per drug, then that file must
                                                ' be a MicLIS file. The first fields is disk
                                                ' and the second field is MIC.
                                                Select Case g_BaclinkConfig.ImportFile.FileFormat
                                                    Case BacLinkInputFileFormats.MICLIS
                                                        ' interpretationField counts result lines over the
                                                        ' whole file, not per drug. So for MICLIS only the
                                                        ' first result line in the file gets disk (0); every
                                                        ' later one gets MIC (1).
                                                        If interpretationField = 1 Then
                                                            .DrugTestMethod = 0
                                                        Else
                                                            .DrugTestMethod = 1
                                                        End If
                                                    Case Else
                                                        ' -1 marks the test method of this result field as
                                                        ' unknown.
                                                        .DrugTestMethod = -1
                                                End Select
                                            End If

                                            'assumeCodeList ist the test method number
                                            If assumeCodeList <> "" Then
                                                'ASSUMECODELIST--GET THE TEST METHOD NUMBER
                                                'FOR EACH ANTIBIOTIC--MIC, DISK, ETEST OR NONE GIVEN
                                                firstMinusPosition = InStr(assumeCodeList, "-")
                                                If firstMinusPosition <> 0 Then
                                                    completePotency = Left(assumeCodeList, firstMinusPosition - 1)
                                                    metricString = Mid(assumeCodeList, firstMinusPosition + 1)

                                                    'Get the testMethodNumber, assuming that only one test method was given
                                                    Select Case metricString
                                                        ' assumeCodeList was upper-cased when parsed, so
                                                        ' only these upper-case metric names match. Any
                                                        ' other metric leaves the inferred method in place.
                                                        Case "DISK"
                                                            .DrugTestMethod = 0
                                                        Case "MIC"
                                                            .DrugTestMethod = 1
                                                        Case "ETEST"
                                                            .DrugTestMethod = 2
                                                    End Select
                                                Else 'no metric was given
                                                    completePotency = assumeCodeList
                                                End If

                                                'Assign the CALNEVIO code
                                                'Remember that on output all code lists are replaced 
                                                ' by their value
                                                .DrugCalnevioCode = Left(completePotency, 3)
                                                ' The potency is everything after the first three
                                                ' characters. A code of three characters or fewer
                                                ' leaves it empty.
                                                .DrugCalnevioPotency = Mid(completePotency, 4)

                                            End If
                                        End With

                                    Case "ANTIBIOTIC INTERPRETATION"
                                        ' The interpretation attaches to the last drug slot. It
                                        ' belongs after the name or result line of the drug it
                                        ' describes.
                                        g_ImportFileDrugs(UBound(g_ImportFileDrugs)).DrugQualResultField = codeText

                                    Case Else
                                        Select Case newListNumber
                                            Case "[CODE LIST]", "[CODE DICTIONARY]"
                                                ' Code list and dictionary lines are copied verbatim
                                                ' to the valid-entries file, which the version A
                                                ' upgrade passes to SaveConfigurationFile.
                                                validEntriesStream.WriteLine(configLine)

                                            Case "[EXPORT FILTER]"
                                                Select Case UCase(configLine)
                                                    ' The header line has no "=", so it falls through to
                                                    ' here along with the criteria lines. It is skipped
                                                    ' so it is not parsed as a criterion.
                                                    Case "[EXPORT FILTER]"
                                                        'The section header itself holds no criteria

                                                    Case Else
                                                        ReadMacroCriteria(configLine)

                                                End Select

                                            Case Else
                                                ' Outside any section, a key with 3 or 5 items in
                                                ' parentheses and type DATE or TEXT defines a custom
                                                ' output field. A key with any other item count maps
                                                ' a local field name onto a standard field. With 3
                                                ' or 5 items but another type, hasCodeList stays
                                                ' False and the line adds nothing.
                                                If UBound(codeLists) = 3 OrElse UBound(codeLists) = 5 Then
                                                    isCodeField = False
                                                    Select Case Trim(codeLists(2))
                                                        Case "DATE", "TEXT"
                                                            hasCodeList = True
                                                    End Select
                                                Else
                                                    hasCodeList = True
                                                    isCodeField = True
                                                End If
                                        End Select
                                End Select
                            End With

                            If hasCodeList Then
                                If isCodeField Then
                                    ' The standard field table is built once, just before the
                                    ' first standard field mapping, so later mappings write into
                                    ' the same table.
                                    If defineStandardFields Then
                                        DefineStandardImportFields()
                                        defineStandardFields = False
                                    End If
                                    fieldName = firstListItem
                                    baclinkFieldNumber = 0
                                    With g_FieldNumber
                                        ' Unlike the keyword match above, this match is on
                                        ' firstListItem as written, so letter case must agree
                                        ' exactly.
                                        Select Case fieldName
                                            Case "COUNTRY"
                                                baclinkFieldNumber = .Country
                                            Case CommonFields.Hidden.Laboratory
                                                baclinkFieldNumber = .Laboratory
                                            Case "LAST NAME"
                                                baclinkFieldNumber = .LastName
                                            Case "FIRST NAME"
                                                baclinkFieldNumber = .FirstName
                                            Case "FULL NAME"
                                                baclinkFieldNumber = .FullName
                                            Case "PATIENT NUMBER"
                                                baclinkFieldNumber = .PatientNumber
                                            Case "SPECIMEN NUMBER"
                                                baclinkFieldNumber = .SpecimenNumber
                                            Case CommonFields.Origin.Sex
                                                baclinkFieldNumber = .Sex
                                            Case "DATE OF BIRTH"
                                                baclinkFieldNumber = .DateOfBirth
                                            Case CommonFields.Origin.Age
                                                baclinkFieldNumber = .Age
                                            Case "LOCATION"
                                                baclinkFieldNumber = .Location
                                            Case CommonFields.Location.Department
                                                baclinkFieldNumber = .Department
                                            Case "SPECIMEN DATE"
                                                baclinkFieldNumber = .SpecimenDate
                                            Case "SPECIMEN TYPE"
                                                baclinkFieldNumber = .SpecimenType
                                            Case CommonFields.Microbiology.Organism
                                                baclinkFieldNumber = .Organism
                                            Case CommonFields.Microbiology.Serotype
                                                baclinkFieldNumber = .Serotype
                                            Case "BETA-LACTAMASE"
                                                baclinkFieldNumber = .BetaLactamase
                                            Case CommonFields.Other.Comment
                                                baclinkFieldNumber = .Comment
                                            Case CommonFields.Hidden.Origin
                                                baclinkFieldNumber = .Origin
                                            Case "ANTIBIOTIC TEST METHOD"
                                                baclinkFieldNumber = .TestMethod
                                        End Select
                                    End With
                                    ' Field number 0 is never given a local name.
                                    If baclinkFieldNumber > 0 Then g_BacLinkFields(baclinkFieldNumber).ImportField.LocalFieldName = codeText
                                Else
                                    ' Every custom field line appends one slot; the With block
                                    ' below fills the newly added last slot.
                                    ReDim Preserve g_BacLinkFields(UBound(g_BacLinkFields) + 1)
                                    fieldName = Trim(codeLists(1))
                                    fieldType = Trim(codeLists(2))
                                    ' DATE fields are fixed at 8 characters, and item 3 then holds
                                    ' the date format. For other types item 3 is the length; a
                                    ' missing or non-numeric value gives 0 and defaults to 10. For
                                    ' example "(Ward, TEXT, 20)" gives 20 and "(Ward, TEXT, x)"
                                    ' gives 10.
                                    If fieldType = "DATE" Then
                                        dateFormat = codeLists(3)
                                        fieldLength = 8
                                    Else
                                        fieldLength = CInt(Val(Trim(codeLists(3))))
                                        If fieldLength = 0 Then fieldLength = 10
                                    End If

                                    Select Case UBound(codeLists)
                                        Case 3
                                            ReDim Preserve codeLists(5)
                                            Select Case codeLists(1)
                                                Case CommonFields.Hidden.Country_A, CommonFields.Hidden.Laboratory,
                                                     CommonFields.Hidden.Origin, CommonFields.Location.Institution,
                                                     CommonFields.Location.WardType, CommonFields.Origin.PatientType,
                                                     CommonFields.Hidden.SpecimenTypeNumeric, CommonFields.Specimen.Reason,
                                                     CommonFields.Hidden.DateOfDataEntry, CommonFields.Hidden.OrganismType
                                                    displayOption = "No_Display"
                                                    exportOption = "Export"
                                                Case CommonFields.Origin.FullName
                                                    displayOption = "Display"
                                                    exportOption = "No_Export"
                                                Case Else
                                                    If UCase(firstListItem) = "ANTIBIOTIC TEST METHOD" Then
                                                        displayOption = "No_Display"
                                                        exportOption = "No_Export"
                                                    Else
                                                        displayOption = "Display"
                                                        exportOption = "Export"
                                                    End If
                                            End Select
                                        ' With five items, items 4 and 5 give the display and
                                        ' export options as written in the file.
                                        Case 5
                                            displayOption = Trim(codeLists(4))
                                            exportOption = Trim(codeLists(5))
                                    End Select

                                    With g_BacLinkFields(UBound(g_BacLinkFields))
                                        ' The export name is passed through the dBASE field name
                                        ' rule before it is stored.
                                        .ExportField.dbName = ValidateDBaseFieldName(fieldName)
                                        .ExportField.dbType = fieldType
                                        If .ExportField.dbType = "DATE" Then
                                            DefineDateFormat(Trim(dateFormat), .ImportField.DateField, False)
                                        End If
                                        .ExportField.dbLength = fieldLength

                                        'Convert older field descriptions to the current ones
                                        Select Case firstListItem
                                            Case "Patient ID", "Patient number"
                                                firstListItem = "Identification number"
                                            Case "Data dntry date", "Date of data"
                                                firstListItem = "Date of data entry"
                                            Case "Specimen code", "Specimen type number"
                                                firstListItem = "Specimen type (Numeric)"
                                            Case "Ward"
                                                firstListItem = "Location"
                                            Case "Patient type"
                                                firstListItem = "Age category"
                                            Case "Reason for specimen"
                                                firstListItem = "Reason"
                                        End Select

                                        .ExportField.Description = firstListItem
                                        .ImportField.CalnevioDescription = firstListItem
                                        .ImportField.LocalFieldName = codeText
                                        ' Only the words "Display" and "Export", in any case,
                                        ' switch these on. "No_Display", "No_Export" or anything
                                        ' else leaves them off.
                                        .ImportField.IncludeInDisplay = (UCase(displayOption) = "DISPLAY")
                                        .ImportField.IncludeInExport = (UCase(exportOption) = "EXPORT")
                                    End With
                                End If
                            End If

                        ElseIf newListNumber = "[CODE LIST]" OrElse newListNumber = "[CODE DICTIONARY]" Then
                            'Keep the blank line in the code list
                            validEntriesStream.WriteLine()
                        End If

                        ' When only the version and laboratory name are wanted, reading stops as
                        ' soon as both have been seen, so nothing after them in the file is
                        ' loaded.
                        If GetVersionAndLabName AndAlso haveVersion AndAlso haveLabName Then
                            Exit While
                        End If

                    End While 'Do until done

                End Using
            End Using

            ' This path skips the version check and FinishConfiguration.
            If GetVersionAndLabName Then Return True

            ' Any version other than "A" or "B" after upper-casing is rejected as an invalid file.
            Select Case g_BaclinkConfig.Version
                Case "A"
                    'B1 version is no longer recognized
                    If Not NoMessages Then
                        configurationMessage = TorroTec_Resources.Resources.ThisIsAConfigurationFileFromBacLinkForDOS & vbCr
                        configurationMessage = configurationMessage & TorroTec_Resources.Resources.YouMustUpdateThisFileToUseBacLink2 _
                  & vbCr & vbCr
                        configurationMessage = configurationMessage & TorroTec_Resources.Resources.DoYouWantToUpdateTheFileNow
                        If (MessageBox.Show(configurationMessage,
                                            TorroTec_Resources.Resources.UpdateLaboratoryConfiguration,
                                            MessageBoxButtons.YesNo) = DialogResult.Yes) Then

                            Using ftPopup As New frmGetGuidelines
                                ftPopup.ShowDialog()
                            End Using
                            ' An empty guideline after the dialog means none was chosen, so
                            ' nothing is saved and the function returns False.
                            If g_BaclinkConfig.ImportFile.TestGuidelines <> "" Then
                                ' For a version A file in dBASE format, single rows are set before
                                ' finishing.
                                If g_BaclinkConfig.ImportFile.FileFormat = BacLinkInputFileFormats.dBASE Then g_BaclinkConfig.ImportFile.SingleRows = True
                                FinishConfiguration(NoMessages, interpretationField, drugNumberWorking, CallingArea)

                                ' Save the configuration
                                If SaveConfigurationFile(g_BaclinkConfig, g_BacLinkFields, g_Criteria,
                                                         g_ImportFileDrugs,
                                                         g_TemporaryFilesPath & g_ValidEntriesTempFile) Then
                                    ' True is returned only when the save succeeds; a failed save
                                    ' falls through to False.
                                    Return True
                                End If
                            End If
                        End If
                    End If

                Case "B" 'Second version of BacLink 1
                    FinishConfiguration(NoMessages, interpretationField, drugNumberWorking, CallingArea)
                    ' FinishConfiguration can set the cancel flag, which is why it was cleared at
                    ' the start.
                    If g_SystemCancelConversion Then
                        Return False
                    Else
                        Return True
                    End If

                Case Else
                    If Not NoMessages AndAlso Not g_BatchMode Then _
                        MsgBox(g_BaclinkConfig.ConfigurationFilePath & g_BaclinkConfig.ConfigurationFileName & ":  " _
                 & TorroTec_Resources.Resources.InvalidConfigurationFile)

            End Select

        Catch ex As Exception
            ' The Using blocks close both streams before control gets here. The error is reported
            ' and the function returns False.
            SystemErrorHandler(ex, "ReadBaclinkConfigurationFile", MODULE_NAME, False)
        End Try

        Return False
    End Function

End Module
End Namespace
