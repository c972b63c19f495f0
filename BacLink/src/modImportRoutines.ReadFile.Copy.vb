' Imports one laboratory data file into the session's SQLite temporary database as rows of its
' ExportFile table. ImportReadFile first works out per-format settings: a FileExtension tag,
' whether ASB handling applies, and any conversion of the input before reading. It then builds one
' parameterised INSERT and opens a single SQLite connection and transaction. A reader chosen by
' format (dBASE, an OleDb database, line-based text, or Excel through OleDb or COM) turns each
' input row into a text line or a list of values. It hands that row to ProcessGeneric, which
' shares the insert command and a set of state variables with the closing CheckProcessIsolate
' call. The transaction is committed each time ImportedIsolateCount reaches a multiple of the
' batch size and once more at the end, after which two field-presence flags are set and any
' carriage-return copy is deleted.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports TorroTec

Namespace BacLink
Partial Module modImportRoutines

    ''' <summary>
    ''' Reads one input file in the configured format and inserts isolate records into the session's
    ''' SQLite temporary database, committing in batches. The path, file name and table name are
    ''' ByRef. For DalmeRix_CSV the caller's path and file name are changed to the converted
    ''' temporary file, and for NARMS the table name is changed to the fixed export table.
    ''' </summary>
    Private Sub ImportReadFile(ByRef TheInputFilePath As String, ByRef TheInputFileName As String, ByRef TheInputTableName As String,
                               ByRef TheInputStartDate As Date, ByRef TheInputEndDate As Date)

        ' These locals hold state that carries from one ProcessGeneric call to the next and into
        ' the final CheckProcessIsolate call. They start at the language defaults (False or 0),
        ' and this method never resets them between rows.
        Dim AddingData As Boolean
        Dim ASB As Boolean
        Dim AnyASB As Boolean
        Dim DoSpecimenBatch As Boolean
        Dim FirstSpecReadFlag As Boolean
        Dim LastNextID As Integer
        ' Positions in g_BacLinkFields of the fields whose local names are GENUS, SPECIES and
        ' EXCLUDE. Only the NARMS path searches for them. Every other format passes them to
        ' ProcessGeneric as 0.
        Dim NColGenus As Integer
        Dim NColSpecies As Integer
        Dim NColExclude As Integer

        Dim FirstFldAt As Integer
        Dim FirstFldInRecAt As Integer
        Dim TestDelimited As Boolean

        Dim j As Integer

        Dim RunExcelMacros As Boolean
        Dim dBaseDate As Boolean
        Dim InputLine As String = String.Empty
        Dim TestLine As String = String.Empty
        Dim FileExtension As String = String.Empty
        Dim HoldInputLine As String
        Dim Indx As Integer
        Dim PercentSoFar As Integer
        ' Each reader fills this array from index 1 upward and leaves slot 0 unused.
        ' MatchDataFieldNamesWithHeader then matches the input's column names against the
        ' configured fields.
        Dim _ImportNormalFields(0) As TorroTec.Type_ImportNormalFields
        ' Both work arrays start empty. They are sized to CommonFields.MaximumSplitFieldCount
        ' further down, and m_ARImportArray is sized only when ASB is switched on by the
        ' SingleRows test.
        Dim m_ImportArray() As String = New String() {}
        Dim m_ARImportArray() As String = New String() {}
        ' The size of the original file is the denominator for byte-based progress. The database
        ' and Excel readers replace it with a row count. For DalmeRix_CSV it is taken before the
        ' path switches to the converted file.
        Dim oFSO As New FileInfo(TheInputFilePath & TheInputFileName)
        ' FileInfo.Length throws when the file does not exist, so a missing input ends the method
        ' before any database work starts.
        Dim SourceFileSize As Long = oFSO.Length
        ' For the text readers this counts bytes consumed, including the header. For the dBASE and
        ' OleDb readers it counts records, to match their row-count denominator.
        Dim SourceFileRead As Long = 0
        Dim PercentComplete As Integer = 0
        Dim VitekVersion As String = String.Empty
        Dim Counter As Long
        Dim TableNames As List(Of String)
        Dim NumberOfEmptyRows As Integer
        Dim RowCount As Integer
        Dim ColumnValue As String = String.Empty
        Dim ExcelColumnRow As List(Of String)
        ' Maps a column name or generated FIELD label to the expanded date formats of the matching
        ' DATE field. Only the last entry of each array is passed to ConvertDateToString.
        Dim ExcelColumnDateFormats As Dictionary(Of String, String())
        ' Stays empty unless the file has to be copied with converted carriage returns, so the
        ' cleanup at the end only runs for that format.
        Dim TestFileOriginal As String = String.Empty
        Dim InsertStatement As String
        Dim DestinationFile As TorroTec.FileName

        ' Check to see if we should import records and specimens as a group.
        With g_BaclinkConfig
            ' The flag lives in the global configuration and outlasts this call, so it is first
            ' cleared and then set only for one specific country and laboratory code pair. Without
            ' the reset, a value from an earlier import would carry over.
            .IfRepeatAntibioticThenNewIsolate = False
            If .CountryCode = "USA" AndAlso .LaboratoryCode = "PRIRARIA" Then
                .IfRepeatAntibioticThenNewIsolate = True
            End If
        End With

        ' Cleared at the start so that a cancel raised in an earlier run does not stop this one at
        ' once. Every reader below tests this flag after each row.
        g_SystemCancelConversion = False
        FileExtension = ""
        AnyASB = False
        ASB = False
        TestDelimited = False

        ' Each format gets a FileExtension tag that is passed unchanged to ProcessGeneric, and
        ' most delimited formats also set AnyASB. The Access case sets nothing, so its tag stays
        ' the empty string given just above.
        Select Case g_BaclinkConfig.ImportFile.FileFormat
            Case BacLinkInputFileFormats.TextDelimited    ' Tab delimited
                FileExtension = "DELIMITED"
                AnyASB = True

            Case BacLinkInputFileFormats.TextFixedColumns     ' Fixed width fields in text file
                FileExtension = "FIXED"

            Case BacLinkInputFileFormats.dBASE     ' dBase
                FileExtension = "DBASE"

            Case BacLinkInputFileFormats.Access   ' Access

            Case BacLinkInputFileFormats.Excel    ' Excel
                TestDelimited = False
                FileExtension = "EXCEL"

            Case BacLinkInputFileFormats.NARMS     ' NARMS
                FileExtension = "ACCESS2000"

            Case BacLinkInputFileFormats.MICLIS    ' Electronic database
                FileExtension = "DELIMITED"
                AnyASB = True

            Case BacLinkInputFileFormats.SIRscan    ' Tab delimited
                FileExtension = "DELIMITED"
                AnyASB = True

            ' FileFormat is a String (literals are assigned to it further down), so these literal
            ' cases match directly on its text rather than on a named member.
            Case "MICROSCAN (KENTAI)"     ' Tab delimited
                FileExtension = "DELIMITED"
                AnyASB = True

            Case "MICROSCAN (MAE)"     ' Tab delimited
                FileExtension = "DELIMITED"
                AnyASB = True

            Case BacLinkInputFileFormats.MicroscanLabPro    ' Tab delimited
                FileExtension = "DELIMITED"
                AnyASB = True

            Case BacLinkInputFileFormats.BD_Epicenter    ' Tab delimited
                FileExtension = "DELIMITED"
                AnyASB = True

            Case "MIC 2000"     ' Tab delimited
                FileExtension = "DELIMITED"
                AnyASB = True

            Case BacLinkInputFileFormats.Vitek_Compact    ' Tab delimited
                FileExtension = "DELIMITED"
                AnyASB = True

            Case BacLinkInputFileFormats.MIKRA_Croatia    ' Multiple database tables
                FileExtension = "ACCESS97,TEXT"

            Case BacLinkInputFileFormats.Vitek_Observa, BacLinkInputFileFormats.Copernico    ' Tab delimited
                FileExtension = "DELIMITED"
                AnyASB = True

            Case BacLinkInputFileFormats.MEDITECH     ' Tab delimited
                FileExtension = "DELIMITED"
                AnyASB = True

            Case BacLinkInputFileFormats.Sunquest     ' Tab delimited
                FileExtension = "DELIMITED"
                AnyASB = True

            Case BacLinkInputFileFormats.Cerner_Millennium     ' Tab delimited
                FileExtension = "DELIMITED"
                AnyASB = True

            ' These three formats are the only ones that set TestDelimited. That later forces ASB
            ' on even when SingleRows is configured.
            Case BacLinkInputFileFormats.MicroscanInterface, BacLinkInputFileFormats.SensititreInterface, BacLinkInputFileFormats.Osiris    ' Tab delimited
                TestDelimited = True
                FileExtension = "DELIMITED"

            Case BacLinkInputFileFormats.SensititreExport
                FileExtension = "DELIMITED"

            Case BacLinkInputFileFormats.QUARIVAN_Excel   ' QUARIVAN Excel file
                TestDelimited = False
                FileExtension = "EXCEL"

            Case BacLinkInputFileFormats.ALIS   ' ALIS is Excel
                TestDelimited = False
                FileExtension = "EXCEL"

            Case BacLinkInputFileFormats.HISP_India_DHIS2   ' HISP DHIS2 delimited
                TestDelimited = False
                FileExtension = "DELIMITED"

            Case BacLinkInputFileFormats.SILAB   ' SILAB Excel file
                TestDelimited = False
                FileExtension = "EXCEL"

            Case BacLinkInputFileFormats.DisaLab   ' DisaLab delimited file
                TestDelimited = False
                FileExtension = "DELIMITED"

            Case BacLinkInputFileFormats.LabBook   ' LabBook delimited file
                TestDelimited = False
                FileExtension = "DELIMITED"

            Case BacLinkInputFileFormats.BLIS   ' BLIS delimited file
                TestDelimited = False
                FileExtension = "DELIMITED"

            Case BacLinkInputFileFormats.SENAITE   ' SENAITE delimited file
                TestDelimited = False
                AnyASB = True
                FileExtension = "DELIMITED"

            Case BacLinkInputFileFormats.PrilaLia_Text
                TestDelimited = False
                AnyASB = True
                FileExtension = "DELIMITED"

            Case BacLinkInputFileFormats.PrilaLia_Excel
                TestDelimited = False
                FileExtension = "EXCEL"

            Case BacLinkInputFileFormats.DalmeRix_CSV
                TestDelimited = False
                AnyASB = True
                FileExtension = "DELIMITED"

                'Send the IXROVIO.Net format to the IXROVIO.Net conversion
                Dim TempFile = Guid.NewGuid.ToString
                ' The GUID-named file is registered in g_TempFiles before it is written, so it is
                ' tracked with the session's other temporary files. This method does not delete
                ' it.
                FileHelper.AddTempFile(TempFile, g_TempFiles, g_TemporaryFilesPath, Nothing, False)
                ' The parser reads the original file and writes its converted output to the
                ' registered temporary path. The caller's path and file name are then pointed at
                ' that output.
                DalmeRix_To_CALNEVIO.DalmeRixToCALNEVIOParser.ParseFile($"{TheInputFilePath}{TheInputFileName}", $"{g_TemporaryFilesPath}{TempFile}")

                ' From here on the method reads the converted file. The format stays
                ' DalmeRix_CSV, so it is read by the generic text branch.
                TheInputFilePath = g_TemporaryFilesPath
                TheInputFileName = TempFile
        End Select

        ' ASB is on unless SingleRows is set. For example, a dBASE file with SingleRows False gets
        ' ASB True and a blank-filled m_ARImportArray. The same file with SingleRows True leaves
        ' ASB False, unless TestDelimited turns it back on below.
        If Not TestDelimited AndAlso Not g_BaclinkConfig.ImportFile.SingleRows Then
            ' Only support ASB if dbASE file not single row per record format.
            ASB = True
            ' ReDim to MaximumSplitFieldCount gives MaximumSplitFieldCount + 1 slots. Each slot is
            ' set to an empty string so none of them starts as Nothing.
            ReDim m_ARImportArray(CommonFields.MaximumSplitFieldCount)
            For Indx = 0 To UBound(m_ARImportArray)
                m_ARImportArray(Indx) = ""
            Next
        End If
        ' m_ImportArray is sized and blanked whatever ASB is. Several readers below re-size it to
        ' UBound(g_BacLinkFields) once the header is known.
        ReDim m_ImportArray(CommonFields.MaximumSplitFieldCount)

        For Indx = 0 To UBound(m_ImportArray)
            m_ImportArray(Indx) = String.Empty
        Next

        ' With m_MakeTempFile set only one result slot is kept. Otherwise there is one slot for
        ' each index of g_ImportFileDrugs, including index 0.
        If m_MakeTempFile Then
            ReDim m_ExportAntibioticResults(0)
        Else
            ReDim m_ExportAntibioticResults(UBound(g_ImportFileDrugs))
        End If

        ' FirstSpecReadFlag starts True for the first row. After that, ProcessGeneric and
        ' CheckProcessIsolate receive it as an argument, and this method never sets it again.
        FirstSpecReadFlag = True

        ' Together with the earlier test, ASB ends False only when SingleRows is set and
        ' TestDelimited is not.
        If TestDelimited Then
            ASB = True
        End If

        ' These stay Nothing unless OpenCroatiaMikraFile fills them, or the database branch builds
        ' them from the table name.
        Dim QueryString As String = Nothing
        Dim EvaluateString As String = Nothing

        ' Make sure that input file format is correct.
        Select Case g_BaclinkConfig.ImportFile.FileFormat
            Case BacLinkInputFileFormats.Vitek_Observa
                ' The converted copy is written to the application folder under the input name
                ' with a CR_ prefix. The text reader below and the cleanup at the end build the
                ' same name from TestFileOriginal.
                TestFileOriginal = "CR_" & TheInputFileName
                ' A False result sets the system cancel flag. The reading branches and the final
                ' CheckProcessIsolate step test that flag.
                If ConvertFile_CarriageReturns(TheInputFilePath, TheInputFileName, g_ApplicationPath, TestFileOriginal) = False Then

                    ' USER CANCELLED CONVERSION!
                    g_SystemCancelConversion = True
                End If

            Case BacLinkInputFileFormats.MIKRA_Croatia
                ' Besides the cancel result, this call fills VitekVersion with a tag that says
                ' which kind of source it opened, and supplies the count and data queries used
                ' later for the database case.
                If Not OpenCroatiaMikraFile(TheInputFilePath, TheInputFileName, TheInputStartDate, TheInputEndDate, VitekVersion, EvaluateString, QueryString) Then

                    ' USER CANCELLED CONVERSION!
                    g_SystemCancelConversion = True
                End If

                ' The global format is rewritten to a more specific value. This changes which
                ' reading branch handles the file, and the new value stays in g_BaclinkConfig
                ' after this method returns.
                If VitekVersion = "CROATIA-MIKRA-MDB" Then
                    g_BaclinkConfig.ImportFile.FileFormat = "CROATIA-MIKRA-MDB"
                    FileExtension = "ACCESS97"
                ElseIf VitekVersion = "CROATIA-MIKRA-TXT" Then
                    ' The text variant reaches the generic text reader (Case Else) with a pipe as
                    ' its field delimiter. The database variant keeps the queries from
                    ' OpenCroatiaMikraFile, because the query-building step skips that format.
                    g_BaclinkConfig.ImportFile.FileFormat = "CROATIA-MIKRA-TXT"
                    FileExtension = "DELIMITED"
                    g_BaclinkConfig.ImportFile.FieldDelimiter = "|"
                End If
        End Select

        RaiseEvent ConversionMessage(TorroTec_Resources.Resources.ConversionInProgress)

        ' Index 0 of g_BacLinkFields is skipped, and only fields with IncludeInExport become
        ' columns. The list order fixes both the column order and the parameter order of the
        ' INSERT.
        Dim BacLinkFieldNames = g_BacLinkFields.
            Skip(1).
            Where(Function(f) f.ImportField.IncludeInExport).
            Select(Function(f) f.ExportField.dbName).ToList

        ' Add the antibiotic fields.
        For i = 1 To 105
            ' Exactly 105 antibiotic columns, ABX1 to ABX105, are always appended after the field
            ' columns, whatever the drug configuration.
            BacLinkFieldNames.Add($"ABX{i}")
        Next

        ' Each column name is wrapped in square brackets so that names with spaces or reserved
        ' words stay valid SQL. The parameter list is built from the same list, so the two always
        ' line up one to one.
        Dim ImportColumnNames = String.Join(", ", BacLinkFieldNames.Select(Function(f) $"[{f}]"))
        Dim ImportParameterNames = String.Join(", ", BacLinkFieldNames.Select(Function(f) f.ToParameterName))

        ' For example, with two included fields the statement names 107 columns (2 fields plus 105
        ' ABX columns) and 107 matching parameters.
        InsertStatement = $"INSERT INTO [ExportFile] ({ImportColumnNames}) VALUES ({ImportParameterNames})"

        DestinationFile = New TorroTec.FileName(TheInputFileName, TheInputFilePath)

        ' The target is the session's SQLite file in the temporary folder. Its ExportFile table
        ' must already exist, because this method only inserts into it.
        Using cn As New SQLite.SQLiteConnection(TorroTec.SQLite_Database.GetSQLiteConnectionString(g_TemporaryFilesPath & g_BacLinkSqlSessionTempFile, False))

            ' FinalTransactionIsolate holds the ImportedIsolateCount at the last batch commit.
            ' Starting at 0 stops a commit from happening before the first isolate is written.
            Dim FinalTransactionIsolate As Long = 0
            Dim sqlTrans As SQLite.SQLiteTransaction = Nothing

            cn.Open()
            ' The transaction is opened before any reading starts. A cancel or a normal end still
            ' reaches the final Commit, so rows written up to that point are kept.
            sqlTrans = cn.BeginTransaction

            ' A single command object, bound to cn, is handed to every ProcessGeneric call.
            ' Because SQLite keeps one transaction per connection, its inserts fall inside
            ' whichever transaction is open at the time.
            Using cmd As New SQLite.SQLiteCommand(InsertStatement, cn)

                ' Set on the first row that reaches ProcessGeneric. An empty input therefore skips
                ' the final CheckProcessIsolate call.
                Dim ImportAnyRecords As Boolean = False

                ' Selects the reader. Database formats read records, two header-based formats read
                ' lines with a fixed header, spreadsheet formats read rows, and every other
                ' format, including the converted file, goes through the generic line reader.
                Select Case g_BaclinkConfig.ImportFile.FileFormat
                    Case TorroTec.DataFileFormats.dBASE, TorroTec.DataFileFormats.Access, TorroTec.DataFileFormats.BacLinkOnly.NARMS, TorroTec.DataFileFormats.BacLinkOnly.CroatiaMikraMDB

                        Dim InputConnString As String = String.Empty

                        ' dBASE files are read directly by the dBASE reader. The other database
                        ' formats need an OleDb connection string built from the full file path.
                        If g_BaclinkConfig.ImportFile.FileFormat <> TorroTec.BacLinkInputFileFormats.dBASE Then
                            InputConnString = TorroTec.DatabaseHelper.GetConnectionString(TheInputFilePath & TheInputFileName, False)

                            If g_BaclinkConfig.ImportFile.FileFormat = TorroTec.BacLinkInputFileFormats.NARMS Then
                                ' The caller's table name is overwritten because the parameter is
                                ' ByRef. The ORDER BY gives records sorted by system, study, year,
                                ' section, sample and isolate.
                                TheInputTableName = "_CalnevioExport"
                                QueryString = $"SELECT * FROM [{TheInputTableName}] ORDER BY System, Study, Year, Lab_section, Sample_number, Isolate_number"
                                EvaluateString = $"SELECT COUNT(1) FROM [{TheInputTableName}]"

                                ' Determine indexes of "sys", "stud", "year", etc.
                                For j = 1 To UBound(g_BacLinkFields)
                                    With g_BacLinkFields(j)
                                        Select Case UCase$(.ImportField.LocalFieldName)
                                            Case "GENUS"
                                                NColGenus = j
                                            Case "SPECIES"
                                                NColSpecies = j
                                            Case "EXCLUDE"
                                                NColExclude = j
                                        End Select
                                    End With

                                    If NColGenus <> 0 AndAlso NColSpecies <> 0 AndAlso NColExclude <> 0 Then Exit For
                                Next j
                            End If
                        End If

                        ' Any closing bracket in the table name is doubled so that it cannot end
                        ' the bracketed identifier early. For example, a table named a]b is
                        ' queried as [a]]b].
                        If g_BaclinkConfig.ImportFile.FileFormat <> TorroTec.BacLinkInputFileFormats.NARMS AndAlso g_BaclinkConfig.ImportFile.FileFormat <> "CROATIA-MIKRA-MDB" Then
                            ' Get number of records in database
                            EvaluateString = $"SELECT COUNT(1) FROM [{Replace(TheInputTableName, "]", "]]")}]"
                            ' Build access data query
                            QueryString = $"SELECT * FROM [{Replace(TheInputTableName, "]", "]]")}]"
                        End If

                        ' When OpenCroatiaMikraFile or the carriage-return conversion has
                        ' cancelled, nothing is read. Execution falls through to the final commit
                        ' with no records.
                        If g_SystemCancelConversion = False Then

                            ' GET DBASE DATA
                            If g_BaclinkConfig.ImportFile.FileFormat = TorroTec.BacLinkInputFileFormats.dBASE Then

                                ' Text fields are decoded with the system's OEM encoding for the
                                ' configured country code.
                                Using dt As New TorroTec.dBASE_Library.Reader($"{TheInputFilePath}{TheInputFileName}", MainModule.WindowsSystemDefaultOemEncoding(g_BaclinkConfig.CountryCode), Nothing, False, False, Nothing)

                                    ' ReDim to Fields.Count - 1 gives Fields.Count slots. The loop
                                    ' fills slots 1 onward from reader fields 1 onward, so reader
                                    ' field 0 is neither named nor read.
                                    ReDim _ImportNormalFields(dt.Fields.Count - 1)

                                    ' Set up global data type for each important field.
                                    For FieldIndex = 1 To dt.Fields.Count - 1
                                        _ImportNormalFields(FieldIndex).LocalFieldName = dt.Fields(FieldIndex).dbName
                                    Next

                                    ' Verify/load detailed data object for import fields.
                                    MatchDataFieldNamesWithHeader(_ImportNormalFields)

                                    ' ImportInitIsolate runs once the header has been matched and
                                    ' before the first record. The other readers keep the same
                                    ' order.
                                    ImportInitIsolate(True, True)

                                    ' The record count replaces the file's byte size as the
                                    ' denominator, and SourceFileRead counts records from here on.
                                    SourceFileSize = CLng(dt.GetRecordCount())
                                    Dim LineData As New List(Of Object)
                                    ' GetNextRecord returns Nothing after the last record, which
                                    ' ends the loop. LineData is rebuilt for each record in the
                                    ' same field order as _ImportNormalFields.
                                    Dim rec As Dictionary(Of String, Object) = dt.GetNextRecord(True, Nothing, False)

                                    While rec IsNot Nothing

                                        LineData.Clear()
                                        For FieldIndex = 1 To dt.Fields.Count - 1
                                            LineData.Add(rec(dt.Fields(FieldIndex).dbName))
                                        Next

                                        If Not ImportAnyRecords Then ImportAnyRecords = True

                                        ' Database rows reach ProcessGeneric as a value list with
                                        ' an empty InputLine, and their line number is -1.
                                        ProcessGeneric(AddingData, InputLine, AnyASB, RunExcelMacros, dBaseDate, FirstSpecReadFlag, FirstFldAt, FirstFldInRecAt,
                                                       m_ImportArray, m_ARImportArray, LastNextID, Nothing, LineData, TestDelimited, NColExclude, NColGenus, NColSpecies, FileExtension, cmd, -1)

                                        SourceFileRead += 1
                                        ' Integer division truncates. For example, record 333 of
                                        ' 1000 gives 33, and an event is raised only when the
                                        ' percentage changes.
                                        PercentSoFar = CInt(SourceFileRead * 100 \ SourceFileSize)

                                        If PercentComplete <> PercentSoFar Then
                                            PercentComplete = PercentSoFar
                                            RaiseEvent ConversionProgressUpdate(PercentComplete)
                                        End If

                                        ' A cancel is checked after the current record has been
                                        ' handed to ProcessGeneric, so that record is kept, and it
                                        ' is checked before the batch commit test.
                                        If g_SystemCancelConversion OrElse g_UserCancelConversion Then Exit While

                                        ' End the current transaction.
                                        If ImportedIsolateCount Mod TorroTec.SQLite_Database.MaximumInsertTransactionRows = 0 AndAlso FinalTransactionIsolate < ImportedIsolateCount Then
                                            ' The commit happens only when the isolate count is an
                                            ' exact multiple of the batch size and has grown since
                                            ' the last commit. For example, with a batch size of
                                            ' 1000, reaching 1000 commits once. Further rows that
                                            ' leave the count at 1000 do not commit again, and the
                                            ' next commit comes at 2000.
                                            FinalTransactionIsolate = ImportedIsolateCount
                                            sqlTrans.Commit()
                                            sqlTrans.Dispose()

                                            ' Establish the new transaction.
                                            sqlTrans = cn.BeginTransaction
                                        End If

                                        ' The next record is fetched at the end of the loop body
                                        ' so that the While test sees Nothing straight after the
                                        ' last record.
                                        rec = dt.GetNextRecord(True, Nothing, False)
                                    End While
                                End Using

                            Else

                                ' Establish a single query to extract data from the source table.
                                ' Read one row of data into record buffer
                                Using db As New OleDbConnection(InputConnString)

                                    ' The row count is read on the same open connection before the
                                    ' data query runs.
                                    db.Open()

                                    Using cmdCount As New OleDbCommand(EvaluateString, db)
                                        ' A null count becomes -1 through NullSafeInt, and that
                                        ' value is then used as the progress denominator.
                                        SourceFileSize = CLng(TorroTec.DatabaseHelper.NullSafeInt(cmdCount.ExecuteScalar, -1))
                                    End Using

                                    Using cmdData As New OleDbCommand(QueryString, db)
                                        Using dt As OleDbDataReader = cmdData.ExecuteReader()

                                            ' Set up global data type for each important field.
                                            ReDim _ImportNormalFields(dt.FieldCount)
                                            ' Column j of the reader is stored in slot j + 1,
                                            ' which keeps slot 0 unused. For example, three
                                            ' columns fill slots 1 to 3.
                                            For j = 0 To dt.FieldCount - 1
                                                _ImportNormalFields(j + 1).LocalFieldName = dt.GetName(j)
                                            Next

                                            ' Verify/load detailed data object for import fields.
                                            MatchDataFieldNamesWithHeader(_ImportNormalFields)

                                            ImportInitIsolate(True, True)

                                            ' The open reader itself goes to ProcessGeneric, which
                                            ' reads the current row from it, instead of a value
                                            ' list.
                                            While dt.Read()

                                                If Not ImportAnyRecords Then ImportAnyRecords = True

                                                ProcessGeneric(AddingData, InputLine, AnyASB, RunExcelMacros, dBaseDate, FirstSpecReadFlag, FirstFldAt, FirstFldInRecAt,
                                                               m_ImportArray, m_ARImportArray, LastNextID, dt, Nothing, TestDelimited, NColExclude, NColGenus, NColSpecies, FileExtension, cmd, -1)
                                                SourceFileRead += 1
                                                PercentSoFar = CInt(SourceFileRead * 100 \ SourceFileSize)

                                                If PercentComplete <> PercentSoFar Then
                                                    PercentComplete = PercentSoFar
                                                    RaiseEvent ConversionProgressUpdate(PercentComplete)
                                                End If

                                                If g_SystemCancelConversion OrElse g_UserCancelConversion Then Exit While

                                                ' End the current transaction.
                                                If ImportedIsolateCount Mod TorroTec.SQLite_Database.MaximumInsertTransactionRows = 0 AndAlso FinalTransactionIsolate < ImportedIsolateCount Then
                                                    FinalTransactionIsolate = ImportedIsolateCount
                                                    sqlTrans.Commit()
                                                    sqlTrans.Dispose()

                                                    ' Establish the new transaction.
                                                    sqlTrans = cn.BeginTransaction
                                                End If
                                            End While
                                        End Using
                                    End Using

                                End Using

                            End If

                            ' Clear the import array.
                            ReDim m_ImportArray(UBound(g_BacLinkFields))
                        End If     ' If SystemCancel is false

                    ' This branch serves the two formats whose header line can repeat within the
                    ' data. One reads the carriage-return-converted copy in the application
                    ' folder, and the other reads the original file.
                    Case TorroTec.BacLinkInputFileFormats.Vitek_Observa, TorroTec.BacLinkInputFileFormats.Vitek_Compact
                        Dim TestData = String.Empty
                        Dim ImportFile = String.Empty

                        Select Case g_BaclinkConfig.ImportFile.FileFormat
                            Case TorroTec.BacLinkInputFileFormats.Vitek_Observa

                                ImportFile = $"{g_ApplicationPath}{TestFileOriginal}"

                            Case TorroTec.BacLinkInputFileFormats.Vitek_Compact

                                ImportFile = $"{TheInputFilePath}{TheInputFileName}"
                        End Select

                        ' Lines are decoded with the configured code page. The byte counts below
                        ' use the same encoding, so progress is measured in the file's own bytes.
                        Using sr As New StreamReader(ImportFile, System.Text.Encoding.GetEncoding(g_BaclinkConfig.ImportFile.CodePage))

                            Select Case g_BaclinkConfig.ImportFile.FileFormat
                                Case TorroTec.BacLinkInputFileFormats.Vitek_Observa

                                    ' GetVitekObservaHeading reads down to the header. It returns
                                    ' the header line and passes TestData and SourceFileRead along
                                    ' so that the header and the bytes read so far are kept.
                                    InputLine = GetVitekObservaHeading(sr, TestData, SourceFileRead)

                                Case TorroTec.BacLinkInputFileFormats.Vitek_Compact

                                    TestData = sr.ReadLine
                                    InputLine = TestData
                                    ' Two bytes are added for each line ending. For example, a
                                    ' 40-byte header counts as 42 bytes read.
                                    SourceFileRead = sr.CurrentEncoding.GetByteCount(TestData) + 2
                            End Select

                            ' The header text is split into column names in _ImportNormalFields.
                            ' No separate name array is passed here.
                            OpenDelimitedHeader(InputLine, _ImportNormalFields, Nothing)

                            ' m_ImportArray is re-sized to one slot per configured field once the
                            ' header is known, replacing the MaximumSplitFieldCount sizing done
                            ' earlier.
                            ReDim m_ImportArray(UBound(g_BacLinkFields))

                            ' Verify/load detailed data object for import fields.
                            MatchDataFieldNamesWithHeader(_ImportNormalFields)

                            ImportInitIsolate(True, True)

                            Dim LastPositionedEntry = g_BacLinkFields.
                                Skip(1).
                                Max(Function(f) f.ImportField.LocalFieldNumber)
                            If g_ImportFileDrugs.Count > 1 Then
                                LastPositionedEntry = Math.Max(LastPositionedEntry, g_ImportFileDrugs.Skip(1).Max(Function(d) d.DrugMicModifierFieldNumber))
                            End If

                            Dim LineNumber As Long = 0
                            ' LineNumber counts every line after the header, blank and repeated
                            ' header lines included, so the number passed to ProcessGeneric
                            ' follows the physical line.
                            While Not sr.EndOfStream

                                InputLine = sr.ReadLine
                                LineNumber += 1

                                ' Only the system flag is checked before the line is handled. The
                                ' user flag is checked after ProcessGeneric.
                                If g_SystemCancelConversion Then Exit While

                                ' Blank and repeated header lines still add their bytes before
                                ' they are skipped, so progress can reach the end of the file.
                                SourceFileRead += sr.CurrentEncoding.GetByteCount(InputLine) + 2

                                PercentSoFar = CInt(SourceFileRead * 100 \ SourceFileSize)

                                If PercentSoFar <> PercentComplete Then
                                    PercentComplete = PercentSoFar
                                    RaiseEvent ConversionProgressUpdate(PercentComplete)
                                End If

                                ' A line holding only spaces or tabs is skipped as well as an
                                ' empty one.
                                If String.IsNullOrWhiteSpace(InputLine) Then
                                    Continue While
                                End If

                                ' Vitek does not put the header on every page of data.
                                If InputLine = TestData Then Continue While

                                ' It appears Vitek allows adding the automatic patient pseudonym to
                                ' a file read in real-time or from a query in demo mode.  This drives BacLink
                                ' crazy and should not be.

                                InputLine = InputLine.Replace("DemoLess Mode Automatic Patient", String.Empty)
                                ' The placeholder text is removed before the flag is set, so an
                                ' edited line still counts as a record.
                                If Not ImportAnyRecords Then ImportAnyRecords = True

                                ProcessGeneric(AddingData, InputLine, AnyASB, RunExcelMacros, dBaseDate, FirstSpecReadFlag, FirstFldAt, FirstFldInRecAt,
                                               m_ImportArray, m_ARImportArray, LastNextID, Nothing, Nothing, TestDelimited, NColExclude, NColGenus, NColSpecies, FileExtension, cmd, LineNumber)

                                If g_SystemCancelConversion OrElse g_UserCancelConversion Then Exit While

                                ' End the current transaction.
                                If ImportedIsolateCount Mod TorroTec.SQLite_Database.MaximumInsertTransactionRows = 0 AndAlso FinalTransactionIsolate < ImportedIsolateCount Then
                                    FinalTransactionIsolate = ImportedIsolateCount
                                    sqlTrans.Commit()
                                    sqlTrans.Dispose()

                                    ' Establish the new transaction.
                                    sqlTrans = cn.BeginTransaction
                                End If
                            End While

                        End Using

                    ' Spreadsheet formats never use the line readers. Each row becomes a list of
                    ' cell values, with date cells first turned into strings.
                    Case TorroTec.BacLinkInputFileFormats.Excel, TorroTec.BacLinkInputFileFormats.QUARIVAN_Excel, TorroTec.BacLinkInputFileFormats.ALIS, TorroTec.BacLinkInputFileFormats.PrilaLia_Excel, TorroTec.BacLinkInputFileFormats.SILAB
                        ' Import Excel spreadsheet row data into g_ImportArray
                        ImportInitIsolate(True, True)

                        Dim ImportData As New List(Of Object)
                        NumberOfEmptyRows = 0

                        ' The sheet list is read first so that a missing sheet can be reported
                        ' before any row work starts.
                        TableNames = ExcelLibrary.GetTableNames(TheInputFilePath, TheInputFileName)
                        ExcelColumnDateFormats = New Dictionary(Of String, String())

                        ' The message box appears only outside batch mode. In both modes the
                        ' cancel flag is set before returning.
                        If TableNames.Contains(TheInputTableName) = False Then
                            If Not g_BatchMode Then
                                MessageBox.Show(TorroTec_Resources.Resources.WeCannotFindTheRequestedSheetNameInTheMicrosoftExcelFile)
                            End If
                            g_SystemCancelConversion = True
                            ' Returning here skips the final CheckProcessIsolate call, the closing
                            ' commit and the field-presence flags set after the connection closes.
                            Exit Sub
                        End If

                        ' With a header the column names come from the sheet. Without one, the
                        ' generated labels FIELD 1, FIELD 2 and so on are used instead.
                        If g_BaclinkConfig.ImportFile.Header Then

                            ' In Excel the first row establishes the column names.
                            ExcelColumnRow = ExcelLibrary.GetFieldNames(TheInputFilePath, TheInputFileName, TheInputTableName, g_BaclinkConfig.ImportFile.ExcelStartColumn, g_BaclinkConfig.ImportFile.ExcelStartRow)
                            ' RowCount is reset here, though no row below reads it.
                            RowCount = 0

                            ' A leading Nothing is added so that the name array passed to
                            ' OpenDelimitedHeader starts at index 1, like a split header line.
                            Dim FieldsWithDelimiters As New List(Of String) From {Nothing}
                            FieldsWithDelimiters.AddRange(ExcelColumnRow)
                            OpenDelimitedHeader(String.Empty, _ImportNormalFields, FieldsWithDelimiters.ToArray)
                            MatchDataFieldNamesWithHeader(_ImportNormalFields)

                            ' Establish all date formats.
                            For ColumnIndex = 0 To ExcelColumnRow.Count - 1
                                ' Determine if there is a date format to apply to this column.
                                ColumnValue = ExcelColumnRow(ColumnIndex)

                                For Ixi = 1 To g_BacLinkFields.Count - 1
                                    ' A column gets a date format only when its trimmed name
                                    ' matches a DATE field's trimmed local name, ignoring case.
                                    ' The first match wins.
                                    If g_BacLinkFields(Ixi).ExportField.dbType = "DATE" AndAlso System.StringComparer.InvariantCultureIgnoreCase.Equals(g_BacLinkFields(Ixi).ImportField.LocalFieldName.Trim, ColumnValue.Trim) Then
                                        ExcelColumnDateFormats.Add(ColumnValue, g_BacLinkFields(Ixi).ImportField.DateField.DateFormat.ExpandDateFormat)
                                        Exit For
                                    End If
                                Next
                            Next

                            ' The OleDb path is used only when the library accepts the configured
                            ' start column and row. Otherwise the sheet is read through Excel
                            ' automation.
                            If ExcelLibrary.IsOleDbCompatible(g_BaclinkConfig.ImportFile.ExcelStartColumn, g_BaclinkConfig.ImportFile.ExcelStartRow) Then

                                Using db As New OleDbConnection(ExcelLibrary.GetConnectionString(TheInputFilePath & TheInputFileName))

                                    db.Open()

                                    ' The trailing $ makes the OleDb Excel provider treat the
                                    ' bracketed name as a worksheet, and closing brackets in the
                                    ' name are doubled as for database tables.
                                    Using cmdCount As New OleDbCommand($"SELECT COUNT(1) FROM [{Replace(TheInputTableName, "]", "]]")}$]", db)
                                        SourceFileSize = CLng(TorroTec.DatabaseHelper.NullSafeInt(cmdCount.ExecuteScalar, -1))
                                    End Using

                                    Using cmddatas As New OleDbCommand($"SELECT * FROM [{Replace(TheInputTableName, "]", "]]")}$]", db)

                                        Using dt2 As OleDbDataReader = cmddatas.ExecuteReader

                                            Counter = 0
                                            ' Counter numbers the data rows from 1, including
                                            ' empty ones. It is both the progress numerator and
                                            ' the row number given to ProcessGeneric.
                                            While dt2.Read

                                                Counter += 1

                                                For Ixi = 0 To ExcelColumnRow.Count - 1
                                                    ' Determine if there is a date format to apply to this column.
                                                    ColumnValue = ExcelColumnRow(Ixi)
                                                    ' Cells are fetched by header name, so ImportData
                                                    ' follows the order of ExcelColumnRow, not the
                                                    ' provider's column order.
                                                    Dim TestValue As Object = dt2(ColumnValue)
                                                    If ExcelColumnDateFormats.ContainsKey(ColumnValue) Then
                                                        ' Date cells are replaced by the text
                                                        ' ConvertDateToString returns, using the last of the
                                                        ' expanded formats.
                                                        TestValue = ConvertDateToString(TestValue, ExcelColumnDateFormats(ColumnValue).Last)
                                                    End If

                                                    ImportData.Add(TestValue)
                                                Next

                                                ' A row counts as empty only when every value is
                                                ' Nothing. Empty rows are neither processed nor used
                                                ' to set ImportAnyRecords.
                                                If ImportData.Any(Function(v) v IsNot Nothing) Then

                                                    If Not ImportAnyRecords Then ImportAnyRecords = True
                                                    NumberOfEmptyRows = 0

                                                    ProcessGeneric(AddingData, String.Empty, AnyASB, RunExcelMacros, dBaseDate, FirstSpecReadFlag, FirstFldAt, FirstFldInRecAt,
                                                                   m_ImportArray, m_ARImportArray, LastNextID, Nothing, ImportData, TestDelimited, NColExclude, NColGenus, NColSpecies, FileExtension, cmd, Counter)
                                                Else
                                                    ' Reading stops on the eleventh empty row in a row.
                                                    ' Any non-empty row resets the run to 0.
                                                    NumberOfEmptyRows += 1

                                                    ' Quit processing if we have 10 empty rows.
                                                    If NumberOfEmptyRows > 10 Then Exit While
                                                End If

                                                If g_SystemCancelConversion OrElse g_UserCancelConversion Then Exit While
                                                ' For example, row 250 of a 1000-row sheet gives
                                                ' 25%.
                                                PercentSoFar = CInt(Counter * 100 \ SourceFileSize)

                                                If PercentSoFar <> PercentComplete Then
                                                    PercentComplete = PercentSoFar
                                                    RaiseEvent ConversionProgressUpdate(PercentComplete)
                                                End If

                                                ' End the current transaction.
                                                If ImportedIsolateCount Mod TorroTec.SQLite_Database.MaximumInsertTransactionRows = 0 AndAlso FinalTransactionIsolate < ImportedIsolateCount Then
                                                    FinalTransactionIsolate = ImportedIsolateCount
                                                    sqlTrans.Commit()
                                                    sqlTrans.Dispose()

                                                    ' Establish the new transaction.
                                                    sqlTrans = cn.BeginTransaction
                                                End If

                                                ' The value list is cleared at the end of every row,
                                                ' empty or not, because the same list object is
                                                ' reused for the next row.
                                                ImportData.Clear()
                                            End While

                                        End Using

                                    End Using

                                End Using

                            Else

                                ' GET EXCEL DATA
                                Dim xlsWB As Microsoft.Office.Interop.Excel.Workbook = Nothing
                                Dim xlsWS As Microsoft.Office.Interop.Excel.Worksheet = Nothing

                                Try

                                    ' Without a usable Excel installation the message is shown
                                    ' even in batch mode. The Finally block still runs with both
                                    ' COM references still Nothing.
                                    If ExcelLibrary.CompatibleExcelAvailable = False Then
                                        MessageBox.Show(TorroTec_Resources.Resources.MicrosoftExcelMustBeInstalledOnThisComputerInOrderToUseExcelFeatures)
                                        g_SystemCancelConversion = True
                                        Exit Sub
                                    End If

                                    ' The workbook is opened read-only on the shared Excel
                                    ' instance from ExcelLibrary.
                                    xlsWB = ExcelLibrary.ExcelApplicationInstance.Workbooks.Open($"{TheInputFilePath}{TheInputFileName}", ReadOnly:=True)

                                    Dim SheetIndex = 0
                                    ' Sheets are scanned by exact, case-sensitive name. Each
                                    ' probed sheet's COM reference is released at once, so only
                                    ' the chosen sheet stays referenced.
                                    For WS = 1 To xlsWB.Sheets.Count
                                        Dim TempSheet As Microsoft.Office.Interop.Excel.Worksheet = CType(xlsWB.Sheets(WS), Microsoft.Office.Interop.Excel.Worksheet)
                                        Dim SheetName = TempSheet.Name
                                        COM_Library.ReleaseComObject(TempSheet)
                                        If SheetName = TheInputTableName Then
                                            SheetIndex = WS
                                            Exit For
                                        End If
                                    Next

                                    ' SheetIndex stays 0 only when no sheet name matched, because
                                    ' sheet numbers start at 1.
                                    If SheetIndex = 0 Then
                                        If g_BatchMode = False Then
                                            MessageBox.Show(TorroTec_Resources.Resources.WeCannotFindTheRequestedSheetNameInTheMicrosoftExcelFile)
                                        End If
                                        g_SystemCancelConversion = True
                                        Exit Sub
                                    End If

                                    xlsWS = CType(xlsWB.Worksheets(SheetIndex), Microsoft.Office.Interop.Excel.Worksheet)

                                    ' For example, a used range of 101 rows with ExcelStartRow 1
                                    ' gives 100 data rows below the header row.
                                    SourceFileSize = xlsWS.UsedRange.Rows.Count - g_BaclinkConfig.ImportFile.ExcelStartRow

                                    ' For example, 10 used columns and start column C (column 3)
                                    ' give 8 columns read, C to J.
                                    Dim TotalColumns = xlsWS.UsedRange.Columns.Count - ExcelLibrary.GetExcelColumnNumber(g_BaclinkConfig.ImportFile.ExcelStartColumn) + 1

                                    ' Col is a sheet row number, not a column. It runs from the
                                    ' row after ExcelStartRow to SourceFileSize + ExcelStartRow,
                                    ' for example rows 2 to 101.
                                    For Col = CLng(g_BaclinkConfig.ImportFile.ExcelStartRow + 1) To SourceFileSize + g_BaclinkConfig.ImportFile.ExcelStartRow Step 1

                                        Dim FirstDataCell = $"{g_BaclinkConfig.ImportFile.ExcelStartColumn}{Col.ToInvariant}"
                                        Dim LastDataCell = $"{ExcelLibrary.GetExcelColumnName(xlsWS.UsedRange.Columns.Count)}{Col.ToInvariant}"
                                        ' Reading a whole row range returns a 1-based
                                        ' two-dimensional array, so each cell is read as cells(1,
                                        ' n).
                                        Dim cells(,) As Object = CType(xlsWS.Range(FirstDataCell, LastDataCell).Value, Object(,))

                                        For Cixi = 1 To TotalColumns

                                            ' Header names are taken by position, so the column at
                                            ' offset n from the start column is paired with the
                                            ' n-th name read from the header row.
                                            ColumnValue = ExcelColumnRow(Cixi - 1)

                                            Dim TestValue As Object = cells(1, Cixi)
                                            If ExcelColumnDateFormats.ContainsKey(ColumnValue) Then
                                                TestValue = ConvertDateToString(TestValue, ExcelColumnDateFormats(ColumnValue).Last)
                                            End If

                                            ImportData.Add(TestValue)
                                        Next

                                        If ImportData.Any(Function(v) v IsNot Nothing) Then

                                            If Not ImportAnyRecords Then ImportAnyRecords = True
                                            NumberOfEmptyRows = 0

                                            ' Here the sheet row number itself is passed to
                                            ' ProcessGeneric as the line number.
                                            ProcessGeneric(AddingData, String.Empty, AnyASB, RunExcelMacros, dBaseDate, FirstSpecReadFlag, FirstFldAt, FirstFldInRecAt,
                                                           m_ImportArray, m_ARImportArray, LastNextID, Nothing, ImportData, TestDelimited, NColExclude, NColGenus, NColSpecies, FileExtension, cmd, Col)
                                        Else
                                            NumberOfEmptyRows += 1

                                            ' Quit processing if we have 10 empty rows.
                                            If NumberOfEmptyRows > 10 Then Exit For
                                        End If

                                        If g_SystemCancelConversion OrElse g_UserCancelConversion Then Exit For
                                        ' Progress here uses the sheet row number less the
                                        ' start-row offset, which is the count of rows
                                        ' processed.
                                        PercentSoFar = CInt((Col - g_BaclinkConfig.ImportFile.ExcelStartRow) * 100 \ SourceFileSize)

                                        If PercentSoFar <> PercentComplete Then
                                            PercentComplete = PercentSoFar
                                            RaiseEvent ConversionProgressUpdate(PercentComplete)
                                        End If

                                        ' End the current transaction.
                                        If ImportedIsolateCount Mod TorroTec.SQLite_Database.MaximumInsertTransactionRows = 0 AndAlso FinalTransactionIsolate < ImportedIsolateCount Then
                                            FinalTransactionIsolate = ImportedIsolateCount
                                            sqlTrans.Commit()
                                            sqlTrans.Dispose()

                                            ' Establish the new transaction.
                                            sqlTrans = cn.BeginTransaction
                                        End If

                                        ImportData.Clear()

                                    Next

                                    ' The workbook is closed only when the row loop finishes.
                                    ' Releasing the COM references and cleaning up Excel are left
                                    ' to the Finally block, so they run on every exit path.
                                    xlsWB.Close()

                                Finally
                                    ' Each reference is released after the loop or early exit, and
                                    ' the chosen worksheet is released before its workbook.
                                    COM_Library.ReleaseComObject(xlsWS)
                                    COM_Library.ReleaseComObject(xlsWB)
                                    ' CleanupExcel runs after both releases, including on the
                                    ' early returns inside this Try.
                                    ExcelLibrary.CleanupExcel()
                                End Try

                            End If

                        Else

                            ' GET EXCEL DATA
                            Dim xlsWB As Microsoft.Office.Interop.Excel.Workbook = Nothing
                            Dim xlsWS As Microsoft.Office.Interop.Excel.Worksheet = Nothing

                            Try

                                If ExcelLibrary.CompatibleExcelAvailable = False Then
                                    MessageBox.Show(TorroTec_Resources.Resources.MicrosoftExcelMustBeInstalledOnThisComputerInOrderToUseExcelFeatures)
                                    g_SystemCancelConversion = True
                                    Exit Sub
                                End If

                                xlsWB = ExcelLibrary.ExcelApplicationInstance.Workbooks.Open($"{TheInputFilePath}{TheInputFileName}", ReadOnly:=True)

                                Dim SheetIndex = 0
                                For WS = 1 To xlsWB.Sheets.Count
                                    Dim TempSheet As Microsoft.Office.Interop.Excel.Worksheet = CType(xlsWB.Sheets(WS), Microsoft.Office.Interop.Excel.Worksheet)
                                    Dim SheetName = TempSheet.Name
                                    COM_Library.ReleaseComObject(TempSheet)
                                    If SheetName = TheInputTableName Then
                                        SheetIndex = WS
                                        Exit For
                                    End If
                                Next

                                If SheetIndex = 0 Then
                                    If g_BatchMode = False Then MessageBox.Show(TorroTec_Resources.Resources.WeCannotFindTheRequestedSheetNameInTheMicrosoftExcelFile)
                                    ' Cancel the conversion.
                                    g_SystemCancelConversion = True
                                    Exit Sub
                                End If

                                xlsWS = CType(xlsWB.Worksheets(SheetIndex), Microsoft.Office.Interop.Excel.Worksheet)

                                ' The same column arithmetic as the header path. For example, 10
                                ' used columns starting at C give 8 columns.
                                Dim TotalColumns = xlsWS.UsedRange.Columns.Count - ExcelLibrary.GetExcelColumnNumber(g_BaclinkConfig.ImportFile.ExcelStartColumn) + 1

                                ' Generated labels are used as column names when there is no
                                ' header. The leading Nothing keeps the array 1-based for
                                ' OpenDelimitedHeader.
                                Dim FieldCount As New List(Of String) From {Nothing}
                                ' Establish all date formats.
                                For ColNum = 1 To TotalColumns

                                    ' A configured DATE field is matched to a column only when its
                                    ' local name is exactly this label, ignoring case, such as
                                    ' FIELD 3.
                                    Dim TestString = $"FIELD {ColNum.ToInvariant}"
                                    FieldCount.Add(TestString)

                                    ' Determine if there is a date format to apply to this column.
                                    For Ixi = 1 To g_BacLinkFields.Count - 1
                                        If g_BacLinkFields(Ixi).ExportField.dbType = "DATE" Then
                                            If System.StringComparer.InvariantCultureIgnoreCase.Equals(g_BacLinkFields(Ixi).ImportField.LocalFieldName, TestString) Then
                                                ExcelColumnDateFormats.Add(TestString, g_BacLinkFields(Ixi).ImportField.DateField.DateFormat.ExpandDateFormat)
                                            End If
                                        End If
                                    Next
                                Next

                                OpenDelimitedHeader(String.Empty, _ImportNormalFields, FieldCount.ToArray)
                                MatchDataFieldNamesWithHeader(_ImportNormalFields)

                                SourceFileSize = xlsWS.UsedRange.Rows.Count - g_BaclinkConfig.ImportFile.ExcelStartRow

                                ' Without a header the loop starts at ExcelStartRow itself. For
                                ' example, ExcelStartRow 1 and 50 used rows give SourceFileSize 49
                                ' and rows 1 to 50.
                                For Col = CLng(g_BaclinkConfig.ImportFile.ExcelStartRow) To SourceFileSize + g_BaclinkConfig.ImportFile.ExcelStartRow Step 1

                                    Dim FirstDataCell = $"{g_BaclinkConfig.ImportFile.ExcelStartColumn}{Col.ToInvariant}"
                                    Dim LastDataCell = $"{ExcelLibrary.GetExcelColumnName(xlsWS.UsedRange.Columns.Count)}{Col.ToInvariant}"
                                    Dim cells(,) As Object = CType(xlsWS.Range(FirstDataCell, LastDataCell).Value, Object(,))

                                    For Cixi = 1 To TotalColumns

                                        Dim ColumnLabel = $"FIELD {Cixi.ToInvariant}"
                                        Dim TestValue As Object = cells(1, Cixi)

                                        If ExcelColumnDateFormats.ContainsKey(ColumnLabel) Then
                                            TestValue = ConvertDateToString(TestValue, ExcelColumnDateFormats(ColumnLabel).Last)
                                        End If
                                        ImportData.Add(TestValue)
                                    Next

                                    ' Don't process empty rows.
                                    If ImportData.Any(Function(v) v IsNot Nothing) Then

                                        If Not ImportAnyRecords Then ImportAnyRecords = True
                                        NumberOfEmptyRows = 0

                                        ProcessGeneric(AddingData, String.Empty, AnyASB, RunExcelMacros, dBaseDate, FirstSpecReadFlag, FirstFldAt, FirstFldInRecAt,
                                                       m_ImportArray, m_ARImportArray, LastNextID, Nothing, ImportData, TestDelimited, NColExclude, NColGenus, NColSpecies, FileExtension, cmd, Col)
                                    Else
                                        NumberOfEmptyRows += 1

                                        ' Quit processing if we have 10 empty rows.
                                        If NumberOfEmptyRows > 10 Then Exit For
                                    End If

                                    If g_SystemCancelConversion OrElse g_UserCancelConversion Then Exit For
                                    ' The row and the total are both shifted by one so that the
                                    ' last row gives 100%. For example, with rows 1 to 50, row 50
                                    ' gives 50 * 100 \ 50.
                                    PercentSoFar = CInt((Col - g_BaclinkConfig.ImportFile.ExcelStartRow + 1) * 100 \ (SourceFileSize + 1))

                                    If PercentSoFar <> PercentComplete Then
                                        PercentComplete = PercentSoFar
                                        RaiseEvent ConversionProgressUpdate(PercentComplete)
                                    End If

                                    ' End the current transaction.
                                    If ImportedIsolateCount Mod TorroTec.SQLite_Database.MaximumInsertTransactionRows = 0 AndAlso FinalTransactionIsolate < ImportedIsolateCount Then
                                        FinalTransactionIsolate = ImportedIsolateCount
                                        sqlTrans.Commit()
                                        sqlTrans.Dispose()

                                        ' Establish the new transaction.
                                        sqlTrans = cn.BeginTransaction
                                    End If

                                    ImportData.Clear()
                                Next

                                xlsWB.Close()

                            Finally
                                COM_Library.ReleaseComObject(xlsWS)
                                COM_Library.ReleaseComObject(xlsWB)
                                ExcelLibrary.CleanupExcel()
                            End Try

                        End If

                    ' Every format not named above reads delimited or fixed-width text here,
                    ' including the converted file and the pipe-delimited text variant.
                    Case Else

                        ' Import data from generic text file format
                        Using sr As New StreamReader($"{TheInputFilePath}{TheInputFileName}", Encoding.GetEncoding(g_BaclinkConfig.ImportFile.CodePage))
                            ' With a header, leading blank lines are skipped and the first
                            ' non-blank line becomes the header. TestLine keeps a copy so that
                            ' later identical lines can be skipped.
                            If g_BaclinkConfig.ImportFile.Header Then

                                While Not sr.EndOfStream
                                    ' Read one row of data into record buffer
                                    InputLine = sr.ReadLine
                                    TestLine = InputLine

                                    SourceFileRead += sr.CurrentEncoding.GetByteCount(InputLine) + 2

                                    ' If the file has only blank lines, the loop ends at end of
                                    ' stream and the last line read is still treated as the
                                    ' header.
                                    If Not String.IsNullOrWhiteSpace(InputLine) Then Exit While
                                End While

                                Select Case g_BaclinkConfig.ImportFile.FileFormat
                                    Case TorroTec.BacLinkInputFileFormats.MicroscanLabPro
                                        ' For the format handled by FixMicroscanLabProHeader, one
                                        ' leading tab is removed and the header passes through
                                        ' that routine before it is split into names.
                                        If Left(InputLine, 1) = vbTab Then InputLine = Mid(InputLine, 2)
                                        FixMicroscanLabProHeader(InputLine)
                                        OpenDelimitedHeader(InputLine, _ImportNormalFields, Nothing)
                                    Case Else
                                        OpenDelimitedHeader(InputLine, _ImportNormalFields, Nothing)
                                End Select
                                ' With a header, m_ImportArray is re-sized to one slot per
                                ' configured field. Without a header, it keeps the
                                ' MaximumSplitFieldCount size set earlier.
                                ReDim m_ImportArray(UBound(g_BacLinkFields))

                                ' Verify/load detailed data object for import fields.
                                MatchDataFieldNamesWithHeader(_ImportNormalFields)

                            End If

                            ' ImportInitIsolate is called whether or not a header was read, always
                            ' before the first data line.
                            ImportInitIsolate(True, True)

                            Dim LastPositionedEntry = g_BacLinkFields.
                                Skip(1).
                                Max(Function(f) f.ImportField.LocalFieldNumber)
                            If g_ImportFileDrugs.Count > 1 Then
                                LastPositionedEntry = Math.Max(LastPositionedEntry, g_ImportFileDrugs.Skip(1).Max(Function(d) d.DrugMicModifierFieldNumber))
                            End If

                            Dim BreakLine As Integer

                            Dim LineNumber As Long = 0

                            ' Without a header the first line of the file is data, and LineNumber
                            ' 1 refers to it.
                            While Not sr.EndOfStream
                                If g_SystemCancelConversion Then Exit While
                                InputLine = sr.ReadLine
                                SourceFileRead += sr.CurrentEncoding.GetByteCount(InputLine) + 2
                                LineNumber += 1

                                ' This branch uses / rather than \, so CInt rounds instead of
                                ' truncating. For example, 1999 of 3000 bytes gives 66.63, which
                                ' becomes 67.
                                PercentSoFar = CInt(SourceFileRead * 100 / SourceFileSize)
                                If PercentSoFar <> PercentComplete Then
                                    PercentComplete = PercentSoFar
                                    RaiseEvent ConversionProgressUpdate(PercentComplete)
                                End If

                                ' Whitespace-only lines are skipped after their bytes and line
                                ' number have been counted.
                                If String.IsNullOrWhiteSpace(InputLine) Then Continue While

                                ' Repeated header lines are skipped only when a header was
                                ' configured, by exact comparison with the first header.
                                If g_BaclinkConfig.ImportFile.Header AndAlso InputLine = TestLine Then Continue While

                                If Not ImportAnyRecords Then
                                    ImportAnyRecords = True
                                End If

                                Select Case g_BaclinkConfig.ImportFile.FileFormat
                                    Case TorroTec.BacLinkInputFileFormats.MicroscanInterface
                                        ' The search for the control character Chr(2) starts at
                                        ' position 3, so one in the first two characters is
                                        ' ignored. Only the first match splits the line.
                                        BreakLine = InStr(3, InputLine, Chr(2))
                                        If BreakLine > 0 Then
                                            HoldInputLine = InputLine
                                            ' For example, with Chr(2) at position 6,
                                            ' ProcessGeneric first gets characters 1 to 5 as a
                                            ' separate record under the same line number.
                                            InputLine = Left(HoldInputLine, BreakLine - 1)
                                            ProcessGeneric(AddingData, InputLine, AnyASB, RunExcelMacros, dBaseDate, FirstSpecReadFlag, FirstFldAt, FirstFldInRecAt,
                                                           m_ImportArray, m_ARImportArray, LastNextID, Nothing, Nothing, TestDelimited, NColExclude, NColGenus, NColSpecies, FileExtension, cmd, LineNumber)
                                            ' The remainder, which starts with the Chr(2) itself,
                                            ' is given a leading Chr(1) and goes through the
                                            ' ProcessGeneric call that follows.
                                            InputLine = Chr(1) & Mid(HoldInputLine, BreakLine)
                                        End If
                                End Select

                                ' Lines without a split, and the second half of a split line, both
                                ' reach this call.
                                ProcessGeneric(AddingData, InputLine, AnyASB, RunExcelMacros, dBaseDate, FirstSpecReadFlag, FirstFldAt, FirstFldInRecAt,
                                               m_ImportArray, m_ARImportArray, LastNextID, Nothing, Nothing, TestDelimited, NColExclude, NColGenus, NColSpecies, FileExtension, cmd, LineNumber)

                                If g_SystemCancelConversion OrElse g_UserCancelConversion Then Exit While

                                ' End the current transaction.
                                If ImportedIsolateCount Mod TorroTec.SQLite_Database.MaximumInsertTransactionRows = 0 AndAlso FinalTransactionIsolate < ImportedIsolateCount Then
                                    FinalTransactionIsolate = ImportedIsolateCount
                                    sqlTrans.Commit()
                                    sqlTrans.Dispose()

                                    ' Establish the new transaction.
                                    sqlTrans = cn.BeginTransaction
                                End If
                            End While
                        End Using

                End Select

                ' If we have ASB analyses the process the final analysis.
                If ImportAnyRecords Then
                    ' The closing step runs only when at least one record was processed, ASB is on
                    ' and neither cancel flag is set.
                    If ASB AndAlso Not g_SystemCancelConversion AndAlso g_UserCancelConversion = False Then

                        ' DoSpecimenBatch is set here, but nothing that follows in this method
                        ' reads it.
                        DoSpecimenBatch = True
                        ' CheckProcessIsolate gets the same state variables and command that
                        ' ProcessGeneric has been updating, once after the last row. Its inserts
                        ' fall inside the still-open transaction and are saved by the commit
                        ' below.
                        CheckProcessIsolate(TestDelimited, FirstSpecReadFlag, RunExcelMacros, dBaseDate, FirstFldInRecAt, LastNextID, AddingData, cmd)

                    End If
                End If

                ' The final isolate count is reported once after reading, whatever branch ran and
                ' even when the run was cancelled.
                RaiseEvent ConversionRowCountUpdate(ImportedIsolateCount)

                ' End the cached transactions.
                sqlTrans.Commit()
                sqlTrans.Dispose()
            End Using

        End Using     ' SQLite connection

        ' A LocalFieldNumber of 0 is read as meaning the field was not found among the input's
        ' columns. Both flags are global and replace the values from any earlier file.
        g_CurrentDataFileHasDepartmentField = g_BacLinkFields(g_FieldNumber.Department).ImportField.LocalFieldNumber <> 0
        g_CurrentDataFileHasLocationTypeField = g_BacLinkFields(g_FieldNumber.LocationType).ImportField.LocalFieldNumber <> 0

        Select Case g_BaclinkConfig.ImportFile.FileFormat
            Case TorroTec.BacLinkInputFileFormats.Vitek_Observa
                ' Only the carriage-return-converted copy in the application folder is deleted.
                ' The temporary file for the DalmeRix_CSV conversion stays registered in
                ' g_TempFiles and is left alone.
                If FileExists(g_ApplicationPath, TestFileOriginal, False, False) Then
                    Kill($"{g_ApplicationPath}{TestFileOriginal}")
                End If

        End Select

    End Sub

End Module
End Namespace
