' Translates one local code from an imported record into the output code for a single field. It
' picks a method by field: dictionary matching for ward, specimen type, antibiotic and organism;
' configured code lists for sex, resistance-marker and test-method fields; a fixed value for
' origin; and per-field code dictionaries for the rest. Alongside the returned code it resets and
' fills ByRef outputs such as antibiotic name, institution code and location type, and it can
' rewrite the field number for antibiotic calls. With tracking on, codes left unmatched are
' counted in four module-level jagged arrays indexed by field number, and a NewCode event is
' raised. Errors go to an On Error handler that treats error 5 as no match.
Imports TorroTec

Namespace BacLink
Partial Module modImportRoutines

    ''' <summary>
    ''' Returns the output code for TheLocalCode, and an empty string for blank or ignored codes.
    ''' The caller passes either a field index in TheFieldNumber, or zero plus
    ''' TheAntibioticFieldName for antibiotic data. TheLocalCode is ByVal, so trimming it below does
    ''' not reach the caller.
    ''' </summary>
    Private Function WhoMatching(ByVal TheLocalCode As String, ByRef TheDictionaryCodes() As DictionaryInfoEntry, ByRef TheMasterDictionaryCodes() As DictionaryInfoEntry, ByRef TheAdditionalInfo As String, ByRef TheFieldNumber As Integer, ByRef TheAntibioticFieldName As String, _
                                  ByRef TheInstitutionCode As String, ByRef TheLocationType As String, ByRef TheNhsnLocationCode As String, ByRef TheNhsnLocationSave As Boolean, ByRef TheOrganismFlag As String, ByRef TheAntibioticName As String, ByRef TheTrackNewCodes As Boolean) As String

        ' Set only when an unmatched code is already in the tracked list for its field, so that no
        ' second entry is appended for it.
        Dim CodeFound As Boolean = False
        ' Stays at its default False unless a branch below sets it. False at the end means the
        ' code is treated as new and, with tracking on, recorded.
        Dim MatchInDictionary As Boolean
        Dim FormattedCode As String
        Dim WhoCodeNull As Object
        ' Holds the export field name for normal fields, or the antibiotic field name for
        ' antibiotic calls. It selects the matching branch and is passed to NewCode.
        Dim MasterCodeString As String = String.Empty
        Dim iLoop As Integer

        WhoMatching = String.Empty

        'TheAntibioticFieldName is populated if the function is being called from the Antibiotic bin; if not, this value will be empty
        'TheFieldNumber is populated in all contexts, but is zero for antibiotic results
        On Error GoTo ErrHandler
        ' With neither a field number nor an antibiotic field name there is nothing to match
        ' against, so the function returns before any output is reset or any code is tracked.
        If TheFieldNumber = 0 AndAlso String.IsNullOrEmpty(TheAntibioticFieldName) Then
            WhoMatching = String.Empty
            Exit Function
        End If

        ' The list and dictionary comparisons below use this trimmed value, so " M " matches a
        ' configured "M". Only MatchDictionary receives FormattedCode.
        TheLocalCode = Trim(TheLocalCode)

        If TheFieldNumber > 0 Then
            ' Only positive field numbers index g_BacLinkFields here. The organism flag for
            ' FormatCode is therefore computed before antibiotic calls fill MasterCodeString.
            MasterCodeString = (g_BacLinkFields(TheFieldNumber).ExportField.dbName)
        End If
        FormattedCode = CodeLookup.FormatCode(TheLocalCode, (MasterCodeString = CommonFields.Microbiology.Organism))

        ' Reset before matching so that values from a previous call are not handed back when this
        ' call matches nothing.
        TheAntibioticName = String.Empty
        TheInstitutionCode = String.Empty
        TheLocationType = String.Empty

        ' A blank formatted code counts as matched with an empty result, which keeps it out of the
        ' unmatched-code tracking.
        If String.IsNullOrEmpty(FormattedCode) Then
            WhoMatching = String.Empty
            MatchInDictionary = True
        ElseIf Asc(FormattedCode) = 0 Then
            WhoMatching = String.Empty
            MatchInDictionary = True
        Else
            ' Antibiotic calls arrive with field number zero and are given the two slots just past
            ' the end of g_BacLinkFields. With UBound 40, an antibiotic code uses slot 41 and an
            ' antibiotic result uses 42, so the unmatched-code arrays must reach
            ' UBound(g_BacLinkFields) + 2. TheFieldNumber is ByRef, so the caller sees the new
            ' value.
            If TheFieldNumber <= 0 Then
                MasterCodeString = TheAntibioticFieldName

                Select Case TheAntibioticFieldName
                    Case "ANTIBIOTIC"
                        TheFieldNumber = UBound(g_BacLinkFields) + 1
                    Case "ANTIBIOTIC RESULT"
                        TheFieldNumber = UBound(g_BacLinkFields) + 2
                End Select
            End If
            Select Case MasterCodeString
                Case CommonFields.Location.Ward, CommonFields.Specimen.SpecimenType, "ANTIBIOTIC", CommonFields.Microbiology.Organism
                    ' Dictionary-backed fields go through MatchDictionary with the formatted code.
                    ' The result, the match flag and the descriptive outputs are all handed to it
                    ' rather than set here.
                    MatchDictionary(FormattedCode, WhoMatching, TheDictionaryCodes, TheMasterDictionaryCodes, TheAdditionalInfo, TheOrganismFlag, TheNhsnLocationSave, TheNhsnLocationCode, TheLocationType, TheInstitutionCode, TheAntibioticName, MasterCodeString, MatchInDictionary)
                ' Codes are tried against the male, female, other, unknown and ignored lists in
                ' that order, and the first hit wins, so a code configured in two lists takes the
                ' earlier result. If all five config strings are empty, no list is checked and the
                ' code stays unmatched.
                Case CommonFields.Origin.Sex
                    MatchInDictionary = False
                    With g_BaclinkConfig
                        If Not String.IsNullOrEmpty(.MaleCodes) OrElse _
                            Not String.IsNullOrEmpty(.FemaleCodes) OrElse _
                            Not String.IsNullOrEmpty(.OtherSexCodes) OrElse _
                            Not String.IsNullOrEmpty(.UnknownSexCodes) OrElse
                            Not String.IsNullOrEmpty(.IgnoredSexCodes) Then

                            ' Loops start at index 1, so element 0 of each code array is never
                            ' compared. The comparison ignores case under the invariant culture,
                            ' so a local "M" matches a listed "m".
                            For iLoop = 1 To UBound(m_MALECODES)
                                If StringComparer.InvariantCultureIgnoreCase.Equals(TheLocalCode, m_MALECODES(iLoop)) Then
                                    WhoMatching = "m"
                                    MatchInDictionary = True
                                    Exit For
                                End If
                            Next
                            If Not MatchInDictionary Then
                                For iLoop = 1 To UBound(m_FEMALECODES)
                                    If StringComparer.InvariantCultureIgnoreCase.Equals(TheLocalCode, m_FEMALECODES(iLoop)) Then
                                        WhoMatching = "f"
                                        MatchInDictionary = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If Not MatchInDictionary Then
                                For iLoop = 1 To UBound(m_OTHERSEXCODES)
                                    If StringComparer.InvariantCultureIgnoreCase.Equals(TheLocalCode, m_OTHERSEXCODES(iLoop)) Then
                                        WhoMatching = "o"
                                        MatchInDictionary = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If Not MatchInDictionary Then
                                For iLoop = 1 To UBound(m_UNKNOWNSEXCODES)
                                    If StringComparer.InvariantCultureIgnoreCase.Equals(TheLocalCode, m_UNKNOWNSEXCODES(iLoop)) Then
                                        WhoMatching = "u"
                                        MatchInDictionary = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If Not MatchInDictionary Then
                                For iLoop = 1 To UBound(m_IGNORED_SEX_CODES)
                                    If StringComparer.InvariantCultureIgnoreCase.Equals(TheLocalCode, m_IGNORED_SEX_CODES(iLoop)) Then
                                        ' The ignored marker counts as a match and is turned into
                                        ' an empty result after the Select.
                                        WhoMatching = CodeListConstants.IgnoredCode
                                        MatchInDictionary = True
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End With
                ' These marker fields share one set of lists: positive codes give "+", negative
                ' codes "-", and ignored codes the ignored marker. The lists are consulted only
                ' when the positive or negative config string is set; the ignored list alone is
                ' not enough.
                Case CommonFields.Microbiology.BetaLactamase, CommonFields.Microbiology.ESBL, CommonFields.Microbiology.MrsaScreeningTest, _
                     CommonFields.Microbiology.InducibleClindamycinResistance, CommonFields.Microbiology.MRSA, _
                     CommonFields.Microbiology.VRE, CommonFields.Microbiology.BLNAR, CommonFields.Microbiology.CarbapenemResistance, _
                     CommonFields.Microbiology.AmpC
                    With g_BaclinkConfig
                        If Not String.IsNullOrEmpty(.BetaPositiveCodes) OrElse Not String.IsNullOrEmpty(.BetaNegativeCodes) Then
                            For iLoop = 1 To UBound(m_BetaPositiveCodes)
                                If StringComparer.InvariantCultureIgnoreCase.Equals(TheLocalCode, m_BetaPositiveCodes(iLoop)) Then
                                    WhoMatching = "+"
                                    MatchInDictionary = True
                                    Exit For
                                End If
                            Next
                            If Not MatchInDictionary Then
                                For iLoop = 1 To UBound(m_BetaNegativeCodes)
                                    If StringComparer.InvariantCultureIgnoreCase.Equals(TheLocalCode, m_BetaNegativeCodes(iLoop)) Then
                                        WhoMatching = "-"
                                        MatchInDictionary = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If Not MatchInDictionary Then
                                For iLoop = 1 To UBound(m_IGNORED_BETA_LACTAMASE_CODES)
                                    If StringComparer.InvariantCultureIgnoreCase.Equals(TheLocalCode, m_IGNORED_BETA_LACTAMASE_CODES(iLoop)) Then
                                        WhoMatching = CodeListConstants.IgnoredCode
                                        MatchInDictionary = True
                                        Exit For
                                    End If
                                Next iLoop
                            End If
                        End If

                        'Special handling to prevent imported "0" values with BD Epicenter files from causing the producer to be detected
                        If (TheLocalCode = "0") AndAlso (g_BaclinkConfig.ImportFile.FileFormat = BacLinkInputFileFormats.BD_Epicenter) Then
                            ' This runs after the lists, so a "0" in this file format is blanked
                            ' and counted as matched even when "0" is configured as a positive or
                            ' negative code.
                            WhoMatching = String.Empty
                            MatchInDictionary = True
                        End If
                    End With
                Case CommonFields.Hidden.Origin
                    MatchInDictionary = False
                    ' For QUARIVAN Excel files every origin code becomes "a". Other formats always
                    ' count the code as unmatched.
                    If g_BaclinkConfig.ImportFile.FileFormat = BacLinkInputFileFormats.QUARIVAN_Excel Then
                        MatchInDictionary = True
                        WhoMatching = "a"
                    End If
                ' Test-method codes map to "0" for the disk list, "1" for MIC, "2" for the E-test
                ' list and "-1" for ignored methods, and each list is tried only when the earlier
                ' ones failed.
                Case CommonFields.Microbiology.TestMethod
                    For iLoop = 1 To UBound(m_DISKCODES)
                        If StringComparer.InvariantCultureIgnoreCase.Equals(TheLocalCode, m_DISKCODES(iLoop)) Then
                            WhoMatching = "0"
                            MatchInDictionary = True
                            Exit For
                        End If
                    Next iLoop
                    If (Not MatchInDictionary) Then
                        For iLoop = 1 To UBound(m_MICCODES)
                            If StringComparer.InvariantCultureIgnoreCase.Equals(TheLocalCode, m_MICCODES(iLoop)) Then
                                WhoMatching = "1"
                                MatchInDictionary = True
                                Exit For
                            End If
                        Next iLoop
                        If (Not MatchInDictionary) Then
                            For iLoop = 1 To UBound(m_ETESTCODES)
                                If StringComparer.InvariantCultureIgnoreCase.Equals(TheLocalCode, m_ETESTCODES(iLoop)) Then
                                    WhoMatching = "2"
                                    MatchInDictionary = True
                                    Exit For
                                End If
                            Next iLoop
                            If (Not MatchInDictionary) Then
                                For iLoop = 1 To UBound(m_IGNORED_TEST_METHODS)
                                    If StringComparer.InvariantCultureIgnoreCase.Equals(TheLocalCode, m_IGNORED_TEST_METHODS(iLoop)) Then
                                        WhoMatching = "-1"
                                        MatchInDictionary = True
                                        Exit For
                                    End If
                                Next iLoop
                                If (Not MatchInDictionary) Then
                                    'Do the beta-lactamase test method look up - BETACODES
                                    For iLoop = 1 To UBound(m_BETACODES)
                                        If StringComparer.InvariantCultureIgnoreCase.Equals(TheLocalCode, m_BETACODES(iLoop)) Then
                                            ' A blank list entry is never counted as a match.
                                            If Not String.IsNullOrEmpty(m_BETACODES(iLoop)) Then
                                                MatchInDictionary = True
                                                Exit For
                                            End If
                                        End If
                                    Next iLoop
                                    If (Not MatchInDictionary) Then
                                        'Do the beta-lactamase test method look up - ESBLCODES
                                        For iLoop = 1 To UBound(m_ESBLCODES)
                                            If StringComparer.InvariantCultureIgnoreCase.Equals(TheLocalCode, m_ESBLCODES(iLoop)) Then
                                                If Not String.IsNullOrEmpty(m_ESBLCODES(iLoop)) Then
                                                    MatchInDictionary = True
                                                    Exit For
                                                End If
                                            End If
                                        Next iLoop
                                    End If
                                    ' A code in the beta-lactamase or ESBL list is marked matched,
                                    ' but the result is "-1" whether or not either list matched.
                                    ' Such codes return like ignored methods without being
                                    ' tracked, while a code in no list also returns "-1" and is
                                    ' tracked.
                                    WhoMatching = "-1"
                                End If
                            End If
                        End If
                    End If
                ' Antibiotic result values are never matched here, so with tracking on each one is
                ' recorded under the antibiotic-result slot.
                Case "ANTIBIOTIC RESULT"
                    MatchInDictionary = False
                Case Else
                    ' Other fields match only when their export field has a dictionary type and
                    ' m_CodeDictionaries holds a dictionary under its dbName that contains the raw
                    ' trimmed code. AndAlso skips the inner lookup when the field has no
                    ' dictionary, and fields with no dictionary type stay unmatched.
                    If g_BacLinkFields(TheFieldNumber).ExportField.CodeDictionary.DictListType <> String.Empty Then
                        MatchInDictionary = (m_CodeDictionaries.ContainsKey(g_BacLinkFields(TheFieldNumber).ExportField.dbName) AndAlso m_CodeDictionaries(g_BacLinkFields(TheFieldNumber).ExportField.dbName).ContainsKey(TheLocalCode))
                        If MatchInDictionary Then WhoMatching = m_CodeDictionaries(g_BacLinkFields(TheFieldNumber).ExportField.dbName)(TheLocalCode).DictCalnevioCode
                    End If
            End Select
        End If

        'At this point we have searched all possible dictionaries for a match
        'The CALNEVIO code should be populated in the return value if a match was found in any of the dictionaries.
        If MatchInDictionary AndAlso WhoMatching = CodeListConstants.IgnoredCode Then
            ' Only these outputs are cleared for ignored codes. TheAdditionalInfo and
            ' TheNhsnLocationSave keep whatever matching set.
            WhoMatching = String.Empty
            TheAntibioticName = String.Empty
            TheInstitutionCode = String.Empty
            TheLocationType = String.Empty
            TheNhsnLocationCode = String.Empty
            TheOrganismFlag = String.Empty
        ElseIf Not MatchInDictionary AndAlso TheTrackNewCodes Then
            'Code wasn't found in any of the dictionaries. See if it is in the list of 
            'ones we are keeping track of. If not, add it, otherwise increase the count.
            If IsNothing(m_UnmatchedCodesAllFields(TheFieldNumber)) Then
                'This is the first one so well need to create the object
                m_UnmatchedCodesAllFields(TheFieldNumber) = New Object() {"", TheLocalCode}
                'Now the isolate count
                m_UnmatchedCodesAllFieldsNumberOfIsolates(TheFieldNumber) = New Object() {0, 1}
                'Now the patient and specimen number
                m_UnmatchedCodesAllFieldsPatientNumbers(TheFieldNumber) = New Object() {"", DatabaseHelper.NullSafeString(m_CurrentPatientNumber)}
                m_UnmatchedCodesAllFieldsSpecimenNumbers(TheFieldNumber) = New Object() {"", DatabaseHelper.NullSafeString(m_CurrentSpecimenNumber)}
            Else
                'Does this code already exit in the list?
                For iLoop = 1 To UBound(m_UnmatchedCodesAllFields(TheFieldNumber))
                    ' Matching here ignores case, so "abc" and "ABC" share one entry, which keeps
                    ' the spelling seen first.
                    If StringComparer.InvariantCultureIgnoreCase.Equals(TheLocalCode, m_UnmatchedCodesAllFields(TheFieldNumber)(iLoop).ToString) Then
                        m_UnmatchedCodesAllFieldsNumberOfIsolates(TheFieldNumber)(iLoop) += 1
                        ' New entries start at 1, so after the increment, counts 2 and 3 append
                        ' the current patient and specimen numbers and count 4 appends "...".
                        ' Later counts change only the number, so patients P1 to P5 leave "P1, P2,
                        ' P3...".
                        Select Case m_UnmatchedCodesAllFieldsNumberOfIsolates(TheFieldNumber)(iLoop)
                            Case 1 To 3
                                m_UnmatchedCodesAllFieldsPatientNumbers(TheFieldNumber)(iLoop) = m_UnmatchedCodesAllFieldsPatientNumbers(TheFieldNumber)(iLoop) & ", " & m_CurrentPatientNumber
                                m_UnmatchedCodesAllFieldsSpecimenNumbers(TheFieldNumber)(iLoop) = m_UnmatchedCodesAllFieldsSpecimenNumbers(TheFieldNumber)(iLoop) & ", " & m_CurrentSpecimenNumber
                            Case 4
                                m_UnmatchedCodesAllFieldsPatientNumbers(TheFieldNumber)(iLoop) = m_UnmatchedCodesAllFieldsPatientNumbers(TheFieldNumber)(iLoop) & "..."
                                m_UnmatchedCodesAllFieldsSpecimenNumbers(TheFieldNumber)(iLoop) = m_UnmatchedCodesAllFieldsSpecimenNumbers(TheFieldNumber)(iLoop) & "..."
                            Case Else
                        End Select
                        'We've updated the count for an existing code, now exit this for loop
                        CodeFound = True
                        Exit For
                    End If
                Next iLoop

                ' Reached only when no existing entry matched. NewCode below is raised for repeats
                ' as well as for new codes.
                If Not CodeFound Then
                    'This code doesn't exist in the list, add a new entry and increase array size
                    'by 1.
                    WhoCodeNull = m_UnmatchedCodesAllFields(TheFieldNumber)
                    Dim CalnevioNumberNull As Object = m_UnmatchedCodesAllFieldsNumberOfIsolates(TheFieldNumber)
                    Dim CalnevioPatientNull As Object = m_UnmatchedCodesAllFieldsPatientNumbers(TheFieldNumber)
                    Dim CalnevioSpecimenNull As Object = m_UnmatchedCodesAllFieldsSpecimenNumbers(TheFieldNumber)
                    ' All four arrays grow to the code array's new upper bound, so a code, its
                    ' count and its patient and specimen lists keep the same index.
                    ReDim Preserve WhoCodeNull(UBound(WhoCodeNull) + 1)
                    ReDim Preserve CalnevioNumberNull(UBound(WhoCodeNull))
                    ReDim Preserve CalnevioPatientNull(UBound(WhoCodeNull))
                    ReDim Preserve CalnevioSpecimenNull(UBound(WhoCodeNull))
                    WhoCodeNull(UBound(WhoCodeNull)) = TheLocalCode
                    CalnevioNumberNull(UBound(WhoCodeNull)) = 1
                    CalnevioPatientNull(UBound(WhoCodeNull)) = m_CurrentPatientNumber
                    CalnevioSpecimenNull(UBound(WhoCodeNull)) = m_CurrentSpecimenNumber
                    ' ReDim Preserve allocates new arrays, so the per-field slots must be pointed
                    ' at them or the added entry is lost.
                    m_UnmatchedCodesAllFields(TheFieldNumber) = CType(WhoCodeNull, Object())
                    m_UnmatchedCodesAllFieldsNumberOfIsolates(TheFieldNumber) = CType(CalnevioNumberNull, Object())
                    m_UnmatchedCodesAllFieldsPatientNumbers(TheFieldNumber) = CType(CalnevioPatientNull, Object())
                    m_UnmatchedCodesAllFieldsSpecimenNumbers(TheFieldNumber) = CType(CalnevioSpecimenNull, Object())
                End If
            End If

            'Log that a new code entry was added
            RaiseEvent NewCode(MasterCodeString, TheLocalCode, m_CurrentSpecimenNumber, m_CurrentPatientNumber)

            'Special handling for LOCATION codes, they are truncated to the length of the export field
            If TheFieldNumber = g_FieldNumber.Location Then
                ' With tracking on, an unmatched location code is returned as the raw trimmed code
                ' cut to the export field length. With dbLength 6, "WARD12B" becomes "WARD12".
                ' With tracking off the result stays empty.
                WhoMatching = Left(TheLocalCode, g_BacLinkFields(g_FieldNumber.Location).ExportField.dbLength)
            End If
        End If

        ' Keeps the normal path from running into the error handler.
        Exit Function

