/*
 * Converts fixed-column specifications such as "COLUMN 5-8" into a 1-based start and a length,
 * slices fixed-width records into string arrays using those positions, and chooses per-format
 * import defaults for a configuration. The two slicing routines read LocalStartPosition and
 * LocalFieldLength (or the drug name and result equivalents), treat a start of zero as "not in
 * this record", and pass the rest to Strings.Mid. ParseFixedRecordAllFields works on a
 * caller-supplied field list, while ParseFixedColumns reads the shared Globals.BacLinkFields and
 * Globals.ImportFileDrugs. GetImportFileFormatProperties starts from generic code lists, overrides
 * them by format name, and writes them back into the configuration. FixFileFormatName maps older
 * format names onto the current ones.
 */
using Microsoft.VisualBasic;
using System;
using System.Windows.Forms;

namespace BacLink
{
    static partial class ImportRoutines
    {

    /// <summary>
    /// Worked example for "COLUMN 5-8": the space is at 7, so ColumnText is "COLUMN" and
    /// ColumnRange is "5-8". Val stops at the hyphen and gives start 5, the end text is "8", and
    /// the length is 8-5+1=4. "COLUMN 12" gives start 12, length 1. "COLUMN 3-end" gives length 99.
    /// The keyword check is case-sensitive, but END is upper-cased before comparing. Both ref
    /// values are written only when the keyword matches; otherwise they keep whatever the caller
    /// passed in.
    /// </summary>
    public static void GetFixedColumnStartAndLength(string TheFieldName, ref int TheStartPos, ref int TheFieldLength)
    {
        // This sub computes the starting position and field length for a specified import field (e.g. COLUMN 5-8).
        // If the entry from the import file is not in the form "COLUMN #-#" then TheStartPos will be returned as zero 
        // indicating that this value is not to be parsed from the incoming data record.

        int tempCol; // Temp variable (do not initialize)

        // Truncate the configuration entry after the first space
        int SpacePos = Strings.InStr(TheFieldName, " ");
        // These hold the keyword before the first space and the trimmed text after it.
        string ColumnText;
        string ColumnRange;
        if (SpacePos != 0)
        {
            // InStr is 1-based, so Left(SpacePos - 1) keeps only the text before the space and
            // Mid(SpacePos + 1) starts just after it.
            ColumnText = Strings.Left(TheFieldName, SpacePos - 1);
            ColumnRange = Strings.Trim(Strings.Mid(TheFieldName, SpacePos + 1));
        }
        else
        {
            // With no space, the whole entry is taken as the keyword and the range is empty. A
            // bare "COLUMN" then yields start 0 (Val of an empty string) and length 1.
            ColumnText = TheFieldName;
            ColumnRange = string.Empty;
        }

        // Determine if the data elements start and length specifications have been provided
        if (ColumnText == "COLUMN" || ColumnText == "COLUMNS")
        {
            // Val reads only the leading numeric part, so "5-8" gives 5 and text with no leading
            // digits gives 0.
            TheStartPos = Convert.ToInt32(Conversion.Val(ColumnRange));
            // If a hyphen exists then this is a range of contiguous characters, otherwise is a single column value
            tempCol = Strings.InStr(ColumnRange, "-");
            if (tempCol != 0)
            {
                // tempCol points at the hyphen, so Mid from tempCol + 1 takes the end part, e.g.
                // "8" from "5-8", or "END" from "3-END".
                string endColText = Strings.Trim(Strings.Mid(ColumnRange, tempCol + 1));
                // If coded as COLUMN x-end return "99" which is a flag in MainModule.Function_BacLinkString that says get all remaining characters
                if (Strings.UCase(endColText) == "END")
                {
                    TheFieldLength = 99;
                }
                else
                {
                    // The length includes both end columns. A reversed range such as "9-4" gives
                    // 4-9+1=-4, and a non-numeric end gives 0-start+1. Both negative results are
                    // clamped below.
                    TheFieldLength = Convert.ToInt32(Conversion.Val(endColText) - TheStartPos + 1);
                }
            }
            else
            {
                // With no hyphen the entry names one column, so exactly one character is taken.
                TheFieldLength = 1;
            }

            // A zero length makes the later Strings.Mid calls return an empty string. A negative
            // length would make Mid throw.
            if (TheFieldLength < 0)
            {
                TheFieldLength = 0;
            }

            // IMPORTANT!!! - Keep in mind that the column start position is ignored in segmented file formats
        }
    }

