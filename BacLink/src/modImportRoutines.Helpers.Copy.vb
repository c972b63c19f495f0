Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports TorroTec
Imports TorroTec.CodeFileLibrary
Imports TorroTec.DatabaseHelper
Imports TorroTec.DataManipulation
Imports TorroTec.FileHelper
Imports TorroTec.ManipulationLibrary
Imports TorroTec.ManipulationString
Imports TorroTec.TorroTec_Resources
Namespace BacLink
Partial Module modImportRoutines

#Region "Module Level Declarations"

#End Region

#Region "Private Subroutines"

  Private Sub DefineExportFileFields(ByRef TheOutputFileFormat As String,
                                     ByRef TheExportFields() As DataField,
                                     ByRef TheExportFieldsSupplementalTable() As Type_ImportExportFields,
                                     ByRef WithAntibioticFields As Boolean)

    ' *******************************************************************************************
    '  Procedure:      DefineExportFileFields()
    '  Description:    Assemble structure used to create final export file and table.
    '  Parameters:      (DataTypes.ByRef)ByRef TheOutputFileFormat  As String
    '                  (CustomControl.ByRef)ByRef TheExportFields()  As DataField
    '                  (CustomControl.ByRef)ByRef TheExportFieldsSupplementalTable()  As Type_ImportExportFields
    '                  (DataTypes.ByRef)ByRef WithAntibioticFields  As Boolean
    '  Returns:        Nothing
    ' *******************************************************************************************

    Dim Counter1 As Integer

    Dim Recompile As Boolean

    Dim StartDrugColumn As Integer
    Dim EndDrugColumn As Integer
    Dim NumExportFields As Integer

    Dim ThisImportTestTypeCode As String = String.Empty
    Dim TempStoreConfidenceIn As Integer

    Dim TempDictionary As DictionaryInfo = Nothing
    Dim TempSupplementalDictionary As DictionaryInfo = Nothing

    On Error GoTo ErrorHandler

    ' Slot 0 is unused and slot 1 holds the row index column, so one more slot than
    ' g_BacLinkFields is needed when every field is exported.
    ReDim TheExportFields(UBound(g_BacLinkFields) + 1)

    StartDrugColumn = 1
    TheExportFields(StartDrugColumn) = New DataField With {
      .dbName = ManipulationLibrary.RowIndexColumnName,
      .dbType = "INTEGER"
    }

    ' The load the data fields with BacLink data.
    For Counter1 = 1 To UBound(g_BacLinkFields)
      ' Only fields flagged for export are packed into consecutive slots. StartDrugColumn ends as
      ' the index of the last non-drug column.
      If g_BacLinkFields(Counter1).ImportField.IncludeInExport = True Then
        StartDrugColumn = StartDrugColumn + 1
        TheExportFields(StartDrugColumn) = g_BacLinkFields(Counter1).ExportField
      End If
    Next

    ' Filter drug codes, codifying each according to the standard code database,
    ' collapsing multiple occurrences of a drug.

    If m_MakeTempFile Then
      ' The intermediate file always carries a fixed set of 105 drug columns, ABX1 to ABX105,
      ' whatever drugs the import file defines.
      EndDrugColumn = 105
    Else
      Select Case TheOutputFileFormat
        Case DataFileFormats.BacLinkOnly.NARMS
          ' NARMS output has no drug columns in the main table. Its results go to the supplemental
          ' table instead.
          EndDrugColumn = 0
        Case Else
          EndDrugColumn = UBound(g_ImportFileDrugs)
      End Select
    End If


    ' Example: 20 exported fields give StartDrugColumn 21, so with the 105 intermediate drug
    ' columns the array runs to 126.
    NumExportFields = StartDrugColumn + EndDrugColumn

    ' Preserve keeps the row index and field columns already placed. The array may also shrink
    ' here when fewer fields are exported.
    ReDim Preserve TheExportFields(NumExportFields)

    If WithAntibioticFields Then
      '--------------------------------------------------------------------------
      ' Create drug columns.
      If m_MakeTempFile Then
        ' Write intermediate drug column data.
        For Counter1 = 1 To 105
          DefineDataField(StartDrugColumn + Counter1,
                          TheExportFields,
                          "ABX" & Counter1,
                          6,
                          "TEXT",
                          "ABX" & Counter1,
                          False)
        Next

      Else

        ' Write final data columns.
        Select Case TheOutputFileFormat

          Case DataFileFormats.BacLinkOnly.NARMS

            ' Entries are numbered 1 to 17, and slot 0 is not used.
            ReDim TheExportFieldsSupplementalTable(17)

            DefineBacLinkField(1, TheExportFieldsSupplementalTable, String.Empty, "Specimen number", "SPECNUM",
                               "TEXT", 13, String.Empty, TempDictionary, TempSupplementalDictionary, False, True)
            DefineBacLinkField(2, TheExportFieldsSupplementalTable, String.Empty, "Test", "TEST",
                               "TEXT", 6, String.Empty, TempDictionary, TempSupplementalDictionary, False, True)
            DefineBacLinkField(3, TheExportFieldsSupplementalTable, String.Empty, "Plate source", "PLATSRCE",
                               "TEXT", 1, String.Empty, TempDictionary, TempSupplementalDictionary, False, True)
            DefineBacLinkField(4, TheExportFieldsSupplementalTable, String.Empty, "Plate configuration", "PLATECFG",
                               "TEXT", 8, String.Empty, TempDictionary, TempSupplementalDictionary, True, True)
            DefineBacLinkField(5, TheExportFieldsSupplementalTable, String.Empty, "Test type", "BARCODE",
                               "TEXT", 20, String.Empty, TempDictionary, TempSupplementalDictionary, True, True)
            DefineBacLinkField(6, TheExportFieldsSupplementalTable, String.Empty, "Test type", "TESTTYPE",
                               "TEXT", 10, String.Empty, TempDictionary, TempSupplementalDictionary, True, True)
            DefineBacLinkField(7, TheExportFieldsSupplementalTable, String.Empty, "Initial equiv", "INITEQUIV",
                               "TEXT", 10, String.Empty, TempDictionary, TempSupplementalDictionary, True, True)
            DefineBacLinkField(8, TheExportFieldsSupplementalTable, String.Empty, "Initial result", "INITRSLT",
                               "NUMERIC", 5, String.Empty, TempDictionary, TempSupplementalDictionary, True, True)
            DefineBacLinkField(9, TheExportFieldsSupplementalTable, String.Empty, "Initial conclusion", "INITCONCL",
                               "TEXT", 1, String.Empty, TempDictionary, TempSupplementalDictionary, True, True)
            DefineBacLinkField(10, TheExportFieldsSupplementalTable, String.Empty, "Retest", "RETEST",
                               "INTEGER", 1, String.Empty, TempDictionary, TempSupplementalDictionary, True, True)
            DefineBacLinkField(11, TheExportFieldsSupplementalTable, String.Empty, "Retest configuration", "REPLATECFG",
                               "TEXT", 8, String.Empty, TempDictionary, TempSupplementalDictionary, True, True)
            DefineBacLinkField(12, TheExportFieldsSupplementalTable, String.Empty, "Retest equiv", "REEQUIV",
                               "TEXT", 10, String.Empty, TempDictionary, TempSupplementalDictionary, True, True)
            DefineBacLinkField(13, TheExportFieldsSupplementalTable, String.Empty, "Retest result", "RERSLT",
                               "NUMERIC", 5, String.Empty, TempDictionary, TempSupplementalDictionary, True, True)
            DefineBacLinkField(14, TheExportFieldsSupplementalTable, String.Empty, "Retest conclusion", "RECONCL",
                               "TEXT", 1, String.Empty, TempDictionary, TempSupplementalDictionary, True, True)
            DefineBacLinkField(15, TheExportFieldsSupplementalTable, String.Empty, "Equiv", "EQUIV",
                               "TEXT", 10, String.Empty, TempDictionary, TempSupplementalDictionary, True, True)
            DefineBacLinkField(16, TheExportFieldsSupplementalTable, String.Empty, "Result", "RSLT",
                               "NUMERIC", 5, String.Empty, TempDictionary, TempSupplementalDictionary, True, True)
            DefineBacLinkField(17, TheExportFieldsSupplementalTable, String.Empty, "Conclusion", "CONCL",
                               "TEXT", 1, String.Empty, TempDictionary, TempSupplementalDictionary, True, True)

          Case Else
            For Counter1 = 1 To UBound(g_ImportFileDrugs)
              ' CInt(Val(...)) turns a non-numeric test method into 0 rather than raising an
              ' error.
              ThisImportTestTypeCode = MakeDrugCodeComplete(g_ImportFileDrugs(Counter1).DrugCalnevioCode,
                                                            g_BaclinkConfig.ImportFile.TestGuidelines, CInt(Val(g_ImportFileDrugs(Counter1).DrugTestMethod)),
                                                            g_ImportFileDrugs(Counter1).DrugCalnevioPotency)

              ' Val of text that is not numeric is 0, so a blank or non-numeric test method takes
              ' the same value as method 0.
              If Val(g_ImportFileDrugs(Counter1).DrugTestMethod) = 0 Then
                TempStoreConfidenceIn = 2
              Else
                TempStoreConfidenceIn = 6
              End If

              DefineDataField(StartDrugColumn + Counter1,
                              TheExportFields,
                              ThisImportTestTypeCode,
                              TempStoreConfidenceIn,
                              "TEXT",
                              "ABX" & Counter1,
                              False)
            Next

        End Select
      End If
    End If

    Exit Sub