ErrHandler:
        Select Case Err.Number
            ' Resume Next continues from the statement after the one that failed, with the result
            ' cleared and the match flag reset, so the code can still end up tracked as unmatched.
            Case 5
                'The dictionaryCodes parameter for this field doesn't exist, probably a hidden variable
                MatchInDictionary = False
                WhoMatching = ""
                Resume Next
            Case Else
                ' Any other error is reported to SystemErrorHandler and the function exits,
                ' returning whatever WhoMatching held at the failure and skipping tracking for
                ' this call.
                SystemErrorHandler(Err.Number, Err.Description, "WhoMatching", MODULE_NAME, False, False)
        End Select
        Exit Function
        Resume
    End Function

    Private Property MasterOrganismLookup As Dictionary(Of String, Integer)

    Private Property MasterAntibioticLookup As Dictionary(Of String, Integer)

    Private Property MasterSpecimenTypeLookup As Dictionary(Of String, Integer)

    ''' <summary>
    ''' Per-field jagged arrays indexed by field number, including the two antibiotic slots past
    ''' g_BacLinkFields. Each inner array keeps element 0 as a placeholder ("" or 0) and holds one
    ''' tracked code per index from 1. The four arrays run in parallel: one index gives a code, its
    ''' patient and specimen number lists, and its isolate count.
    ''' </summary>
    Private m_UnmatchedCodesAllFields()() As Object
    Private m_UnmatchedCodesAllFieldsPatientNumbers()() As Object
    Private m_UnmatchedCodesAllFieldsSpecimenNumbers()() As Object
    Private m_UnmatchedCodesAllFieldsNumberOfIsolates()() As Object

End Module
End Namespace