    /// <summary>
    /// Builds a new array on every call, so values from an earlier record never carry over. Slot 0
    /// is allocated but left unset. The result is indexed by each entry's position in
    /// locFileFields, not by a field number. Entries with a zero start stay null rather than empty.
    /// </summary>
    public static void ParseFixedRecordAllFields(string DDDD, ref TorroTec.Type_ImportNormalFields[] locFileFields, ref string[] TheParsedValues)
    {
        // This sub is similar to 'ParseFixedColumns', except it parses all fields listed in the local field list rather than using the complete BacLinkFields list.
        // This sub is used primarily in MergeRoutines at the start of a new record when a submission file (rather than a database file) is processed.
        // This duplicates code in 'ParseFixedColumns', but allows processing software code and memory to be conserved by avoiding creation of another large complete array of excess fields.

        TheParsedValues = new string[Information.UBound(locFileFields, 1) + 1];
        int I;
        var loopTo = Information.UBound(locFileFields, 1);
        // The loop starts at 1 because index 0 of the field list is not treated as a field.
        for (I = 1; I <= loopTo; I++)
        {
            ref TorroTec.Type_ImportNormalFields argTheStruct = ref locFileFields[I];
            if (argTheStruct.LocalStartPosition != 0)
            {
                // Strings.Mid returns only the characters that exist, so a 99 length (the COLUMN
                // x-END case) takes the rest of the record, and a start past the end of the record
                // gives an empty string.
                TheParsedValues[I] = Strings.Mid(DDDD, argTheStruct.LocalStartPosition, argTheStruct.LocalFieldLength).Trim();
            }
        }
    }

    /// <summary>
    /// Writes into the caller's array at each field's LocalFieldNumber and each drug's name and
    /// result field numbers, so the array must already reach the highest of those numbers. Standard
    /// fields are written first and drug fields second, so a drug value overwrites a standard field
    /// that shares its field number. Any exception is reported through
    /// MainModule.SystemErrorHandler instead of being thrown to the caller.
    /// </summary>
    private static void ParseFixedColumns(string dddd, ref string[] localvalue)
    {
        // This sub parses the incoming record in cases where the incoming record consists of columns in fixed positions
        // The entries 'x-Y' have been parsed off already and the columns have been computed
        // Thus start, length, then insert the extracted substring in the right place of 'TheParsedValues'
        // Note: This sub does not clear-down TheParsedValues since the results are accumulated for each parse option (primary record, secondary records)
        // The 1st item in thevaluemust be number 1, but the array is dim'd from 0 to UBound so that Me.GetImportData() works properly

        try
        {
            int I;

            // Process fields from the import file
            // NOTE: Do not use 'PseudoLocal' structure in this loop since the data in 'BacLinkFields(x).ImportField will be overwritten during record parsing. Using local copy for faster processing time.
            var loopTo = Information.UBound(Globals.BacLinkFields, 1);
            // Index 0 of BacLinkFields is skipped, matching the 1-based field numbering.
            for (I = 1; I <= loopTo; I++)
            {
                // The entry is read through a readonly reference, so nothing in this loop can
                // change the shared field definition.
                ref readonly TorroTec.Type_ImportNormalFields argPStruct = ref Globals.BacLinkFields[I].ImportField;
                if (argPStruct.LocalStartPosition != 0)
                {
                    // A zero start marks a field that has no column in this record. Those slots
                    // are not touched, so values from an earlier parse pass stay in place.
                    localvalue[argPStruct.LocalFieldNumber] = Strings.Mid(dddd, argPStruct.LocalStartPosition, argPStruct.LocalFieldLength).Trim() ?? string.Empty;
                }
            }

            // Also process any User Defined drugs defined in the Antibiotic Dictionary. These don't exist in the main BacLink Fields list, but exist instead in 'ImportFileDrugs().
            var loopTo1 = Information.UBound(Globals.ImportFileDrugs, 1);
            for (I = 1; I <= loopTo1; I++)
            {
                // Each user-defined drug has separate positions for its name and its result, and
                // each one is checked against zero independently. A drug can therefore supply only
                // a name, only a result, or both.
                ref TorroTec.Type_ImportAntibioticFields argPStruct1 = ref Globals.ImportFileDrugs[I];
                if (argPStruct1.DrugNameStartPosition != 0)
                {
                    localvalue[argPStruct1.DrugNameFieldNumber] = Strings.Mid(dddd, argPStruct1.DrugNameStartPosition, argPStruct1.DrugNameLength).Trim();
                }
                if (argPStruct1.DrugResultStartPosition != 0)
                {
                    localvalue[argPStruct1.DrugResultFieldNumber] = Strings.Mid(dddd, argPStruct1.DrugResultStartPosition, argPStruct1.DrugResultLength).Trim();
                }
            }
            return;
        }
        catch (Exception ex)
        {
            // The handler reports through this flag whether the user chose to cancel. Copying it
            // to Globals.UserCancelConversion lets the code that called this routine see the
            // choice after it returns.
            bool setUserCancel = false;
            MainModule.SystemErrorHandler(ex, "ParseFixedColumns", ModuleName, false, ref setUserCancel);
            Globals.UserCancelConversion = setUserCancel;
        }
    }

