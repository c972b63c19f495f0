Imports System.ComponentModel
Imports TorroTec
Imports TorroTec.BacLinkImportSpecifics
Imports TorroTec.BacLinkInputFileFormats
Imports TorroTec.BacLinkOutputFileFormats
Imports TorroTec.BacLinkOutputTableNames
Imports TorroTec.BacLinkInputTableNames
Imports TorroTec.BacLinkInputChangeValues
Imports TorroTec.BacLinkInputCodingSystems
Imports TorroTec.ImportFileFormatSectionElements
Imports TorroTec.FileExtensions
Imports TorroTec.GenericColumnNames

Imports TorroTec.Microscan_BacLinkColumnNames
Imports TorroTec.Microscan_SpeciesTranslations
Imports TorroTec.Microscan_AntimicTranslations
Imports System.IO

Namespace BacLink
Partial Module modImportRoutines

    ''' <summary>
    ''' Rewrites a descriptive format name in place to one of the BacLinkInputFileFormats constants.
    ''' The four text variants also set TheSingleRows to True or False. The Microscan and Croatia
    ''' cases leave TheSingleRows as it was, and any name not listed stays unchanged.
    ''' </summary>
    Private Sub FixFileFormatName(ByRef TheFileFormatName As String, ByRef TheSingleRows As Boolean)
        Select Case TheFileFormatName
            Case "SINGLE ROWS, DELIMITED"
                TheFileFormatName = BacLinkInputFileFormats.TextDelimited
                TheSingleRows = True
            Case "SINGLE ROWS, FIXED COLUMNS"
                TheFileFormatName = BacLinkInputFileFormats.TextFixedColumns
                TheSingleRows = True
            Case "MULTIPLE ROWS, DELIMITED"
                TheFileFormatName = BacLinkInputFileFormats.TextDelimited
                TheSingleRows = False
            Case "MULTIPLE ROWS, FIXED COLUMNS"
                TheFileFormatName = BacLinkInputFileFormats.TextFixedColumns
                TheSingleRows = False
            Case "MICROSCAN, ENGLISH INTERFACE"
                TheFileFormatName = BacLinkInputFileFormats.MicroscanInterface
            Case "MICROSCAN INTERFACE"
                TheFileFormatName = BacLinkInputFileFormats.MicroscanInterface
            Case "CROATIA-LABIS"
                TheFileFormatName = BacLinkInputFileFormats.MIKRA_Croatia
        End Select
    End Sub

    ''' <summary>
    ''' Runs as a BackgroundWorker DoWork handler. e.Argument must be an AnalysisLaunchOptions
    ''' object, or DirectCast throws. When a check fails, the handler sets e.Cancel and returns
    ''' without calling ImportMain. Otherwise ImportMain's tuple becomes e.Result.
    ''' </summary>
    Public Sub BeginImport(s As Object, e As DoWorkEventArgs)
        Dim s_ImportPath As String = String.Empty
        Dim s_ImportFilename As String = String.Empty
        Dim s_ExportPath As String = String.Empty
        Dim s_ExportFileName As String = String.Empty
        Dim d_StartDate As DateTime = DateTime.MinValue
        Dim d_EndDate As DateTime = DateTime.MinValue

        Dim FormElements = DirectCast(e.Argument, AnalysisLaunchOptions)

        ' The lookup is reset before any check, so it is cleared even on runs that are cancelled
        ' below.
        Call CodeLookup.Reset()

        ' With no configuration file name there is nothing to drive the import, so the run is
        ' cancelled at once.
        If g_BaclinkConfig.ConfigurationFileName = "" Then
            MsgBox(TorroTec_Resources.Resources.YouHaveNotSelectedAFileConfiguration)
            e.Cancel = True
            Exit Sub
        End If

        'Input file
        Call ExtractFileNamePath(FormElements.InputFileName,
                                 s_ImportPath, s_ImportFilename, UsePath(g_ApplicationDataPath))

        ' This is a fallback for a name that resolved to the application data folder. If the file
        ' is not there but exists in the application folder, that folder is used instead. The test
        ' is skipped when both folders are the same.
        If s_ImportPath = g_ApplicationDataPath Then
            If g_ApplicationDataPath <> g_ApplicationPath Then
                If Not FileExists(s_ImportPath, s_ImportFilename) Then
                    If FileExists(g_ApplicationPath, s_ImportFilename) Then s_ImportPath = g_ApplicationPath
                End If
            End If
        End If
        'Output file
        Call ExtractFileNamePath(FormElements.OutputFileName,
                                 s_ExportPath, s_ExportFileName, UsePath(g_BaclinkConfig.ExportFile.DataFileLocation))

        ' An input name without a dot gets a trailing one, so "results" becomes "results.".
        If InStr(s_ImportFilename, ".") = 0 Then s_ImportFilename = s_ImportFilename + "."

        ' Only output names without a dot get an extension. CALNEVIO_5 takes the laboratory code
        ' via SmartLowerCase, Access and NARMS take the Access extension, and SQLite takes its
        ' own. Any other format keeps the bare name.
        If InStr(s_ExportFileName, ".") = 0 Then
            Select Case FormElements.OutputFormat
                Case BacLinkOutputFileFormats.CALNEVIO_5
                    s_ExportFileName = s_ExportFileName + "." + SmartLowerCase(g_BaclinkConfig.LaboratoryCode)
                Case BacLinkOutputFileFormats.Access, BacLinkOutputFileFormats.NARMS
                    s_ExportFileName = s_ExportFileName + FileExtensions.Access
                Case BacLinkOutputFileFormats.SQLite
                    s_ExportFileName = s_ExportFileName + FileExtensions.SQLite
            End Select
        End If

        Dim b_FileExists As Boolean = False
        ' FileExists also fills its third argument. The run is cancelled as an invalid name only
        ' when the call returns False, that flag is False, and the program is not in batch mode.
        If Not FileExists(s_ExportPath, s_ExportFileName, b_FileExists) Then
            If Not g_BatchMode Then

                If Not b_FileExists Then
                    Dim s_Msg As String = TorroTec_Resources.Resources.OutputDataFile + " = "
                    s_Msg = s_Msg + s_ExportPath + s_ExportFileName + vbCr + vbCr
                    s_Msg = s_Msg & TorroTec_Resources.Resources.ThisIsNotAValidFileName
                    If Not g_BatchMode Then MessageBox.Show(s_Msg) Else Console.WriteLine(s_Msg)
                    e.Cancel = True
                    Exit Sub

                End If
            End If
        End If

        ' The stored name already includes any extension added above.
        g_OutputFileName = s_ExportFileName


        ' NARMS treats the input table name as a year, so a table named Y spans 1 January to 31
        ' December of Y. Integer.Parse throws if the name is not numeric. Croatia uses the global
        ' range only when g_InputDatesDefineRange is set. Every other format keeps both dates at
        ' DateTime.MinValue.
        Select Case g_BaclinkConfig.ImportFile.FileFormat
            Case BacLinkInputFileFormats.NARMS
                d_StartDate = DateSerial(Integer.Parse(FormElements.InputTableName), 1, 1)
                d_EndDate = DateSerial(Integer.Parse(FormElements.InputTableName), 12, 31)

            Case BacLinkInputFileFormats.MIKRA_Croatia
                If Not g_InputDatesDefineRange Then
                    d_StartDate = DateTime.MinValue
                    d_EndDate = DateTime.MinValue
                Else
                    d_StartDate = g_InputDataStartDate
                    d_EndDate = g_InputDataEndDate
                End If
        End Select

        ' Path, file and table are joined and compared without regard to case. This stops a run
        ' that would write over its own source, while one file with two different table names
        ' still passes.
        If StringComparer.InvariantCultureIgnoreCase.Equals(s_ImportPath + s_ImportFilename + FormElements.InputTableName, s_ExportPath + s_ExportFileName + FormElements.OutputTableName) Then
            Dim s_Msg As String = s_ImportPath & s_ImportFilename + vbCrLf + vbCrLf & TorroTec_Resources.Resources.YouCannotGiveTheSameNameToBothFiles
            If Not g_BatchMode Then MessageBox.Show(s_Msg) Else Console.WriteLine(s_Msg)
            e.Cancel = True
        Else
            ' The timer is restarted just before ImportMain and stopped just after it, so it
            ' measures only the conversion.
            g_ConversionTimer.Restart()
            Dim [imports] As Tuple(Of Boolean, Long) = ImportMain(
                s_ImportPath, s_ImportFilename, FormElements.InputTableName,
                d_StartDate, d_EndDate,
                s_ExportPath, s_ExportFileName, FormElements.OutputTableName,
                FormElements.OutputFormat, FormElements.FormInstance)

            g_ConversionTimer.Stop()
            e.Result = [imports]
        End If
    End Sub


End Module
End Namespace
