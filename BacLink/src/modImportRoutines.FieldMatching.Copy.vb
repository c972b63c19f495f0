' Works out where each configured BacLink field sits, both in the standard export layout and in
' the incoming import file. FindStandardExportFields scans g_BacLinkFields by export name and
' stores each matching index in the shared g_FieldNumber record. The two MatchDataFieldNames
' routines walk g_BacLinkFields and then g_ImportFileDrugs. For each record they pass its name,
' number, start and length members ByRef to a single-field matcher, so the import layout is filled
' in place. Without a header, positions come from "FIELD n" names or from "COLUMN" ranges parsed
' by GetFixedColumnStartAndLength; with a header, names are looked up among the sample file's
' fields.
Namespace BacLink
Partial Module modImportRoutines

    ''' <summary>
    ''' Starts from a new Type_StandardFields, so a member whose export name is not found keeps that
    ''' type's default instead of a value from an earlier call. Index 0 of g_BacLinkFields is never
    ''' examined. If two fields share an export name, the later index wins because each match
    ''' overwrites the member.
    ''' </summary>
    Public Sub FindStandardExportFields()
        Dim loc_Count As Integer

        Dim l_Fields As New TorroTec.Type_StandardFields

        g_FieldNumber = l_Fields

        With g_FieldNumber
            For loc_Count = 1 To UBound(g_BacLinkFields)
                Select Case g_BacLinkFields(loc_Count).ExportField.dbName
                    Case TorroTec.CommonFields.Hidden.Country_A
                        .Country = loc_Count
                    Case TorroTec.CommonFields.Hidden.Laboratory
                        .Laboratory = loc_Count
                    Case TorroTec.CommonFields.Hidden.Origin
                        .Origin = loc_Count
                    Case TorroTec.CommonFields.Origin.PatientID
                        .PatientNumber = loc_Count
                    Case TorroTec.CommonFields.Origin.LastName
                        .LastName = loc_Count
                    Case TorroTec.CommonFields.Origin.FirstName
                        .FirstName = loc_Count
                    Case TorroTec.CommonFields.Origin.FullName
                        .FullName = loc_Count
                    Case TorroTec.CommonFields.Origin.Sex
                        .Sex = loc_Count
                    Case TorroTec.CommonFields.Origin.DateOfBirth
                        .DateOfBirth = loc_Count
                    Case "ANIMAL"
                        .Animal = loc_Count
                    Case TorroTec.CommonFields.Origin.Age
                        .Age = loc_Count
                    Case TorroTec.CommonFields.Location.Ward
                        .Location = loc_Count
                    Case TorroTec.CommonFields.Location.Institution
                        .Institution = loc_Count ' 20190704
                    Case TorroTec.CommonFields.Location.Department
                        .Department = loc_Count
                    Case TorroTec.CommonFields.Location.WardType
                        .LocationType = loc_Count
                    Case TorroTec.CommonFields.Origin.PatientType
                        .AgeCategory = loc_Count
                    Case TorroTec.CommonFields.Specimen.SpecimenNumber
                        .SpecimenNumber = loc_Count
                    Case TorroTec.CommonFields.Location.DateOfAdmission
                        .DateAdmission = loc_Count
                    Case TorroTec.CommonFields.Specimen.SpecimenDate
                        .SpecimenDate = loc_Count
                    Case "DATE_FINAL"
                        .DateFinalized = loc_Count
                    Case TorroTec.CommonFields.Specimen.SpecimenType
                        .SpecimenType = loc_Count
                    Case TorroTec.CommonFields.Specimen.LocalSpecimenCode
                        .SpecimenTypeOriginal = loc_Count
                    Case TorroTec.CommonFields.Hidden.SpecimenTypeNumeric
                        .SpecimenTypeNumber = loc_Count ' 20190704
                    Case TorroTec.CommonFields.Specimen.Reason
                        .SpecimenReason = loc_Count
                    Case TorroTec.CommonFields.Hidden.DateOfDataEntry
                        .DateOfData = loc_Count
                    Case TorroTec.CommonFields.Microbiology.Organism
                        .Organism = loc_Count
                    Case TorroTec.CommonFields.Hidden.IsolateNumber
                        .IsolateNumber = loc_Count
                    Case TorroTec.CommonFields.Microbiology.LocalOrganismCode
                        .OrganismOriginal = loc_Count
                    Case TorroTec.CommonFields.Hidden.OrganismType
                        .OrganismType = loc_Count
                    Case TorroTec.CommonFields.Microbiology.Serotype
                        .Serotype = loc_Count
                    Case TorroTec.CommonFields.Microbiology.BetaLactamase
                        .BetaLactamase = loc_Count
                    Case TorroTec.CommonFields.Microbiology.ESBL
                        .ESBL = loc_Count
                    ' Both the literal "MECA" name and the MRSA screening test name fill the same
                    ' member, so whichever of them appears later in the list decides it.
                    Case "MECA", TorroTec.CommonFields.Microbiology.MrsaScreeningTest
                        .MRSAScreeningTest = loc_Count
                    Case TorroTec.CommonFields.Microbiology.CarbapenemResistance
                        .Carbapenemase = loc_Count
                    Case TorroTec.CommonFields.Microbiology.InducibleClindamycinResistance
                        .InducibleClindamycin = loc_Count
                    Case TorroTec.CommonFields.Microbiology.MRSA
                        .MRSA = loc_Count
                    Case TorroTec.CommonFields.Microbiology.VRE
                        .VRE = loc_Count
                    Case TorroTec.CommonFields.Microbiology.BLNAR
                        .BLNAR = loc_Count
                    Case TorroTec.CommonFields.Microbiology.AmpC
                        .AmpC = loc_Count
                    Case TorroTec.CommonFields.Other.Comment
                        .Comment = loc_Count
                    Case TorroTec.CommonFields.Microbiology.TestMethod
                        .TestMethod = loc_Count

                End Select
            Next
            ' Antibiotic columns are placed after the last standard field: with UBound of 40,
            ' antibiotics start at index 41. This is set even if no case above matched.
            .Antibiotic = UBound(g_BacLinkFields) + 1
        End With
    End Sub
    ''' <summary>
    ''' Resolves one field definition for a file with no header row and writes the results back
    ''' through the ByRef arguments. The name itself is uppercased in place, so the caller's stored
    ''' definition changes too. Formats outside both Case groups leave every output untouched.
    ''' </summary>
    Private Sub MatchDataFieldsWithoutHeader(ByRef l_FixedColumnsCount As Integer,
                                             ByRef locFieldName As String,
                                             ByRef locFieldNumber As Integer,
                                             ByRef locFieldStartPosition As Integer,
                                             ByRef locFieldLength As Integer)
        Dim loc_Count2 As Integer
        Dim loc_Type As String = String.Empty
        Dim bDummy As Boolean

        On Error GoTo ErrorHandler

        If String.IsNullOrEmpty(locFieldName) Then Exit Sub
        locFieldName = UCase(locFieldName)

        ' The word before the first space picks the kind of definition. A name with no space
        ' leaves loc_Type empty, so it matches neither "FIELD" nor "COLUMN".
        loc_Count2 = InStr(locFieldName, Chr(32))
        If loc_Count2 Then
            loc_Type = Left(Trim(locFieldName), loc_Count2 - 1)
        End If

        Select Case g_BaclinkConfig.ImportFile.FileFormat
            Case TorroTec.BacLinkInputFileFormats.TextDelimited,
                "MICROSCAN (KENTAI)",
                TorroTec.BacLinkInputFileFormats.MEDITECH,
                TorroTec.BacLinkInputFileFormats.MICLIS,
                TorroTec.BacLinkInputFileFormats.Sunquest,
                TorroTec.BacLinkInputFileFormats.SensititreExport ' 20240705

                If loc_Type = "FIELD" Then
                    ' "FIELD " takes six characters, so the number starts at position 7: "FIELD
                    ' 12" gives 12. Val returns 0 for non-numeric text, so "FIELD X" gives 0.
                    locFieldNumber = Val(Mid$(locFieldName, 7))
                Else
                    ' Any other name, such as a bare "FIELD", is shown to the user. The routine
                    ' then carries on and leaves locFieldNumber as it was.
                    MsgBox(locFieldName & vbCr & vbCr & TorroTec.TorroTec_Resources.Resources.ThereIsAnErrorInTheFieldDefinition)
                End If

            Case TorroTec.BacLinkInputFileFormats.TextFixedColumns
                If loc_Type = "COLUMN" Or loc_Type = "COLUMNS" Then
                    GetFixedColumnStartAndLength(locFieldName, locFieldStartPosition, locFieldLength)
                    ' For fixed columns the field number is the caller's running count, not
                    ' anything parsed from the name.
                    locFieldNumber = l_FixedColumnsCount
                End If
        End Select
        Exit Sub

ErrorHandler:
        ' SystemErrorHandler fills bDummy ByRef, and that answer is copied to the shared
        ' g_UserCancelConversion flag.
        SystemErrorHandler(Err.Number, Err.Description, "MatchDataFieldsWithoutHeader", MODULE_NAME, True, bDummy)
        g_UserCancelConversion = bDummy
        Exit Sub
        Resume

    End Sub
    ''' <summary>
    ''' Parses definitions such as "COLUMN 7", "COLUMNS 10-15" or "COLUMNS 30-END" into a start
    ''' position and a length. Text whose first word is neither COLUMN nor COLUMNS yields start 0
    ''' and length 0, and so does a name with no space other than those two words.
    ''' </summary>
    Public Sub GetFixedColumnStartAndLength(ByRef TheFieldName As String, ByRef TheStartPos As Integer, ByRef TheFieldLength As Integer)

        Dim loc_Count2 As Integer
        Dim FieldStart As String
        Dim loc_Type As String

        loc_Count2 = InStr(TheFieldName, Chr(32))
        If loc_Count2 Then
            loc_Type = Left(TheFieldName, loc_Count2 - 1)
            FieldStart = Trim(Mid$(TheFieldName, loc_Count2 + 1))
        Else
            loc_Type = TheFieldName
            FieldStart = ""
        End If

        If loc_Type = "COLUMN" Or loc_Type = "COLUMNS" Then
            ' Val stops at the first non-numeric character, so "10-15" gives a start of 10.
            TheStartPos = Val(FieldStart)
            loc_Count2 = InStr(FieldStart, "-")

            If loc_Count2 Then
                Dim locEndColumn = Trim(Mid$(FieldStart, loc_Count2 + 1))
                If UCase(locEndColumn) = "END" Then
                    ' END becomes a fixed length of 99, so an open range covers at most 99
                    ' characters from the start.
                    TheFieldLength = 99
                Else
                    ' The range is inclusive: "10-15" gives 15 - 10 + 1 = 6.
                    TheFieldLength = Val(locEndColumn) - TheStartPos + 1
                End If
            Else
                ' With no dash the definition is a single column: "COLUMN 7" gives start 7 and
                ' length 1.
                TheFieldLength = 1
            End If

            ' A reversed range such as "20-15" gives -4, which is clamped to 0.
            If TheFieldLength < 0 Then TheFieldLength = 0
        Else
            TheStartPos = 0
            TheFieldLength = 0
        End If

    End Sub
    ''' <summary>
    ''' Resolves one field definition against the fields read from a sample file's header. The first
    ''' match supplies index, start and length. With no match, the outputs keep whatever they held
    ''' before. Because Nothing equals "" in VB string comparison, a Nothing name also returns at
    ''' once.
    ''' </summary>
    Private Sub MatchDataFieldsWithHeader(ByRef locFieldName As String,
                                          ByRef locFieldNumber As Integer,
                                          ByRef locFieldStartPosition As Integer,
                                          ByRef locFieldLength As Integer,
                                          ByRef locSampleFileFields() As TorroTec.Type_ImportNormalFields)

        Dim loc_Count As Integer
        Dim bDummy As Boolean

        On Error GoTo ErrorHandler

        If locFieldName = "" Then Exit Sub

        ' Index 0 of the sample array is skipped.
        For loc_Count = 1 To UBound(locSampleFileFields)
            With locSampleFileFields(loc_Count)

                ' Case is ignored and only the sample-side name is trimmed, so locFieldName must
                ' already be free of surrounding spaces to match.
                If String.Equals(locFieldName, Trim(locSampleFileFields(loc_Count).LocalFieldName), StringComparison.OrdinalIgnoreCase) Then

                    ' 20230711 Check field name from import template.
                    locFieldNumber = loc_Count
                    locFieldStartPosition = .LocalStartPosition
                    locFieldLength = .LocalFieldLength
                    Exit For
                End If

            End With
        Next

        Exit Sub