    /// <summary>
    /// The defaults below apply to every format, and each branch overrides only the values that
    /// differ. The switch runs first and the if-chain second, so for a name matched in both, the
    /// if-chain assignments win. Format flags and dictionary names are always written back. Date
    /// formats, code lists and the shared date fields change only when SetDefaultValues is true.
    /// </summary>
    public static void GetImportFileFormatProperties(ref TorroTec.Type_BacLinkConfiguration TheConfiguration, bool SetDefaultValues)
    {
        // This sub retrieves the correct 'order' code from the 'VariousCodesBL' table when the user selects an Import File Format from the conversion setup page.
        // Once retrieved the program uses this 'order' code to decide which 'various options' to enable. This sub also makes 'reasonable' assumptions concerning
        // the nature of the particular data codes for each manufacturer including whether they're 'fixed', antibiotic codes are fixed, delimited by commas, or
        // otherwise 'proprietary'(defined by a complicated routine in this application), and for the genereal data codes.

        bool localisFixed = false;
        // This value ends up in ImportFile.ProprietaryFixed, while localisFixed ends up in
        // ImportFile.Proprietary.
        bool localmultipleProprietaryCodes = false;
        // None of the branches below assign the ignored sex codes, the ignored test methods or the
        // location dictionary name, so these are always written back as empty strings.
        string localignored = string.Empty;
        string localignoredMethodCodes = string.Empty;
        string localorganismDictionaryFilename = string.Empty;
        string localantibioticDictionaryFilename = string.Empty;
        string localspecimenDictionaryFilename = string.Empty;
        string locallocationDictionaryFilename = string.Empty;
        // Each code list is a comma-separated set of values accepted from the import file for one
        // meaning, e.g. "M" or "MALE" for male.
        string localmale = "M,MALE";
        string localfemale = "F,FEMALE";
        string localother = "O,OTH,OTHER";
        string localunknown = "U,X,UNK,UNKNOWN,UNSPECIFIED";
        string localpos = "POS,+,POSITIVE,P";
        string localneg = "NEG,-,NEGATIVE,N";
        string localbetaignored = "NA,N/A,NO RESULT,N/R,TRM";
        string localdisk = "DISK,KB";
        string localmic = "MIC";
        string localetest = "ETEST";
        // Date patterns are given as strings such as "D/M/Y" or "YYYYMMDD", and the same value is
        // copied into the specimen date and birth date settings.
        string localdate = "D/M/Y";
        string localdateOfBirth = "D/M/Y";
        string localIorRresistant = "R,RESISTANT";
        string localIorRsusceptible = "S,SUSCEPTIBLE";
        string localIorRintermediate = "I,INTERMEDIATE";
        string localIorRignored = "NA,N/A,NO RESULT,N/R,TRM";
        string localIorRsdd = "SDD";
        string localIorRns = "NS";
        string localIorRwt = "WT";
        string localIorRnwt = "NWT";

        // These differ from the defaults for these programs
        switch ((TheConfiguration.ImportFile.FileFormat ?? ""))
        {
            case "ASTM":
            case "HL7":
                {
                    localdate = "YYYYMMDD";
                    localdateOfBirth = "YYYYMMDD";
                    break;
                }

            case "MIC 2000":
                {
                    localisFixed = false;
                    localdate = "Y.M.D";
                    localdateOfBirth = "Y.M.D";
                    if (SetDefaultValues)
                    {
                        // Inside this guard SetDefaultValues is always true, so the call always
                        // receives true.
                        FileFormatDefaultConfigurations.Mic2000(SetDefaultValues);
                    }
                    break;
                }

            case "MICROSCAN (KENTAI)":
                {
                    localisFixed = true;
                    localmultipleProprietaryCodes = false;
                    localdate = "YYMMDD";
                    localdateOfBirth = "YYMMDD";
                    if (SetDefaultValues)
                    {
                        FileFormatDefaultConfigurations.MicroscanKentai(SetDefaultValues);
                    }

                    break;
                }

            case "MICROSCAN (MAE)":
                {
                    localisFixed = true;
                    localmultipleProprietaryCodes = false;
                    localdate = "Y/M/D";
                    localdateOfBirth = "Y/M/D";

                    if (SetDefaultValues)
                    {
                        FileFormatDefaultConfigurations.MicroscanMAE(SetDefaultValues);
                    }

                    break;
                }
        }

        // Plain delimited, fixed-column and Excel files keep the generic defaults. Their empty
        // branches still stop the chain here.
        if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.TextDelimited ?? ""))
        {
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.TextFixedColumns ?? ""))
        {
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.dBASE ?? "") || (TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.Access ?? ""))
        {
            // dBASE and Access both use compact year-first dates.
            localdate = "YYYYMMDD";
            localdateOfBirth = "YYYYMMDD";
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.Excel ?? ""))
        {
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.MICLIS ?? ""))
        {
            localisFixed = true;
            localmultipleProprietaryCodes = true;
            localdate = "D/M/Y";
            localdateOfBirth = "D/M/Y";
            // MICLIS accepts only these single-letter sex codes, with "K" for female.
            localmale = "M";
            localfemale = "K";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.MICLIS();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.MIKRA_Croatia ?? ""))
        {
            localisFixed = true;
            localmultipleProprietaryCodes = true;
            localdate = "YYYYMMDD";
            // For this format the date of birth uses a year-only pattern.
            localdateOfBirth = "Y";
            localmale = "M";
            // Strings.Chr maps codes above 127 through the current ANSI code page, so the
            // character produced depends on the machine's locale settings.
            localfemale = Strings.Chr(142).ToString();
            // This format uses digits for interpretations, and it is the only branch that changes
            // the intermediate codes.
            localIorRresistant = "0";
            localIorRintermediate = "2";
            localIorRsusceptible = "3";
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.MicroscanInterface ?? ""))
        {
            localisFixed = true;
            localmultipleProprietaryCodes = true;
            localdate = "YYYYMMDD";
            localdateOfBirth = "YYYYMMDD";
            localorganismDictionaryFilename = "CodeDict_Organism_MicroScan_Interface";
            localantibioticDictionaryFilename = "CodeDict_Antibiotic_MicroScan";
            // Here an extra code is counted as resistant alongside "R".
            localIorRresistant = "R, EBL";
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.MicroscanLabPro ?? ""))
        {
            localisFixed = true;
            localmultipleProprietaryCodes = false;
            localorganismDictionaryFilename = "CodeDict_Organism_MicroScan";
            localantibioticDictionaryFilename = "CodeDict_Antibiotic_MicroScan";

            // These values mostly OK for Japanese site, exception is the Beta Testing resules.
            if ((Globals.BaclinkConfig.CountryCode ?? "") == "JPN")
            {
                localdate = "Y/M/D";
                localdateOfBirth = "Y/M/D";
                localpos = "+";
                localneg = "-";
            }
            else
            {
                localdate = "M/D/Y";
                localdateOfBirth = "M/D/Y";
                localpos = "Positive, BETA LAC POS";
                localneg = "Negative, BETA LAC NEG";
            }

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.MicroscanLabproExport();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.BD_Epicenter ?? ""))
        {
            localisFixed = true;
            localmultipleProprietaryCodes = false;
            localorganismDictionaryFilename = "CodeDict_Organism_BDEpiCenter";
            localantibioticDictionaryFilename = "CodeDict_Antibiotic_BDEpiCenter";
            localdate = "M/D/Y";
            // The birth date uses hyphens while the specimen date uses slashes, so the two
            // patterns differ for this format.
            localdateOfBirth = "M-D-Y";
            // For this format "R" is a positive beta-lactamase code, not a resistant
            // interpretation.
            localpos = "+,R";
            localneg = "-,N,X";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.BDEpiCenterExport();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.NARMS ?? ""))
        {
            localisFixed = true;
            localdate = "YYYYMMDD";
            localdateOfBirth = "YYYYMMDD";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.NARMS();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.Osiris ?? ""))
        {
            localisFixed = true;
            localmultipleProprietaryCodes = true;
            // Day, month and year are separated by spaces here.
            localdate = "D M Y";
            localdateOfBirth = "D M Y";
            localorganismDictionaryFilename = "CodeDict_Organism_Osiris";
            localantibioticDictionaryFilename = "CodeDict_Antibiotic_Osiris";
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.SensititreInterface ?? ""))
        {
            localisFixed = true;
            localmultipleProprietaryCodes = true;
            localdate = "YYYYMMDD";
            localdateOfBirth = "YYYYMMDD";
            localorganismDictionaryFilename = "CodeDict_Organism_Sensititre";
            localantibioticDictionaryFilename = "CodeDict_Antibiotic_Sensititre";
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.SensititreExport ?? ""))
        {
            localisFixed = true;
            // Dash-separated year-first dates, for both the specimen date and the birth date.
            localdate = "YYYY-MM-DD";
            localdateOfBirth = "YYYY-MM-DD";
            localorganismDictionaryFilename = "CodeDict_Organism_Sensititre_Export";
            localantibioticDictionaryFilename = "CodeDict_Antibiotic_Sensititre_Export";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.SensititreExport();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.SIRscan ?? ""))
        {
            localisFixed = true;
            localmultipleProprietaryCodes = true;
            localdate = "D/M/Y";
            localdateOfBirth = "D/M/Y";
            localorganismDictionaryFilename = "CodeDict_Organism_SirScan";
            localantibioticDictionaryFilename = "CodeDict_Antibiotic_SirScan";
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.Vitek_KERN ?? ""))
        {
            localisFixed = true;
            localdate = "D/M/Y";
            localdateOfBirth = "D/M/Y";
            // Each Vitek-style branch also accepts "V2S" as an MIC test method and counts
            // SYN-R/POS and SYN-S/NEG as resistant and susceptible.
            localmic = "V2S,MIC";
            localmale = "M,Male,Masculino";
            localfemale = "F,Female,Femenino";
            localIorRresistant = "R,SYN-R,POS";
            localIorRsusceptible = "S,SYN-S,NEG";
            localorganismDictionaryFilename = "CodeDict_Organism_Vitek";
            localantibioticDictionaryFilename = "CodeDict_Antibiotic_Vitek";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.Vitek_KERN();
            }

        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.Vitek_MAESTRIA ?? ""))
        {
            localisFixed = true;
            localdate = "D/M/Y";
            localdateOfBirth = "D/M/Y";
            localmic = "V2S,MIC";
            localmale = "M,Male,Masculino";
            localfemale = "F,Female,Femenino";
            localIorRresistant = "R,SYN-R,POS";
            localIorRsusceptible = "S,SYN-S,NEG";
            localorganismDictionaryFilename = "CodeDict_Organism_Vitek";
            localantibioticDictionaryFilename = "CodeDict_Antibiotic_Vitek";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.Vitek_MAESTRIA();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.Vitek_MYLA ?? ""))
        {
            localisFixed = true;
            localdate = "D/M/Y";
            localdateOfBirth = "D/M/Y";
            localmic = "V2S,MIC";
            localmale = "M,Male,Masculino";
            localfemale = "F,Female,Femenino";
            localIorRresistant = "R,SYN-R,POS";
            localIorRsusceptible = "S,SYN-S,NEG";
            localorganismDictionaryFilename = "CodeDict_Organism_Vitek";
            localantibioticDictionaryFilename = "CodeDict_Antibiotic_Vitek";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.Vitek_MYLA();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.Vitek_Observa ?? ""))
        {
            localisFixed = true;
            // Only the USA and JPN country codes switch this format to month-first dates. All
            // other countries use day-first dates.
            if ((Globals.BaclinkConfig.CountryCode ?? "") == "USA" || (Globals.BaclinkConfig.CountryCode ?? "") == "JPN")
            {
                localdate = "M/D/Y";
                localdateOfBirth = "M/D/Y";
            }
            else
            {
                localdate = "D/M/Y";
                localdateOfBirth = "D/M/Y";
            }
            localmic = "V2S,MIC";
            localmale = "M,Male,Masculino";
            localfemale = "F,Female,Femenino";
            localIorRresistant = "R,SYN-R,POS";
            localIorRsusceptible = "S,SYN-S,NEG";
            localorganismDictionaryFilename = "CodeDict_Organism_Vitek";
            localantibioticDictionaryFilename = "CodeDict_Antibiotic_Vitek";

            // Added Observa's default values to 'FileFormatDefaultConfigurations'
            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.VitekObserva();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.Vitek_REAL ?? ""))
        {
            localisFixed = true;
            localdate = "D/M/Y";
            localdateOfBirth = "D/M/Y";
            localmic = "V2S,MIC";
            localmale = "M,Male,Masculino";
            localfemale = "F,Female,Femenino";
            localIorRresistant = "R,SYN-R,POS";
            localIorRsusceptible = "S,SYN-S,NEG";
            localorganismDictionaryFilename = "CodeDict_Organism_Vitek";
            localantibioticDictionaryFilename = "CodeDict_Antibiotic_Vitek";

            if (SetDefaultValues)
            {
                // Added REAL's default values to 'FileFormatDefaultConfigurations'
                FileFormatDefaultConfigurations.Vitek_REAL();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.Vitek_Compact_Vitek2 ?? ""))
        {
            localisFixed = true;
            localmultipleProprietaryCodes = false;
            localmic = "V2S,MIC";
            localorganismDictionaryFilename = "CodeDict_Organism_Vitek";
            localantibioticDictionaryFilename = "CodeDict_Antibiotic_Vitek";
            localdate = "D/M/Y";
            localdateOfBirth = "D/M/Y";
            localpos = "POS";
            localneg = "NEG";
            // The same resistant and susceptible codes as the other Vitek branches, listed in a
            // different order.
            localIorRresistant = "R,POS,SYN-R";
            localIorRsusceptible = "S,NEG,SYN-S";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.VitekCompactVitek2();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.Copernico ?? ""))
        {
            localisFixed = true;
            localdate = "D/M/Y";
            localdateOfBirth = "D/M/Y";
            localIorRresistant = "R,SYN-R";
            localIorRsusceptible = "S,SYN-S";
            localorganismDictionaryFilename = "CodeDict_Organism_Vitek";
            localantibioticDictionaryFilename = "CodeDict_Antibiotic_Vitek";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.Copernico();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.MEDITECH ?? ""))
        {
            localisFixed = true;
            localdate = "M/D/Y";
            localdateOfBirth = "M/D/Y";
            localspecimenDictionaryFilename = "CodeDict_Specimen_FullText";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.Meditech();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.Sunquest ?? ""))
        {
            localisFixed = true;
            localdate = "M/D/Y";
            localdateOfBirth = "M/D/Y";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.SunQuest();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.Cerner_Millennium ?? ""))
        {
            localisFixed = true;
            localdate = "M/D/Y";
            localdateOfBirth = "M/D/Y";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.CernerMillennium();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.QUARIVAN_Excel ?? ""))
        {
            localisFixed = true;
            localmultipleProprietaryCodes = true;
            // Test methods are matched by their full descriptive text rather than short codes.
            localdisk = "Disk diffusion method";
            localmic = "Agar gel dilution method, Microbroth dilution method";
            localetest = "E-test";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.QUARIVAN();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.ALIS ?? ""))
        {
            localisFixed = true;
            localdate = "YYYY-MM-DD";
            localdateOfBirth = "YYYY-MM-DD";
            localorganismDictionaryFilename = "CodeDict_Organism_ALIS";
            localspecimenDictionaryFilename = "CodeDict_Specimen_ALIS";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.ALIS();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.HISP_India_DHIS2 ?? ""))
        {
            localisFixed = true;
            localdate = "YYYYMMDD";
            localdateOfBirth = "YYYYMMDD";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.HispIndiaDhis2();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.SILAB_Excel ?? ""))
        {
            localisFixed = true;
            localdisk = "Disk diffusion";
            localdate = "YYYYMMDD";
            localdateOfBirth = "YYYYMMDD";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.SILAB_Excel();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.SILAB_Text ?? ""))
        {
            localisFixed = true;
            localdisk = "Disk diffusion";
            localdate = "DD-MM-YYYY";
            localdateOfBirth = "DD-MM-YYYY";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.SILAB_Text();
            }
        }
            else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.OpenLDR ?? "") || (TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.DEPRECATED_DisaLab ?? ""))
        {
            localisFixed = true;
            localdate = "YYYY-MM-DD HH:mm:ss.fff";
            localmic = "MIC";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.OpenLDR();
            }

        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.LabBook ?? ""))
        {
            localisFixed = true;
            localdate = "YYYY-MM-DD";
            localdateOfBirth = "YYYY-MM-DD";
            localdisk = "DISK";
            // "CMI" is accepted as the MIC method code, and the E-test list is cleared, so no
            // value is read as E-test.
            localmic = "CMI";
            localetest = string.Empty;

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.LabBook();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.BLIS ?? ""))
        {
            localisFixed = true;
            // Both dates carry a time part in this format.
            localdate = "YYYY-MM-DD HH:mm:ss";
            localdateOfBirth = "YYYY-MM-DD HH:mm:ss";
            localdisk = "Disk";
            localmic = "MIC";
            localetest = "ETest";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.BLIS();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.SENAITE ?? ""))
        {
            localisFixed = true;
            localdate = "DD/MM/YYYY";
            localdateOfBirth = "DD/MM/YYYY";
            localorganismDictionaryFilename = "CodeDict_Organism_SENAITE";
            localantibioticDictionaryFilename = "CodeDict_Antibiotic_SENAITE";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.SENAITE();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.PrilaLia_Text ?? "") || (TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.PrilaLia_Excel ?? ""))
        {
            localisFixed = true;
            localmultipleProprietaryCodes = false;
            // The two PrilaLia variants share everything except the specimen date layout. The date
            // of birth keeps the generic "D/M/Y" for both.
            if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.PrilaLia_Text ?? ""))
                localdate = "DD/MM/YYYY";
            else
                localdate = "YYYYMMDD";
            // Several method codes map to each test type, e.g. any of the listed analyser names
            // counts as MIC.
            localdisk = "DISK,KB,DD";
            localmic = "MIC,BD,SIRSCAN,VITEK,SENSISYS,BMICRO,AUTO";
            localetest = "ETEST,CGT";
            localorganismDictionaryFilename = "CodeDict_Organism_PrilaLia";
            localantibioticDictionaryFilename = "CodeDict_Antibiotic_PrilaLia";
            localspecimenDictionaryFilename = "CodeDict_Specimen_PrilaLia";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.PrilaLia();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.DalmeRix_CSV ?? ""))
        {
            localisFixed = true;
            localdate = "YYYYMMDD";
            localdateOfBirth = "YYYYMMDD";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.DalmeRix();
            }
        }
        else if ((TheConfiguration.ImportFile.FileFormat ?? "") == (TorroTec.BacLinkInputFileFormats.SEDRI_LIMS ?? ""))
        {
            // This branch sets the flags explicitly to the same false values they start with.
            localisFixed = false;
            localmultipleProprietaryCodes = false;
            localdate = "DD/MM/YYYY";
            localdateOfBirth = "DD/MM/YYYY";
            localantibioticDictionaryFilename = "CodeDict_Antibiotic_SEDRI-LIMS";

            if (SetDefaultValues)
            {
                FileFormatDefaultConfigurations.SEDRI_LIMS();
            }
        }

        // Here's the default values
        TheConfiguration.ImportFile.Proprietary = localisFixed;
        // These assignments run whether or not SetDefaultValues is true, so choosing a format
        // always replaces the dictionary names, including with empty strings.
        TheConfiguration.ImportFile.ProprietaryFixed = localmultipleProprietaryCodes;
        TheConfiguration.AntibioticDictionary.DictFileNameBase = localantibioticDictionaryFilename;
        TheConfiguration.SpecimenDictionary.DictFileNameBase = localspecimenDictionaryFilename;
        TheConfiguration.OrganismDictionary.DictFileNameBase = localorganismDictionaryFilename;  // When default values are used, make sure to update CSV mapping selections as well
        TheConfiguration.LocationDictionary.DictFileNameBase = locallocationDictionaryFilename;

        // When SetDefaultValues is false, the date formats and code lists already in the
        // configuration are kept.
        if (SetDefaultValues)
        {
            TheConfiguration.SpecimenDate.DateFormat = localdate;
            TheConfiguration.BirthDate.DateFormat = localdateOfBirth;
            // A field number of zero means the field is not in the import layout. A positive
            // number indexes BacLinkFields, whose per-field date format is updated as well.
            if (Globals.FieldNumber.SpecimenDate > 0)
            {
                // Update dates in the configuration data structure if the fields exist in the imported file
                Globals.BacLinkFields[Globals.FieldNumber.SpecimenDate].ImportField.DateField.DateFormat = localdate;
            }
            if (Globals.FieldNumber.DateOfBirth > 0)
                Globals.BacLinkFields[Globals.FieldNumber.DateOfBirth].ImportField.DateField.DateFormat = localdateOfBirth;
            // Code lists that no branch changed are still written back with the generic defaults,
            // which replaces any earlier values.
            TheConfiguration.MaleCodes = localmale;
            TheConfiguration.FemaleCodes = localfemale;
            TheConfiguration.OtherSexCodes = localother;
            TheConfiguration.UnknownSexCodes = localunknown;
            TheConfiguration.IgnoredSexCodes = localignored;
            TheConfiguration.DiskCodes = localdisk;
            TheConfiguration.MicCodes = localmic;
            TheConfiguration.ETestCodes = localetest;
            TheConfiguration.IgnoredTestMethods = localignoredMethodCodes;
            TheConfiguration.ResistantCodes = localIorRresistant;
            TheConfiguration.SusceptibleCodes = localIorRsusceptible;
            TheConfiguration.IntermediateCodes = localIorRintermediate;
            TheConfiguration.NonSusceptibleCodes = localIorRns;
            TheConfiguration.WildTypeCodes = localIorRwt;
            TheConfiguration.NonWildTypeCodes = localIorRnwt;
            TheConfiguration.IgnoredInterpretationCodes = localIorRignored;
            TheConfiguration.SusceptibleDoseDependentCodes = localIorRsdd;
            TheConfiguration.BetaPositiveCodes = localpos;
            TheConfiguration.BetaNegativeCodes = localneg;
            TheConfiguration.IgnoredBetaLactamaseCodes = localbetaignored;
        }
    }

    /// <summary>
    /// Used for backwards compatibility. When file format names have
    /// been renamed, we migth get the old name here, depending on which
    /// import file configuration is loaded.
    /// </summary>
    private static void FixFileFormatName(ref string theFileFormatName)
    {
        // Several old names collapse onto one current name, e.g. both the single-row and
        // multiple-row delimited names become TextDelimited. Unrecognised names, including null,
        // are left unchanged.
        switch ((theFileFormatName ?? ""))
        {
            case "SINGLE ROWS, DELIMITED":
                {
                    theFileFormatName = TorroTec.BacLinkInputFileFormats.TextDelimited;
                    break;
                }

            case "SINGLE ROWS, FIXED COLUMNS":
                {
                    theFileFormatName = TorroTec.BacLinkInputFileFormats.TextFixedColumns;
                    break;
                }

            case "MULTIPLE ROWS, DELIMITED":
                {
                    theFileFormatName = TorroTec.BacLinkInputFileFormats.TextDelimited;
                    break;
                }

            case "MULTIPLE ROWS, FIXED COLUMNS":
                {
                    theFileFormatName = TorroTec.BacLinkInputFileFormats.TextFixedColumns;
                    break;
                }

            case "MICROSCAN, ENGLISH INTERFACE":
                {
                    theFileFormatName = TorroTec.BacLinkInputFileFormats.MicroscanInterface;
                    break;
                }

            case "MICROSCAN INTERFACE":
                {
                    theFileFormatName = TorroTec.BacLinkInputFileFormats.MicroscanInterface;
                    break;
                }

            case "CROATIA-LABIS":
                {
                    theFileFormatName = TorroTec.BacLinkInputFileFormats.MIKRA_Croatia;
                    break;
                }
        }
    }

    }
}
