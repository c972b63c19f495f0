' Runs two macro analyses over the input files into a temporary SQLite database, then turns the
' results into the requested output file. ExportToPrilaLia names and registers the temporary file
' and calls RunAnalysis to fill it. It then reads two result tables in step, pairing each isolate
' row with its test row. In model A mode each pair becomes a text line under a header. Otherwise
' the pairs go into a temporary table and the Model B export writes the file from that table.
Imports System.Data.SQLite
Imports System.IO
Imports CALNEVIO.TelviRen.Model_A
Imports CALNEVIO.TelviRen.Model_B
Imports TorroTec
Imports TorroTec.TorroTec_Resources

Namespace CALNEVIO.TelviRen.Library
    Public Class Exports
        Public Shared Function ExportToPrilaLia(ByVal inputFiles() As FileName, ByVal outputFilePath As String, ByVal outputFileName As String, ByVal modelA As Boolean, ByVal dataYear As Integer, ByVal applyDataYearFilter As Boolean, ByVal dataRepresentativeness As String, ByVal applyDataRepresentativenessFilter As Boolean, ByVal surveillanceProgram As String, ByVal applySurveillanceProgramFilter As Boolean) As Constants.ReturnCodes
            ' A GUID-based name gives each run its own database file; the next call adds it to
            ' Globals.TempFiles along with the temporary files path.
            Dim temporarydatafile As String = $"{Guid.NewGuid}.sqlite"
            FileHelper.AddTempFile(temporarydatafile, Globals.TempFiles, Globals.TemporaryFilesPath, Nothing, False)

            ' Only the first export target is filled in and the format is SQLite, so the macro
            ' runs write their tables into this one temporary database.
            Dim outputFileInfo As New AnalysisExportFiles With
                    {
                        .OutputFileFormat = DataFileFormats.SQLite,
                        .FirstExportFilePath = Globals.TemporaryFilesPath,
                        .FirstExportFileName = temporarydatafile,
                        .SecondExportFileName = String.Empty,
                        .SecondExportFilePath = String.Empty
                    }

            ' If the analysis was cancelled or produced no database file, nothing is opened and
            ' NoIsolatesFound is returned.
            If RunAnalysis(inputFiles, outputFileInfo, dataYear, applyDataYearFilter, dataRepresentativeness, applyDataRepresentativenessFilter, surveillanceProgram, applySurveillanceProgramFilter) Then

                'output results to required format
                Using dbInFARMconnection = New SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(outputFileInfo.FirstExportFilePath & outputFileInfo.FirstExportFileName, False)) 'get connection
                    dbInFARMconnection.Open()
                    Using cmd As SQLiteCommand = New SQLiteCommand($"SELECT * FROM [1 - {Resources.IsolateListing}] ORDER BY [ROW_IDX]", dbInFARMconnection)

                        Using rdrIsolateData As SQLiteDataReader = cmd.ExecuteReader
                            ' Maps each column name of the first table to its ordinal so records
                            ' can read values by name. Dictionary.Add throws if two columns share
                            ' a name.
                            Dim fieldLookup = New Dictionary(Of String, Integer)
                            For intCtr As Integer = 0 To rdrIsolateData.FieldCount - 1
                                Dim fieldName As String = rdrIsolateData.GetName(intCtr)
                                fieldLookup.Add(fieldName, intCtr)
                            Next

                            ' Both tables are read ordered by ROW_IDX, and the two readers are
                            ' advanced together so the nth isolate row meets the nth test row.
                            Using cmd2 As SQLiteCommand = New SQLiteCommand($"SELECT * FROM [2 - {Resources.IsolateListing}] ORDER BY [ROW_IDX]", dbInFARMconnection)

                                Using rdrAntiTestData As SQLiteDataReader = cmd2.ExecuteReader
                                    If modelA Then

                                        'output model A file
                                        Using swExport As New StreamWriter(outputFilePath & outputFileName)
                                            Dim header As String = Model_A_Record.GetHeader
                                            swExport.WriteLine(header)

                                            ' AndAlso ends the loop as soon as either reader runs
                                            ' out. With 10 isolate rows and 8 test rows, only 8
                                            ' pairs are built.
                                            Do While rdrIsolateData.Read AndAlso rdrAntiTestData.Read
                                                Dim s As New Model_A_Record(rdrIsolateData, rdrAntiTestData, fieldLookup)

                                                ' Records that fail IsExportable are dropped, so the
                                                ' file may hold only the header.
                                                If s.IsExportable() Then
                                                    swExport.WriteLine(s.ToString())
                                                End If
                                            Loop

                                        End Using
                                    Else

                                        'store Model A data in temp sqlite table
                                        Using cmdPrepare As SQLiteCommand = Model_A_Record.SetupModelATempTable(dbInFARMconnection)
                                            'now do a transaction to speed up the inserts
                                            Using t As SQLiteTransaction = dbInFARMconnection.BeginTransaction
                                                ' The inserts share one transaction. If an exception
                                                ' leaves Using before Commit, disposing the
                                                ' transaction rolls the inserts back.
                                                Do While rdrIsolateData.Read AndAlso rdrAntiTestData.Read
                                                    Dim s As New Model_A_Record(rdrIsolateData, rdrAntiTestData, fieldLookup)

                                                    If s.IsExportable() Then
                                                        s.SaveToModelATempTable(cmdPrepare)
                                                    End If
                                                Loop
                                                t.Commit()
                                            End Using
                                        End Using

                                        'output Model B file
                                        Model_B_Export.CreateExportFile(dbInFARMconnection, outputFilePath, outputFileName)
                                    End If
                                End Using
                            End Using
                        End Using
                    End Using
                End Using

                ' Success depends only on the output file existing at the concatenated path, which
                ' also requires a trailing separator on outputFilePath.
                If File.Exists($"{outputFilePath}{outputFileName}") Then
                    Return Constants.ReturnCodes.Success
                Else
                    Return Constants.ReturnCodes.UnableToGenerateOutputFile
                End If
            Else
                Return Constants.ReturnCodes.NoIsolatesFound
            End If
        End Function

        ''' <summary>
        ''' Returns True only when the temporary database file exists after both macro runs. That
        ''' does not prove it holds any rows.
        ''' </summary>
        Private Shared Function RunAnalysis(ByVal inputFiles() As FileName, ByVal outputFileInfo As AnalysisExportFiles, ByVal dataYear As Integer, ByVal applyDataYearFilter As Boolean, ByVal dataRepresentativeness As String, ByVal applyDataRepresentativenessFilter As Boolean, ByVal surveillanceProgram As String, ByVal applySurveillanceProgramFilter As Boolean) As Boolean
            Dim strTemp As New AnalysisExportFiles

            ' CancelAnalysis is checked once, before any work starts; a cancel raised later does
            ' not stop the macro runs here.
            If Not CancelAnalysis Then

                ' Item1 drives the measurement run and Item2 the interpretation run, each built
                ' from the same year, representativeness and program filters.
                Dim Macros As Tuple(Of String, String) = MacroPreparation.GeneratePrilaLia_Macros(dataYear, applyDataYearFilter, dataRepresentativeness, applyDataRepresentativenessFilter, surveillanceProgram, applySurveillanceProgramFilter)

                ' Shared analysis, option, alert and export state is reset so settings from an
                ' earlier analysis do not leak into this export.
                InitializeAnalysis(Analysis, AnalysisOptions, AnalysisAlerts, Globals.AnalysisExportFiles, AnalysisClusterDetectionOptions)

                'Analysis routines
                Dim Criteria(0) As Criteria
                SaTScanClusterCount = 0

                ' Both runs write to the same outputFileInfo, so the interpretation run adds its
                ' output to the database the measurement run created.
                MacroAnalyses.ReadRunMacro("QUICK_ANALYSIS", TemporaryFilesPath, Macros.Item1, False, String.Empty, Resources.TestMeasurements, 0, False, True, inputFiles, Criteria, OutputModes.File, outputFileInfo, True, -1, False, DateTime.MinValue, DateTime.MinValue, -1, 20, 20, False)
                MacroAnalyses.ReadRunMacro("QUICK_ANALYSIS", TemporaryFilesPath, Macros.Item2, False, String.Empty, Resources.TestInterpretations, 0, False, True, inputFiles, Criteria, OutputModes.File, outputFileInfo, True, -1, False, DateTime.MinValue, DateTime.MinValue, -1, 20, 20, False)

            Else
                Return False
            End If

            Return File.Exists(outputFileInfo.FirstExportFilePath & outputFileInfo.FirstExportFileName)
        End Function
    End Class
End Namespace
