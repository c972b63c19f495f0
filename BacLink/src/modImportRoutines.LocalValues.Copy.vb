' Converts the raw values read for one import record into the target values for each configured
' field, writing results back into the shared g_BacLinkFields array. The work runs in a fixed
' order: clear the previous record's converted text and dates, apply configured fixed values, run
' dictionary lookups for organism, specimen type and location, parse the key dates, split a full
' name, then walk every remaining field. That order matters because the early steps leave values
' in locals (department, institution, ward type, specimen type number, organism group, parsed
' dates, name parts) that the final loop uses as fallbacks. Field positions come from
' g_FieldNumber, where a value of zero or less means the field is not configured.
Imports BacLink.MainModule
Imports TorroTec.CommonFields
Imports TorroTec.TorroTec_Resources
Imports TorroTec.BacLinkInputFileFormats
Imports TorroTec.DateFormatStrings
Imports System.Globalization
Imports TorroTec


Namespace BacLink
Partial Module modImportRoutines

#Region "ProcessLocalValues"

    ''' <summary>
    ''' Works on the global field array rather than returning a value. The ByRef l_CalnevioGram is
    ''' handed to the organism WhoMatching call, so the caller gets back whatever that lookup left
    ''' in it, and the same value is the fallback for the hidden OrganismType field near the end.
    ''' </summary>
    Private Sub ProcessLocalValues(ByRef l_CalnevioGram As String)
        ' this routine will determine if the given Local fields are 
        ' lookup fields.  If so, then the Local values for these fields
        ' will be used to search on the user's fixed dictionaries for
        ' a match.

        ' if match is found then the returned Calnevio code will replace
        ' the respective Local value, before the collection is done.

        ' Fields will go in here that are either

        ' 1. Fixed value 
        ' 2. Lookup fields
        ' 3. Date fields
        ' 4. Customized date fields
        ' 5. Combination of fields
        ' 6. Number fields (???)

        Dim l_FullName As String = String.Empty
        ' Name parts come from splitting the FullName field. They serve as fallbacks when the
        ' FirstName or LastName fields have no value of their own.
        Dim l_GivenFirst As String = String.Empty
        Dim l_GivenLast As String = String.Empty
        ' Holds years, then months or days, while the age text is built. It starts at zero for
        ' each call.
        Dim l_Age As Integer
        Dim i, j As Integer

        ' The first letter found in a free-text age, such as "m" in "6 months", which picks the
        ' age unit.
        Dim l_Period As String = String.Empty
        Dim l_X As String = String.Empty

        ' Set only in the Age branch of the final loop. The PatientType branch reads it, so it
        ' holds a derived value only if the Age field comes earlier in the array.
        Dim l_PatientType As String = String.Empty
        ' Ward type, department and institution are passed to the Location lookup and later fill
        ' the matching fields when those fields have no value of their own.
        Dim l_WardType As String = String.Empty
        Dim l_Department As String = String.Empty
        Dim l_Institution As String = String.Empty

        ' Passed to the SpecimenType lookup. Its text form fills the hidden SpecimenTypeNumeric
        ' field, with zero turned into empty text.
        Dim l_SpecimenTypeNumeric As Integer

        ' Dates parsed before the final loop so the age can be computed from birth and specimen
        ' dates. A failed parse leaves Date.MinValue, which the age code treats as missing.
        Dim l_DateOfBirth As Date
        Dim l_DateOfAdmission As Date
        Dim l_DateFinalized As Date

        ' Working text for the age result: plain years such as "34", or a number with a "d", "m"
        ' or "w" unit suffix.
        Dim l_Str6 As String = String.Empty
        Dim l_WardMatchFlag As Boolean

        Dim l_DateOfSpecimen As Date
        ' below are the field names and dictionary info entries.
        Dim l_WardDictionaryEntries() As DictionaryInfoEntry = New DictionaryInfoEntry() {}

        ' Passed to the Location lookup along with l_WardMatchFlag. Nothing else in this routine
        ' reads them.
        Dim l_WardFieldName As String = String.Empty

        ' The working value cut to the export field's dbLength. Most text fields take this value.
        Dim l_WhoMatchingStr As String = String.Empty
        Dim l_OrganismTests As String = String.Empty
        Dim l_Message As String = String.Empty

        ' reset all temp imported values to zero
        For i = 1 To g_BacLinkFields.Length - 1
            ' Clearing per-record outputs here keeps a field that is skipped below from carrying
            ' the previous record's converted value. Index 0 is never visited.
            With g_BacLinkFields(i)
                .ImportField.CurrentCalnevioText = ""
                .ImportField.CurrentCalnevioDate = Date.MinValue
            End With
        Next

        ' in this for loop, we will search through the xml and look for the fixed values
        ' from the xml file and put the values in the g_testarray().importfield_field
        For i = 1 To g_BacLinkFields.Length - 1
            ' skip the test method for now
            If i <> g_FieldNumber.TestMethod Then
                With g_BacLinkFields(i)
                    ' A configured fixed value replaces whatever was read from the file, so every
                    ' record gets the same trimmed constant for that field.
                    If Not String.IsNullOrEmpty(.ImportField.LocalFixedValue) Then
                        If Not .ImportField.LocalFixedValue Is Nothing Then
                            g_BacLinkFields(i).ImportField.CurrentLocalValue = .ImportField.LocalFixedValue.Trim()
                        End If
                    End If
                End With
            End If
        Next

        With g_FieldNumber
            ' Kept in module fields so the age warning message can name the record involved.
            m_CurrentSpecimenNumber = g_BacLinkFields(.SpecimenNumber).ImportField.CurrentLocalValue
            m_CurrentPatientNumber = g_BacLinkFields(.PatientNumber).ImportField.CurrentLocalValue

            ' The organism lookup stores its result as converted text and leaves the local value
            ' as read. The same call returns the organism's extra test results as a
            ' comma-separated list in l_OrganismTests.
            If .Organism > 0 Then
                ' The steps below read l_OrganismTests, and the OrganismType fallback reads
                ' l_CalnevioGram, as the organism-related results of this lookup.
                g_BacLinkFields(.Organism).ImportField.CurrentCalnevioText = _
                    WhoMatching(g_BacLinkFields(.Organism).ImportField.CurrentLocalValue, _
                                m_OrganismDictionaryEntries, m_MasterOrganismDictionaryEntries, _
                                l_CalnevioGram, .Organism, "", "", "", "", False, _
                                l_OrganismTests, "", True)

                ' ParseDelimitedLine fills arr from the comma-separated list. The loop below reads
                ' arr from index 1 upward.
                Dim arr As String() = New String(0) {}
                Dim strPos As Integer = 0
                TorroTec.Misc.ParseDelimitedLine(l_OrganismTests, ",", False, strPos, arr, 0, True)

                For i = 1 To UBound(arr)
                    ' Each entry is expected in the form Name(result). An entry with no "(" is
                    ' ignored.
                    Dim intPOS As Integer = InStr(arr(i), "(")
                    If intPOS > 0 Then

                        Dim l_Test As String
                        Dim l_Result As String

                        l_Test = Left(arr(i), intPOS - 1)
                        ' Only the single character after "(" is used. "X(+)" gives "+", "X(-)"
                        ' gives "-", and anything else, such as "X(r)", gives empty text.
                        l_Result = Mid(arr(i), intPOS + 1, 1)

                        If l_Result <> "+" AndAlso l_Result <> "-" Then l_Result = ""

                        ' The test name is matched against the Microbiology constants. A matching
                        ' entry sets that field's local value, which the final loop then converts
                        ' like any other input. Names that match no case are dropped.
                        Select Case l_Test

                            Case CommonFields.Microbiology.MRSA
                                g_BacLinkFields(.MRSA).ImportField.CurrentLocalValue = l_Result

                            Case CommonFields.Microbiology.VRE
                                g_BacLinkFields(.VRE).ImportField.CurrentLocalValue = l_Result

                            Case CommonFields.Microbiology.BetaLactamase
                                g_BacLinkFields(.BetaLactamase).ImportField.CurrentLocalValue = l_Result

                            Case CommonFields.Microbiology.ESBL
                                g_BacLinkFields(.ESBL).ImportField.CurrentLocalValue = l_Result

                            Case CommonFields.Microbiology.InducibleClindamycinResistance
                                g_BacLinkFields(.InducibleClindamycin).ImportField.CurrentLocalValue = l_Result

                            Case CommonFields.Microbiology.CarbapenemResistance
                                g_BacLinkFields(.Carbapenemase).ImportField.CurrentLocalValue = l_Result

                            Case CommonFields.Microbiology.BLNAR
                                g_BacLinkFields(.BLNAR).ImportField.CurrentLocalValue = l_Result

                            Case CommonFields.Microbiology.AmpC
                                g_BacLinkFields(.AmpC).ImportField.CurrentLocalValue = l_Result

                        End Select
                    End If
                Next
            End If

            If .OrganismOriginal > 0 Then
                ' When no separate original value was read, the raw organism text is copied
                ' across. The lookup above changed only the converted text, so this copy is the
                ' untranslated input.
                If g_BacLinkFields(.OrganismOriginal).ImportField.CurrentLocalValue = "" Then g_BacLinkFields(.OrganismOriginal).ImportField.CurrentLocalValue = g_BacLinkFields(.Organism).ImportField.CurrentLocalValue
            End If

            ' added Specimen Type
            If .SpecimenType > 0 Then
                ' The lookup also passes back a numeric specimen type in l_SpecimenTypeNumeric,
                ' which the final loop uses for SpecimenTypeNumeric.
                g_BacLinkFields(.SpecimenType).ImportField.CurrentCalnevioText = _
                    WhoMatching(g_BacLinkFields(.SpecimenType).ImportField.CurrentLocalValue, _
                                m_SpecimenDictionaryEntries, m_MasterSpecimenDictionaryEntries, _
                                l_SpecimenTypeNumeric, .SpecimenType, "", "", "", "", _
                                False, "", "", True)
            End If

            If .SpecimenTypeOriginal > 0 Then
                ' Same rule as for the organism: keep the raw specimen text as the original when
                ' none was supplied.
                If g_BacLinkFields(.SpecimenTypeOriginal).ImportField.CurrentLocalValue = "" Then g_BacLinkFields(.SpecimenTypeOriginal).ImportField.CurrentLocalValue = g_BacLinkFields(.SpecimenType).ImportField.CurrentLocalValue
            End If

            If .Location > 0 Then
                ' The ward lookup also passes department, institution, ward type, field name and a
                ' match flag through its extra arguments. The department, institution and ward
                ' type become fallbacks in the final loop.
                g_BacLinkFields(.Location).ImportField.CurrentCalnevioText = _
                    WhoMatching(g_BacLinkFields(.Location).ImportField.CurrentLocalValue, _
                                m_WardDictionaryEntries, l_WardDictionaryEntries, l_Department, .Location, _
                                "", l_Institution, l_WardType, l_WardFieldName, l_WardMatchFlag, "", "", True)

            End If

            If .SpecimenDate > 0 Then
                ' dBASE files store dates as fixed eight-digit year-month-day text and are parsed
                ' exactly. If the text does not fit, TryParseExact sets the output to
                ' Date.MinValue. Other formats go through DateFormatFix using the pattern
                ' configured on the field.
                If g_BaclinkConfig.ImportFile.FileFormat = dBASE Then
                    ' Changed all dates to DateTime format
                    Date.TryParseExact(g_BacLinkFields(.SpecimenDate).ImportField.CurrentLocalValue, "yyyyMMdd", Nothing, DateTimeStyles.None, l_DateOfSpecimen)
                Else

                    l_DateOfSpecimen = DateFormatFix(g_BacLinkFields(.SpecimenDate).ImportField.CurrentLocalValue, _
                                                     g_BacLinkFields(.SpecimenDate).ImportField.DateField)
                End If

                ' The final loop parses this field again from its working value. The local copy
                ' kept here is what the age calculation uses.
                g_BacLinkFields(.SpecimenDate).ImportField.CurrentCalnevioDate = l_DateOfSpecimen
            End If

            If .DateOfBirth > 0 Then

                ' Same dBASE versus configured-pattern rule as the specimen date. The result is
                ' kept for the age calculation.
                If g_BaclinkConfig.ImportFile.FileFormat = dBASE Then
                    Date.TryParseExact(g_BacLinkFields(.DateOfBirth).ImportField.CurrentLocalValue, _
                                       "yyyyMMdd", Nothing, _
                                       DateTimeStyles.None, l_DateOfBirth)
                Else
                    l_DateOfBirth = DateFormatFix(g_BacLinkFields(.DateOfBirth).ImportField.CurrentLocalValue, _
                                                  g_BacLinkFields(.DateOfBirth).ImportField.DateField)

                End If

                g_BacLinkFields(.DateOfBirth).ImportField.CurrentCalnevioDate = l_DateOfBirth
            End If

            If .DateAdmission > 0 Then
                ' Admission date follows the same parsing rule. Its local copy is not used again
                ' in this routine.
                If g_BaclinkConfig.ImportFile.FileFormat = dBASE Then
                    Date.TryParseExact(g_BacLinkFields(.DateAdmission).ImportField.CurrentLocalValue, _
                                       "yyyyMMdd", Nothing, _
                                       DateTimeStyles.None, l_DateOfAdmission)
                Else
                    l_DateOfAdmission = DateFormatFix(g_BacLinkFields(.DateAdmission).ImportField.CurrentLocalValue, _
                                                      g_BacLinkFields(.DateAdmission).ImportField.DateField)

                End If

                g_BacLinkFields(.DateAdmission).ImportField.CurrentCalnevioDate = l_DateOfAdmission
            End If

            If .DateFinalized > 0 Then
                ' Date finalized uses the same parsing rule as the other dates.
                If g_BaclinkConfig.ImportFile.FileFormat = dBASE Then
                    Date.TryParseExact(g_BacLinkFields(.DateFinalized).ImportField.CurrentLocalValue, _
                                       "yyyyMMdd", Nothing, _
                                       DateTimeStyles.None, l_DateFinalized)
                Else
                    l_DateFinalized = DateFormatFix(g_BacLinkFields(.DateFinalized).ImportField.CurrentLocalValue, _
                                                    g_BacLinkFields(.DateFinalized).ImportField.DateField)

                End If

                g_BacLinkFields(.DateFinalized).ImportField.CurrentCalnevioDate = l_DateFinalized
            End If

            If .FullName > 0 Then
                ' Splits the full name into first and last parts for fallback use.
                l_FullName = g_BacLinkFields(g_FieldNumber.FullName).ImportField.CurrentLocalValue

                If l_FullName <> "" Then
                    Dim l_CommaPos As Integer = InStr(l_FullName, ",")
                    Dim l_SpacePos As Integer = InStr(l_FullName, " ")

                    ' InStr returns 0 when the character is absent, so a nonzero position counts
                    ' as True. A comma means "Last, First": "Smith, John" gives first "John" and
                    ' last "Smith".
                    If l_CommaPos Then
                        l_GivenFirst = Trim(Mid(l_FullName, l_CommaPos + 1))
                        l_GivenLast = Trim(Left(l_FullName, l_CommaPos - 1))
                    Else
                        ' Without a comma, the first space splits "First Rest": "Mary Ann Lee"
                        ' gives first "Mary" and last "Ann Lee". With no space, the whole text
                        ' becomes the last name.
                        If l_SpacePos Then
                            l_GivenFirst = Trim(Left(l_FullName, l_SpacePos - 1))
                            l_GivenLast = Trim(Mid(l_FullName, l_SpacePos + 1))
                        Else
                            l_GivenFirst = ""
                            l_GivenLast = l_FullName
                        End If

                    End If
                End If

                ' Both parts are cut to the export lengths of the FirstName and LastName fields so
                ' the fallbacks fit those columns.
                l_GivenFirst = Trim(Left(l_GivenFirst, g_BacLinkFields(g_FieldNumber.FirstName).ExportField.dbLength))
                l_GivenLast = Trim(Left(l_GivenLast, g_BacLinkFields(g_FieldNumber.LastName).ExportField.dbLength))
            End If

            ' 
            ' Search on all the rest of the dictionaries that are not
            ' organism, location, specimen type
            ' For now, we will keep the checking for dates, sex, origin, beta, VRE, ESBL, MRSA
            For i = 1 To g_BacLinkFields.Length - 1
                ' skip the test method for now
                If Not (i = g_FieldNumber.TestMethod OrElse i = g_FieldNumber.Organism OrElse i = g_FieldNumber.SpecimenType OrElse i = g_FieldNumber.Location) Then
                    With g_BacLinkFields(i)
                        ' Fields whose dictionary list type is TABLE or FILE get a lookup. All
                        ' others use the trimmed raw text. From here on, l_FullName holds the
                        ' current field's working value, not the patient name.
                        Select Case .ExportField.CodeDictionary.DictListType
                            Case "TABLE", "FILE"
                                l_FullName = WhoMatching(.ImportField.CurrentLocalValue, _
                                                         l_WardDictionaryEntries, _
                                                         l_WardDictionaryEntries, _
                                                         "", i, "", "", "", "", False, _
                                                         "", "", True)

                            Case Else

                                l_FullName = Trim(.ImportField.CurrentLocalValue)
                        End Select

                        ' This truncated value is the default result for most text fields.
                        l_WhoMatchingStr = Trim(Left(l_FullName, .ExportField.dbLength))

                        Select Case .ExportField.dbType
                            Case "DATE"
                                Select Case .ExportField.dbName
                                    ' The data-entry date is always the day of import, whatever
                                    ' the file contains.
                                    Case CommonFields.Hidden.DateOfDataEntry
                                        ' automatically populate this date
                                        .ImportField.CurrentCalnevioDate = Today

                                    Case Else
                                        ' Any other date field uses the dBASE or
                                        ' configured-pattern rule on its working value.
                                        If g_BaclinkConfig.ImportFile.FileFormat = dBASE Then
                                            Date.TryParseExact(l_FullName, _
                                                               "yyyyMMdd", Nothing, _
                                                               DateTimeStyles.None, .ImportField.CurrentCalnevioDate)
                                        Else
                                            .ImportField.CurrentCalnevioDate = DateFormatFix(l_FullName, _
                                                                                           .ImportField.DateField)
                                        End If
                                End Select

                            Case "BOOLEAN"
                                ' Only "true", in any letter case, gives True. Any other text,
                                ' including empty text, gives False.
                                .ImportField.CurrentCalnevioBoolean = (UCase(l_FullName) = "TRUE")

                            Case Else
                                Select Case .ExportField.dbName
                                    ' These fields take the working value as it stands, cut to the
                                    ' export length.
                                    Case CommonFields.Hidden.Country_A, CommonFields.Hidden.Laboratory, CommonFields.Other.Comment
                                        ' because we might want them entirely here.
                                        ' this is important for the laboratory as the dictionaries are fixed 
                                        ' during the run of an import or even patient report

                                        .ImportField.CurrentCalnevioText = l_WhoMatchingStr

                                    ' Identifiers are stored directly from the working value, cut
                                    ' to the export length.
                                    Case CommonFields.Origin.PatientID, CommonFields.Specimen.SpecimenNumber
                                        ' allow them to be entered directly whether in the dictionary or not 

                                        .ImportField.CurrentCalnevioText = Trim(Left(l_FullName, .ExportField.dbLength))

                                    Case CommonFields.Origin.FullName
                                        .ImportField.CurrentCalnevioText = l_WhoMatchingStr

                                    ' The fields from here down to PatientType share one rule: use
                                    ' the field's own value if it is not empty, otherwise use the
                                    ' value derived earlier in this routine.
                                    Case CommonFields.Origin.LastName
                                        If l_WhoMatchingStr <> "" Then
                                            .ImportField.CurrentCalnevioText = l_WhoMatchingStr
                                        Else
                                            .ImportField.CurrentCalnevioText = l_GivenLast
                                        End If

                                    Case CommonFields.Origin.FirstName
                                        If l_WhoMatchingStr <> "" Then
                                            .ImportField.CurrentCalnevioText = l_WhoMatchingStr
                                        Else
                                            .ImportField.CurrentCalnevioText = l_GivenFirst
                                        End If

                                    Case CommonFields.Location.Department
                                        If l_WhoMatchingStr <> "" Then
                                            .ImportField.CurrentCalnevioText = l_WhoMatchingStr
                                        Else
                                            .ImportField.CurrentCalnevioText = l_Department
                                        End If

                                    Case CommonFields.Location.Institution
                                        If l_WhoMatchingStr <> "" Then
                                            .ImportField.CurrentCalnevioText = l_WhoMatchingStr
                                        Else
                                            .ImportField.CurrentCalnevioText = l_Institution
                                        End If

                                    Case CommonFields.Location.WardType
                                        If l_WhoMatchingStr <> "" Then
                                            .ImportField.CurrentCalnevioText = l_WhoMatchingStr
                                        Else
                                            .ImportField.CurrentCalnevioText = l_WardType
                                        End If

                                    Case CommonFields.Hidden.SpecimenTypeNumeric
                                        If l_WhoMatchingStr <> "" Then
                                            .ImportField.CurrentCalnevioText = l_WhoMatchingStr
                                        Else
                                            ' CStr of an unset specimen type number gives "0". The
                                            ' comparison below turns that into empty text, so no
                                            ' zero is stored.
                                            .ImportField.CurrentCalnevioText = CStr(l_SpecimenTypeNumeric)

                                            If .ImportField.CurrentCalnevioText = 0 Then
                                                .ImportField.CurrentCalnevioText = ""
                                            End If
                                        End If

                                    Case CommonFields.Hidden.OrganismType
                                        If l_WhoMatchingStr <> "" Then
                                            .ImportField.CurrentCalnevioText = l_WhoMatchingStr
                                        Else
                                            ' Falls back to whatever the organism lookup left in
                                            ' l_CalnevioGram.
                                            .ImportField.CurrentCalnevioText = l_CalnevioGram
                                        End If

                                    Case CommonFields.Origin.PatientType
                                        If l_WhoMatchingStr <> "" Then
                                            .ImportField.CurrentCalnevioText = l_WhoMatchingStr
                                        Else
                                            ' Falls back to the type derived in the Age branch.
                                            ' That works only if the Age field was processed
                                            ' earlier in this loop.
                                            .ImportField.CurrentCalnevioText = l_PatientType
                                        End If

                                    Case CommonFields.Origin.Age
                                        ' Starts empty so that any case below that does not set an
                                        ' age leaves the Age field empty.
                                        l_Str6 = String.Empty

                                        ' The age comes from dates only when both date fields are
                                        ' configured and both parsed. Otherwise the field's own
                                        ' text is interpreted below.
                                        If g_FieldNumber.DateOfBirth > 0 AndAlso g_FieldNumber.SpecimenDate > 0 AndAlso l_DateOfBirth <> Date.MinValue AndAlso l_DateOfSpecimen <> Date.MinValue Then
                                            If l_DateOfBirth > l_DateOfSpecimen Then
                                                l_Message = Resources.TheSpecimenDatePrecedesTheDateOfBirth & " " & Resources.DateOfBirth & " = " & l_DateOfBirth.ToString(ThreeLetterMonth) & _
                                                            ", " & Resources.SpecimenDate & " = " & l_DateOfSpecimen.ToString(ThreeLetterMonth) & ", " & Resources.SpecimenNumber & " = " & m_CurrentSpecimenNumber & _
                                                            ", " & Resources.IdentificationNumber & " = " & m_CurrentPatientNumber
                                                ' The warning is raised and processing continues.
                                                ' The reversed dates give a negative age, so l_Str6
                                                ' stays empty.
                                                RaiseEvent ConversionMessage(l_Message)
                                                l_Str6 = ""
                                            End If

                                            ' get the age from the given subtraction millenium
                                            l_Age = DateDiff(DateInterval.Year, l_DateOfBirth, l_DateOfSpecimen)

                                            ' DateDiff counts calendar-year boundaries, so one
                                            ' year is taken off if the birthday has not yet come
                                            ' in the specimen year. Example: born day 10 of month
                                            ' 6, specimen on day 5 of month 3 thirty years later:
                                            ' DateDiff gives 30, the specimen falls before this
                                            ' year's birthday, and the age becomes 29.
                                            If l_DateOfSpecimen < DateSerial(Year(l_DateOfSpecimen), Month(l_DateOfBirth), Day(l_DateOfBirth)) Then l_Age = l_Age - 1

                                            Select Case l_Age
                                                Case Is < 0
                                                    l_Str6 = ""
                                                Case 0
                                                    ' Under one year the age is counted in months, with
                                                    ' the same anniversary adjustment on the day of the
                                                    ' month. Example: born on the 20th, specimen two
                                                    ' months later on the 10th: DateDiff gives 2, the
                                                    ' 10th is before the 20th, so the result is 1 and
                                                    ' the text is "1m".
                                                    l_Age = DateDiff(DateInterval.Month, l_DateOfBirth, l_DateOfSpecimen)
                                                    ' can check only for the last day, but ok
                                                    If l_DateOfSpecimen < DateSerial(Year(l_DateOfSpecimen), Month(l_DateOfSpecimen), Day(l_DateOfBirth)) Then l_Age = l_Age - 1

                                                    If l_Age = 0 Then
                                                        ' Under one month the exact day count is used,
                                                        ' giving text such as "12d".
                                                        l_Age = DateDiff(DateInterval.Day, l_DateOfBirth, l_DateOfSpecimen)
                                                        l_Str6 = CStr(l_Age) & "d"
                                                    Else
                                                        l_Str6 = CStr(l_Age) & "m"
                                                    End If

                                                Case Is > 0
                                                    l_Str6 = CStr(l_Age)
                                            End Select

                                            If String.IsNullOrEmpty(l_Str6) Then
                                                l_PatientType = String.Empty
                                            Else
                                                ' The unit suffix picks the patient type: days mean
                                                ' newborn, months above zero mean pediatric, "0m"
                                                ' means newborn, "w" gives no type, and plain years
                                                ' from 0 to 18 mean pediatric with anything above
                                                ' that adult.
                                                Select Case Right(l_Str6, 1)
                                                    Case "d"
                                                        l_PatientType = PatientTypes.Newborn.Code

                                                    Case "m"
                                                        If Val(l_Str6) > 0 Then
                                                            l_PatientType = PatientTypes.Pediatric.Code
                                                        Else
                                                            l_PatientType = PatientTypes.Newborn.Code
                                                        End If

                                                    Case "w"
                                                        l_PatientType = String.Empty

                                                    Case Else
                                                        Select Case Val(l_Str6)
                                                            Case 0 To 18
                                                                l_PatientType = PatientTypes.Pediatric.Code
                                                            Case Else
                                                                l_PatientType = PatientTypes.Adult.Code
                                                        End Select
                                                End Select
                                            End If

                                        Else
                                            If Not String.IsNullOrEmpty(l_FullName) Then
                                                ' Accepts numbers with either decimal separator, or
                                                ' text that starts with a digit, such as "6 months".
                                                ' Val reads only the leading number, so "6 months"
                                                ' gives 6 and "3,5" gives 3.
                                                If IsNumeric(l_FullName.Replace(",", ".")) OrElse IsNumeric(l_FullName.Replace(".", ",")) OrElse IsNumeric(Left(l_FullName, 1)) Then
                                                    ' then it's numeric and we will convert the Age to days or months.
                                                    If Val(l_FullName) <= 130 Then l_Age = CInt(Val(l_FullName))

                                                    ' starting the search for the alphabetic characters
                                                    l_Period = String.Empty

                                                    ' Stops at the first letter, so "2 weeks" gives "w"
                                                    ' and "18m" gives "m".
                                                    For j = 1 To Len(l_FullName)
                                                        l_X = Mid(l_FullName, j, 1)

                                                        Select Case LCase(l_X)
                                                            Case "a" To "z"
                                                                l_Period = LCase(l_X)
                                                                Exit For
                                                        End Select
                                                    Next

                                                    ' Keeps each unit inside a plausible range. Example:
                                                    ' "18 months" falls in 13 to 23 and is stored as
                                                    ' "1", meaning one year. "40 days" exceeds 31 and
                                                    ' leaves the age empty. A number with no unit is
                                                    ' kept as years when it is below 150. In this branch
                                                    ' l_PatientType is not changed.
                                                    Select Case l_Period
                                                        Case "d"
                                                            If l_Age <= 31 Then l_Str6 = CStr(l_Age) & "d"
                                                        Case "m"
                                                            Select Case l_Age
                                                                Case 0 To 12
                                                                    l_Str6 = CStr(l_Age) & "m"
                                                                Case 13 To 23
                                                                    l_Str6 = "1"
                                                                Case Else
                                                                    l_Str6 = String.Empty
                                                            End Select
                                                        Case "w", "s"
                                                            If l_Age <= 52 Then l_Str6 = CStr(l_Age) & "w"
                                                        Case Else
                                                            If l_Age >= 0 AndAlso l_Age < 150 Then l_Str6 = CStr(l_Age)
                                                    End Select
                                                Else
                                                    l_Str6 = String.Empty
                                                End If
                                            End If
                                        End If

                                        ' Stores the age text, which is empty when no age could be
                                        ' worked out.
                                        .ImportField.CurrentCalnevioText = l_Str6

                                    ' These fields were converted before this loop. This case
                                    ' keeps the default branch from overwriting their results.
                                    Case CommonFields.Microbiology.Organism, _
                                         CommonFields.Specimen.SpecimenType, _
                                         CommonFields.Location.Ward
                                        ' already done so skip
                                    Case CommonFields.Origin.Sex, _
                                         CommonFields.Hidden.Origin, _
                                         CommonFields.Microbiology.BetaLactamase, _
                                         CommonFields.Microbiology.ESBL, _
                                         CommonFields.Microbiology.InducibleClindamycinResistance, _
                                         CommonFields.Microbiology.MRSA, _
                                         CommonFields.Microbiology.VRE, _
                                         CommonFields.Microbiology.MrsaScreeningTest, _
                                         CommonFields.Microbiology.BLNAR, _
                                         CommonFields.Microbiology.CarbapenemResistance, _
                                         CommonFields.Microbiology.AmpC
                                        ' Coded fields are matched once more against their
                                        ' dictionaries, using the working value. For TABLE or FILE
                                        ' fields that working value is already a lookup result.
                                        .ImportField.CurrentCalnevioText = WhoMatching(l_FullName, l_WardDictionaryEntries, l_WardDictionaryEntries, _
                                                                                     "", i, "", "", "", "", False, _
                                                                                     "", "", True)

                                    Case Else ' allow field to be whatever is in the dictionary
                                        ' Any other text field takes its working value, cut to the
                                        ' export length.
                                        .ImportField.CurrentCalnevioText = l_WhoMatchingStr

                                End Select

                        End Select

                    End With
                End If
            Next
        End With
    End Sub

#End Region

End Module
End Namespace
