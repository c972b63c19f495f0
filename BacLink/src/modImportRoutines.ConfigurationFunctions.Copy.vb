' Fills in defaults and derived settings on the shared g_BaclinkConfig after an import
' configuration is loaded, and prepares the global field tables (g_BacLinkFields,
' g_ImportFileDrugs) that later conversion code reads. FinishConfiguration works in a fixed order:
' code pages and simple defaults first, then format properties, then standard and format-specific
' field definitions, then fixed values, and finally the antibiotic checks that can set
' g_SystemCancelConversion. ReadMacroCriteria turns one "name = value" parameter line into a new
' entry appended to g_Criteria, or sets the export filter's OR flag. GetSpecimenCodeLanguage
' translates specimen codes between local and English forms through g_CalnevioSpecimens, and
' ReadMacroCriteria uses it for specimen-type lists. CheckDateText validates and reformats a date
' typed into a text box.
Imports System.Text
Imports BacLink.MainModule
Imports TorroTec
Imports TorroTec.EncodingHelper
Imports TorroTec.DateFormatStrings
Namespace BacLink
Partial Module modImportRoutines

#Region "Configuration Functions"
    ''' <summary>
    ''' Completes g_BaclinkConfig in place. locDrugNameCount and locDrugResultCount are compared
    ''' only for variable-sequence layouts. NoMessages suppresses both the warning and the
    ''' cancellation in the antibiotic checks. CallingArea "IMPORT" turns on the flag passed to
    ''' ReadValidCodes and the CALNEVIO code check for fixed layouts.
    ''' </summary>
    Private Sub FinishConfiguration(ByVal NoMessages As Boolean, ByVal locDrugResultCount As Integer,
                                    ByVal locDrugNameCount As Integer, ByVal CallingArea As String)
        Dim i As Integer
        Dim NoCodePageFound As Boolean
        Dim TheMessage As String
        Dim TheDrugFields() As Type_ImportNormalFields
        Dim MissingDrugNames As Boolean

        With g_BaclinkConfig
            '--- Check for additional information left over from earlier versions
            If String.IsNullOrEmpty(.DictionaryFileOrigin) Then
                ' A blank origin is treated as ANSI so that the code-page Select below has a case
                ' to match.
                .DictionaryFileOrigin = FileTypes.ANSI
            End If

            ' A code page of 0 means none is set. A non-zero code page is kept as it is, so this
            ' block only fills gaps.
            If g_BaclinkConfig.DictionaryFileCodePage = 0 Then
                NoCodePageFound = False

                '--- In case the code page was not entered correctly
                '    Based on translations files
                If My.Settings.MessagesCultureCode = TorroTec.StaticTranslations.DefaultCultureCode Then
                    ' Runs only under the default messages culture. The country code is
                    ' upper-cased first, so "tw" and "TW" match alike. Countries in Big5Countries
                    ' get 950 and those in SimplifiedChineseCountries get 936, and NoCodePageFound
                    ' becomes True, which skips the origin-based choice.
                    If Big5Countries.Contains(g_BaclinkConfig.CountryCode.ToUpperInvariant) Then
                        g_BaclinkConfig.DictionaryFileCodePage = 950
                        NoCodePageFound = True
                    ElseIf SimplifiedChineseCountries.Contains(g_BaclinkConfig.CountryCode.ToUpperInvariant) Then
                        g_BaclinkConfig.DictionaryFileCodePage = 936
                        NoCodePageFound = True
                    End If
                End If

                If Not NoCodePageFound Then
                    ' ASCII takes the OEM code page for the country, ANSI the ANSI code page, and
                    ' Unicode UTF-8 (65001). An origin matching none of these leaves the code page
                    ' at 0.
                    Select Case g_BaclinkConfig.DictionaryFileOrigin
                        Case FileTypes.ASCII
                            g_BaclinkConfig.DictionaryFileCodePage =
                                WindowsSystemDefaultOemEncoding(g_BaclinkConfig.CountryCode).CodePage

                        Case FileTypes.ANSI
                            g_BaclinkConfig.DictionaryFileCodePage =
                                WindowsSystemDefaultAnsiEncoding(g_BaclinkConfig.CountryCode).CodePage

                        Case FileTypes.Unicode
                            g_BaclinkConfig.DictionaryFileCodePage = Encoding.UTF8.CodePage
                    End Select
                End If

            End If

            '---- Set some default values
            If .ImportFile.DataFileLocation = "" Then
                ' An empty data-file location defaults to the application data path, passed
                ' through UsePath.
                .ImportFile.DataFileLocation = UsePath(g_ApplicationDataPath)
            End If

            If String.IsNullOrEmpty(.ImportFile.FileOrigin) Then
                .ImportFile.FileOrigin = FileTypes.ANSI
            End If

            ' The same rules as for the dictionary file apply here, decided separately, so the
            ' data file and the dictionary file can end up with different code pages.
            If .ImportFile.CodePage = 0 Then
                NoCodePageFound = False
                '--- In case the code page was not entered correctly
                '    Based on translations files
                If My.Settings.MessagesCultureCode = TorroTec.StaticTranslations.DefaultCultureCode Then
                    If Big5Countries.Contains(g_BaclinkConfig.CountryCode.ToUpperInvariant) Then
                        g_BaclinkConfig.ImportFile.CodePage = 950
                        NoCodePageFound = True
                    ElseIf SimplifiedChineseCountries.Contains(g_BaclinkConfig.CountryCode.ToUpperInvariant) Then
                        g_BaclinkConfig.ImportFile.CodePage = 936
                        NoCodePageFound = True
                    End If
                End If
                If Not NoCodePageFound Then
                    Select Case g_BaclinkConfig.ImportFile.FileOrigin
                        Case FileTypes.ASCII
                            g_BaclinkConfig.ImportFile.CodePage =
                                WindowsSystemDefaultOemEncoding(g_BaclinkConfig.CountryCode).CodePage

                        Case FileTypes.ANSI
                            g_BaclinkConfig.ImportFile.CodePage =
                                WindowsSystemDefaultAnsiEncoding(g_BaclinkConfig.CountryCode).CodePage

                        Case FileTypes.Unicode
                            g_BaclinkConfig.ImportFile.CodePage = Encoding.UTF8.CodePage
                    End Select
                End If

            End If

            ' A blank guideline becomes CLSI, and the older name NCCLS is rewritten to CLSI. Any
            ' other value is kept.
            If String.IsNullOrEmpty(.ImportFile.TestGuidelines) Then
                .ImportFile.TestGuidelines = "CLSI"
            Else
                If .ImportFile.TestGuidelines = "NCCLS" Then
                    .ImportFile.TestGuidelines = "CLSI"
                End If
            End If

            '--- Create at least one field for reading antibiotics
            With .ImportFile
                If .HasAntibioticResults Then

                    ' Loops over g_ImportFileDrugs run from index 1. An array holding only element
                    ' 0 is grown to index 1 so there is at least one antibiotic slot to fill.
                    If UBound(g_ImportFileDrugs) = 0 Then
                        ReDim g_ImportFileDrugs(1)
                    End If
                End If
            End With

            '-- Set the characteristics of many data fields that are dependent on the file format.
            GetImportFileFormatProperties(g_BaclinkConfig, False)

            '---- Now, if we know the file structure--initially--we know what fields are required

            '-- Find the standard exports fields
            If UBound(g_BacLinkFields) = 0 OrElse .ImportFile.ProprietaryFixed Then
                ' The standard field list is rebuilt when nothing exists beyond element 0 or the
                ' layout is proprietary fixed. FindStandardExportFields runs afterwards in every
                ' case.
                DefineStandardImportFields()
            End If
            FindStandardExportFields()
            ' Format-specific field getters run only while the organism field has no local column
            ' name, so a configuration that already maps the organism keeps its own field mapping.
            ' Formats not listed here leave the fields unchanged.
            If g_BacLinkFields(g_FieldNumber.Organism).ImportField.LocalFieldName = "" Then
                Select Case .ImportFile.FileFormat
                    Case BacLinkInputFileFormats.SIRscan
                        GetSirScanFields()

                    Case BacLinkInputFileFormats.Vitek_Observa
                        GetVitekObservaFields()

                    Case BacLinkInputFileFormats.Copernico
                        GetCopernicoFields()

                    Case BacLinkInputFileFormats.NARMS
                        GetNarmsFields()

                    Case BacLinkInputFileFormats.MIKRA_Croatia
                        GetCroatiaMikraFields("CROATIA-MIKRA-TEXT")

                    Case BacLinkInputFileFormats.MicroscanInterface
                        GetMicroscanInterfaceFields()

                    Case "MICROSCAN (KENTAI)"
                        GetMicroscanKentaiFields(False)

                    Case "MICROSCAN (MAE)"
                        GetMicroscanMAEFields(False)

                    Case BacLinkInputFileFormats.MicroscanLabPro
                        GetMicroscanLabproExportFields()

                    Case BacLinkInputFileFormats.BD_Epicenter
                        GetBDEpiCenterExportFields()

                    Case BacLinkInputFileFormats.Vitek_Compact
                        GetVitekCompactFields()

                    Case "MIC 2000"
                        GetMic2000Fields(False)

                End Select
            End If

            ' The configured date formats are copied onto the specimen-date and birth-date fields
            ' on every call.
            g_BacLinkFields(g_FieldNumber.SpecimenDate).ImportField.DateField = g_BaclinkConfig.SpecimenDate
            g_BacLinkFields(g_FieldNumber.DateOfBirth).ImportField.DateField = g_BaclinkConfig.BirthDate
            ' An unmapped Country or Laboratory field receives the configured code in single
            ' quotes; for example country code XY becomes 'XY', which the loop below converts into
            ' a fixed value.
            If g_BacLinkFields(g_FieldNumber.Country).ImportField.LocalFieldName = "" Then
                g_BacLinkFields(g_FieldNumber.Country).ImportField.LocalFieldName = "'" & g_BaclinkConfig.CountryCode & "'"
            End If

            If g_BacLinkFields(g_FieldNumber.Laboratory).ImportField.LocalFieldName = "" Then
                g_BacLinkFields(g_FieldNumber.Laboratory).ImportField.LocalFieldName = "'" & _
                      g_BaclinkConfig.LaboratoryCode & "'"
            End If

            '--- See if any fixed values have been assigned to the fields
            With g_BaclinkConfig.ImportFile
                ' For every field from index 1, a local name wrapped in single quotes is treated
                ' as a constant rather than a column. For example, 'XY' gives LocalFixedValue XY
                ' and an empty LocalFieldName, and '' gives an empty fixed value.
                For i = 1 To UBound(g_BacLinkFields)
                    With g_BacLinkFields(i).ImportField
                        If Left(.LocalFieldName, 1) = "'" AndAlso
                            Right(.LocalFieldName, 1) = "'" Then
                            .LocalFixedValue = Mid(.LocalFieldName, 2, Len(.LocalFieldName) - 2)
                            .LocalFieldName = ""
                        End If
                    End With
                Next i
            End With

            ' The argument is True only when CallingArea is exactly "IMPORT".
            ReadValidCodes(CallingArea = "IMPORT")

            ' Variable-sequence layouts always use the antibiotic dictionary. Unless the layout is
            ' proprietary fixed, each result field must have its own code field; for example, 3
            ' code fields against 4 result fields cancels the conversion. The message box is
            ' skipped in batch mode, but the cancel flag is still set.
            If .ImportFile.VariableSequence Then
                '--- Should there be two antibiotic code fields for each
                '    antibiotic result?
                If Not .ImportFile.ProprietaryFixed AndAlso locDrugNameCount <> locDrugResultCount AndAlso Not NoMessages Then
                    If Not g_BatchMode Then
                        TheMessage = TorroTec_Resources.Resources.TheNumberOfAntibioticCodeFieldsIsDifferentFromTheNumberOfAntibioticResultFields
                        TheMessage += vbCr & vbCr & TorroTec_Resources.Resources.ReviewYourFileConfiguration
                        MessageBox.Show(TheMessage)
                    End If
                    g_SystemCancelConversion = True
                End If
                ' Use the antibiotic dictionary
                g_BaclinkConfig.UseAntibioticDictionary = True
            Else
                ' Fixed layouts: the formats listed explicitly use the antibiotic dictionary, and
                ' every other format reads CALNEVIO codes directly from its column definitions.
                Select Case .ImportFile.FileFormat
                    Case BacLinkInputFileFormats.SIRscan
                        ' Use the antibiotic dictionary
                        g_BaclinkConfig.UseAntibioticDictionary = True

                    Case BacLinkInputFileFormats.MicroscanLabPro,
                        BacLinkInputFileFormats.Vitek_Compact
                        g_BaclinkConfig.UseAntibioticDictionary = True

                    Case BacLinkInputFileFormats.SENAITE,
                        BacLinkInputFileFormats.PrilaLia_Text
                        g_BaclinkConfig.UseAntibioticDictionary = True

                    Case BacLinkInputFileFormats.PrilaLia_Excel
                        g_BaclinkConfig.UseAntibioticDictionary = True

                    ' Other fixed layouts map columns directly to CALNEVIO codes. Only the import
                    ' area checks that every column has one.
                    Case Else
                        g_BaclinkConfig.UseAntibioticDictionary = False
                        If CallingArea = "IMPORT" Then
                            ' The CALNEVIO drug check runs before the scan below, which then looks
                            ' at DrugCalnevioCode for every antibiotic slot from index 1.
                            CheckValidCalnevioDrugs(False)

                            '--- Can we find any antibiotic field undefined?
                            MissingDrugNames = False
                            For i = 1 To UBound(g_ImportFileDrugs)
                                ' The first antibiotic column without a CALNEVIO code is enough to
                                ' block the conversion.
                                If String.IsNullOrEmpty(g_ImportFileDrugs(i).DrugCalnevioCode) Then
                                    MissingDrugNames = True
                                    Exit For
                                End If
                            Next i

                            ' When NoMessages is True, a missing code neither warns nor cancels.
                            ' In batch mode only the message is skipped.
                            If MissingDrugNames AndAlso Not NoMessages Then
                                If Not g_BatchMode Then
                                    TheMessage = TorroTec_Resources.Resources.YouHaveNotDefinedAllOfTheAntibioticFields & vbCr & vbCr
                                    TheMessage = TheMessage & TorroTec_Resources.Resources.YouShouldReturnToEditFormatFileStructureDataFields & vbCr
                                    TheMessage = TheMessage & TorroTec_Resources.Resources.SelectDefineForEachAntibioticField
                                    MessageBox.Show(TheMessage)
                                End If
                                g_SystemCancelConversion = True
                            End If
                        End If
                End Select
            End If

            ReDim TheDrugFields(0)
            ' Header-less files have their data field names matched by
            ' MatchDataFieldNamesWithoutHeader, but only if nothing above has already cancelled
            ' the conversion.
            If Not g_SystemCancelConversion AndAlso Not .ImportFile.Header Then
                '-- If no column names are present
                MatchDataFieldNamesWithoutHeader()
            End If
        End With
    End Sub