ErrorHandler:
        SystemErrorHandler(Err.Number, Err.Description, "MatchDataFieldsWithHeader", MODULE_NAME, True, bDummy)
        g_UserCancelConversion = bDummy
        Exit Sub
        Resume

    End Sub
    ''' <summary>
    ''' Visits every definition in a fixed order and increments l_FixedColumnsCount before each
    ''' call, so in fixed-column files this order defines the column numbering. Standard fields and
    ''' drug results take a slot even when their name is empty. The shared drug-name field and MIC
    ''' modifiers take a slot only when they apply.
    ''' </summary>
    Private Sub MatchDataFieldNamesWithoutHeader()
        Dim loc_Count As Integer
        Dim l_FixedColumnsCount As Integer = 0
        Dim bDummy As Boolean

        On Error GoTo ErrorHandler

        ' 20160825 REVISED CODE LOCATES COMPONENTS WITHIN 1-DIMENSIONAL STRING
        For loc_Count = 1 To UBound(g_BacLinkFields)
            With g_BacLinkFields(loc_Count).ImportField
                l_FixedColumnsCount = l_FixedColumnsCount + 1
                MatchDataFieldsWithoutHeader(l_FixedColumnsCount, .LocalFieldName, .LocalFieldNumber, .LocalStartPosition, .LocalFieldLength)
            End With
        Next

        ' 20170707 - MOVED OUT OF ANTIBIOTICS LOOP
        With g_ImportFileDrugs(0)
            ' One drug-name field, held in element 0, serves all drugs and is resolved once, only
            ' when the drug sequence varies. Example: with 30 standard fields it becomes slot 31
            ' and the first drug result becomes 32.
            If g_BaclinkConfig.ImportFile.VariableSequence Then
                l_FixedColumnsCount = l_FixedColumnsCount + 1
                MatchDataFieldsWithoutHeader(l_FixedColumnsCount, .DrugNameField, .DrugNameFieldNumber, .DrugNameStartPosition, .DrugNameLength)
            End If
        End With

        ' Elements from 1 onward are the drugs. Each takes a result slot, then possibly an
        ' interpretation slot and a modifier slot.
        For loc_Count = 1 To UBound(g_ImportFileDrugs)
            With g_ImportFileDrugs(loc_Count)
                l_FixedColumnsCount = l_FixedColumnsCount + 1
                MatchDataFieldsWithoutHeader(l_FixedColumnsCount, .DrugResultField, .DrugResultFieldNumber, .DrugResultStartPosition, .DrugResultLength)

                ' 20200128 - MEDITECH USES A DRUG NAME *AND* A DRUG INTERPRETATION WITH ZERO OR MORE DRUG RESULTS (MIC BREAKPOINTS);
                ' SUNQUEST ALSO USES BOTH A DRUG NAME *AND* A DRUG INTERPRETATION, BUT ONLY ONE RESULT WHICH IS DESIGNATED "MIC"
                If Not {TorroTec.BacLinkInputFileFormats.Sunquest, TorroTec.BacLinkInputFileFormats.MEDITECH, "MICROSCAN (KENTAI)", TorroTec.BacLinkInputFileFormats.SensititreExport _
                    }.Contains(g_BaclinkConfig.ImportFile.FileFormat) Then ' 20240705
                    ' Outside the listed formats, every drug takes a qualitative-result slot even
                    ' when that field name is empty.
                    l_FixedColumnsCount = l_FixedColumnsCount + 1
                    MatchDataFieldsWithoutHeader(l_FixedColumnsCount, .DrugQualResultField, .DrugQualResultFieldNumber,
                                                 .DrugQualResultStartPosition, .DrugQualResultLength)
                End If

                ' 20160830 - IF INTERPRETATIONS (DISK DIFFUSION, E-TEST) HAVE BEEN FUSED TO REMOVE THE TRAILING "E", THEN MUST
                ' INDEPENDENTLY SPECIFY DISK OR MIC BREAKPOINT MODIFIER VARIABLE (FOR WHICH A SEPARATE CHARACTER FIELD WITHIN THE
                ' DELIMITED MESSAGE MUST HAVE BEEN SPECIFIED).  AT PRESENT, EITHER ALL OR NONE OF THE BREAKPOINTS MUST BE UNCENSORED.
                If .DrugMicModifierFieldName <> vbNullString Then
                    l_FixedColumnsCount = l_FixedColumnsCount + 1
                    MatchDataFieldsWithoutHeader(l_FixedColumnsCount, .DrugMicModifierFieldName, .DrugMicModifierFieldNumber, .DrugMicModifierStartPosition, .DrugMicModifierLength)
                End If
            End With
        Next

        Exit Sub