ErrorHandler:

    SystemErrorHandler(Err.Number, Err.Description, "DefineExportFileFields", MODULE_NAME, True, Recompile)
    ' SystemErrorHandler returns Recompile by reference, and that result decides whether the whole
    ' conversion is cancelled.
    g_UserCancelConversion = Recompile

    Exit Sub

    Resume

  End Sub

  Private Function MakeDoubleByteString(ByRef TheMode As String,
                                        ByRef TheWord As String,
                                        ByRef TheByteIntegers() As Integer,
                                        ByRef TheByteIntegerArray As Object) As String


    ' *******************************************************************************************
    '  Function:       MakeDoubleByteString$()
    '  Description: Places byte values into a temporary file, character by character,
    '               and reads the file back as a line of text.
    '  Parameters:    (DataTypes.ByRef)ByRef TheMode  As String
    '               (CustomControl.ByRef)ByRef TheWord  As String
    '               (DataTypes.ByRef)ByRef TheByteIntegers()  As Integer
    '               (DataTypes.ByRef)ByRef TheByteIntegerArray  As Object
    '  Returns:     The text read back from the temporary file.
    ' *******************************************************************************************

    '<EhHeader>
    On Error GoTo MakeDoubleByteString_Err
    '</EhHeader>


    Dim FileNum As Integer

    Dim TempFileName As String = String.Empty

    Dim Counter1 As Integer
    Dim StoreNum As Byte

    Dim Recompile As Boolean

    Dim UnicodeText As String = String.Empty

    Select Case TheMode
      Case "CONCATENATEBYTES"
        UnicodeText = ""

        For Counter1 = 1 To UBound(TheByteIntegerArray)
        Next

    End Select


    Select Case TheMode
      Case "PARSEWORD", "PRINTBYTES"

        ' The temporary file has a fixed name in the application folder, so two calls must not run
        ' at the same time.
        TempFileName = "~TwoByteText.txt"

        FileNum = FreeFile()

        '--------------------------------------------------------------------------
        ' Create a temporary file at the path indicated by g_ApplicationPath.

        If FileExists(g_ApplicationPath, TempFileName, False, False) Then
          ReplaceFile(g_ApplicationPath, TempFileName, False)
        End If

        FileOpen(FileNum, g_ApplicationPath & TempFileName, OpenMode.Binary)

        Select Case TheMode
          Case "PARSEWORD"
            For Counter1 = 1 To Len(TheWord)
              StoreNum = CByte(Asc(Mid(TheWord, Counter1, 1)))
              FilePut(FileNum, StoreNum)
            Next
          Case "PRINTBYTES"
            For Counter1 = 1 To UBound(TheByteIntegers)
              ' CByte raises an overflow error for values outside 0 to 255, which sends control to
              ' the error handler. Index 0 of TheByteIntegers is skipped.
              StoreNum = CByte(TheByteIntegers(Counter1))
              FilePut(FileNum, StoreNum)
            Next
        End Select
        FileClose(FileNum)

        '--------------------------------------------------------------------------
        ' VBA/VB requires us to read the binary character written to the file as a single character.

        '<EhIgnore>
        FileNum = FreeFile()
        ' Reading the bytes back in Input mode decodes them as text, so multi-byte sequences come
        ' back as single characters. LineInput stops at the first line break. An empty file raises
        ' an end-of-file error, and the result is then empty.
        FileOpen(FileNum, g_ApplicationPath & TempFileName, OpenMode.Input)
        UnicodeText = LineInput(FileNum)
        FileClose(FileNum)

        If FileExists(g_ApplicationPath, TempFileName, True, False) Then
          Kill(g_ApplicationPath + TempFileName)
        End If
        '</EhIgnore>

    End Select


    MakeDoubleByteString = UnicodeText

    '<EhFooter>
    Exit Function

