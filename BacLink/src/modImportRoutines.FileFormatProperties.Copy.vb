' Turns the import file format stored in a configuration into default parsing settings, and builds
' the SQL that reads isolate rows from one linked database. GetImportFileFormatProperties starts
' from generic code lists and date formats, and one branch per format constant overrides them. It
' then writes the proprietary flags and dictionary name bases into the configuration on every
' call. Dates and the sex, test-method, interpretation and beta-lactamase codes are written only
' when SetDefaultValues is True, and in that mode most branches first call a helper that fills
' field defaults. The second method returns a count query and a select query that share one FROM
' and WHERE clause, so both cover the same rows.
Imports TorroTec

Namespace BacLink
Partial Module modImportRoutines

#Region "   ATTRIBUTES & FIELDS"

    ''' <summary>
    ''' TheConfiguration is changed in place through ByRef. SetDefaultValues is only read here,
    ''' apart from being handed to some field helpers.
    ''' </summary>
    Public Sub GetImportFileFormatProperties(ByRef TheConfiguration As Type_BacLinkConfiguration, ByRef SetDefaultValues As Boolean)

        '   Gets the contect of the form shown when the user selects File menu>Configuation>Import File Format

        Dim TheFileFormat As String
        ' Both flags start False, and several branches set only one of them. Text, dBASE, Access,
        ' Excel and ASTM/HL7 leave both False. The NARMS branch sets only the file flag, so its
        ' fixed flag is stored as False.
        Dim IsProprietaryFile As Boolean = False
        Dim IsProprietaryFixed As Boolean = False
        Dim SpecimenDateFormat As String = String.Empty
        Dim BirthDateFormat As String = String.Empty
        Dim MaleSexCodes As String = String.Empty
        Dim FemaleSexCodes As String = String.Empty
        Dim OtherSexCodes As String = String.Empty
        Dim UnknownSexCodes As String = String.Empty
        ' IgnoreSexCodes and IgnoredTestMethods are never reassigned, so a call with
        ' SetDefaultValues True always clears those two configuration lists to empty.
        Dim IgnoreSexCodes As String = String.Empty
        Dim IgnoredTestMethods As String = String.Empty
        Dim DiskCodes As String = String.Empty
        Dim MicCodes As String = String.Empty
        Dim ETestCodes As String = String.Empty
        Dim ResistantCodes As String = String.Empty
        Dim SusceptibleCodes As String = String.Empty
        Dim IntermediateCodes As String = String.Empty
        Dim IgnoredInterpretationCodes As String = String.Empty
        Dim BetaPositiveCodes As String = String.Empty
        Dim BetaNegativeCodes As String = String.Empty
        Dim IgnoredBetaLactamaseCodes As String = String.Empty
        ' The dictionary names start empty and are written back unconditionally. A format that
        ' names no dictionary, such as plain text, therefore resets every dictionary base to empty
        ' even when SetDefaultValues is False. The location name is assigned in no branch.
        Dim sOrganismDictionaryName As String = String.Empty
        Dim sAntibioticDictionaryName As String = String.Empty
        Dim sSpecimenDictionaryName As String = String.Empty
        Dim sLocationDictionaryName As String = String.Empty

        ' Each code list is one comma-separated string. A branch replaces a whole list rather than
        ' adding to it, so after the MICLIS branch only "M" counts as male.
        MaleSexCodes = "M,MALE"
        FemaleSexCodes = "F,FEMALE"
        OtherSexCodes = "O,OTH,OTHER"
        UnknownSexCodes = "U,X,UNK,UNKNOWN,UNSPECIFIED"

        BetaPositiveCodes = "POS,+,POSITIVE,P"
        BetaNegativeCodes = "NEG,-,NEGATIVE,N"
        IgnoredBetaLactamaseCodes = "NA,N/A,NO RESULT,N/R,TRM"

        DiskCodes = "DISK,KB"
        MicCodes = "MIC"
        ETestCodes = "ETEST"

        ' Formats that never assign BirthDateFormat keep D/M/Y. DisaLab and the PrilaLia formats set
        ' only the specimen date, so they fall in this group.
        SpecimenDateFormat = "D/M/Y"
        BirthDateFormat = "D/M/Y"

        ResistantCodes = "R,RESISTANT"
        SusceptibleCodes = "S,SUSCEPTIBLE"
        IntermediateCodes = "I,INTERMEDIATE"
        IgnoredInterpretationCodes = "NA,N/A,NO RESULT,N/R,TRM"

        ' The string format is compared against constants and literals in order, and only the
        ' first match runs. An unrecognised value matches nothing and keeps every generic default.
        ' The empty branches, such as text, Excel and "MASTSCAN", keep the defaults while still
        ' counting as a match.
        TheFileFormat = TheConfiguration.ImportFile.FileFormat
        If TheFileFormat = BacLinkInputFileFormats.TextDelimited _
            OrElse TheFileFormat = BacLinkInputFileFormats.TextFixedColumns Then

        ElseIf TheFileFormat = BacLinkInputFileFormats.dBASE _
            OrElse TheFileFormat = BacLinkInputFileFormats.Access Then

            SpecimenDateFormat = "YYYYMMDD"
            BirthDateFormat = "YYYYMMDD"

        ElseIf TheFileFormat = BacLinkInputFileFormats.Excel Then

        ElseIf TheFileFormat = "ASTM" _
            OrElse TheFileFormat = "HL7" Then
            SpecimenDateFormat = "YYYYMMDD"
            BirthDateFormat = "YYYYMMDD"

        ElseIf TheFileFormat = "MASTRADIUS" Then
            IsProprietaryFile = True
            IsProprietaryFixed = True

        ElseIf TheFileFormat = "MASTSCAN" Then

        ElseIf TheFileFormat = BacLinkInputFileFormats.MICLIS Then
            IsProprietaryFile = True
            IsProprietaryFixed = True
            ' These two assignments repeat the generic default; the branch differs from the
            ' defaults only in its flags, its sex codes and its field helper.
            SpecimenDateFormat = "D/M/Y"
            BirthDateFormat = "D/M/Y"
            MaleSexCodes = "M"
            FemaleSexCodes = "K"
            If SetDefaultValues = True Then
                ' set default field id numbers for MicLis export file
                Call GetMICLISFields()
            End If

        ElseIf TheFileFormat = BacLinkInputFileFormats.MIKRA_Croatia Then

            '   MikraBiolot is a proprietary format, supported by CALNEVIO 5/2011
            IsProprietaryFile = True
            IsProprietaryFixed = True

            SpecimenDateFormat = "YYYYMMDD"
            ' The birth date format holds only "Y", a year alone, while the specimen date is a
            ' full eight-digit date.
            BirthDateFormat = "Y"

            MaleSexCodes = "M"
            ' Female is a single character built from a character code rather than a letter.
            ' Interpretations in this branch are the digits 0, 2 and 3 instead of letters.
            FemaleSexCodes = Chr(&H8E)  '   on import, should be converted to upper case where Croatia-specific logic is implemented 4/2012
            ResistantCodes = "0"
            IntermediateCodes = "2"
            SusceptibleCodes = "3"

        ElseIf TheFileFormat = "MIC 2000" Then
            ' IsProprietaryFile is left False here, so this format is stored with both proprietary
            ' flags False.
            IsProprietaryFixed = False
            SpecimenDateFormat = "Y.M.D"
            BirthDateFormat = "Y.M.D"
            If SetDefaultValues = True Then
                ' This helper and the next two take SetDefaultValues as an argument; the other
                ' helpers take none.
                Call GetMic2000Fields(SetDefaultValues)
            End If

        ElseIf TheFileFormat = "MICROSCAN (KENTAI)" Then
            IsProprietaryFile = True
            IsProprietaryFixed = False

            SpecimenDateFormat = "YYMMDD"
            BirthDateFormat = "YYMMDD"
            If SetDefaultValues = True Then
                Call GetMicroscanKentaiFields(SetDefaultValues)
            End If

        ElseIf TheFileFormat = "MICROSCAN (MAE)" Then
            IsProprietaryFile = True
            IsProprietaryFixed = False

            SpecimenDateFormat = "Y/M/D"
            BirthDateFormat = "Y/M/D"
            If SetDefaultValues = True Then
                Call GetMicroscanMAEFields(SetDefaultValues)
            End If

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.MicroscanInterface Then
            IsProprietaryFile = True
            IsProprietaryFixed = True

            SpecimenDateFormat = "YYYYMMDD"
            BirthDateFormat = "YYYYMMDD"
            sOrganismDictionaryName = "CodeDict_Organism_MicroScan_Interface"
            sAntibioticDictionaryName = "CodeDict_Antibiotic_MicroScan"
            ' Only the resistant list is replaced here, so the generic susceptible and
            ' intermediate lists still apply.
            ResistantCodes = "R, EBL"

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.MicroscanLabPro Then
            IsProprietaryFile = True
            IsProprietaryFixed = False
            sOrganismDictionaryName = "CodeDict_Organism_MicroScan"
            sAntibioticDictionaryName = "CodeDict_Antibiotic_MicroScan"

            ' The country comes from the global MainModule configuration, not from
            ' TheConfiguration. With "JPN" the dates are Y/M/D and the beta codes are "+" and "-".
            ' Any other code, for example "USA", gives M/D/Y and word-based beta codes.
            Select Case MainModule.g_BaclinkConfig.CountryCode
                Case "JPN"
                    SpecimenDateFormat = "Y/M/D"
                    BirthDateFormat = "Y/M/D"
                    BetaPositiveCodes = "+"
                    BetaNegativeCodes = "-"
                Case Else
                    SpecimenDateFormat = "M/D/Y"
                    BirthDateFormat = "M/D/Y"
                    BetaPositiveCodes = "Positive, BETA LAC POS"
                    BetaNegativeCodes = "Negative, BETA LAC NEG"
            End Select

            If SetDefaultValues = True Then
                Call GetMicroscanLabproExportFields()
            End If


        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.BD_Epicenter Then
            IsProprietaryFile = True
            IsProprietaryFixed = False
            sOrganismDictionaryName = "CodeDict_Organism_BDEpiCenter"
            sAntibioticDictionaryName = "CodeDict_Antibiotic_BDEpiCenter"
            SpecimenDateFormat = "M/D/Y"
            ' The two date formats differ only in separator: specimen dates use slashes and birth
            ' dates use hyphens.
            BirthDateFormat = "M-D-Y"

            ' "R" counts as beta-positive and "N" and "X" as negative here. This overrides the
            ' generic lists, in which "N" also appeared as negative.
            BetaPositiveCodes = "+,R"
            BetaNegativeCodes = "-,N,X"
            If SetDefaultValues = True Then
                Call GetBDEpiCenterExportFields()
            End If

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.NARMS Then
            IsProprietaryFile = True
            SpecimenDateFormat = "YYYYMMDD"
            BirthDateFormat = "YYYYMMDD"
            If SetDefaultValues = True Then
                Call GetNarmsFields()
            End If

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.Osiris Then
            IsProprietaryFile = True
            IsProprietaryFixed = True
            SpecimenDateFormat = "D M Y"
            BirthDateFormat = "D M Y"
            sOrganismDictionaryName = "CodeDict_Organism_Osiris"
            sAntibioticDictionaryName = "CodeDict_Antibiotic_Osiris"


        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.SensititreInterface Then
            IsProprietaryFile = True
            IsProprietaryFixed = True
            SpecimenDateFormat = "YYYYMMDD"
            BirthDateFormat = "YYYYMMDD"
            sOrganismDictionaryName = "CodeDict_Organism_Sensititre"
            sAntibioticDictionaryName = "CodeDict_Antibiotic_Sensititre"

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.SensititreExport Then
            IsProprietaryFile = True
            SpecimenDateFormat = "YYYY-MM-DD"
            BirthDateFormat = "YYYY-MM-DD"
            sOrganismDictionaryName = "CodeDict_Organism_Sensititre_Export"
            sAntibioticDictionaryName = "CodeDict_Antibiotic_Sensititre_Export"
            If SetDefaultValues = True Then
                Call GetSensititreExportFields()
            End If

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.SIRscan Then
            IsProprietaryFile = True
            IsProprietaryFixed = True
            SpecimenDateFormat = "D/M/Y"
            BirthDateFormat = "D/M/Y"
            sOrganismDictionaryName = "CodeDict_Organism_SirScan"
            sAntibioticDictionaryName = "CodeDict_Antibiotic_SirScan"

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.Vitek_Observa Then
            IsProprietaryFile = True

            ' Country "USA" or "JPN" gives month-first dates. Every other value, including an
            ' empty one, falls to day-first.
            Select Case MainModule.g_BaclinkConfig.CountryCode
                Case "USA", "JPN"
                    SpecimenDateFormat = "M/D/Y"
                    BirthDateFormat = "M/D/Y"
                Case Else
                    SpecimenDateFormat = "D/M/Y"
                    BirthDateFormat = "D/M/Y"
            End Select

            MaleSexCodes = "M,Male,Masculino"       ' M_SEX = "M" and M_SEX = "Male"
            FemaleSexCodes = "F,Female,Femenino"    ' M_SEX = "F" and M_SEX = "Female"

            ' The tokens "POS" and "NEG" are read as resistant and susceptible interpretations.
            ' The beta-lactamase lists keep their generic values, which also contain POS and NEG.
            ResistantCodes = "R,SYN-R,POS"
            SusceptibleCodes = "S,SYN-S,NEG"
            sOrganismDictionaryName = "CodeDict_Organism_Vitek"
            sAntibioticDictionaryName = "CodeDict_Antibiotic_Vitek"
            If SetDefaultValues = True Then
                Call GetVitekObservaFields()
            End If

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.Vitek_Compact Then
            IsProprietaryFile = True
            IsProprietaryFixed = False
            SpecimenDateFormat = "M/D/Y"
            BirthDateFormat = "M/D/Y"
            ' This branch narrows the beta-lactamase lists to single words while reusing the same
            ' words as interpretation codes.
            BetaPositiveCodes = "POS"
            BetaNegativeCodes = "NEG"
            ResistantCodes = "R,POS"
            SusceptibleCodes = "S,NEG"
            sOrganismDictionaryName = "CodeDict_Organism_Vitek"
            sAntibioticDictionaryName = "CodeDict_Antibiotic_Vitek"

            If SetDefaultValues = True Then
                Call GetVitekCompactFields()
            End If

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.Copernico Then
            IsProprietaryFile = True
            SpecimenDateFormat = "D/M/Y"
            BirthDateFormat = "D/M/Y"
            ResistantCodes = "R,SYN-R"
            SusceptibleCodes = "S,SYN-S"
            sOrganismDictionaryName = "CodeDict_Organism_Vitek"
            sAntibioticDictionaryName = "CodeDict_Antibiotic_Vitek"
            If SetDefaultValues = True Then
                Call GetCopernicoFields()
            End If

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.MEDITECH Then
            IsProprietaryFile = True
            SpecimenDateFormat = "M/D/Y"
            BirthDateFormat = "M/D/Y"
            ' Only a specimen dictionary base is set here, so the organism and antibiotic bases
            ' are written as empty.
            sSpecimenDictionaryName = "CodeDict_Specimen_FullText"
            If SetDefaultValues = True Then
                Call GetMeditechFields()
            End If


        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.Sunquest Then
            IsProprietaryFile = True
            SpecimenDateFormat = "M/D/Y"
            BirthDateFormat = "M/D/Y"
            If SetDefaultValues = True Then
                Call GetSunQuestFields()
            End If

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.Cerner_Millennium Then
            IsProprietaryFile = True
            SpecimenDateFormat = "M/D/Y"
            BirthDateFormat = "M/D/Y"
            If SetDefaultValues = True Then
                Call GetCernerMillenniumFields()
            End If

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.QUARIVAN_Excel Then
            IsProprietaryFile = True
            IsProprietaryFixed = True
            ' The test-method codes here are full phrases, and the two MIC phrases are one
            ' comma-separated list. The dates keep the generic D/M/Y.
            DiskCodes = "Disk diffusion method"
            MicCodes = "Agar gel dilution method, Microbroth dilution method"
            ETestCodes = "E-test"
            If SetDefaultValues = True Then
                Call GetQuarivanFields()
            End If

        ElseIf TheFileFormat = BacLinkInputFileFormats.ALIS Then
            IsProprietaryFile = True
            IsProprietaryFixed = True
            SpecimenDateFormat = "YYYY-MM-DD"
            BirthDateFormat = "YYYY-MM-DD"
            If SetDefaultValues = True Then
                Call GetALIS_Fields()
            End If

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.HISP_India_DHIS2 Then
            IsProprietaryFile = True
            SpecimenDateFormat = "YYYYMMDD"
            BirthDateFormat = "YYYYMMDD"
            If SetDefaultValues = True Then
                Call GetHispIndiaDhis2Fields()
            End If

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.SILAB Then
            IsProprietaryFile = True
            SpecimenDateFormat = "YYYYMMDD"
            BirthDateFormat = "YYYYMMDD"
            If SetDefaultValues = True Then
                Call GetSilabFields()
            End If

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.DisaLab Then
            IsProprietaryFile = True
            ' The specimen format includes a time part with milliseconds. The birth date is not
            ' assigned and stays D/M/Y.
            SpecimenDateFormat = "YYYY-MM-DD HH:mm:ss.fff"
            MicCodes = "MIC"
            If SetDefaultValues = True Then
                Call GetDisaLabFields()
            End If

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.LabBook Then
            IsProprietaryFile = True
            SpecimenDateFormat = "YYYY-MM-DD"
            BirthDateFormat = "YYYY-MM-DD"
            DiskCodes = "DISK"
            MicCodes = "CMI"
            ' An empty ETest list here replaces the generic "ETEST".
            ETestCodes = ""
            If SetDefaultValues = True Then
                Call GetLabBookFields()
            End If

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.BLIS Then
            IsProprietaryFile = True
            SpecimenDateFormat = "YYYY-MM-DD HH:mm:ss"
            BirthDateFormat = "YYYY-MM-DD HH:mm:ss"
            DiskCodes = "Disk"
            MicCodes = "MIC"
            ETestCodes = "ETest"
            If SetDefaultValues = True Then
                Call GetBLIS_Fields()
            End If

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.SENAITE Then
            'CALNEVIO 5.6/2022.2
            IsProprietaryFile = True
            SpecimenDateFormat = "DD/MM/YYYY"
            BirthDateFormat = "DD/MM/YYYY"
            sOrganismDictionaryName = "CodeDict_Organism_SENAITE"
            sAntibioticDictionaryName = "CodeDict_Antibiotic_SENAITE"
            If SetDefaultValues = True Then
                Call GetSENAITE_Fields()
            End If

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.PrilaLia_Text _
            OrElse TheFileFormat = TorroTec.BacLinkInputFileFormats.PrilaLia_Excel Then
            'CALNEVIO 5.5/2023.1 Imports Excel or text version
            IsProprietaryFile = True
            IsProprietaryFixed = False

            ' PrilaLia text and PrilaLia Excel share every setting except the specimen date format.
            If TheConfiguration.ImportFile.FileFormat = TorroTec.BacLinkInputFileFormats.PrilaLia_Text Then
                SpecimenDateFormat = "YYYY-MM-DD"
            Else
                SpecimenDateFormat = "YYYYMMDD"
            End If

            DiskCodes = "DISK,KB,DD"
            MicCodes = "MIC,BD,SIRSCAN,VITEK,SENSISYS,BMICRO,AUTO"
            ETestCodes = "ETEST,CGT"
            sOrganismDictionaryName = "CodeDict_Organism_PrilaLia"
            sAntibioticDictionaryName = "CodeDict_Antibiotic_PrilaLia"
            sSpecimenDictionaryName = "CodeDict_Specimen_PrilaLia"
            If SetDefaultValues = True Then
                Call GetPrilaLia_Fields()
            End If

        ElseIf TheFileFormat = TorroTec.BacLinkInputFileFormats.DalmeRix_CSV Then
            'CALNEVIO 5.6 imports DalmeRix_CSV
            IsProprietaryFile = True
            SpecimenDateFormat = "YYYYMMDD"
            BirthDateFormat = "YYYYMMDD"
            If SetDefaultValues = True Then
                Call GetDalmeRixFields()
            End If
        End If

        ' These writes happen whatever SetDefaultValues is, so switching formats always refreshes
        ' the flags and dictionary names.
        TheConfiguration.ImportFile.Proprietary = IsProprietaryFile
        TheConfiguration.ImportFile.ProprietaryFixed = IsProprietaryFixed
        TheConfiguration.AntibioticDictionary.DictFileNameBase = sAntibioticDictionaryName
        TheConfiguration.SpecimenDictionary.DictFileNameBase = sSpecimenDictionaryName
        TheConfiguration.OrganismDictionary.DictFileNameBase = sOrganismDictionaryName
        TheConfiguration.LocationDictionary.DictFileNameBase = sLocationDictionaryName

        ' Below this point nothing runs unless defaults are requested. A False call leaves the
        ' configuration's date formats and code lists as they were.
        If SetDefaultValues = True Then
            'set many form values
            TheConfiguration.SpecimenDate.DateFormat = SpecimenDateFormat
            TheConfiguration.BirthDate.DateFormat = BirthDateFormat
            ' This runs after any field helper called in the branch, so it replaces a date format
            ' a helper may have set on this field. A field number of zero or less skips writing
            ' into g_BacLinkFields.
            If g_FieldNumber.SpecimenDate > 0 Then
                g_BacLinkFields(g_FieldNumber.SpecimenDate).ImportField.DateField.DateFormat = SpecimenDateFormat
            End If
            If g_FieldNumber.DateOfBirth > 0 Then
                g_BacLinkFields(g_FieldNumber.DateOfBirth).ImportField.DateField.DateFormat = BirthDateFormat
            End If

            ' Every code list is written, including the unchanged generic ones, so lists edited
            ' earlier in the configuration are overwritten with this format's defaults.
            TheConfiguration.MaleCodes = MaleSexCodes
            TheConfiguration.FemaleCodes = FemaleSexCodes
            TheConfiguration.OtherSexCodes = OtherSexCodes
            TheConfiguration.UnknownSexCodes = UnknownSexCodes
            TheConfiguration.IgnoredSexCodes = IgnoreSexCodes

            TheConfiguration.DiskCodes = DiskCodes
            TheConfiguration.MicCodes = MicCodes
            TheConfiguration.ETestCodes = ETestCodes
            TheConfiguration.IgnoredTestMethods = IgnoredTestMethods

            TheConfiguration.ResistantCodes = ResistantCodes
            TheConfiguration.SusceptibleCodes = SusceptibleCodes
            TheConfiguration.IntermediateCodes = IntermediateCodes
            TheConfiguration.IgnoredInterpretationCodes = IgnoredInterpretationCodes

            TheConfiguration.BetaPositiveCodes = BetaPositiveCodes
            TheConfiguration.BetaNegativeCodes = BetaNegativeCodes
            TheConfiguration.IgnoredBetaLactamaseCodes = IgnoredBetaLactamaseCodes
        End If
    End Sub

    ''' <summary>
    ''' Builds two Access-style SQL strings, returned through ByRef parameters, over the same joined
    ''' tables and filters. rowCountSql counts the matching rows and selectCmdText returns them
    ''' ordered by isolate.
    ''' </summary>
    Private Sub LinkTablesCroatiaMikra(ByVal TheStartDate As DateTime, ByVal TheEndDate As DateTime, ByRef rowCountSql As String, ByRef selectCmdText As String)

        '   This function creates the command for the data adapter that selects all relevant isolates

        Dim strSQL As String
        Dim sqlFrom As String
        Dim sqlCountRows As String


        ' The select list reads patient, request, material, sample, isolate, organism and
        ' antibiotic-result columns. One bracketed column name contains a character built from a
        ' character code.
        strSQL = "SELECT "
        strSQL &= "zahtjev.veza, pac.prime, pac.spol, pac.[godina ro" & Chr(240) & "enja], zahtjev.datum, zahtjev.odjel, "
        strSQL &= "MMaterijal.materijal, "
        strSQL &= "uzorak.komentar, uzorak.[komentar reze], uzorak.broj, izolat.rbr, "
        strSQL &= "MBakterije.IME, MAtb.naziv, ATB.zona, ATB.osjetljivost "

        ' The count query reuses sqlFrom unchanged, so its total matches the number of rows the
        ' select returns.
        sqlCountRows = "SELECT COUNT(1) "

        ' Each join is wrapped in its own parentheses, the nesting that Access SQL needs when more
        ' than two tables are joined in one FROM clause.
        sqlFrom = "FROM (((((((zahtjev "
        sqlFrom &= "LEFT JOIN uzorak ON zahtjev.rbr = uzorak.veza) "
        sqlFrom &= "LEFT JOIN pac ON zahtjev.veza = pac.rbr) "
        sqlFrom &= "LEFT JOIN izolat ON uzorak.rbr = izolat.veza) "
        sqlFrom &= "LEFT JOIN MBakterije ON izolat.izolat = MBakterije.rbr) "
        sqlFrom &= "LEFT JOIN ATB ON izolat.rbr = ATB.veza) "
        sqlFrom &= "LEFT JOIN MTestovi ON uzorak.uzorak = MTestovi.rbr) "
        sqlFrom &= "LEFT JOIN MMaterijal ON MTestovi.materijal = MMaterijal.rbr) "
        sqlFrom &= "LEFT JOIN MAtb ON ATB.ATB = MAtb.rbr "

        sqlFrom &= "Where "
        ' Requiring izolat.veza to be non-null drops samples with no isolate, so the left joins up
        ' to the isolate table act like inner joins.
        sqlFrom &= "uzorak.Status = Yes "
        sqlFrom &= "And izolat.veza Is Not Null "

        'add a date limitation condition if the user pecifies any particular date range
        If TheStartDate <> DateTime.MinValue AndAlso TheStartDate <> DateTime.MaxValue Then
            ' For example, a start of 2020-01-01 adds a lower bound. DateTime.MinValue,
            ' DateTime.MaxValue or any date in year 100 adds none. The @startDate placeholder
            ' appears only in that first case.
            If TheStartDate.Year <> 100 Then
                sqlFrom &= "And datum>= @startDate "
            End If
        End If

        If TheEndDate <> DateTime.MinValue AndAlso TheEndDate <> DateTime.MaxValue Then
            ' An end date in year 9999, such as 9999-12-31, leaves the range open at the top, as
            ' do MinValue and MaxValue. Otherwise @endDate is added as an inclusive upper bound.
            If TheEndDate.Year <> 9999 Then 'To the end of data if TheEndDate = "99991231" 
                sqlFrom &= "And datum<= @endDate "
            End If
        End If

        ' Instr returns 0 when the fragment is absent. Each condition keeps only rows whose
        ' lower-cased organism name contains none of the listed fragments.
        sqlFrom &= "And Instr(lcase(MBakterije.IME), 'steriln') = 0 "
        sqlFrom &= "And Instr(lcase(MBakterije.IME), 'nisu izoliran') = 0 "
        sqlFrom &= "And Instr(lcase(MBakterije.IME), 'nije izoliran') = 0 "
        sqlFrom &= "And Instr(lcase(MBakterije.IME), 'nije detekt') = 0 "
        sqlFrom &= "And Instr(lcase(MBakterije.IME), 'nije dokaz') = 0 "
        sqlFrom &= "And Instr(lcase(MBakterije.IME), 'negativ') = 0 "
        sqlFrom &= "And Instr(lcase(MBakterije.IME), 'flora') = 0 "
        sqlFrom &= "And Instr(lcase(MBakterije.IME), 'kontamin') = 0 "
        sqlFrom &= "And Instr(lcase(MBakterije.IME), 'ne zadov') = 0 "
        sqlFrom &= "And Instr(lcase(MBakterije.IME), 'materijala za pretragu') = 0 "
        sqlFrom &= "And Instr(lcase(MBakterije.IME), 'soj se ne ') = 0 "
        sqlFrom &= "And Instr(lcase(MBakterije.IME), 'virus') = 0 "
        sqlFrom &= "And Instr(lcase(MBakterije.IME), ' vrsta ') = 0 "
        ' This fragment and the next are built with character codes joined into the SQL text; they
        ' are matched the same way as the plain fragments.
        sqlFrom &= "And Instr(lcase(MBakterije.IME), 'mije" & Chr(154) & "ana') = 0 "
        sqlFrom &= "And Instr(lcase(MBakterije.IME), 'nije na" & Chr(240) & "') = 0 "
        ' Comparing with 1 excludes only names that begin with this fragment; a name containing it
        ' later is kept.
        sqlFrom &= "And Instr(lcase(MBakterije.IME), 'positivan') <> 1 "

        ' Only the select query gets the ORDER BY. Ordering by izolat.rbr keeps all antibiotic
        ' rows of one isolate next to each other.
        rowCountSql = sqlCountRows & sqlFrom
        selectCmdText = strSQL & sqlFrom & "ORDER BY izolat.rbr"
    End Sub

#End Region

End Module
End Namespace
