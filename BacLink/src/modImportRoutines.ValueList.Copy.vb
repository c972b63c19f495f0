' Fills a list box with the allowed values for one import field, chosen by the field's list
' variable name. Date fields get a short text description instead of codes and return at once.
' When the field's export code list has a table or file list type, codes are read through
' CodeFileLibrary.RetrieveUserCodes, and if any usable code is found those codes alone are shown.
' Otherwise a Select Case on the variable name picks one source: shared arrays such as g_Locations
' or g_CalnevioOrganisms, built-in lists passed to CodeListLibrary.AddCodesToListBox, fixed code
' and text pairs, the antibiotic table, or the caller's own code arrays. Code entries are laid out
' as code, a tab, then display text.
#Region "Imports directives"
Imports System.Data.SQLite
Imports System.IO
Imports TorroTec
#End Region

Namespace BacLink
Partial Module modImportRoutines

#Region "Update value lists"
    ''' <summary>
    ''' Fills TheListBox and returns nothing. Although every parameter is ByRef, none is assigned
    ''' here, so callers see no change to them. TheFieldNumber indexes g_BacLinkFields and is handed
    ''' to RetrieveUserCodes. ExtendedList = 1 widens the specimen and organism lists to all
    ''' entries. SetBreakpoints picks the short organism group list. TheCodeListCodes and
    ''' TheCodeListDescriptions are read by the same index from 1 upward, so the descriptions array
    ''' needs an upper bound at least as high as the codes array.
    ''' </summary>
    Sub UpdateValueList(ByRef TheFieldNumber As Integer,
                        ByRef ListVariable As String,
                        ByRef VariableType As String, ByRef VariableDescription As String,
                        ByRef TheListBox As ListBox, ByRef ExtendedList As Integer,
                        ByRef SourceType As String,
                        ByRef SetBreakpoints As Boolean,
                        ByRef TheCodeListCodes As String(),
                        ByRef TheCodeListDescriptions As String())

        'PURPOSE: Add items to the value list
        'ACCEPTS: Additional field number, variable names
        'RETURNS: Ready list boxes.

        'VARIABLES
        Dim CodesMax As Integer
        ' Each flag makes sure its special test row goes into the antibiotic list only once, at
        ' the first antibiotic whose name sorts after the test's name.
        Dim BetaLactamaseDone As Boolean, ESBLDone As Boolean, IndClinDone As Boolean, CarbDone As Boolean

        ' These four hold one row of g_AntibioticsTable at a time while the ANTIBIOTIC list is
        ' built.
        Dim AntibioticGuidelines As String = String.Empty
        Dim AntibioticCode As String = String.Empty
        Dim AntibioticName As String = String.Empty
        Dim AntibioticPotency As String = String.Empty
        ' Starts as an empty array rather than Nothing, so the Count check below reads 0 instead
        ' of failing when no codes come back.
        Dim DefinedCodes() As DictionaryInfoEntry = {}
        Dim TempCollection As New Collection

        ' Set to ALL only on the full ORGANISMGROUPS path, where it becomes the first code in the
        ' list.
        Dim DefaultCategory As String = String.Empty
        ' Chooses between the organism line formats below and is set just before the organism
        ' loop.
        Dim DisplayLanguage As String = String.Empty

        ' Any runtime error, such as an index past the end of one of the arrays, jumps to
        ' ErrorHandler, which reports it and leaves the list box holding whatever was added before
        ' the failure.
        On Error GoTo ErrorHandler

        ' Clearing first means every path below, including the early exits, shows only entries for
        ' the current field.
        With TheListBox
            .Items.Clear()
            ' Date fields have no code list. The box shows a blank line, the description, another
            ' blank line and the variable name, each text line indented by one space.
            If VariableType = "Date" Then
                .Items.Add("")
                .Items.Add(" " & VariableDescription)
                .Items.Add("")
                .Items.Add(" " & ListVariable)
                ' For date of birth the age formula is added too, showing how age is worked out
                ' from the specimen date and this field.
                If ListVariable = CommonFields.Origin.DateOfBirth Then
                    .Items.Add("")
                    .Items.Add(" [" & DynamicTranslator.DataField("Age") & "] = [" & DynamicTranslator.DataField("Specimen Date") & "] - [" & DynamicTranslator.DataField("Date Of birth") & "]")
                End If
                ' Returning here skips both the user code lookup and the Select Case, so a date
                ' field never shows codes even if its export field has a code list.
                Exit Sub
            End If

            ' The list type is upper-cased before the check, so 'table', 'File' and 'FILE' all
            ' match. An empty or Nothing value skips the lookup entirely.
            Dim DictListType As String = g_BacLinkFields(TheFieldNumber).ExportField.CodeList.DictListType
            If Not String.IsNullOrEmpty(DictListType) AndAlso {"TABLE", "FILE"}.Contains(DictListType.ToUpperInvariant()) Then
                CodeFileLibrary.RetrieveUserCodes(TheFieldNumber, CodeListDictionaryConfiguration.FormModes.CodeList,
                                  g_TemporaryFilesPath, g_ValidEntriesTempFile, DefinedCodes,
                                  True, False)

                'Read codes from the database
                If DefinedCodes.Count > 1 Then
                    ' The first element of DefinedCodes is never listed, which matches the 1-based
                    ' loops used for the other arrays here. Entries with a blank CALNEVIO code are
                    ' skipped, so the list can stay empty even when codes were returned.
                    For Each DictionaryItem In DefinedCodes.Skip(1)
                        If String.IsNullOrWhiteSpace(DictionaryItem.DictCalnevioCode) Then
                            Continue For
                        End If
                        ' Code and full text are joined by a tab, the same code, tab, text layout
                        ' the other branches use.
                        .Items.Add(DictionaryItem.DictCalnevioCode & vbTab & DictionaryItem.DictFullText)
                    Next
                End If
                ' Exit only when something was listed. If the lookup gave nothing usable, control
                ' falls through to the built-in lists below. Example: two entries after the first,
                ' both with blank codes, leave Count at 0, and the Select Case runs.
                If .Items.Count > 0 Then
                    Exit Sub
                End If
            End If

            ' Cases are tested in order and the first match wins. Names matched by no case fall to
            ' Case Else, which uses the caller's arrays.
            Select Case ListVariable
                Case CommonFields.Hidden.Origin
                    ' Three single-letter origin codes, each with a translated label.
                    .Items.Add("h" & vbTab & TorroTec_Resources.Resources.Human)
                    .Items.Add("a" & vbTab & TorroTec_Resources.Resources.Animal)
                    .Items.Add("f" & vbTab & DynamicTranslator.DataField("Food"))

                ' Age has no code list, so the box shows the accepted input forms instead. A bare
                ' number means years, and the suffixes m, d and w mark months, days and weeks
                ' within the ranges shown. These lines are indented by two spaces, not the one
                ' space used in the date branch.
                Case CommonFields.Origin.Age
                    .Items.Add("")
                    .Items.Add("  " & DynamicTranslator.DataField("Age"))
                    .Items.Add("")
                    .Items.Add("  " & TorroTec_Resources.Resources.Years & ":   1,2,3,...")
                    .Items.Add("  " & TorroTec_Resources.Resources.Months & ":  1m,2m,3m,...,11m")
                    .Items.Add("  " & TorroTec_Resources.Resources.Days & ":    1d,2d,3d,...,30d")
                    .Items.Add("  " & TorroTec_Resources.Resources.Weeks & ":   1w,2w,3w,...,51w")
                    .Items.Add("")
                    .Items.Add("  [" & DynamicTranslator.DataField("Age") & "] = [" & DynamicTranslator.DataField("Specimen date") & "] - [" & DynamicTranslator.DataField("Date of birth") & "]")

                Case CommonFields.Origin.Sex
                    'Retrieve lists of Sex categories.
                    For CodesMax = 1 To SexCategories.DefaultList(g_ApplicationCodePath).Length - 1
                        ' Index 0 of DefaultList is never shown, because the loop starts at 1.
                        With SexCategories.DefaultList(g_ApplicationCodePath)(CodesMax)
                            ' TheListBox is named in full because inside this inner With the
                            ' leading dot refers to the sex category entry, not the list box.
                            TheListBox.Items.Add(.Code & vbTab & .TextDisplay)
                        End With
                    Next

                ' When a location's code equals its full name, only the code and a trailing tab
                ' are shown, so the name is not repeated. The comparison uses the untrimmed code:
                ' a code "ICU " against the name "ICU" counts as different, and the entry becomes
                ' "ICU", a tab, then "ICU".
                Case CommonFields.Location.Ward
                    For CodesMax = 1 To UBound(g_Locations)
                        If g_Locations(CodesMax).CalnevioCode <> g_Locations(CodesMax).FullName Then
                            .Items.Add(Trim(g_Locations(CodesMax).CalnevioCode) & vbTab & g_Locations(CodesMax).FullName)
                        Else
                            .Items.Add(Trim(g_Locations(CodesMax).CalnevioCode) & vbTab)
                        End If
                    Next

                Case CommonFields.Location.Institution
                    ' Institution and department entries are plain strings added as they are, with
                    ' no tab or code part.
                    For CodesMax = 1 To UBound(g_Institutions)
                        .Items.Add(g_Institutions(CodesMax))
                    Next

                Case CommonFields.Location.Department
                    For CodesMax = 1 To UBound(g_Departments)
                        .Items.Add(g_Departments(CodesMax))
                    Next

                ' SourceType must be upper case to match. Any other value, including lower case,
                ' falls back to the default list.
                Case CommonFields.Location.WardType
                    Select Case SourceType
                        Case "HUMAN"
                            CodeListLibrary.AddCodesToListBox(LocationTypes.Human(g_ApplicationCodePath), TheListBox)
                        Case "ANIMAL"
                            CodeListLibrary.AddCodesToListBox(LocationTypes.Animal(g_ApplicationCodePath), TheListBox)
                        Case "FOOD"
                            CodeListLibrary.AddCodesToListBox(LocationTypes.Food(g_ApplicationCodePath), TheListBox)
                        Case Else
                            CodeListLibrary.AddCodesToListBox(LocationTypes.DefaultList(g_ApplicationCodePath), TheListBox)
                    End Select

                Case VetFields.AnimalSpecies
                    CodeListLibrary.AddCodesToListBox(AnimalSpecies.DefaultList(g_ApplicationCodePath), TheListBox)

                ' Three variable names share the animal type list.
                Case "ANIM_TYPE", "TYPE_ORIG", "CATEGORY"
                    CodeListLibrary.AddCodesToListBox(AnimalTypes.DefaultList(g_ApplicationCodePath), TheListBox)

                Case "FOOD_CAT"
                    ' DefinedCodes is reset to one element before the lookup, and the loop from 1
                    ' leaves out element 0 as the user code block does. Unlike that block, blank
                    ' codes are not skipped here, so an entry with no code shows as a tab followed
                    ' by its text.
                    ReDim DefinedCodes(0)
                    CodeFileLibrary.RetrieveUserCodes(TheFieldNumber, CodeListDictionaryConfiguration.FormModes.CodeList,
                                      g_TemporaryFilesPath, g_ValidEntriesTempFile, DefinedCodes,
                                      True, False)

                    'Read codes from the database
                    For CodesMax = 1 To UBound(DefinedCodes)
                        ' Trim removes padding from the code only. The full text is added as it
                        ' is.
                        .Items.Add(Trim(DefinedCodes(CodesMax).DictCalnevioCode) & vbTab & DefinedCodes(CodesMax).DictFullText)
                    Next

                Case VetFields.MarketCategory
                    CodeListLibrary.AddCodesToListBox(MarketCategories.DefaultList(g_ApplicationCodePath), TheListBox)

                ' Unlike the ward type case, there is no FOOD branch here, so FOOD sources get the
                ' default patient types. These lists are also taken without g_ApplicationCodePath.
                Case CommonFields.Origin.PatientType
                    Select Case SourceType
                        Case "HUMAN"
                            CodeListLibrary.AddCodesToListBox(PatientTypes.Human, TheListBox)
                        Case "ANIMAL"
                            CodeListLibrary.AddCodesToListBox(PatientTypes.Animal, TheListBox)
                        Case Else
                            CodeListLibrary.AddCodesToListBox(PatientTypes.DefaultList, TheListBox)
                    End Select

                ' SEX_CATEG shows the same built-in list as the sex field, but through
                ' AddCodesToListBox rather than the explicit loop used above.
                Case "SEX_CATEG"
                    CodeListLibrary.AddCodesToListBox(SexCategories.DefaultList(g_ApplicationCodePath), TheListBox)

                Case CommonFields.Specimen.SpecimenType
                    'Check parameters
                    For CodesMax = 1 To UBound(g_CalnevioSpecimens)
                        With g_CalnevioSpecimens(CodesMax)
                            ' ExtendedList = 1 lists every specimen. Any other value lists only
                            ' those whose ShortList converts to True. If ShortList holds a value
                            ' CBool cannot convert, the error goes to ErrorHandler.
                            If ExtendedList = 1 OrElse CBool(.ShortList) Then
                                TheListBox.Items.Add(Trim(.SpecimenCode) & vbTab & .SpecimenName)
                            End If
                        End With
                    Next

                Case CommonFields.Specimen.Reason
                    CodeListLibrary.AddCodesToListBox(SpecimenReasons.DefaultList(g_ApplicationCodePath), TheListBox)

                Case CommonFields.Microbiology.Organism
                    'Determine language for display
                    DisplayLanguage = "English"
                    For CodesMax = 1 To UBound(g_CalnevioOrganisms)
                        With g_CalnevioOrganisms(CodesMax)
                            ' The same short or extended rule as for specimens applies, using
                            ' CalnevioOrganismCommon to mark the short list.
                            If ExtendedList = 1 OrElse .CalnevioOrganismCommon Then
                                Select Case DisplayLanguage
                                    Case "Chinese, Simplified"
                                        TheListBox.Items.Add(Trim(.CalnevioOrganismCode) & vbTab & .CalnevioOrganismName & vbTab &
                                                   DynamicTranslator.Organism(.CalnevioOrganismName))
                                    ' Trimmed organism code, a tab, then the name passed through
                                    ' DynamicTranslator.Organism.
                                    Case Else
                                        TheListBox.Items.Add(Trim(.CalnevioOrganismCode) & vbTab &
                                                   DynamicTranslator.Organism(.CalnevioOrganismName))
                                End Select
                            End If
                        End With
                    Next

                Case "ORGANISMGROUPS" 'List for export to CALNEVIO, and special features
                    ' With SetBreakpoints False the full group list is built: the ALL code and the
                    ' broad groups first, then genus and complex codes. With True a shorter list
                    ' is used, in which some genera have different codes. Example: Acinetobacter
                    ' is AC- in the full list but ACI in the short one, and Enterobacter is EN-
                    ' against ENB.
                    If Not SetBreakpoints Then 'Export, and special features
                        'In these options we set up the default breakpoints.
                        DefaultCategory = "ALL"
                        .Items.Add(DefaultCategory & vbTab & TorroTec_Resources.Resources.AllOrganisms)
                        .Items.Add(OrganismGroups.GramPositiveOrganisms.Code & vbTab & TorroTec_Resources.Resources.AllGramPositiveOrganisms)
                        .Items.Add(OrganismGroups.GramNegativeOrganisms.Code & vbTab & TorroTec_Resources.Resources.AllGramNegativeOrganisms)
                        .Items.Add("EBC" & vbTab & TorroTec_Resources.Resources.AllEnterobacterales)
                        .Items.Add("NFR" & vbTab & TorroTec_Resources.Resources.AllNonFermentingGramNegativeRods)
                        .Items.Add(OrganismGroups.Anaerobes.Code & vbTab & TorroTec_Resources.Resources.AllAnaerobes)
                        .Items.Add(OrganismGroups.Mycobacteria.Code & vbTab & TorroTec_Resources.Resources.AllMycobacteria)
                        .Items.Add(OrganismGroups.Fungi.Code & vbTab & TorroTec_Resources.Resources.AllFungi)
                        .Items.Add(OrganismGroups.Parasites.Code & vbTab & TorroTec_Resources.Resources.AllParasites)
                        .Items.Add("AC-" & vbTab & DynamicTranslator.Organism("Acinetobacter sp."))
                        .Items.Add("AEC" & vbTab & DynamicTranslator.Organism("Aerococcus sp."))
                        .Items.Add("AER" & vbTab & DynamicTranslator.Organism("Aeromonas sp."))
                        .Items.Add("BCS" & vbTab & DynamicTranslator.Organism("Bacillus sp."))
                        .Items.Add("BAC" & vbTab & DynamicTranslator.Organism("Bacteroides sp."))
                        .Items.Add("BUK" & vbTab & DynamicTranslator.Organism("Burkholderia sp."))
                        .Items.Add("CAM" & vbTab & DynamicTranslator.Organism("Campylobacter sp."))
                        .Items.Add("CAN" & vbTab & DynamicTranslator.Organism("Candida sp."))
                        .Items.Add("CI-" & vbTab & DynamicTranslator.Organism("Citrobacter sp."))
                        .Items.Add("COR" & vbTab & DynamicTranslator.Organism("Corynebacterium sp."))
                        .Items.Add("EN-" & vbTab & DynamicTranslator.Organism("Enterobacter sp."))
                        .Items.Add("ENT" & vbTab & DynamicTranslator.Organism("Enterococcus sp."))
                        .Items.Add("ESC" & vbTab & DynamicTranslator.Organism("Escherichia sp."))
                        .Items.Add("FLA" & vbTab & DynamicTranslator.Organism("Flavobacterium sp."))
                        .Items.Add("FRA" & vbTab & DynamicTranslator.Organism("Francisella sp."))
                        .Items.Add("HA-" & vbTab & DynamicTranslator.Organism("Haemophilus sp."))
                        .Items.Add("KL-" & vbTab & DynamicTranslator.Organism("Klebsiella sp."))
                        .Items.Add("LIS" & vbTab & DynamicTranslator.Organism("Listeria sp."))
                        .Items.Add("MO-" & vbTab & DynamicTranslator.Organism("Moraxella sp."))
                        .Items.Add("MOR" & vbTab & DynamicTranslator.Organism("Morganella sp."))
                        .Items.Add("MYC" & vbTab & DynamicTranslator.Organism("Mycobacterium sp."))
                        .Items.Add("MAX" & vbTab & DynamicTranslator.Organism("Mycobacterium avium complex"))
                        .Items.Add("MTX" & vbTab & DynamicTranslator.Organism("Mycobacterium tuberculosis complex"))
                        .Items.Add("SGM" & vbTab & DynamicTranslator.Organism("Other slow-growing Mycobacteria"))
                        .Items.Add("RGM" & vbTab & DynamicTranslator.Organism("Rapidly-growing Mycobacteria"))
                        .Items.Add("NE-" & vbTab & DynamicTranslator.Organism("Neisseria sp."))
                        .Items.Add("PR-" & vbTab & DynamicTranslator.Organism("Proteus sp."))
                        .Items.Add("PRV" & vbTab & DynamicTranslator.Organism("Providencia sp."))
                        .Items.Add("PS-" & vbTab & DynamicTranslator.Organism("Pseudomonas sp."))
                        .Items.Add("SAL" & vbTab & DynamicTranslator.Organism("Salmonella sp."))
                        .Items.Add("SE-" & vbTab & DynamicTranslator.Organism("Serratia sp."))
                        .Items.Add("SHI" & vbTab & DynamicTranslator.Organism("Shigella sp."))
                        .Items.Add("STA" & vbTab & DynamicTranslator.Organism("Staphylococcus sp."))
                        .Items.Add("SCN" & vbTab & DynamicTranslator.Organism("Staphylococcus, coagulase negative"))
                        .Items.Add("STE" & vbTab & DynamicTranslator.Organism("Stenotrophomonas sp."))
                        .Items.Add("STR" & vbTab & DynamicTranslator.Organism("Streptococcus sp."))
                        .Items.Add("SVI" & vbTab & DynamicTranslator.Organism("Streptococcus viridans"))
                        .Items.Add("BS-" & vbTab & DynamicTranslator.Organism("Streptococcus, beta-hemolytic"))
                        .Items.Add("VI-" & vbTab & DynamicTranslator.Organism("Vibrio sp."))
                        .Items.Add("YER" & vbTab & DynamicTranslator.Organism("Yersinia sp."))
                    Else 'Simplified list
                        .Items.Add(OrganismGroups.GramPositiveOrganisms.Code & vbTab & TorroTec_Resources.Resources.AllGramPositiveOrganisms)
                        .Items.Add(OrganismGroups.Anaerobes.Code & vbTab & TorroTec_Resources.Resources.Anaerobes)
                        .Items.Add("AN-" & vbTab & TorroTec_Resources.Resources.Anaerobes & ", " & TorroTec_Resources.Resources.GramNegative)
                        .Items.Add("AN+" & vbTab & TorroTec_Resources.Resources.Anaerobes & ", " & TorroTec_Resources.Resources.GramPositive)
                        .Items.Add("ACI" & vbTab & DynamicTranslator.Organism("Acinetobacter sp."))
                        .Items.Add("BAC" & vbTab & DynamicTranslator.Organism("Bacteroides sp."))
                        .Items.Add("CAM" & vbTab & DynamicTranslator.Organism("Campylobacter sp."))
                        .Items.Add("COR" & vbTab & DynamicTranslator.Organism("Corynebacterium sp."))
                        .Items.Add("ENB" & vbTab & DynamicTranslator.Organism("Enterobacter sp."))
                        .Items.Add("ENT" & vbTab & DynamicTranslator.Organism("Enterococcus sp."))
                        .Items.Add("HAE" & vbTab & DynamicTranslator.Organism("Haemophilus sp."))
                        .Items.Add("KLE" & vbTab & DynamicTranslator.Organism("Klebsiella sp."))
                        .Items.Add("PSE" & vbTab & DynamicTranslator.Organism("Pseudomonas sp."))
                        .Items.Add("SHI" & vbTab & DynamicTranslator.Organism("Shigella sp."))
                        .Items.Add("SAL" & vbTab & DynamicTranslator.Organism("Salmonella sp."))
                        .Items.Add("STA" & vbTab & DynamicTranslator.Organism("Staphylococcus sp."))
                        .Items.Add("SCN" & vbTab & DynamicTranslator.Organism("Staphylococcus, coagulase negative"))
                        .Items.Add("STR" & vbTab & DynamicTranslator.Organism("Streptococcus sp."))
                        .Items.Add("SVI" & vbTab & DynamicTranslator.Organism("Streptococcus viridans"))
                    End If

                    ' Add codes for the protozoa and helminths
                Case CommonFields.Hidden.OrganismType
                    ' The built-in organism type codes come first, and the p and h rows are
                    ' appended after them.
                    CodeListLibrary.AddCodesToListBox(OrganismTypeCodes.DefaultList, TheListBox)
                    .Items.Add("p" & vbTab & TorroTec_Resources.Resources.Protozoa)
                    .Items.Add("h" & vbTab & TorroTec_Resources.Resources.Helminths)

                Case CommonFields.Microbiology.BetaLactamase, CommonFields.Microbiology.ESBL,
                        "OXA_SCREEN", "MLS_DTEST", "DTEST_ERY", CommonFields.Microbiology.MRSA,
                        CommonFields.Microbiology.VRE, CommonFields.Microbiology.MrsaScreeningTest,
                        CommonFields.Microbiology.InducibleClindamycinResistance, CommonFields.Microbiology.BLNAR,
                        CommonFields.Microbiology.CarbapenemResistance, CommonFields.Microbiology.AmpC
                    ' Each screening test in this case takes the same two values: + for positive
                    ' and - for negative.
                    .Items.Add("+" & vbTab & TorroTec_Resources.Resources.Positive)
                    .Items.Add("-" & vbTab & TorroTec_Resources.Resources.Negative)

                Case CommonFields.Microbiology.TestMethod
                    ' For test methods the method name itself is the code, and the text after the
                    ' tab is empty.
                    .Items.Add(TorroTec_Resources.Resources.DiskDiffusion & vbTab & "")
                    .Items.Add(TorroTec_Resources.Resources.MIC & vbTab & "")
                    .Items.Add(TorroTec_Resources.Resources.Etest & vbTab & "")

                Case "ANTIBIOTIC"
                    ' The first row has an empty code part and fixed, untranslated text.
                    .Items.Add(vbTab & "(User-defined antibiotic)")

                    For Each DbRow As DataRow In g_AntibioticsTable.Rows
                        'Read the table
                        AntibioticCode = DatabaseHelper.NullSafeString(DbRow("WHON5_CODE"))
                        AntibioticName = DynamicTranslator.Antibiotic(DatabaseHelper.NullSafeString(DbRow("ANTIBIOTIC")))
                        AntibioticGuidelines = DatabaseHelper.NullSafeString(DbRow("GUIDELINES"))
                        AntibioticPotency = DatabaseHelper.NullSafeString(DbRow("POTENCY"))

                        ' Each special test row is slotted in ahead of the first antibiotic that
                        ' has a code and whose translated name sorts after the test name in a
                        ' case-insensitive text comparison. Example: with rows Amikacin,
                        ' Cefotaxime, Gentamicin, the Beta-lactamase row lands before Cefotaxime
                        ' and the ESBL row before Gentamicin. If no antibiotic sorts after a test
                        ' name, that test's row is never added.
                        If Not String.IsNullOrEmpty(AntibioticCode) AndAlso
                               StrComp(AntibioticName, DynamicTranslator.DataField("Beta-lactamase"), CompareMethod.Text) > 0 AndAlso
                               BetaLactamaseDone = False Then
                            .Items.Add("BETA" & vbTab & DynamicTranslator.DataField("Beta-lactamase"))
                            BetaLactamaseDone = True
                        End If

                        If Not String.IsNullOrEmpty(AntibioticCode) AndAlso
                               StrComp(AntibioticName, DynamicTranslator.DataField("ESBL"), CompareMethod.Text) > 0 AndAlso
                               ESBLDone = False Then
                            .Items.Add("ESBL" & vbTab & DynamicTranslator.DataField("ESBL"))
                            ESBLDone = True
                        End If

                        If Not String.IsNullOrEmpty(AntibioticCode) AndAlso
                               StrComp(AntibioticName, DynamicTranslator.DataField("Inducible clindamycin resistance"), CompareMethod.Text) > 0 AndAlso
                               IndClinDone = False Then
                            .Items.Add("INDUC_CLI" & vbTab & DynamicTranslator.DataField("Inducible clindamycin resistance"))
                            IndClinDone = True
                        End If

                        ' The carbapenem row uses the resource text for both the comparison and
                        ' the label, while the other three tests use DynamicTranslator.DataField.
                        If Not String.IsNullOrEmpty(AntibioticCode) AndAlso
                               StrComp(AntibioticName, TorroTec_Resources.Resources.CarbapenemResistance, CompareMethod.Text) > 0 AndAlso
                               CarbDone = False Then
                            .Items.Add("CARBAPENEM" & vbTab & TorroTec_Resources.Resources.CarbapenemResistance)
                            CarbDone = True
                        End If

                        ' The code part is the antibiotic code followed by the short potency from
                        ' Misc.MakeShortPotency. The text is the full name built from name,
                        ' guidelines and potency. Rows with an empty code are still listed.
                        .Items.Add(AntibioticCode &
                               Misc.MakeShortPotency(AntibioticPotency) & vbTab &
                               CodeLookup.MakeFullAntibioticName(AntibioticName, AntibioticGuidelines, AntibioticPotency))
                    Next

                Case "ANTIBIOTIC RESULT"
                    ' Three interpretation codes, listed in the order R, I, S.
                    .Items.Add("R" & vbTab & TorroTec_Resources.Resources.Resistant)
                    .Items.Add("I" & vbTab & TorroTec_Resources.Resources.Intermediate)
                    .Items.Add("S" & vbTab & TorroTec_Resources.Resources.Susceptible)

                Case Else
                    'Add default items
                    For CodesMax = 1 To UBound(TheCodeListCodes)
                        ' Fallback for any other variable: the caller's code and description
                        ' arrays are paired by index, starting at 1. A descriptions array with a
                        ' lower upper bound raises an index error that goes to ErrorHandler,
                        ' leaving the entries added so far.
                        .Items.Add(TheCodeListCodes(CodesMax) & vbTab & TheCodeListDescriptions(CodesMax))
                    Next
            End Select
        End With

        ' Normal exit. Without it, execution would run on into the error handler.
        Exit Sub 'Value list updated

ErrorHandler:
        ' The error is reported under the name UpdateValueList and this module's name, then the
        ' method returns, so the list box keeps only the entries added before the error.
        SystemErrorHandler(Err.Number, Err.Description, "UpdateValueList", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub
#End Region

End Module
End Namespace