MakeDoubleByteString_Err:
    SystemErrorHandler(Err.Number, Err.Description, "MakeDoubleByteString$", MODULE_NAME, True, Recompile)
    g_UserCancelConversion = Recompile

    ' Closes whichever file number was open when the error occurred.
    FileClose(FileNum)

    Exit Function

    Resume
    '</EhFooter>

  End Function

  Private Sub ReadValidCodes(ByRef ImportCodes As Boolean)

    ' *******************************************************************************************
    '  Procedure:      ReadValidCodes()
    '  Parameters:     (DataTypes.ByRef)ByRef ImportCodes  As Boolean
    '  Returns:        Nothing
    ' *******************************************************************************************

    Dim Counter As Integer

    Dim Recompile As Boolean

    Dim ValidDictionaryEntries() As DictionaryInfoEntry = {}

    On Error GoTo ErrorHandler

    '--------------------------------------------------------------------------
    ' Clear the code lists when processing the import file.
    If ImportCodes Then
      ' Both collections are filled with Add, which throws on an existing key, so they must be
      ' emptied before a second load.
      m_CodeLists.Clear()
      m_CodeDictionaries.Clear()
    End If

    For Counter = 1 To UBound(g_BacLinkFields)

      '--------------------------------------------------------------------------
      ' Retrieve either code lists or code dictionary tables
      ' from the dictionary database.

      ReDim ValidDictionaryEntries(0)
      RetrieveUserCodes(Counter, CodeListDictionaryConfiguration.FormModes.CodeList, g_TemporaryFilesPath, g_ValidEntriesTempFile, ValidDictionaryEntries, ImportCodes, False)
      If ImportCodes Then
        ' Keyed by export column name, so two fields with the same dbName raise an error. That
        ' error ends the loop through the error handler.
        m_CodeLists.Add(g_BacLinkFields(Counter).ExportField.dbName, New List(Of DictionaryInfoEntry))
        For Counter2 = 1 To ValidDictionaryEntries.Count - 1
          m_CodeLists(g_BacLinkFields(Counter).ExportField.dbName).Add(ValidDictionaryEntries(Counter2))
        Next
      End If

      ReDim ValidDictionaryEntries(0)
      RetrieveUserCodes(Counter, CodeListDictionaryConfiguration.FormModes.CodeDictionary, g_TemporaryFilesPath, g_ValidEntriesTempFile, ValidDictionaryEntries, ImportCodes, False)
      If ImportCodes Then
        ' Local codes are matched ignoring case. Two local codes differing only in case raise an
        ' error on Add.
        m_CodeDictionaries.Add(g_BacLinkFields(Counter).ExportField.dbName, New Dictionary(Of String, DictionaryInfoEntry)(StringComparer.InvariantCultureIgnoreCase))
        For Counter2 = 1 To ValidDictionaryEntries.Count - 1
          m_CodeDictionaries(g_BacLinkFields(Counter).ExportField.dbName).Add(ValidDictionaryEntries(Counter2).DictLocalCode, ValidDictionaryEntries(Counter2))
        Next
      End If

    Next

    ' A field number of 0 means the field is not defined, so no dictionary type is set for it.
    If g_FieldNumber.Organism Then
      If Not String.IsNullOrEmpty(g_BaclinkConfig.OrganismDictionary.DictFileName) Then
        ' A configured dictionary file name switches the field to file-based lookup.
        g_BacLinkFields(g_FieldNumber.Organism).ExportField.CodeDictionary.DictListType = "FILE"
      End If
    End If

    If g_FieldNumber.SpecimenType Then
      If Not String.IsNullOrEmpty(g_BaclinkConfig.SpecimenDictionary.DictFileName) Then
        g_BacLinkFields(g_FieldNumber.SpecimenType).ExportField.CodeDictionary.DictListType = "FILE"
      End If
    End If

    If g_FieldNumber.Location Then
      If Not String.IsNullOrEmpty(g_BaclinkConfig.LocationDictionary.DictFileName) Then
        g_BacLinkFields(g_FieldNumber.Location).ExportField.CodeDictionary.DictListType = "FILE"
      End If
    End If


    Exit Sub