#End Region

    ''' <summary>
    ''' Parses one "name = value" line. A line without "=" is ignored. The name is either the
    ''' special OR-filter key or the export dbName of a field, matched exactly after trimming. A
    ''' matching field appends one criterion to g_Criteria, and only the first matching field is
    ''' used.
    ''' </summary>
    Private Function ReadMacroCriteria(ByRef TheParameterLine As String) As Boolean
        ' Any runtime error while parsing jumps to BAD_MACRO_CRITERIA, which reports it through
        ' SystemErrorHandler and leaves the function.
        On Error GoTo BAD_MACRO_CRITERIA

        Dim i As Integer
        Dim k As Integer
        Dim NewParameterLine As String = String.Empty
        Dim ParameterLine As String = String.Empty
        Dim NewForeignValue As String = String.Empty
        Dim TheEqualSignLocation As Integer
        Dim VariableSufix As String = String.Empty
        Dim ThePipeLocation As Integer
        Dim ExcludeCriteria As Boolean
        Dim TempValue1 As Object = Nothing
        Dim TempValue2 As Object = Nothing
        Dim TempVariables() As String = {}
        Dim TempSpecimenCode As String = String.Empty
        Dim TempSpecimenText As String = String.Empty

        ParameterLine = TheParameterLine

        TheEqualSignLocation = InStr(ParameterLine, "=")

        If TheEqualSignLocation > 0 Then
            TempSpecimenText = Trim(Left(ParameterLine, TheEqualSignLocation - 1))
            NewForeignValue = Trim(Mid(ParameterLine, TheEqualSignLocation + 1))
            ' The key is compared upper-cased. For this key, a value of TRUE in any letter case
            ' sets FilterOrCriteria to True, and any other value sets it to False. No criterion is
            ' added.
            Select Case UCase(TempSpecimenText)
                Case "ISOLATES SATISFY AT LEAST ONE OF THE CRITERIA"
                    g_BaclinkConfig.ExportFile.FilterOrCriteria = UCase(NewForeignValue) = "TRUE"
                    Exit Function

            End Select
            '--- Complete criteria specimen only
            ' A value ending in "(Exclude)", e.g. "ur, bl  (Exclude)", leaves out the isolates it
            ' matches; the qualifier is taken off the value.
            k = InStrRev(NewForeignValue, "(")
            ' The last "(" must come after the first character and be followed by a ")". A suffix
            ' other than Exclude leaves the value, parentheses included, unchanged.
            If k > 1 AndAlso InStrRev(NewForeignValue, ")") > k Then VariableSufix = Trim(Mid(NewForeignValue, k + 1, InStrRev(NewForeignValue, ")") - k - 1))
            ExcludeCriteria = UCase(VariableSufix) = "EXCLUDE"
            If ExcludeCriteria Then NewForeignValue = Trim(Left(NewForeignValue, k - 1))
            For i = 1 To UBound(g_BacLinkFields)
                If TempSpecimenText = g_BacLinkFields(i).ExportField.dbName Then
                    ReDim Preserve g_Criteria(UBound(g_Criteria) + 1)
                    ' The first "-" splits range values. For example, "18-65" gives StartAge 18
                    ' and EndAge 65. For an age value with no "-", Left receives a negative
                    ' length, which raises an error handled by BAD_MACRO_CRITERIA.
                    ThePipeLocation = InStr(NewForeignValue, "-")

                    With g_Criteria(UBound(g_Criteria))
                        .VariableFieldNumber = i
                        .ExcludeIsolate = ExcludeCriteria
                        Select Case g_BacLinkFields(.VariableFieldNumber).ExportField.dbType
                            Case "TEXT"
                                Select Case g_BacLinkFields(.VariableFieldNumber).ExportField.dbName
                                    Case CommonFields.Origin.Age
                                        .DisplayTextEnglish = NewForeignValue
                                        .DisplayText = .DisplayTextEnglish
                                        .StartAge = Trim(Left(NewForeignValue, ThePipeLocation - 1))
                                        .EndAge = Trim(Mid(NewForeignValue, ThePipeLocation + 1))
                                    Case CommonFields.Specimen.SpecimenType
                                        ' The list is split on commas and read from index 1. Each
                                        ' English name is converted to a local code by
                                        ' GetSpecimenCodeLanguage, whose non-ENGLISH branch maps
                                        ' English to local. TextValues ends up framed by tabs, for
                                        ' example a tab, ur, a tab, bl, a tab, so every code has a
                                        ' tab on each side. DisplayText holds the local codes and
                                        ' DisplayTextEnglish holds the names as given.
                                        Misc.ParseDelimitedLine(NewForeignValue, ",", True, 0, TempVariables, 0, True)
                                        For k = 1 To TempVariables.Length - 1
                                            TempSpecimenCode = GetSpecimenCodeLanguage("", TempVariables(k))
                                            .TextValues = String.Concat(.TextValues, vbTab, TempSpecimenCode)
                                            .DisplayText = String.Concat(.DisplayText, TempSpecimenCode)
                                            .DisplayTextEnglish = .DisplayTextEnglish & TempVariables(k)
                                            If k <> TempVariables.Length - 1 Then
                                                .DisplayText = .DisplayText & ", "
                                                .DisplayTextEnglish = .DisplayTextEnglish & ", "
                                            End If
                                        Next k
                                        .TextValues = String.Concat(.TextValues, vbTab)
                                    Case Else
                                        ' Other text fields keep the values as given, with the
                                        ' same tab framing, and the English display equals the
                                        ' local display.
                                        Misc.ParseDelimitedLine(NewForeignValue, ",", True, 0, TempVariables, 0, True)
                                        For k = 1 To TempVariables.Length - 1
                                            '--- Depending on the uiser the length of the display text is long to scroll down.
                                            .TextValues = String.Concat(.TextValues, vbTab, TempVariables(k))
                                            .DisplayText = .DisplayText & TempVariables(k)
                                            If k <> TempVariables.Length - 1 Then
                                                .DisplayText = .DisplayText & ", "
                                            End If
                                        Next k
                                        .TextValues = String.Concat(.TextValues, vbTab)
                                        .DisplayTextEnglish = .DisplayText
                                End Select

                            ' Only when both sides parse as dates are StartDate, EndDate and the
                            ' display text set. The display text uses g_DefaultDateFormatText with
                            ' " -- " between the two dates. Otherwise the appended criterion keeps
                            ' its dates unset.
                            Case "DATE"
                                '--- Something like '1901-2100' which represents everything from the year 1901 to 2100
                                TempValue1 = Trim(Left(NewForeignValue, ThePipeLocation - 1))
                                TempValue2 = Trim(Mid(NewForeignValue, ThePipeLocation + 1))

                                If IsDate(TempValue1) AndAlso IsDate(TempValue2) Then
                                    .StartDate = CDate(TempValue1)
                                    .EndDate = CDate(TempValue2)
                                    .DisplayText = CDate(TempValue1).ToString(g_DefaultDateFormatText) & " -- " & CDate(TempValue2).ToString(g_DefaultDateFormatText)
                                End If
                        End Select
                    End With
                    Exit For
                End If
            Next i
        End If

        Exit Function
