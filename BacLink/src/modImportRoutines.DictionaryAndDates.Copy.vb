' Turns raw import values into stored values: it matches ward, organism, specimen-type and
' antibiotic codes against dictionaries, reads the configured date format, and converts date
' strings from the import file into dates. MatchDictionary looks in three places in order: the
' current dictionary, the codes already taken from the master dictionary during this import, and
' then the master dictionary itself. A code found in the master dictionary is appended to one of
' the module's new-code arrays, so a repeat of that code is found in the second place.
' DefineDateFormat fills a Type_ImportDate record once per format. DateFormatFix then uses that
' record to parse each date value and reports any value it rejects through the ConversionMessage
' event.
Option Explicit On

Imports TorroTec

Namespace BacLink
Partial Module modImportRoutines


    ''' <summary>
    ''' Matches a code read from the import file with one of the codes in the dictionary.
    ''' </summary>
    ''' <remarks>TheNhsnLocationSave option is obsolete as of CALNEVIO 5.1</remarks>
    Private Sub MatchDictionary(ByVal l_CodeTemp As String, ByRef l_WhoMatching As String, ByVal TheDictionaryCodes() As DictionaryInfoEntry,
                                ByVal TheMasterDictionaryCodes() As DictionaryInfoEntry,
                                ByRef TheAdditionalInfo As String, ByRef TheOrganismFlag As String, ByRef TheNhsnLocationSave As Boolean,
                                ByRef TheNhsnLocationCode As String, ByRef TheLocationType As String, ByRef TheInstitutionCode As String,
                                ByRef TheAntibioticName As String, ByVal l_VariableName As String, ByRef l_LocalCodeFound As Boolean)

        Dim l_LocalCodeTemp As String
        Dim l_CodeIndex As Integer

        ' The ByRef outputs are only written when a match is found, so on a miss they keep
        ' whatever the caller passed in; only l_LocalCodeFound is reset here.
        l_LocalCodeFound = False
        ' -1 is the no-match value that the CodeLookup.Map functions return, and the test below
        ' checks for it.
        l_CodeIndex = -1

        'First match to the current dictionary
        Select Case l_VariableName
            Case CommonFields.Location.Ward
                l_CodeIndex = CodeLookup.MapWard(l_CodeTemp, TheDictionaryCodes)
            Case CommonFields.Microbiology.Organism
                l_CodeIndex = CodeLookup.MapOrganism(l_CodeTemp, TheDictionaryCodes)
            Case CommonFields.Specimen.SpecimenType
                l_CodeIndex = CodeLookup.MapSpecType(l_CodeTemp, TheDictionaryCodes)
            Case "ANTIBIOTIC"
                l_CodeIndex = CodeLookup.MapAntibiotic(l_CodeTemp, TheDictionaryCodes)
        End Select
        ' A non-negative index points into TheDictionaryCodes, and the fields copied out of that
        ' entry depend on the kind of variable being matched.
        If l_CodeIndex <> -1 Then
            l_LocalCodeFound = True
            With TheDictionaryCodes(l_CodeIndex)
                l_WhoMatching = .DictCalnevioCode
                Select Case l_VariableName
                    Case CommonFields.Location.Ward
                        TheAdditionalInfo = .DictCalnevioDepartmentCode
                        TheInstitutionCode = .DictCalnevioInstitutionCode
                        TheLocationType = .DictCalnevioLocationType
                        ' A ward matched in the current dictionary always clears the NHSN location
                        ' code and the save flag, whatever the caller passed in.
                        TheNhsnLocationCode = String.Empty
                        TheNhsnLocationSave = False
                    Case CommonFields.Microbiology.Organism
                        TheAdditionalInfo = .DictCalnevioOrganismType
                        TheOrganismFlag = .DictCalnevioOrganismFlags
                    Case CommonFields.Specimen.SpecimenType
                        TheAdditionalInfo = .DictCalnevioSpecimenNumber
                    Case "ANTIBIOTIC"
                        TheAdditionalInfo = .DictCalnevioDiskPotency
                        TheAntibioticName = .DictCalnevioAntibioticName
                End Select
            End With
        End If

        'No match found in dictionary
        'Verify that code was not matched with new codes added during this import
        If l_LocalCodeFound = False Then
            ' Wards stop after the first stage; only organisms, specimen types and antibiotics go
            ' on to the new-code arrays and the master dictionary.
            Select Case l_VariableName
                Case CommonFields.Microbiology.Organism
                    'need to find code inside bracket [ ]
                    For I As Integer = 1 To UBound(m_NewOrganismsFromMasterDictionary)
                        ' The loop starts at index 1, so entry 0 of each new-code array is never
                        ' read. An array whose UBound is 0 holds no added codes, and the loop body
                        ' does not run.
                        With m_NewOrganismsFromMasterDictionary(I)
                            ' The stored local code is normalised with CodeLookup.FormatCode
                            ' before the case-insensitive invariant comparison. Organisms pass
                            ' True to FormatCode, while specimens and antibiotics pass False.
                            l_LocalCodeTemp = CodeLookup.FormatCode(.DictLocalCode, True)
                            If StringComparer.InvariantCultureIgnoreCase.Equals(l_CodeTemp, l_LocalCodeTemp) Then
                                l_WhoMatching = .DictCalnevioCode
                                TheAdditionalInfo = .DictCalnevioOrganismType
                                TheOrganismFlag = .DictCalnevioOrganismFlags
                                l_LocalCodeFound = True
                                ' The first matching entry wins, so if a code was somehow added
                                ' twice, the earlier copy supplies the values.
                                Exit For
                            End If
                        End With
                    Next
                Case CommonFields.Specimen.SpecimenType
                    For I As Integer = 1 To UBound(m_NewSpecimensFromMasterDictionary)
                        With m_NewSpecimensFromMasterDictionary(I)
                            l_LocalCodeTemp = CodeLookup.FormatCode(.DictLocalCode, False)
                            If StringComparer.InvariantCultureIgnoreCase.Equals(l_CodeTemp, l_LocalCodeTemp) Then
                                l_WhoMatching = .DictCalnevioCode
                                TheAdditionalInfo = .DictCalnevioSpecimenNumber
                                l_LocalCodeFound = True
                                Exit For
                            End If
                        End With
                    Next
                Case "ANTIBIOTIC"
                    For I As Integer = 1 To UBound(m_NewAntibioticsFromMasterDictionary)
                        With m_NewAntibioticsFromMasterDictionary(I)
                            l_LocalCodeTemp = CodeLookup.FormatCode(.DictLocalCode, False)
                            If StringComparer.InvariantCultureIgnoreCase.Equals(l_CodeTemp, l_LocalCodeTemp) Then
                                l_WhoMatching = .DictCalnevioCode
                                TheAdditionalInfo = .DictCalnevioDiskPotency
                                TheAntibioticName = .DictCalnevioAntibioticName
                                l_LocalCodeFound = True
                                Exit For
                            End If
                        End With
                    Next
            End Select
        End If

        'No match found in dictionary
        'apply code matching to master dictionary
        If l_LocalCodeFound = False Then
            ' Third stage, reached only when both earlier searches failed.
            Select Case l_VariableName
                Case CommonFields.Microbiology.Organism
                    ' The code-to-index map is built once, on the first organism miss, and reused
                    ' for the rest of the session. Its indexes refer to the master array passed on
                    ' that first call, so later calls must pass the same array.
                    If MasterOrganismLookup Is Nothing Then
                        MasterOrganismLookup = CodeLookup.GenerateLookupDictionary(TheMasterDictionaryCodes, True)
                    End If

                    ' Key comparison follows whatever comparer GenerateLookupDictionary gave the
                    ' map; the raw l_CodeTemp is used as the key.
                    If MasterOrganismLookup.ContainsKey(l_CodeTemp) Then
                        Dim codeIndex As Integer = MasterOrganismLookup(l_CodeTemp)
                        With TheMasterDictionaryCodes(codeIndex)
                            l_WhoMatching = .DictCalnevioCode
                            TheAdditionalInfo = .DictCalnevioOrganismType
                            TheOrganismFlag = .DictCalnevioOrganismFlags
                            'add to contorl array
                            ReDim Preserve m_NewOrganismsFromMasterDictionary(UBound(m_NewOrganismsFromMasterDictionary) + 1)
                            ' ReDim Preserve has just grown the array by one, so UBound now points
                            ' at the new empty slot. The raw import code is stored as its local
                            ' code, and the master values are copied so the second stage can
                            ' answer the next occurrence.
                            With m_NewOrganismsFromMasterDictionary(UBound(m_NewOrganismsFromMasterDictionary))
                                .DictLocalCode = l_CodeTemp
                                .DictCalnevioCode = TheMasterDictionaryCodes(codeIndex).DictCalnevioCode
                                .DictFullText = TheMasterDictionaryCodes(codeIndex).DictFullText
                                .DictCalnevioOrganismType = TheMasterDictionaryCodes(codeIndex).DictCalnevioOrganismType
                                .DictCalnevioOrganismFlags = TheMasterDictionaryCodes(codeIndex).DictCalnevioOrganismFlags
                            End With
                            l_LocalCodeFound = True
                        End With
                    End If



                Case CommonFields.Specimen.SpecimenType
                    ' Built lazily like the organism map, but with False passed to
                    ' GenerateLookupDictionary.
                    If MasterSpecimenTypeLookup Is Nothing Then
                        MasterSpecimenTypeLookup = CodeLookup.GenerateLookupDictionary(TheMasterDictionaryCodes, False)
                    End If

                    If MasterSpecimenTypeLookup.ContainsKey(l_CodeTemp) Then
                        Dim codeIndex As Integer = MasterSpecimenTypeLookup(l_CodeTemp)
                        With TheMasterDictionaryCodes(codeIndex)
                            l_WhoMatching = .DictCalnevioCode
                            TheAdditionalInfo = .DictCalnevioSpecimenNumber
                            'add to contorl array
                            ReDim Preserve m_NewSpecimensFromMasterDictionary(UBound(m_NewSpecimensFromMasterDictionary) + 1)
                            ' Stores the specimen number along with the codes, because the second
                            ' stage returns it as TheAdditionalInfo.
                            With m_NewSpecimensFromMasterDictionary(UBound(m_NewSpecimensFromMasterDictionary))
                                .DictLocalCode = l_CodeTemp
                                .DictCalnevioCode = TheMasterDictionaryCodes(codeIndex).DictCalnevioCode
                                .DictFullText = TheMasterDictionaryCodes(codeIndex).DictFullText
                                .DictCalnevioSpecimenNumber = TheMasterDictionaryCodes(codeIndex).DictCalnevioSpecimenNumber
                            End With
                            l_LocalCodeFound = True
                        End With
                    End If

                Case "ANTIBIOTIC"
                    ' Antibiotics use their own cached map, built from the same master array and
                    ' with the same False argument as specimens.
                    If MasterAntibioticLookup Is Nothing Then
                        MasterAntibioticLookup = CodeLookup.GenerateLookupDictionary(TheMasterDictionaryCodes, False)
                    End If

                    If MasterAntibioticLookup.ContainsKey(l_CodeTemp) Then
                        Dim codeIndex As Integer = MasterAntibioticLookup(l_CodeTemp)
                        With TheMasterDictionaryCodes(codeIndex)
                            l_WhoMatching = .DictCalnevioCode
                            TheAdditionalInfo = .DictCalnevioDiskPotency
                            TheAntibioticName = .DictCalnevioAntibioticName
                            'add to contorl array
                            ReDim Preserve m_NewAntibioticsFromMasterDictionary(UBound(m_NewAntibioticsFromMasterDictionary) + 1)
                            ' Disk potency and antibiotic name are copied because the second stage
                            ' returns both of them.
                            With m_NewAntibioticsFromMasterDictionary(UBound(m_NewAntibioticsFromMasterDictionary))
                                .DictLocalCode = l_CodeTemp
                                .DictCalnevioCode = TheMasterDictionaryCodes(codeIndex).DictCalnevioCode
                                .DictFullText = TheMasterDictionaryCodes(codeIndex).DictFullText
                                .DictCalnevioDiskPotency = TheMasterDictionaryCodes(codeIndex).DictCalnevioDiskPotency
                                .DictCalnevioAntibioticName = TheMasterDictionaryCodes(codeIndex).DictCalnevioAntibioticName
                            End With
                            l_LocalCodeFound = True
                        End With
                    End If

            End Select
        End If

    End Sub

    ''' <summary>
    ''' Cached master lookups, one per variable kind; each stays Nothing until MatchDictionary first
    ''' needs it.
    ''' </summary>
    Private Property MasterOrganismLookup As Dictionary(Of String, Integer)
    Private Property MasterAntibioticLookup As Dictionary(Of String, Integer)
    Private Property MasterSpecimenTypeLookup As Dictionary(Of String, Integer)

    ''' <summary>
    ''' Fills TheDateType from a format string such as DD/MM/YYYY. A format with no delimiter keeps
    ''' character positions, while a delimited format keeps the field numbers 1 to 3. An empty
    ''' format or TODAY is accepted without any positions being set.
    ''' </summary>
    Public Sub DefineDateFormat(ByRef TheDateFormat As String, ByRef TheDateType As Type_ImportDate, ByRef TheRecentYears As Boolean)

        '*************************
        'This routine looks at the requested date format and set the different options - tests for validity
        '*************************

        Dim TempString As String
        Dim SlashPos As Integer
        Dim DashPos As Integer
        Dim DotPos As Integer
        Dim BlankPos As Integer
        Dim Pos1 As Integer
        Dim Pos2 As Integer

        ' Resets the record first, so fields that are never assigned below (for example HasCentury
        ' in the delimited branch) keep their initial values.
        InitializeDateField(TheDateType)

        ' An empty format counts as valid because there is simply no date column to import.
        If TheDateFormat = "" Then
            'no date format defined, no date to import
            TheDateType.ValidFormat = True
            Exit Sub
        End If

        TheDateType.DateFormat = TheDateFormat

        ' TODAY is matched without regard to case and needs no positions; all other parsing is
        ' skipped.
        If UCase(TheDateFormat) = "TODAY" Then
            TheDateType.ValidFormat = True
            Exit Sub
        End If

        TheDateType.DateFormat = TheDateFormat

        ' Upper-casing makes the D, M and Y searches below case-insensitive.
        TempString = Trim(UCase(TheDateType.DateFormat))

        TheDateType.RecentYears = TheRecentYears

        'Define Date Delimiter
        SlashPos = InStr(TempString, "/")
        ' InStr returns 0 when a character is absent, so the sum below is 0 only when none of the
        ' four delimiters appears.
        DashPos = InStr(TempString, "-")
        DotPos = InStr(TempString, ".")
        BlankPos = InStr(TempString, " ")
        If SlashPos + DashPos + DotPos + BlankPos = 0 Then
            TheDateType.DateDelimiter = ""

            ' Without a delimiter, these are the 1-based character offsets that DateFormatFix
            ' later passes to Mid. For YYYYMMDD the results are Y=1, M=5 and D=7.
            TheDateType.DayPosition = InStr(TempString, "D")
            TheDateType.MonthPosition = InStr(TempString, "M")
            TheDateType.YearPosition = InStr(TempString, "Y")
            If TheDateType.YearPosition > 0 Then
                ' HasCentury is true only when four Ys start at the year position, so YYMMDD reads
                ' a two-digit year.
                TheDateType.HasCentury = Mid(TempString, TheDateType.YearPosition, 4) = "YYYY"
            End If
        Else
            ' The later tests overwrite the earlier ones, so the priority is slash, then dash,
            ' then dot, then blank. DD-MM-YYYY HH:MM contains both a blank and a dash and gets the
            ' dash.
            If BlankPos Then TheDateType.DateDelimiter = " "
            If DotPos Then TheDateType.DateDelimiter = "."
            If DashPos Then TheDateType.DateDelimiter = "-"
            If SlashPos Then TheDateType.DateDelimiter = "/"

            'Create date adjustment position in dateformat
            Pos1 = InStr(TempString, TheDateType.DateDelimiter)
            ' Pos2 is the second delimiter. When there is only one delimiter, as in MM/YYYY, Pos2
            ' is set one past the end of the string so the second range covers the rest of it.
            Pos2 = InStr(Pos1 + 1, TempString, TheDateType.DateDelimiter)
            If Pos2 = 0 Then Pos2 = Len(TempString) + 1

            ' Each letter's first occurrence is placed in a field by comparing it with the
            ' delimiter positions. For DD/MM/YYYY, Pos1=3 and Pos2=6: D at 1 gives field 1, M at 4
            ' gives field 2, and Y at 7 gives field 3.
            Select Case InStr(TempString, "D")
                Case 1 To Pos1
                    TheDateType.DayPosition = 1
                Case Pos1 + 1 To Pos2 - 1
                    TheDateType.DayPosition = 2
                Case Is > Pos2
                    TheDateType.DayPosition = 3
            End Select
            Select Case InStr(TempString, "M")
                Case 1 To Pos1
                    TheDateType.MonthPosition = 1
                Case Pos1 + 1 To Pos2 - 1
                    TheDateType.MonthPosition = 2
                Case Is > Pos2
                    TheDateType.MonthPosition = 3
            End Select
            Select Case InStr(TempString, "Y")
                Case 1 To Pos1
                    TheDateType.YearPosition = 1
                Case Pos1 + 1 To Pos2 - 1
                    TheDateType.YearPosition = 2
                Case Is > Pos2
                    TheDateType.YearPosition = 3
            End Select
        End If


        ' Three layouts are accepted: day, month and year; month and year with no day; or year
        ' alone. Any other combination, such as a day with no month, is invalid.
        If TheDateType.DayPosition > 0 And TheDateType.MonthPosition > 0 And TheDateType.YearPosition > 0 Then
            TheDateType.ValidFormat = True
        ElseIf TheDateType.DayPosition = 0 And TheDateType.MonthPosition > 0 And TheDateType.YearPosition > 0 Then
            TheDateType.ValidFormat = True
        ElseIf TheDateType.DayPosition = 0 And TheDateType.MonthPosition = 0 And TheDateType.YearPosition > 0 Then
            TheDateType.ValidFormat = True
        Else
            TheDateType.ValidFormat = False
        End If

    End Sub

    ''' <summary>
    ''' Converts one import date using the record built by DefineDateFormat. It returns Nothing when
    ''' there is no value, when the format is invalid, or when the value cannot be parsed; a parse
    ''' failure also raises ConversionMessage.
    ''' </summary>
    Private Function DateFormatFix(ByRef LOCALDATE As String, ByRef ConfigFileFormat As Type_ImportDate) As Date

        '*********************
        'This routine tests the date field from the import file to see if it
        ' matches with the file format in the configuration file. The routine
        ' fixes date field issue such as missing separator or missing YYYY format.
        ' The routine returns a valid calnevio date or Null in cases where a valid
        ' date could not be formed.
        '*********************

        Dim InvalidField As Boolean
        Dim l_month As Integer
        Dim l_day As Integer
        Dim l_year As Integer
        Dim l_Date As Date
        Dim l_DateError As Boolean
        Dim l_DateDiffArray() As String
        Dim l_LocalDate As String
        Dim l_SplitDate() As String
        Dim l_IsJapaneseDate As Boolean

        Dim l_YearTemp As String
        Dim l_MonthTemp As String
        Dim l_DayTemp As String
        Dim l_ExtractMonthTemp As String

        Dim l_BlankPos As Integer
        Dim l_DelimitPos1 As Integer
        Dim l_DelimitPos2 As Integer
        Dim l_ErrorMessage As String

        ' Index 0 is unused; the field numbers 1 to 3 from DefineDateFormat index this array
        ' directly.
        ReDim l_SplitDate(3)

        On Error GoTo DateFormatFix_Error


        ' Empty values, the all-zero placeholder and UNSPECIFIED mean there is no date, and they
        ' return Nothing without raising any message.
        If String.IsNullOrEmpty(LOCALDATE) OrElse LOCALDATE = "00/00/00" OrElse UCase(LOCALDATE) = "UNSPECIFIED" Then
            'no date to be used in record
            Return Nothing
        End If

        If ConfigFileFormat.ValidFormat = False Then
            'no format defined cannot convert date
            Return Nothing
        End If

        l_LocalDate = LOCALDATE

        ReDim l_DateDiffArray(-1)

        l_IsJapaneseDate = False
        ' Era-prefixed dates are checked only when the configured country code is JPN and the
        ' value starts with one of the four letters.
        If g_BaclinkConfig.CountryCode = "JPN" Then
            'For Japanese date JITAIGEN AREA for GE or EP
            Select Case Left(l_LocalDate, 1)
                Case "M", "T", "S", "H"
                    l_IsJapaneseDate = True
            End Select
        End If

        If l_IsJapaneseDate Then
            If InStr(LOCALDATE, ".") > 0 Then
                'Format 9X.XX.XX
                Misc.ParseDelimitedLine(LOCALDATE, ".", False, 0, l_DateDiffArray, 0, True)
                ' The first piece still carries the era letter, so Mid(...,2) skips it before
                ' reading the year number.
                l_year = Val(Mid(l_DateDiffArray(1), 2))
                l_month = Val(l_DateDiffArray(2))
                l_day = Val(l_DateDiffArray(3))
            ElseIf InStr(LOCALDATE, "/") > 0 Then
                'Format 9X/XX/XX
                Misc.ParseDelimitedLine(LOCALDATE, "/", False, 0, l_DateDiffArray, 0, True)
                l_year = Val(Mid(l_DateDiffArray(1), 2))
                l_month = Val(l_DateDiffArray(2))
                l_day = Val(l_DateDiffArray(3))
            Else
                ' With no separator the layout is fixed: letter, two-digit year, two-digit month,
                ' two-digit day.
                l_year = Val(Mid(l_LocalDate, 2, 2))
                l_month = Val(Mid(l_LocalDate, 4, 2))
                l_day = Val(Mid(l_LocalDate, 6, 2))
            End If

            ' Each letter adds its own offset to the era year. For example, H with year digits 05
            ' gives 5 + 1988 = 1993, which the later year check accepts as a full year.
            Select Case Left(l_LocalDate, 1)
                Case "M"
                    l_year = l_year + 1867
                Case "T"
                    l_year = l_year + 1911
                Case "S"
                    l_year = l_year + 1925
                Case "H"
                    l_year = l_year + 1988
            End Select

        Else
            InvalidField = False

            ' With no delimiter, the character positions recorded by DefineDateFormat are read as
            ' two-character slices, and a missing day or month defaults to 1.
            If ConfigFileFormat.DateDelimiter = "" Then
                'No delimiter in date field, extract the characters based on the position in the configfileformat variable
                If ConfigFileFormat.DayPosition > 0 Then
                    l_day = Val(Mid(l_LocalDate, ConfigFileFormat.DayPosition, 2))
                Else
                    l_day = 1
                End If

                If ConfigFileFormat.MonthPosition > 0 Then
                    l_month = Val(Mid(l_LocalDate, ConfigFileFormat.MonthPosition, 2))
                Else
                    l_month = 1
                End If

                ' Val gives 0 for letters, so a zero month is tried as a three-letter English
                ' month name taken at the same position.
                If l_month = 0 Then
                    l_ExtractMonthTemp = Mid(l_LocalDate, ConfigFileFormat.MonthPosition, 3)
                    ConvertEnglishMonthNames(l_ExtractMonthTemp, l_month, l_LocalDate, l_Date)
                End If

                ' For a year-only format, the whole value goes through Val, so trailing text after
                ' the digits is ignored.
                If ConfigFileFormat.DayPosition = 0 And ConfigFileFormat.MonthPosition = 0 And ConfigFileFormat.YearPosition > 0 Then
                    l_year = Val(l_LocalDate)
                Else
                    ' HasCentury decides whether four or two characters are read at the year
                    ' position.
                    If ConfigFileFormat.HasCentury Then
                        If ConfigFileFormat.YearPosition > 0 Then
                            'there is a year
                            l_year = Val(Mid(l_LocalDate, ConfigFileFormat.YearPosition, 4))
                        End If
                    Else
                        If ConfigFileFormat.YearPosition > 0 Then
                            'there is a year
                            l_year = Val(Mid(l_LocalDate, ConfigFileFormat.YearPosition, 2))
                        End If
                    End If
                End If

            Else
                'there is a delimiter in the date field.
                If ConfigFileFormat.DateDelimiter = " " Then l_LocalDate = l_LocalDate.Replace("  ", " ")
                ' Clears any pieces left over from an earlier assignment before splitting again.
                ReDim l_SplitDate(3)

                If ConfigFileFormat.DayPosition > 0 Then
                    'grab day position first
                    l_DelimitPos1 = InStr(l_LocalDate, ConfigFileFormat.DateDelimiter)
                    l_DelimitPos2 = InStr(l_DelimitPos1 + 1, l_LocalDate, ConfigFileFormat.DateDelimiter)

                    ' Formats that include a day need two delimiters in the value; otherwise the
                    ' value is marked invalid and none of the fields are read.
                    If l_DelimitPos1 > 0 And l_DelimitPos2 > 0 Then
                        l_SplitDate(1) = Left(l_LocalDate, l_DelimitPos1 - 1)
                        l_SplitDate(2) = Mid(l_LocalDate, l_DelimitPos1 + 1, l_DelimitPos2 - l_DelimitPos1 - 1)
                        l_SplitDate(3) = Mid(l_LocalDate, l_DelimitPos2 + 1)
                    Else
                        InvalidField = True
                    End If
                Else
                    '(blood cultures may not use a day in the date string)
                    l_DelimitPos1 = InStr(l_LocalDate, ConfigFileFormat.DateDelimiter)

                    ' Formats without a day split only at the first delimiter into two pieces, so
                    ' MonthPosition and YearPosition must be 1 or 2 here.
                    If l_DelimitPos1 > 0 Then
                        l_SplitDate(1) = Left(l_LocalDate, l_DelimitPos1 - 1)
                        l_SplitDate(2) = Mid(l_LocalDate, l_DelimitPos1 + 1)
                    Else
                        InvalidField = True
                    End If
                End If

                If InvalidField = False Then
                    'Prepare data here
                    If ConfigFileFormat.DayPosition > 0 Then
                        ' Anything after the first blank in a piece, such as a trailing time, is
                        ' dropped before Val reads the number.
                        l_DayTemp = l_SplitDate(ConfigFileFormat.DayPosition)
                        l_BlankPos = InStr(l_DayTemp, " ")
                        If l_BlankPos Then
                            l_DayTemp = Left(l_DayTemp, l_BlankPos - 1)
                        End If
                        l_day = Val(l_DayTemp)
                    Else
                        l_day = 1
                    End If

                    If ConfigFileFormat.MonthPosition > 0 Then
                        l_MonthTemp = l_SplitDate(ConfigFileFormat.MonthPosition)
                        l_BlankPos = InStr(l_MonthTemp, " ")
                        If l_BlankPos Then
                            l_MonthTemp = Left(l_MonthTemp, l_BlankPos - 1)
                        End If
                        l_month = Val(l_MonthTemp)
                    Else
                        l_month = 1
                    End If

                    ' As in the undelimited branch, a non-numeric month piece is passed to
                    ' ConvertEnglishMonthNames.
                    If l_month = 0 Then
                        'Cannot find the month in the date, try to calculate
                        l_ExtractMonthTemp = l_SplitDate(ConfigFileFormat.MonthPosition)
                        ConvertEnglishMonthNames(l_ExtractMonthTemp, l_month, l_LocalDate, l_Date)
                    End If

                    ' The year piece is read even when YearPosition is 0, in which case it indexes
                    ' the unused slot 0.
                    l_YearTemp = l_SplitDate(ConfigFileFormat.YearPosition)
                    l_BlankPos = InStr(l_YearTemp, " ")
                    If l_BlankPos Then
                        l_YearTemp = Left(l_YearTemp, l_BlankPos - 1)
                    End If
                    l_year = Val(l_YearTemp)
                End If
            End If
        End If


        ' The range checks run before the zero defaults below, so a zero day or month alone passes
        ' but an all-zero value is rejected.
        If l_day < 0 OrElse l_day > 31 Then InvalidField = True
        If l_month < 0 OrElse l_month > 12 Then InvalidField = True
        If l_day = 0 And l_month = 0 And l_year = 0 Then InvalidField = True

        ' A zero day or month is replaced with 1 so that DateSerial gets a usable value.
        If l_day = 0 Then l_day = 1
        If l_month = 0 Then l_month = 1

        'test YY format and correct as required
        Select Case l_year
            ' Two-digit years are windowed. With RecentYears set, 0 to 69 always means 20xx.
            ' Without it, a value above the current year's last two digits becomes 19xx, so 45
            ' maps to 1945 while the current year is below 2045.
            Case 0 To 69
                '2000's
                If ConfigFileFormat.RecentYears Then
                    l_year = 2000 + l_year
                Else
                    If Year(Now) - 2000 < l_year Then
                        l_year = 1900 + l_year 'change to 20th century
                    Else
                        l_year = 2000 + l_year
                    End If
                End If
            Case 70 To 99
                '1900's
                l_year = 1900 + l_year
            ' Four-digit years in this range are kept unchanged; any other value, such as 150 or
            ' 2200, makes the date invalid.
            Case 1800 To 2100
                'year is present
            Case Else
                InvalidField = True
        End Select

        ' The rejection message joins the format, the raw value and the current specimen and
        ' patient numbers with tabs, then raises it through ConversionMessage.
        If InvalidField Then
            DateFormatFix = Nothing
            l_ErrorMessage = String.Join(vbTab, {TorroTec_Resources.Resources.InvalidDate & " (" & DatabaseHelper.NullSafeString(ConfigFileFormat.DateFormat) & ") = " & DatabaseHelper.NullSafeString(l_LocalDate),
                DynamicTranslator.DataField("Specimen number") & " = " & DatabaseHelper.NullSafeString(m_CurrentSpecimenNumber),
                DynamicTranslator.DataField("Identification number") & " = " & DatabaseHelper.NullSafeString(m_CurrentPatientNumber)})
            RaiseEvent ConversionMessage(l_ErrorMessage)

        Else
            'everything's okay amd date is valid
            If l_Date = Nothing Then
                ' l_Date is handed only to ConvertEnglishMonthNames. If it still holds the default
                ' value, the date is built from the parsed parts; otherwise l_Date is returned as
                ' it is.
                DateFormatFix = DateSerial(l_year, l_month, l_day)
            Else
                DateFormatFix = l_Date
            End If

        End If

        Exit Function

DateFormatFix_Error:
        ' Both branches mark the value invalid. Error 13 resumes at the statement after the
        ' failing one, so the date checks still run and report the value.
        Select Case Err.Number
            Case 13
                'Type MisMatch, Date Field is invalid - the error counter is activated in the Select case
                InvalidField = True
                Resume Next
            Case Else
                InvalidField = True
                ' Any other error goes to the system handler, whose output sets the cancel flag.
                ' The function then exits and returns its default value, Nothing.
                SystemErrorHandler(Err.Number, Err.Description, "DateFormatFix", MODULE_NAME, True, l_DateError)
                g_UserCancelConversion = l_DateError
        End Select

        Exit Function
        Resume

    End Function
End Module
End Namespace