ErrorHandler:

    SystemErrorHandler(Err.Number, Err.Description, "ReadValidCodes", MODULE_NAME, True, Recompile)
    g_UserCancelConversion = Recompile

    Exit Sub

    Resume

  End Sub

  ''' <summary>
  ''' Clears every part of a date specification, so a format found for an earlier field cannot carry
  ''' over.
  ''' </summary>
  Private Sub InitializeDateField(ByRef TheSpecField As Type_ImportDate)

    ' *******************************************************************************************
    '  Procedure:      InitializeDateField()
    '  Description:    Reset the date form array to null values.
    '  Parameters:     (CustomControl.ByRef)ByRef TheSpecField  As Type_ImportDate
    '  Returns:        Nothing
    ' *******************************************************************************************

    TheSpecField.DateDelimiter = String.Empty
    TheSpecField.DateFormat = String.Empty
    TheSpecField.DayPosition = 0
    TheSpecField.HasCentury = False
    TheSpecField.MonthPosition = 0
    TheSpecField.ValidFormat = False
    TheSpecField.YearPosition = 0
    TheSpecField.RecentYears = False

    Exit Sub

  End Sub

  ''' <summary>
  ''' Builds a tab-delimited dictionary layout for known field names. Column numbers are 1-based.
  ''' Any other field name gets only the field name, format and delimiter.
  ''' </summary>
  Private Sub InitializeDictionary(ByRef TheDictionary As DictionaryInfo, ByRef TheDictionaryFieldName As String)

    ' *******************************************************************************************
    '  Procedure:      InitializeDictionary()
    '  Description:    Sets up a basic structure that can be used as an example for users who want
    '                  to convert an established dictionary to a table.
    '  Parameters:     (DataTypes.ByRef)ByRef TheDictionary  As DictionaryInfo
    '                  (CustomControl.ByRef)ByRef TheDictionaryFieldName  As String
    '  Returns:        Nothing
    ' *******************************************************************************************

    TheDictionary = New DictionaryInfo With {
      .DictFieldName = TheDictionaryFieldName,
      .DictFileFormat = DictionaryFileFormats.Text_Tab,
      .DictFieldDelimiter = vbTab.First()
    }

    Select Case TheDictionaryFieldName
      Case CommonFields.Location.Ward
        TheDictionary.DictNumFields = 6
        TheDictionary.DictFieldNumLocalCode = 1
        TheDictionary.DictFieldNumDescription = 2
        TheDictionary.DictFieldNumCalnevioCode = 3
        TheDictionary.DictFieldNumCalnevioInstitutionCode = 4
        TheDictionary.DictFieldNumCalnevioDepartmentCode = 5
        TheDictionary.DictFieldNumCalnevioLocationType = 6

      Case CommonFields.Specimen.SpecimenType
        TheDictionary.DictNumFields = 4
        ' In the specimen layout the local code is the third column and the CALNEVIO code the first.
        ' This order differs from the ward layout.
        TheDictionary.DictFieldNumLocalCode = 3
        TheDictionary.DictFieldNumCalnevioCode = 1
        TheDictionary.DictFieldNumDescription = 4
        TheDictionary.DictFieldNumCalnevioSpecimenTypeNumber = 2

      Case CommonFields.Microbiology.Organism
        TheDictionary.DictNumFields = 4
        TheDictionary.DictFieldNumLocalCode = 2
        TheDictionary.DictFieldNumCalnevioCode = 1
        TheDictionary.DictFieldNumDescription = 3
        TheDictionary.DictFieldNumCalnevioOrganismFlag = 4

      ' The antibiotic layout is CALNEVIO code, local code, then description.
      Case "ANTIBIOTIC"
        TheDictionary.DictNumFields = 3
        TheDictionary.DictFieldNumCalnevioCode = 1
        TheDictionary.DictFieldNumLocalCode = 2
        TheDictionary.DictFieldNumDescription = 3

    End Select

    Exit Sub

  End Sub

