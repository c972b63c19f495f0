' Runs one import conversion from start to finish and reports whether any input codes went
' unmatched, along with the number of isolates imported. It resets the shared conversion state,
' loads the configuration and makes sure a 3-character country code and lab code exist. It checks
' the input and output files, then reads the local and master code dictionaries and prepares
' either a temporary SQLite table or the final Access output. Next it calls ImportReadFile, which
' fills the module-level unmatched-code arrays, and copies the temporary table to the export file
' unless the run was cancelled. The Finally block always saves codes learned from the master
' dictionaries and writes the new-code file, even after an early Return.
Option Strict On
Imports BacLink.CodeLogging
Imports TorroTec

Namespace BacLink
Partial Module modImportRoutines

    ''' <summary>
    ''' Per-field lists of unmatched codes, indexed by field number with two extra slots after the
    ''' last g_BacLinkFields index. In each inner list, index 0 is not treated as a code; codes
    ''' start at index 1.
    ''' </summary>
    Private m_UnmatchedCodesAllFields()() As Object
    ''' <summary>
    ''' Parallel to m_UnmatchedCodesAllFields: element (field)(match) holds the patient number for
    ''' the same code, and is written through NullSafeString because it may be Nothing.
    ''' </summary>
    Private m_UnmatchedCodesAllFieldsPatientNumbers()() As Object
    ''' <summary>
    ''' Parallel to m_UnmatchedCodesAllFields, holding the specimen number recorded for each
    ''' unmatched code at the same (field)(match) position.
    ''' </summary>
    Private m_UnmatchedCodesAllFieldsSpecimenNumbers()() As Object
    ''' <summary>
    ''' Parallel to m_UnmatchedCodesAllFields, holding the isolate count written beside each
    ''' unmatched code in the new-code file.
    ''' </summary>
    Private m_UnmatchedCodesAllFieldsNumberOfIsolates()() As Object

    ''' <summary>
    ''' The ByRef output file name can come back changed when a user-cancelled run is saved under
    ''' another name.
    ''' </summary>
    Public Function ImportMain(
        ByRef TheInputFilePath As String,
        ByRef TheInputFileName As String,
        ByRef TheInputTableName As String,
        ByRef TheInputStartDate As Date,
        ByRef TheInputEndDate As Date,
        ByRef TheOutputFilePath As String,
        ByRef TheOutputFileName As String,
        ByRef TheOutputTableName As String,
        ByRef TheOutputFileFormat As String,
        formInstance As Form
    ) As Tuple(Of Boolean, Long)
        ' The first tuple item is AtLeastOneFields, not a success flag. Any early Return yields
        ' (False, 0), while a finished or failed run returns whether unmatched codes were found.
        Dim MessageText As String = String.Empty
        Dim TempString As String
        Dim PriorField As String = String.Empty
        Dim iField As Integer

        Dim ExportFields() As DataField = {}                 'An array of BacLink export file fields
        Dim ImportExportFields() As Type_ImportExportFields = {} 'An array of BacLink export file and input data file information

        Dim LogTexts() As String = {}

        Dim AtLeastOneFields As Boolean
        Dim ConnStr As String = String.Empty
        Dim NewMasterDictionaryFileName As String = String.Empty
        Dim blnExists As Boolean
        Dim UpdateNeeded As Boolean
        Dim ReportThisError As Boolean
        Dim ForceImport As Boolean = False

        Try
            ' State from a previous conversion is cleared before anything can fail. Erasing the
            ' arrays also means the Finally block finds them Nothing and skips its save loops if
            ' the run stops at the configuration or code prompts.
            g_ConversionProgressLoadCompleted = False

            ConversionSampleDataTable = CreateSampleDataTable()
            ConversionSampleAntibioticDataTable = CreateSampleAntibioticDataTable()

            ImportedIsolateCount = 0

            g_CurrentConversionID = System.Guid.NewGuid

            g_SystemCancelConversion = False
            g_UserCancelConversion = False

            Erase m_UnmatchedCodesAllFields
            Erase m_NewSpecimensFromMasterDictionary, m_NewOrganismsFromMasterDictionary, m_NewAntibioticsFromMasterDictionary

            m_OutputFileFormat = TheOutputFileFormat

            ' A failed configuration read sets the system cancel flag, so callers watching the
            ' flags can tell it apart from a user cancel.
            If Not ReadBaclinkConfigurationFile(False, False, "IMPORT") Then
                If Not g_BatchMode Then MessageBox.Show(TorroTec_Resources.Resources.ConfigurationProblem, TorroTec_Resources.Resources.ConfigurationFile, MessageBoxButtons.OK)
                g_SystemCancelConversion = True
                Return New Tuple(Of Boolean, Long)(False, 0L)
            End If

            'Get the 3 letter country ID
            If String.IsNullOrWhiteSpace(g_BaclinkConfig.CountryCode) Then
                ' The entry is padded and cut to exactly 3 upper-case characters, so "ab" becomes
                ' "AB " and "abcd" becomes "ABC". A blank entry ends the import without setting
                ' any cancel flag.
                g_BaclinkConfig.CountryCode = InputBox(TorroTec_Resources.Resources.WhatIsYourCountryCode, TorroTec_Resources.Resources.CountryCode).Trim
                If String.IsNullOrWhiteSpace(g_BaclinkConfig.CountryCode) Then Return New Tuple(Of Boolean, Long)(False, 0L)
                g_BaclinkConfig.CountryCode = Left(g_BaclinkConfig.CountryCode & Space(3), 3).ToUpperInvariant
            End If

            'Get the 3 letter lab ID
            If String.IsNullOrWhiteSpace(g_BaclinkConfig.LaboratoryCode) Then
                g_BaclinkConfig.LaboratoryCode = InputBox(TorroTec_Resources.Resources.WhatIsYourLabCode, TorroTec_Resources.Resources.LaboratoryCode).Trim
                If String.IsNullOrWhiteSpace(g_BaclinkConfig.LaboratoryCode) Then Return New Tuple(Of Boolean, Long)(False, 0L)
                g_BaclinkConfig.LaboratoryCode = Left(g_BaclinkConfig.LaboratoryCode & Space(3), 3).ToUpperInvariant
            End If

            ' Copies the global criteria into a module array sized to match, so this import works
            ' from the criteria as they were when it started.
            ReDim m_ImportCriteria(UBound(g_Criteria))
            g_Criteria.CopyTo(m_ImportCriteria, 0)

            'Forget the previous set of non-matching values
            Erase m_UnmatchedCodesAllFieldsNumberOfIsolates

            'Get the new age criteria
            CalculateStartEndAge(m_ImportCriteria, g_BacLinkFields, m_AgeStartValue, m_AgeEndValue)

            ' Two slots past the last BacLink field hold the Antibiotic and Antibiotic result
            ' codes. For example, if UBound(g_BacLinkFields) is 40, slots 41 and 42 hold them, and
            ' the writer in Finally labels those two indexes by name.
            ReDim m_UnmatchedCodesAllFields(UBound(g_BacLinkFields) + 2)

            ' The three companion arrays must share the bounds of m_UnmatchedCodesAllFields,
            ' because the new-code writer indexes all four with the same field and match numbers.
            ReDim m_UnmatchedCodesAllFieldsNumberOfIsolates(UBound(m_UnmatchedCodesAllFields))
            ReDim m_UnmatchedCodesAllFieldsPatientNumbers(UBound(m_UnmatchedCodesAllFields))
            ReDim m_UnmatchedCodesAllFieldsSpecimenNumbers(UBound(m_UnmatchedCodesAllFields))

            ' Each list starts with only the unused slot 0. The save loops in Finally run from
            ' index 1, so nothing is saved unless entries are added during the read.
            ReDim m_NewSpecimensFromMasterDictionary(0)
            ReDim m_NewOrganismsFromMasterDictionary(0)
            ReDim m_NewAntibioticsFromMasterDictionary(0)

            TempString = String.Empty

            ' blnExists comes back set and picks the message: true gives "file not found", false
            ' gives "not a valid file name". In batch mode only the cancel flag is set.
            If Not FileExists(TheInputFilePath, TheInputFileName, blnExists, False) Then
                TempString &= "File path = ^" & TheInputFilePath & "^"
                TempString &= "File name = ^" & TheInputFileName & "^"
                MessageText = TorroTec_Resources.Resources.OriginalDataFile & " = "
                MessageText &= TheInputFilePath & TheInputFileName & vbCr & vbCr
                If Not g_BatchMode Then
                    If blnExists Then
                        MessageText &= TorroTec_Resources.Resources.TheFileWasNotFound
                    Else
                        MessageText &= TorroTec_Resources.Resources.ThisIsNotAValidFileName
                    End If
                    MessageBox.Show(MessageText)
                End If
                g_SystemCancelConversion = True
                Return New Tuple(Of Boolean, Long)(False, 0L)
            End If

            ' NARMS output skips the temporary table and is written straight from the input.
            ' Marking the antibiotic sequence as variable also keeps the later temp-to-export copy
            ' from running.
            If m_OutputFileFormat = BacLinkOutputFileFormats.NARMS Then
                m_ExportVariableAntibioticSequence = True
                m_MakeTempFile = False 'No data exported for anibiotics in the temporary output file, so we will be making a custom output file directly from the input file
            Else
                m_MakeTempFile = True
            End If

            ' Three cases: the file already exists and must be replaceable (prompting only outside
            ' batch mode), or the path is valid and the file is new, or the name is invalid and
            ' the import stops.
            If FileExists(TheOutputFilePath, TheOutputFileName, blnExists, False) Then
                If Not FileHelper.ReplaceFile(TheOutputFilePath, TheOutputFileName, Not g_BatchMode) Then
                    g_SystemCancelConversion = True
                    Return New Tuple(Of Boolean, Long)(False, 0L)
                End If
            ElseIf blnExists Then
                'File doesn't exist and path is valid - ok to continue
            Else
                MessageText = TorroTec_Resources.Resources.NewDataFile & " = "
                MessageText &= TheOutputFilePath & TheOutputFileName & vbCr & vbCr
                MessageText &= TorroTec_Resources.Resources.ThisIsNotAValidFileName
                If Not g_BatchMode Then MsgBox(MessageText)
                PrintLine(m_LogFileHandle, MessageText)
                g_SystemCancelConversion = True
                Return New Tuple(Of Boolean, Long)(False, 0L)
            End If

            CreateBacLinkLogFile()

            If Not g_BatchMode Then RaiseEvent ConversionMessage(TorroTec_Resources.Resources.ReadingCodeDictionaries)

            '#########################################################
            'Now we are going to start reading the dictionary files
            '#########################################################

            'Read the location (WARD) dictionary file
            If Not g_BatchMode Then RaiseEvent ConversionMessage(g_BaclinkConfig.LocationDictionary.DictFileName)
            ' Each dictionary read fills its module-level entry array for use during conversion.
            ' The organism dictionaries pass g_NumOrgMax where the others pass 100000.
            ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, g_BaclinkConfig.LocationDictionary, LogTexts, m_WardDictionaryEntries, 100000, False, False)

            'Read the specimen type dictionary file
            If Not g_BatchMode Then RaiseEvent ConversionMessage(g_BaclinkConfig.SpecimenDictionary.DictFileName)
            ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, g_BaclinkConfig.SpecimenDictionary, LogTexts, m_SpecimenDictionaryEntries, 100000, False, False)

            'Read the organism dictionary file
            If Not g_BatchMode Then RaiseEvent ConversionMessage(g_BaclinkConfig.OrganismDictionary.DictFileName)
            ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, g_BaclinkConfig.OrganismDictionary, LogTexts, m_OrganismDictionaryEntries, g_NumOrgMax, False, False)

            'Read the antibiotic dictionary file
            'If we are using a BacLink Antibiotic dictionary, read it here
            If g_BaclinkConfig.UseAntibioticDictionary Then
                If Not g_BatchMode Then RaiseEvent ConversionMessage(g_BaclinkConfig.AntibioticDictionary.DictFileName)
                ' If this read sets UpdateNeeded, the antibiotic dictionary is updated and read a
                ' second time so the entries reflect the updated file.
                ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, g_BaclinkConfig.AntibioticDictionary, LogTexts, m_AntibioticDictionaryEntries, 100000, False, UpdateNeeded)
                If UpdateNeeded Then
                    UpdateAntibioticDictionary(g_BaclinkConfig.AntibioticDictionary)
                    ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, g_BaclinkConfig.AntibioticDictionary, LogTexts, m_AntibioticDictionaryEntries, 100000, False, UpdateNeeded)
                End If
            End If

            ' The master arrays are reset to a single slot so entries from an earlier run do not
            ' remain when a master file is absent.
            ReDim m_MasterSpecimenDictionaryEntries(0)
            ReDim m_MasterOrganismDictionaryEntries(0)
            ReDim m_MasterAntibioticDictionaryEntries(0)
            MasterAntibioticLookup?.Clear()

            If IO.File.Exists(g_ApplicationMachinePath & "CodeDict_Specimen_Master.txt") Then
                If Not g_BatchMode Then RaiseEvent ConversionMessage("CodeDict_Specimen_Master.txt")
                ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, g_MasterSpecimenDictionary, LogTexts, m_MasterSpecimenDictionaryEntries, 100000, False, False)
            End If
            If IO.File.Exists(g_ApplicationMachinePath & "CodeDict_Organism_Master.txt") Then
                If Not g_BatchMode Then RaiseEvent ConversionMessage("CodeDict_Organism_Master.txt")
                ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, g_MasterOrganismDictionary, LogTexts, m_MasterOrganismDictionaryEntries, g_NumOrgMax, False, False)
                ' Appends the built-in CALNEVIO organisms, with the organism name used as the local
                ' code, so names in the data can match as well as codes. Skip(1) drops the
                ' placeholder at index 0. This happens only when the master organism file exists.
                m_MasterOrganismDictionaryEntries = m_MasterOrganismDictionaryEntries.Concat(g_CalnevioOrganisms.Skip(1).Select(Function(o) New DictionaryInfoEntry With {
                                       .DictCalnevioCode = o.CalnevioOrganismCode,
                                       .DictLocalCode = o.CalnevioOrganismName,
                                       .DictFullText = o.CalnevioOrganismName,
                                       .DictCalnevioOrganismType = o.CalnevioOrganismType,
                                       .DictCalnevioOrganismFlags = String.Empty
                                   })).ToArray
            End If
            If g_BaclinkConfig.UseAntibioticDictionary Then
                ' The master antibiotic file name takes the test guidelines as a suffix. With
                ' guidelines G, the 4-character ".txt" is cut from the base name, and the result
                ' is "CodeDict_Antibiotic_Master_G" followed by FileExtensions.Text. The name is
                ' stored even when that file does not exist.
                NewMasterDictionaryFileName = Left("CodeDict_Antibiotic_Master.txt", Len("CodeDict_Antibiotic_Master.txt") - 4) & "_" & g_BaclinkConfig.ImportFile.TestGuidelines & FileExtensions.Text
                g_MasterAntibioticDictionary.DictFileName = NewMasterDictionaryFileName
                If IO.File.Exists(g_ApplicationMachinePath & NewMasterDictionaryFileName) Then
                    If Not g_BatchMode Then RaiseEvent ConversionMessage(NewMasterDictionaryFileName)
                    ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, g_MasterAntibioticDictionary, LogTexts, m_MasterAntibioticDictionaryEntries, 100000, False, UpdateNeeded)
                End If
            End If

            'Create the BacLink SQLITE session file if it does not exist
            If Not IO.File.Exists(g_TemporaryFilesPath & g_BacLinkSqlSessionTempFile) Then SQLite_Database.CreateDatabase(g_TemporaryFilesPath & g_BacLinkSqlSessionTempFile)

            ' Fills both ExportFields and ImportExportFields for the chosen format. Both are
            ' needed below, for the temporary or Access table layout and for the NARMS results
            ' table.
            DefineExportFileFields(TheOutputFileFormat, ExportFields, ImportExportFields, True)

            ' When the temp table cannot be created, the system cancel flag is set but the input
            ' is still read. The flag then blocks the copy to the export file.
            If m_MakeTempFile Then
                'Create table to hold the converted orders
                If Not SQLite_Database.CreateSQLiteTableDef(g_TemporaryFilesPath & g_BacLinkSqlSessionTempFile, TempOutputTableName, ExportFields) Then
                    g_SystemCancelConversion = True
                End If
            Else  'CREATE the Access or dBase merge file if necessary
                ' dBASE and CALNEVIO 5 share one engine, and NARMS is written to Access. Any other
                ' format leaves ConnStr empty, and nothing is created here.
                Select Case TheOutputFileFormat
                    Case BacLinkOutputFileFormats.dBASE, BacLinkOutputFileFormats.CALNEVIO_5
                        ConnStr = "DBASE III"
                    Case BacLinkOutputFileFormats.Access, BacLinkOutputFileFormats.NARMS
                        ConnStr = BacLinkOutputFileFormats.Access
                    Case BacLinkOutputFileFormats.SQLite
                        ConnStr = BacLinkOutputFileFormats.SQLite
                End Select

                ' Only the Access route creates a file here, and NARMS also uses it; dBASE,
                ' CALNEVIO 5 and SQLite set ConnStr but create nothing in this block.
                If ConnStr = BacLinkOutputFileFormats.Access Then
                    'Create(if necessary) the Access output file
                    If FileExists(TheOutputFilePath, TheOutputFileName, True, True) Then
                        If Not FileHelper.ReplaceFile(TheOutputFilePath, TheOutputFileName, False) Then
                            g_SystemCancelConversion = True
                        End If
                    End If
                    LegacyDatabaseLibrary.CreateAccessFile(TheOutputFilePath, TheOutputFileName)
                    ' The TorroTec field layout is converted to the representation the Access
                    ' library expects before the main output table is created.
                    Dim ConvertedFields = TorroTec.DataManipulation.ManipulationLibrary.ConvertDataFieldRepresentation(ExportFields)
                    TorroTec.DataManipulation.AccessManipulationLibrary.CreateAccessTable(
                        TheOutputFilePath & TheOutputFileName,
                        TheOutputTableName,
                        ConvertedFields
                    )
                    'NARMS - export TESTRESULTS_T table
                    If TheOutputFileFormat = BacLinkOutputFileFormats.NARMS Then
                        ' The array is sized like ImportExportFields and filled from index 1, so
                        ' slot 0 stays Nothing, matching the 1-based field arrays used throughout.
                        Dim tmpDataField(ImportExportFields.Length - 1) As TorroTec.DataField
                        For field = 1 To UBound(ImportExportFields)
                            tmpDataField(field) = ImportExportFields(field).ExportField
                        Next
                        Dim TESTRESULTS_T_Fields = TorroTec.DataManipulation.ManipulationLibrary.ConvertDataFieldRepresentation(tmpDataField)
                        TorroTec.DataManipulation.AccessManipulationLibrary.CreateAccessTable(
                            TheOutputFilePath & TheOutputFileName,
                            "TESTRESULTS_T",
                            TESTRESULTS_T_Fields
                        )
                    End If
                End If

            End If

            If Not g_BatchMode Then RaiseEvent ConversionMessage(TorroTec_Resources.Resources.DataFile & vbTab & TheInputFilePath & TheInputFileName)

            ' The input is read only after the dictionaries, criteria, unmatched-code arrays and
            ' output table are ready, since the read depends on all of them.
            ImportReadFile(TheInputFilePath,
                           TheInputFileName,
                           TheInputTableName,
                           TheInputStartDate,
                           TheInputEndDate)

            ' A user cancel in interactive mode can still keep the partial result. SaveFileLookup
            ' runs through formInstance.Invoke on the form's thread, and a True result sets
            ' ForceImport.
            If Not g_BatchMode AndAlso g_UserCancelConversion AndAlso Not g_SystemCancelConversion Then
                ' A local copy is used because a VB lambda cannot reference the ByRef parameter
                ' TheOutputFileName. The chosen name is written back after Invoke returns.
                Dim SaveFileName As String = TheOutputFileName
                formInstance.Invoke(Sub()
                                        'Lookup save file name to use instead of Temp file (.wDB)
                                        If SaveFileLookup(SaveFileName) Then
                                            ForceImport = True
                                        End If

                                    End Sub)
                TheOutputFileName = SaveFileName
            End If

            RaiseEvent ConversionShowWaitCursor()

            ' The copy needs a temp table, no cancel (or a forced save after a user cancel) and no
            ' system cancel. Variable antibiotic sequence output is skipped because it is not
            ' produced by this copy.
            If m_MakeTempFile AndAlso (Not g_UserCancelConversion OrElse ForceImport) AndAlso Not g_SystemCancelConversion Then
                If Not m_ExportVariableAntibioticSequence Then
                    'Otherwise we already made it
                    If Not g_BatchMode Then
                        RaiseEvent ConversionRowCountUpdate(ImportedIsolateCount)
                        RaiseEvent ConversionMessage(TorroTec_Resources.Resources.CreatingOutputFile)
                    End If

                    CopyTempFileToExportFile(TheOutputFilePath, TheOutputFileName, TheOutputTableName, TheOutputFileFormat)
                End If
            End If

        Catch ex As Exception
            ' ReportThisError is never set in this method, so it passes its default False.
            SystemErrorHandler(ex, NameOf(ImportMain), MODULE_NAME, False, ReportThisError)
            ' Any exception becomes a system cancel. Execution then falls through Finally to the
            ' final Return, which still reports unmatched codes and the count reached so far.
            g_SystemCancelConversion = True
        Finally
            'UNMATCHED CODES - Filter for any array entry that has an array entry at index 1, i.e. not just the field name
            '(in this case, we do not care about the field name)
            AtLeastOneFields = m_UnmatchedCodesAllFields IsNot Nothing AndAlso m_UnmatchedCodesAllFields.Skip(1).Any(Function(singleFieldList) singleFieldList IsNot Nothing AndAlso singleFieldList.Skip(1).Any())

            ' Codes found only in the master dictionaries during the read are appended to the
            ' local dictionaries. Slot 0 is skipped because it is never filled.
            If m_NewSpecimensFromMasterDictionary IsNot Nothing Then
                For i = 1 To UBound(m_NewSpecimensFromMasterDictionary)
                    SaveCodeToDictionary(g_BaclinkConfig.SpecimenDictionary, m_NewSpecimensFromMasterDictionary(i))
                Next
            End If

            If m_NewOrganismsFromMasterDictionary IsNot Nothing Then
                For i = 1 To UBound(m_NewOrganismsFromMasterDictionary)
                    SaveCodeToDictionary(g_BaclinkConfig.OrganismDictionary, m_NewOrganismsFromMasterDictionary(i))
                Next
            End If

            If m_NewAntibioticsFromMasterDictionary IsNot Nothing Then
                For i = 1 To UBound(m_NewAntibioticsFromMasterDictionary)
                    SaveCodeToDictionary(g_BaclinkConfig.AntibioticDictionary, m_NewAntibioticsFromMasterDictionary(i))
                Next
            End If

            ' The unmatched-code log and message are produced only when some field has at least
            ' one code past index 0. For example, a field list {name, "XYZ"} is enough.
            If AtLeastOneFields Then
                RaiseEvent ConversionMessage(TorroTec_Resources.Resources.BacLinkDidNotUnderstandAllOfTheCodesInYourDataFile)
                'This routine will take the running list of unmatched codes and append it to the CodeDict_NewCodeFound.txt file
                CreateBacLinkLog(m_UnmatchedCodesAllFields, m_UnmatchedCodesAllFieldsNumberOfIsolates, m_UnmatchedCodesAllFieldsPatientNumbers, m_UnmatchedCodesAllFieldsSpecimenNumbers)
            End If

            '#################################
            'SAVE NEWLY ENTERED CODES
            '#################################

            If FileExists(g_ApplicationPath, g_BaclinkNewCodeFile, False, False) Then
                ' An existing new-code file is handled by ReplaceFile without a prompt before the
                ' writer below recreates it.
                FileHelper.ReplaceFile(g_ApplicationPath, g_BaclinkNewCodeFile, False)
            End If

            ' Once the arrays have been sized, this runs even after an early Return, so the
            ' new-code file is recreated and may be left empty.
            If m_UnmatchedCodesAllFields IsNot Nothing Then
                Using nfs As IO.StreamWriter = New IO.StreamWriter(g_ApplicationPath & g_BaclinkNewCodeFile)
                    ' Outer index 0 is skipped, as in the AtLeastOneFields check. Fields beyond
                    ' g_BacLinkFields take the two fixed labels set up when the arrays were sized.
                    For iField = 1 To UBound(m_UnmatchedCodesAllFields)
                        If Not IsNothing(m_UnmatchedCodesAllFields(iField)) Then
                            If iField <= UBound(g_BacLinkFields) Then
                                PriorField = g_BacLinkFields(iField).ExportField.Description
                            Else
                                Select Case iField
                                    Case UBound(g_BacLinkFields) + 1
                                        PriorField = "Antibiotic"
                                    Case UBound(g_BacLinkFields) + 2
                                        PriorField = "Antibiotic result"
                                End Select
                            End If
                            ' Each unmatched code becomes one tab-separated line: field label,
                            ' code, isolate count, patient number and specimen number.
                            For iMatch = 1 To UBound(m_UnmatchedCodesAllFields(iField))
                                nfs.WriteLine(String.Join(vbTab, {
                                                          PriorField,
                                                          m_UnmatchedCodesAllFields(iField)(iMatch),
                                                          m_UnmatchedCodesAllFieldsNumberOfIsolates(iField)(iMatch),
                                                          DatabaseHelper.NullSafeString(m_UnmatchedCodesAllFieldsPatientNumbers(iField)(iMatch)),
                                                          DatabaseHelper.NullSafeString(m_UnmatchedCodesAllFieldsSpecimenNumbers(iField)(iMatch))
                                                          }))
                            Next
                        End If
                    Next
                End Using
            End If

        End Try
        ' Reached after normal completion or a caught exception. The Returns inside Try have
        ' already supplied (False, 0) after Finally ran.
        Return New Tuple(Of Boolean, Long)(AtLeastOneFields, ImportedIsolateCount)
    End Function

End Module
End Namespace