BAD_MACRO_CRITERIA:
        Call SystemErrorHandler(Err.Number, Err.Description, "ReadMacroCriteria", MODULE_NAME,,)
        Exit Function
        Resume
    End Function

    ''' <summary>
    ''' With TheLanguage "ENGLISH", a local code is mapped to its English code; any other value,
    ''' such as "", maps an English code to its local code. The scan runs from index 1, and the
    ''' first exact, case-sensitive match wins.
    ''' </summary>
    Public Function GetSpecimenCodeLanguage(ByRef TheLanguage As String, ByRef TheSpecimenCode As String) As String

        Dim SpecimenIndex As Integer
        Dim NewSpecimen As String = String.Empty

        '-- Find the specimen name using the local code
        With g_CalnevioSpecimens
            For SpecimenIndex = 1 To UBound(g_CalnevioSpecimens)
                With g_CalnevioSpecimens(SpecimenIndex)
                    Select Case TheLanguage
                        Case "ENGLISH"
                            If TheSpecimenCode = .SpecimenCode Then
                                NewSpecimen = .SpecimenCodeEnglish
                                Exit For
                            End If
                        Case Else
                            If TheSpecimenCode = .SpecimenCodeEnglish Then
                                NewSpecimen = .SpecimenCode
                                Exit For
                            End If
                    End Select
                End With
            Next SpecimenIndex
        End With

        ' No match, or a match whose target code is empty, returns the input code unchanged.
        If NewSpecimen <> "" Then
            GetSpecimenCodeLanguage = NewSpecimen
        Else
            GetSpecimenCodeLanguage = TheSpecimenCode
        End If

    End Function

    ''' <summary>
    ''' Text that is blank or only spaces is left alone. Invalid text shows a message, is cleared,
    ''' and the box gets focus back. Valid text is rewritten in g_DefaultDateFormatText, so any
    ''' accepted input ends up in one display format.
    ''' </summary>
    Public Sub CheckDateText(ByRef TheTextBox As System.Windows.Forms.TextBox)

        On Error GoTo BAD_DATEBOX

        With TheTextBox
            If Trim(.Text) <> "" Then
                If Not IsDate(.Text) Then
                    MsgBox(TorroTec_Resources.Resources.YouHaveNotEnteredAValidDate & vbCrLf &
                            TorroTec_Resources.Resources.PleaseReEnter)
                    .Text = ""
                    .Focus()
                Else
                    .Text = CDate(.Text).ToString(g_DefaultDateFormatText)
                End If
            End If
        End With

        Exit Sub

BAD_DATEBOX:
        ' Errors during validation are reported through SystemErrorHandler, and the text box keeps
        ' whatever state it had reached.
        Call SystemErrorHandler(Err.Number, Err.Description, "CheckDateText", MODULE_NAME,,)

    End Sub

End Module
End Namespace