ErrorHandler:
        SystemErrorHandler(Err.Number, Err.Description, "MatchDataFieldNames", MODULE_NAME, True, bDummy)
        g_UserCancelConversion = bDummy
        Exit Sub
        Resume

    End Sub
    ''' <summary>
    ''' Does the same traversal using header name lookup, so no running count is kept. Unlike the
    ''' headerless routine, each drug's own DrugNameField is matched inside the loop. The
    ''' qualitative result is skipped only when its name is empty, not by file format.
    ''' </summary>
    Private Sub MatchDataFieldNamesWithHeader(ByRef SampleFileFields() As TorroTec.Type_ImportNormalFields)
        Dim loc_Count As Integer
        Dim bDummy As Boolean

        On Error GoTo ErrorHandler

        For loc_Count = 1 To UBound(g_BacLinkFields)
            With g_BacLinkFields(loc_Count).ImportField
                MatchDataFieldsWithHeader(.LocalFieldName, .LocalFieldNumber, .LocalStartPosition, .LocalFieldLength, SampleFileFields)
            End With
        Next

        For loc_Count = 1 To UBound(g_ImportFileDrugs)
            With g_ImportFileDrugs(loc_Count)
                If g_BaclinkConfig.ImportFile.VariableSequence Then
                    MatchDataFieldsWithHeader(.DrugNameField, .DrugNameFieldNumber, .DrugNameStartPosition, .DrugNameLength, SampleFileFields)
                End If
                ' The result field is always attempted; an empty name makes
                ' MatchDataFieldsWithHeader return without changing anything.
                MatchDataFieldsWithHeader(.DrugResultField, .DrugResultFieldNumber, .DrugResultStartPosition, .DrugResultLength, SampleFileFields)
                If .DrugQualResultField <> vbNullString Then MatchDataFieldsWithHeader(.DrugQualResultField, .DrugQualResultFieldNumber, .DrugQualResultStartPosition, .DrugQualResultLength, SampleFileFields)
                If .DrugMicModifierFieldName <> vbNullString Then MatchDataFieldsWithHeader(.DrugMicModifierFieldName, .DrugMicModifierFieldNumber, .DrugMicModifierStartPosition, .DrugMicModifierLength, SampleFileFields)
            End With
        Next

        Exit Sub

ErrorHandler:
        SystemErrorHandler(Err.Number, Err.Description, "MatchDataFieldNames", MODULE_NAME, True, bDummy)
        g_UserCancelConversion = bDummy
        Exit Sub
        Resume

    End Sub

End Module
End Namespace