#End Region

#Region "Module Level Functions"



  Public Function OpenCroatiaMikraFile(ThePath As String,
                                       TheFile As String,
                                       ByRef TheStartDate As DateTime,
                                       ByRef TheEndDate As DateTime,
                                       ByRef TheFileSubFormat As String,
                                       ByRef mikraRowCountSql As String,
                                       ByRef mikraDatabaseSql As String) As Boolean

    ' *******************************************************************************************
    '  Function:       OpenCroatiaMikraFile
    '  Description:    Croatian Mikra data files come in two flavors: ASCII text files and data
    '                  stored in an Access 2000 database.  We cannot use the Jet 4.0 OLE 
    '                  provider to get the field names from the text files.
    '
    '                  For the database version, we take the first available table name to serve
    '                  as the data table.
    '
    '  Parameters:     (DataTypes.ByVal) ByVal ThePath  As String
    '                  (DataTypes.ByVal) ByVal TheFile  As String
    '                  (DataTypes.ByRef) ByRef TheStartDate,
    '                  (DataTypes.ByRef) ByRef TheEndDate,
    '                  (DataTypes.ByRef) ByRef TheFileSubFormat  As String
    '                  (DataTypes.ByRef) ByRef mikraRowCountSql  As String
    '                  (DataTypes.ByRef) ByRef mikraDatabaseSql  As String
    '  Returns:        True if processing completed successfully, false otherwise.
    ' *******************************************************************************************

    Dim CroatiaMikraOK As Boolean

    CroatiaMikraOK = False
    TheFileSubFormat = String.Empty

    '--------------------------------------------------------------------------
    ' Check if the file is a Microsoft Access 2000 database containing Mikra data.

    Try
      ' Any failure here, whether the file is not a database or the provider is missing, is
      ' swallowed so the text-file check can run next.
      Using mikraConnection As New OleDbConnection(GetConnectionString(ThePath + TheFile, False))
        mikraConnection.Open()
        TheFileSubFormat = "CROATIA-MIKRA-MDB"
        ' The sub-format is set before linking. If linking throws, it stays set even though the
        ' check is reported as failed.
        LinkTablesCroatiaMikra(TheStartDate, TheEndDate, mikraRowCountSql, mikraDatabaseSql)
        CroatiaMikraOK = True
      End Using
    Catch ex As Exception

    End Try

    '--------------------------------------------------------------------------
    ' Check if the file is a tab delimited ASCII text file.

    If Not CroatiaMikraOK Then
      Try

        ' The ODBC Jet drivers will not pick up the field names from a text file with
        ' field names in the first row.  We must do it independently of the connection.
        Using mikraReader = New StreamReader(ThePath & TheFile, Encoding.GetEncoding(g_BaclinkConfig.ImportFile.CodePage))
          ' ReadLine gives Nothing for an empty file, so Contains throws. The catch then returns
          ' False with no message and without setting the cancel flag.
          Dim fileHeader = mikraReader.ReadLine()

          ' Look for the required data fields before beginning the import process.
          If fileHeader.Contains("IDPacijenta") Then
            TheFileSubFormat = "CROATIA-MIKRA-TXT"
            CroatiaMikraOK = True
          Else
            g_UserCancelConversion = True
            MessageBox.Show(Resources.ThisIsNotAValidCALNEVIODataFile)
          End If
        End Using
      Catch ex As Exception

      End Try

    End If

    If CroatiaMikraOK Then
      ' Field definitions are loaded only after one of the two checks has succeeded.
      GetCroatiaMikraFields(TheFileSubFormat)
    End If

    Return CroatiaMikraOK

  End Function

  ''' <summary>
  ''' Returns the position of the first TheCharacter at or after TheStartPosition that lies outside
  ''' double-quoted text, or 0 if there is none. Example: in "a,b",c searching for a comma from 1
  ''' skips the comma at 3 inside the quotes and returns 6. A quote that never closes makes the
  ''' result 0, even when the character occurs later.
  ''' </summary>
  Private Function SmartInstr(ByRef TheStartPosition As Integer,
                              ByRef TheWord As String,
                              ByRef TheCharacter As String) As Integer

    ' *******************************************************************************************
    '  Function:       SmartInstr()
    '  Parameters:     (DataTypes.ByRef)ByRef TheStartPosition  As Integer
    '                  (CustomControl.ByRef)ByRef TheWord  As String
    '                  (CustomControl.ByRef)ByRef TheCharacter  As String
    '  Returns:        Position of the character outside quoted text, or 0.
    ' *******************************************************************************************

    Dim SearchString As String

    Dim TempPosition1 As Integer
    Dim TempPosition2 As Integer
    Dim TempPosition3 As Integer

    SearchString = TheWord

    TempPosition1 = InStr(TheStartPosition, SearchString, TheCharacter, CompareMethod.Binary)
    TempPosition2 = InStr(TheStartPosition, SearchString, Chr(34), CompareMethod.Binary)
    If TempPosition2 > 0 And TempPosition1 > 0 Then
      If TempPosition2 < TempPosition1 Then
        ' Each pass jumps over one quoted section: find its closing quote, then search again for
        ' the character and the next opening quote from there. The loop ends when the character
        ' comes before the next opening quote, or when either search finds nothing.
        Do While True
          If TempPosition2 < TempPosition1 Then
            TempPosition3 = InStr(TempPosition2 + 1, SearchString, Chr(34), CompareMethod.Binary)
            If TempPosition3 = 0 Then
              TempPosition1 = 0
              Exit Do
            Else
              ' The search starts at the closing quote itself, which is only harmless while
              ' TheCharacter is not a quote.
              TempPosition1 = InStr(TempPosition3, SearchString, TheCharacter, CompareMethod.Binary)
              TempPosition2 = InStr(TempPosition3 + 1, SearchString, Chr(34), CompareMethod.Binary)
              If TempPosition2 = 0 Or TempPosition1 = 0 Then
                Exit Do
              End If
            End If
          Else
            Exit Do
          End If
        Loop
      End If
    End If
    SmartInstr = TempPosition1

  End Function

  ''' <summary>
  ''' Removes one pair of enclosing double quotes and trims spaces just inside them, so " abc "
  ''' becomes abc. A lone quote character becomes empty. Text not both starting and ending with a
  ''' quote, including an empty string, is left as it is and not trimmed.
  ''' </summary>
  Private Sub StripQuotes(ByRef TheWord As String)

    ' *******************************************************************************************
    '  Function:       StripQuotes()
    ' *******************************************************************************************

    Dim TempString1 As String

    TempString1 = Chr(34)

    If Left(TheWord, 1) = TempString1 And Right(TheWord, 1) = TempString1 Then
      If TheWord = TempString1 Then
        TheWord = ""
      Else
        TheWord = Trim(Mid(TheWord, 2, Len(TheWord) - 2))
      End If
    End If

  End Sub

#End Region

End Module
End Namespace
