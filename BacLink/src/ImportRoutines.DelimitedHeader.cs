/*
 * Turns the header row of a delimited import file into a 1-based list of field names and, when the
 * antibiotic dictionary is enabled, rebuilds Globals.ImportFileDrugs so it holds only the drug
 * result columns found in that header. DefineStandardImportFields has to run first. It fills
 * Globals.BacLinkFields, whose local field names keep standard columns out of drug matching, and
 * it resets Globals.ImportFileDrugs to one blank element. Per-record helpers read a record's test
 * method and test guideline from a column or a fixed value and translate them through
 * DictionaryCodeLookup. GetSpecimenCodeLanguage translates a specimen code between its local and
 * English forms. Loops here start at index 1 and leave element 0 unused.
 */
using System;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;

namespace BacLink
{
    internal static partial class ImportRoutines
    {
        /// <summary>
        /// Fills sampleFileFields with a new array sized to the header and then rebuilds the drug
        /// list from the same names. predeterminedHeaderNames is used as given, so it must already
        /// be 1-based with a blank element 0. Because it is the caller's array, renaming blank
        /// headings below also changes the caller's copy.
        /// </summary>
        private static void OpenDelimitedHeader(string headerLine, ref Type_ImportNormalFields[] sampleFileFields, string[] predeterminedHeaderNames = null)
        {
            int TotalLocalFields, LocalCharCount, LocalCheckChar;
            string[] LocalFieldNames = Array.Empty<string>();
            string PossibleAntibioticName = String.Empty;

            int i;
            string DrugCode = String.Empty;
            string DrugPotency = String.Empty;
            string MatchCodes = String.Empty;
            string LookupTable;
            string TempCode;
            string TempPotency;
            string TempMatchCodes;
            string InterpretationZone = String.Empty;
            bool Interpretative;

            // Only a parsed header is upper-cased before splitting. Later case-sensitive checks,
            // such as the MIC/CIM suffix switch and the INT_ column search, see upper-case text
            // here but the caller's own casing for predetermined names.
            if (predeterminedHeaderNames is null)
            {
                LocalFieldNames = new string[1];
                LocalCharCount = 0;
                Misc.ParseDelimitedLine(Strings.UCase(headerLine), Globals.BaclinkConfig.ImportFile.FieldDelimiter, true, ref LocalCharCount, ref LocalFieldNames, 0, true);
            }
            else
            {
                LocalFieldNames = predeterminedHeaderNames;
            }

            // Dim the list of field names
            sampleFileFields = new Type_ImportNormalFields[Information.UBound(LocalFieldNames, 1) + 1]; // The extra 0 is to hold the blank first element

            bool DebugMode = false;

            // Process the headings
            TotalLocalFields = Information.UBound(LocalFieldNames, 1);
            // A blank heading gets a positional name, so an empty third heading becomes "FIELD 3".
            // Every sampleFileFields entry from 1 up therefore has a non-empty LocalFieldName, and
            // element 0 stays default.
            for (i = 1; i <= TotalLocalFields; i++)
            {
                if (string.IsNullOrEmpty(LocalFieldNames[i]))
                {
                    LocalFieldNames[i] = "FIELD " + i;
                }

                sampleFileFields[i].LocalFieldName = LocalFieldNames[i];
                if (DebugMode)
                {
                    string debug = LocalFieldNames[i] + Constants.vbCr + Constants.vbCr;
                    LocalCheckChar = Strings.Len(LocalFieldNames[i]);
                    for (int cc = 1; cc <= LocalCheckChar; cc++)
                        debug = debug + Strings.Asc(Strings.Mid(debug, cc, 1)) + " ";
                    Interaction.MsgBox(debug, MsgBoxStyle.OkOnly);
                }
            }

            // Look to see if any of the drugs in the sample file match our known aliases
            // If the user has an established fixed local field name set up, or is using the correct alias, it won't
            // get changed. If not, the following code will make an alternative selection based upon the antibiotic dictionary.
            if (Globals.BaclinkConfig.UseAntibioticDictionary)
            {
                // NewDrugIndex counts the drugs kept so far. It is the last filled slot during
                // matching and the upper bound used to trim Globals.ImportFileDrugs at the end.
                int AntibioticCount = 0;
                int NewDrugIndex = 0;
                var NewImportFileDrugs = Array.Empty<Type_ImportAntibioticFields>();

                // With a variable sequence the master drug definitions are kept and only their
                // columns are located in the header. Otherwise the drug list is built from
                // whatever headings the dictionary recognises.
                if (Globals.BaclinkConfig.ImportFile.VariableSequence)
                {
                    // Use the master drugs from the ANTIBIOTICS table
                    NewImportFileDrugs = new Type_ImportAntibioticFields[Information.UBound(Globals.ImportFileDrugs, 1) + 1];
                    // Each master drug scans the whole header for its name, result, qualitative
                    // and modifier columns.
                    for (i = 1; i <= Information.UBound(Globals.ImportFileDrugs, 1); i++)
                    {
                        var DrugNameFieldFound = false;
                        var ColMICFieldFound = false;
                        var DrugQualFieldFound = false;
                        // The modifier and qualitative flags start true when the master drug names
                        // no such column, so the early exit below does not wait for a column that
                        // cannot appear.
                        var DrugMicModifierFieldFound = string.IsNullOrEmpty(Globals.ImportFileDrugs[i].DrugMicModifierFieldName);
                        if (string.IsNullOrEmpty(Globals.ImportFileDrugs[i].DrugQualResultField))
                        {
                            DrugQualFieldFound = true;
                        }

                        // DrugSlot is the next free slot. Matches for this master drug are written
                        // there before it is known whether the drug will be kept.
                        int DrugSlot = NewDrugIndex + 1;
                        for (int SeqDrug = 1, loopTo = Information.UBound(LocalFieldNames, 1); SeqDrug <= loopTo; SeqDrug++)
                        {
                            // All comparisons ignore case, so an upper-cased header still matches
                            // mixed-case master field names.
                            if (StringComparer.InvariantCultureIgnoreCase.Equals(LocalFieldNames[SeqDrug], Globals.ImportFileDrugs[i].DrugNameField))
                            {
                                DrugNameFieldFound = true;
                                AntibioticCount += 1;
                                NewImportFileDrugs[DrugSlot].DrugNameField = LocalFieldNames[SeqDrug];
                                NewImportFileDrugs[DrugSlot].DrugTestMethod = Globals.ImportFileDrugs[i].DrugTestMethod;

                                // We have the name field. Check for disk and zone field.
                                for (int DrugNameField = 1, loopTo1 = Information.UBound(LocalFieldNames, 1); DrugNameField <= loopTo1; DrugNameField++)
                                {
                                    // The second and third name fields are searched only after the
                                    // name column is found, and this inner loop rescans the whole
                                    // header.
                                    if (StringComparer.InvariantCultureIgnoreCase.Equals(LocalFieldNames[DrugNameField], Globals.ImportFileDrugs[i].DrugNameTwoField))
                                    {
                                        NewImportFileDrugs[DrugSlot].DrugNameTwoField = LocalFieldNames[DrugNameField];
                                    }
                                    else if (StringComparer.InvariantCultureIgnoreCase.Equals(LocalFieldNames[DrugNameField], Globals.ImportFileDrugs[i].DrugNameThreeField))
                                    {
                                        NewImportFileDrugs[DrugSlot].DrugNameThreeField = LocalFieldNames[DrugNameField];
                                    }
                                }
                            }
                            else if (StringComparer.InvariantCultureIgnoreCase.Equals(LocalFieldNames[SeqDrug], Globals.ImportFileDrugs[i].DrugResultField))
                            {
                                ColMICFieldFound = true;
                                // Every column of this master drug is written into the same
                                // DrugSlot, whatever order the columns appear in. The slot is
                                // kept only when a result column is found.
                                NewImportFileDrugs[DrugSlot].DrugResultField = LocalFieldNames[SeqDrug];
                            }
                            else if (StringComparer.InvariantCultureIgnoreCase.Equals(LocalFieldNames[SeqDrug], Globals.ImportFileDrugs[i].DrugQualResultField))
                            {
                                DrugQualFieldFound = true;
                                NewImportFileDrugs[DrugSlot].DrugQualResultField = LocalFieldNames[SeqDrug];
                            }
                            else if (StringComparer.InvariantCultureIgnoreCase.Equals(LocalFieldNames[SeqDrug], Globals.ImportFileDrugs[i].DrugMicModifierFieldName))
                            {
                                DrugMicModifierFieldFound = true;
                                NewImportFileDrugs[DrugSlot].DrugMicModifierFieldName = LocalFieldNames[SeqDrug];
                            }

                            // Scanning stops as soon as all four required columns are found. If
                            // the name column never appears, the scan runs to the last heading.
                            if (DrugNameFieldFound & ColMICFieldFound & DrugMicModifierFieldFound & DrugQualFieldFound)
                            {
                                break;
                            }
                        }

                        // Example: if master drugs 1 to 5 exist and only 1, 3 and 4 have a result
                        // column, they land in slots 1, 2 and 3 and NewDrugIndex ends at 3. A
                        // rejected slot is cleared so that name or qualitative matches do not
                        // carry over to the next drug, which reuses the same slot.
                        if (ColMICFieldFound)
                            NewDrugIndex = DrugSlot;
                        else
                            NewImportFileDrugs[DrugSlot] = default;
                    }

                    // Copies the kept drugs over the front of the global array. Old entries past
                    // NewDrugIndex remain until the final resize trims them.
                    int loopTo2 = NewDrugIndex;
                    for (i = 1; i <= loopTo2; i++)
                        Globals.ImportFileDrugs[i] = NewImportFileDrugs[i];
                }
                else
                {
                    // Gives the array an upper bound of 105 so AddMatchedDrug can write by index.
                    // Existing entries are preserved by the resize and are overwritten as matches
                    // arrive.
                    Array.Resize(ref Globals.ImportFileDrugs, 105 + 1);

                    int loopTo3 = Information.UBound(LocalFieldNames, 1);
                    for (i = 1; i <= loopTo3; i++)
                    {
                        // Pull out the antibiotic name component of the local antibiotic result field name for matching. This depends upon the filter used to generate the sample file.
                        // However, if we didn't develop the filter, there may be undocumented disk result fields in odd locations. Try to decipher these.

                        PossibleAntibioticName = string.Empty;
                        // Interpretative is reset for each heading and is passed as the last
                        // argument to DictionaryCodeLookup. Only the MicroscanLabPro case leaves
                        // it false.
                        Interpretative = false;

                        switch (Globals.BaclinkConfig.ImportFile.FileFormat)
                        {
                            // MicroscanLabPro headings count as drug columns only when their last
                            // space-separated word is MIC or CIM.
                            case var fileFormat1 when fileFormat1 == BacLinkInputFileFormats.MicroscanLabPro:
                            {
                                int WordCount1 = 0;
                                string[] SplitArray1 = Array.Empty<string>();
                                TorroTec.Misc.ParseDelimitedLine(LocalFieldNames[i], " ", false, ref WordCount1, ref SplitArray1, 0, true);
                                switch (SplitArray1[Information.UBound(SplitArray1, 1)])
                                {
                                    case ("MIC"):
                                    case ("CIM"):
                                    {
                                        // Strips the suffix and the space before it. Example:
                                        // "AMIKACIN MIC" has length 12, and 12 - 3 - 1 = 8 gives
                                        // "AMIKACIN".
                                        PossibleAntibioticName = Strings.Left(LocalFieldNames[i], Strings.Len(LocalFieldNames[i]) - Strings.Len(SplitArray1[Information.UBound(SplitArray1, 1)]) - 1);
                                        break;
                                    }
                                    default:
                                    {
                                        PossibleAntibioticName = string.Empty;
                                        break;
                                    }
                                }

                                break;
                            }

                            case var fileFormat2 when fileFormat2 == BacLinkInputFileFormats.Vitek_Compact_Vitek2:
                            {
                                int WordCount2 = 0;
                                string[] SplitArray2 = Array.Empty<string>();
                                TorroTec.Misc.ParseDelimitedLine(LocalFieldNames[i], "-", false, ref WordCount2, ref SplitArray2, 0, true);
                                // Example: "A-B" splits into two parts, so its upper bound is 2
                                // and the candidate is "B". Any other part count leaves the name
                                // empty and the heading is skipped.
                                if (Information.UBound(SplitArray2, 1) == 2) // Could be 1 when storing a type of organism - ignore those
                                {
                                    PossibleAntibioticName = SplitArray2[2];
                                }

                                Interpretative = true;
                                break;
                            }

                            default:
                            {
                                // For every other format the whole heading is the candidate drug
                                // name.
                                PossibleAntibioticName = LocalFieldNames[i];
                                Interpretative = true;
                                break;
                            }
                        }

                        // A heading that equals, ignoring case, the local field name of any
                        // standard field (element 0 excluded) is not treated as a drug. A column
                        // mapped to Organism, for example, is never looked up as an antibiotic.
                        var drugExistsInImportFileDrugs = Globals.BacLinkFields.Skip(1).Any(f => StringComparer.InvariantCultureIgnoreCase.Equals(f.ImportField.LocalFieldName, PossibleAntibioticName));

                        // Only a drug that we haven't already pondered is looked up
                        if (drugExistsInImportFileDrugs)
                            continue;

                        if (BacLinkInputFileFormats.PrilaLia_Exports.Contains(Globals.BaclinkConfig.ImportFile.FileFormat))
                        {
                            // PrilaLia headings matching the interpretation regex are dropped
                            // before the lookup so they never become drug entries.
                            if (s_prilaLiaInterpretationColumnRegex.IsMatch(PossibleAntibioticName))
                                // an PrilaLia interpretation column header is not a Drug column header, so we can skip that header
                                continue;
                        }


                        // Empty candidates come from MicroscanLabPro headings without a MIC/CIM
                        // suffix and from Vitek headings that did not split into two parts.
                        if (string.IsNullOrEmpty(PossibleAntibioticName))
                            continue;

                        // look up the code and potency for the antibiotic in the sample file
                        int LookupCount = 0;
                        LookupTable = "ANTIBIOTIC";
                        TempCode = String.Empty;
                        TempPotency = String.Empty;
                        TempMatchCodes = String.Empty;
                        InterpretationZone = String.Empty;
                        var TempZoneEQ = false;
                        // Looks the name up in the ANTIBIOTIC dictionary. The returned code marks
                        // a match, and DrugPotency receives the potency by reference. The other
                        // temporary outputs are not used after this call.
                        DrugCode = DictionaryCodeLookup(PossibleAntibioticName, ref s_antibioticDictionaryEntries, ref s_masterAntibioticDictionaryEntries, ref DrugPotency, ref LookupCount, LookupTable, ref TempCode, ref TempPotency, ref TempMatchCodes, ref TempZoneEQ, ref InterpretationZone, ref MatchCodes, Interpretative);
                        if (string.IsNullOrEmpty(DrugCode))
                            continue;

                        // Found a match, so is an antibiotic result, therefore add it to our NEW list
                        NewDrugIndex += 1;
                        // NewDrugIndex is advanced before the call, so matched drugs fill slots 1,
                        // 2, 3 and so on in header order.
                        AddMatchedDrug(NewDrugIndex, DrugCode, DrugPotency, LocalFieldNames[i]);

                        // PrilaLia have multiple interpretation columns in their exports (some dialects at least),
                        // so we should search for the column that has the source interpretation numbers.
                        if (!BacLinkInputFileFormats.PrilaLia_Exports.Contains(Globals.BaclinkConfig.ImportFile.FileFormat))
                            continue;

                        // PrilaLia may carry a separate interpretation column named "INT_" plus
                        // the drug code. The search for it is exact and case-sensitive.
                        string qualFieldName = $"INT_{DrugCode}";
                        // Example: with names {"", "VALUE_AMK", "INT_AMK"} and code "AMK", the
                        // list that skips element 0 finds index 1, and adding 1 gives header
                        // position 2. A miss gives -1 + 1 = 0, which leaves the VALUE_ to INT_
                        // name set by AddMatchedDrug.
                        int qualFieldNumber = LocalFieldNames.Skip(1).ToList().IndexOf(qualFieldName) + 1;
                        if (qualFieldNumber <= 0)
                            continue; // No qual interpretation column available, so nothing we can do here

                        // Writes through a reference into the slot AddMatchedDrug just filled,
                        // replacing its qualitative field name and recording that column's number.
                        ref var newDrug = ref Globals.ImportFileDrugs[NewDrugIndex];
                        newDrug.DrugQualResultField = qualFieldName;
                        newDrug.DrugQualResultFieldNumber = qualFieldNumber;
                    }
                }

                // Example: three kept drugs give a length of 4. No matches leave only blank
                // element 0. Without the dictionary option the drug list is not touched at all.
                Array.Resize(ref Globals.ImportFileDrugs, NewDrugIndex + 1); // Redim to the actual count + 1 (which accounts for base at 1)
            }
        }

        /// <summary>
        /// Fills slot locLocalDrugResultCount of Globals.ImportFileDrugs by reference, so the slot
        /// must already exist. Fields that the chosen format case does not set keep whatever the
        /// slot held.
        /// </summary>
        private static void AddMatchedDrug(int locLocalDrugResultCount, string drugCode, string potency, string drugHeaderName)
        {
            ref Type_ImportAntibioticFields newDrug = ref Globals.ImportFileDrugs[locLocalDrugResultCount];

            newDrug.DrugCalnevioCode = drugCode;
            newDrug.DrugResultField = drugHeaderName;

            switch (Globals.BaclinkConfig.ImportFile.FileFormat)
            {
                case var fileFormat3 when fileFormat3 == BacLinkInputFileFormats.MicroscanLabPro:
                    {
                        newDrug.DrugTestMethod = 1;
                        // Example: "AMIKACIN MIC" becomes "AMIKACIN Interpretation". The replace
                        // is case-sensitive, so a heading without " MIC" keeps its own name here.
                        // No potency is stored for this format.
                        newDrug.DrugQualResultField = drugHeaderName.Replace(" MIC", " Interpretation");
                        break;
                    }
                case var fileFormat4 when fileFormat4 == BacLinkInputFileFormats.Vitek_Compact_Vitek2:
                    {
                        // Vitek entries get test method 1, no qualitative column and no potency.
                        newDrug.DrugTestMethod = 1;
                        newDrug.DrugQualResultField = string.Empty;
                        break;
                    }
                case var fileFormat5 when fileFormat5 == BacLinkInputFileFormats.SENAITE:
                    {
                        // SENAITE is the only case that sets test method 0, and it stores the
                        // potency with no qualitative column.
                        newDrug.DrugTestMethod = 0;
                        newDrug.DrugCalnevioPotency = potency;
                        newDrug.DrugQualResultField = string.Empty;
                        break;
                    }
                case var fileFormat6 when fileFormat6 == BacLinkInputFileFormats.PrilaLia_Text:
                case var fileFormat7 when fileFormat7 == BacLinkInputFileFormats.PrilaLia_Excel:
                    {
                        // Example: "VALUE_AMK" becomes "INT_AMK". The test method is not set here,
                        // and OpenDelimitedHeader may replace this name with a column it actually
                        // found.
                        newDrug.DrugQualResultField = drugHeaderName.Replace("VALUE_", "INT_");
                        newDrug.DrugCalnevioPotency = potency;
                        break;
                    }
                default:
                    {
                        // Other formats store only the potency and leave the test method and
                        // qualitative field as they were in the slot.
                        newDrug.DrugCalnevioPotency = potency;
                        break;
                    }
            }
        }

        /// <summary>
        /// Resets both global field tables. It must run before OpenDelimitedHeader, which reads
        /// BacLinkFields. Calling it after header parsing would discard the matched drug list.
        /// </summary>
        public static void DefineStandardImportFields()
        {
            // Standard date and boolean formatting indicators to avoid confusion
            // - For Date Format Display: DateFormatDisplay = ""D/M/Y" for day first / "M/D/Y" for monthdayfirst / "Y/M/D" for year dat first
            // - For Boolean Display: InUse = TRUE / FALSE,  ErrorCol = FALSE / TRUE
            DictionaryInfo blankDictionaryInfo, interpretationDictionaryInfo;
            // The same two default DictionaryInfo values are passed by reference to every field
            // definition below.
            blankDictionaryInfo = default(DictionaryInfo);
            interpretationDictionaryInfo = default(DictionaryInfo);

            int k;
            // 39 elements give index 0 unused and indices 1 to 38 for the definitions below.
            // Adding a field needs a larger array and the next k.
            Globals.BacLinkFields = new Type_ImportExportFields[39];
            // Leaves only blank element 0, ready for OpenDelimitedHeader to resize and fill.
            Globals.ImportFileDrugs = new Type_ImportAntibioticFields[1];

            // Note that "BacLink" section is included in the BacLinkField array, so array fields call from 1 for 1, field/number=1/1
            k = 1; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Country", CommonFields.Hidden.Country_A, "TEXT", 3, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, false, true,"", "");
            k = 2; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Laboratory", CommonFields.Hidden.Laboratory, "TEXT", 10, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, false, true, "", "");
            k = 3; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Origin", CommonFields.Hidden.Origin, "TEXT", 1, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, false, true, "", "");
            k = 4; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Identification number", CommonFields.Origin.PatientID, "TEXT", 12, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 5; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Last name", CommonFields.Origin.LastName, "TEXT", 30, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 6; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "First name", CommonFields.Origin.FirstName, "TEXT", 20, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 7; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Full name", CommonFields.Origin.FullName, "TEXT", 30, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, false, "", "");
            k = 8; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Sex", CommonFields.Origin.Sex, "TEXT", 1, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 9; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Date of birth", CommonFields.Origin.DateOfBirth, "DATE", 8, "D/M/Y", ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 10; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Age", CommonFields.Origin.Age, "TEXT", 3, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 11; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Age category", CommonFields.Origin.PatientType, "TEXT", 3, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 12; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Location", CommonFields.Location.Ward, "TEXT", 20, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 13; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Institution", CommonFields.Location.Institution, "TEXT", 10, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, false, true, "", "");
            k = 14; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Department", CommonFields.Location.Department, "TEXT", 15, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 15; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Location type", CommonFields.Location.WardType, "TEXT", 3, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 16; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Admission date", CommonFields.Location.DateOfAdmission, "DATE", 8, "D/M/Y", ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 17; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Specimen number", CommonFields.Specimen.SpecimenNumber, "TEXT", 12, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 18; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Specimen date", CommonFields.Specimen.SpecimenDate, "DATE", 8, "D/M/Y", ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 19; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Specimen type", CommonFields.Specimen.SpecimenType, "TEXT", 15, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 20; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Local specimen code", CommonFields.Specimen.LocalSpecimenCode, "TEXT", 30, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, false, true, "", "");
            k = 21; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Specimen type (Numeric)", CommonFields.Hidden.SpecimenTypeNumeric, "TEXT", 3, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, false, true, "", "");
            k = 22; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Reason", CommonFields.Specimen.Reason, "TEXT", 3, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, false, true, "", "");
            k = 23; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Isolate number", CommonFields.Hidden.IsolateNumber, "TEXT", 20, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 24; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Organism", CommonFields.Microbiology.Organism, "TEXT", 3, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 25; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Local organism code", CommonFields.Microbiology.LocalOrganismCode, "TEXT", 40, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, false, true, "", "");
            k = 26; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Organism type", CommonFields.Hidden.OrganismType, "TEXT", 1, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, false, true, "", "");
            k = 27; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Serotype", CommonFields.Microbiology.Serotype, "TEXT", 40, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, false, true, "", "");
            k = 28; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "MRSA", CommonFields.Microbiology.MRSA, "TEXT", 1, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 29; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "VRE", CommonFields.Microbiology.VRE, "TEXT", 1, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 30; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Beta-lactamase", CommonFields.Microbiology.BetaLactamase, "TEXT", 1, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 31; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "ESBL", CommonFields.Microbiology.ESBL, "TEXT", 1, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 32; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Carbapenem resistance", CommonFields.Microbiology.CarbapenemResistance, "TEXT", 1, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 33; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "MRSA screening test", CommonFields.Microbiology.MrsaScreeningTest, "TEXT", 1, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 34; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Inducible clindamycin resistance", CommonFields.Microbiology.InducibleClindamycinResistance, "TEXT", 1, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            k = 35; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Comment", CommonFields.Other.Comment, "TEXT", 30, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, true, "", "");
            // This is the only definition that passes "TODAY" instead of a D/M/Y pattern as its
            // format.
            k = 36; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Date of data entry", CommonFields.Hidden.DateOfDataEntry, "DATE", 8, "TODAY", ref blankDictionaryInfo, ref interpretationDictionaryInfo, false, true, "", "");
            k = 37; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Antibiotic test method", CommonFields.Microbiology.TestMethod, "TEXT", 1, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, false, "", "");
            k = 38; modDatabaseRoutines.DefineBacLinkField(k, ref Globals.BacLinkFields, string.Empty, "Antibiotic test guideline", CommonFields.Microbiology.TestGuideline, "TEXT", 10, string.Empty, ref blankDictionaryInfo, ref interpretationDictionaryInfo, true, false, "", "");
        }

        /// <summary>
        /// localvalue is one split record indexed by each field's LocalFieldNumber.
        /// locRecordTestMethod is changed only when a value is found and looked up.
        /// </summary>
        private static void DetermineRecordTestMethod(ref int locRecordTestMethod, string[] localvalue)
        {
            // Determine the test method which may be number of disc diffusion, minimum inhibitory concentration etc
            string localrecordtesttype = default;
            // The record's column is used only when it is mapped and inside the record. Mapped
            // number 5, for example, needs Length of at least 6. Otherwise the fixed value is
            // used, and failing that the value is empty.
            if (Globals.BacLinkFields[Globals.FieldNumber.TestMethod].ImportField.LocalFieldNumber > 0 && localvalue.Length > Globals.BacLinkFields[Globals.FieldNumber.TestMethod].ImportField.LocalFieldNumber)
               localrecordtesttype = localvalue[Globals.BacLinkFields[Globals.FieldNumber.TestMethod].ImportField.LocalFieldNumber];
            else if (!String.IsNullOrEmpty(Globals.BacLinkFields[Globals.FieldNumber.TestMethod].ImportField.LocalFixedValue))
                localrecordtesttype = Globals.BacLinkFields[Globals.FieldNumber.TestMethod].ImportField.LocalFixedValue;
            else // Need to handle empty values too
                localrecordtesttype = string.Empty;

            switch (Globals.BaclinkConfig.ImportFile.FileFormat)
            {
                case var fileFormat8 when fileFormat8 == BacLinkInputFileFormats.Vitek_Observa:
                case var fileFormat9 when fileFormat9 == BacLinkInputFileFormats.Copernico:
                    {
                        // For these two formats, any non-empty value becomes "MIC" and an empty
                        // one becomes "DISK". They therefore always go on to the lookup.
                        if (!string.IsNullOrEmpty(localrecordtesttype))
                            localrecordtesttype = "MIC";
                        else
                            localrecordtesttype = "DISK";
                        break;
                    }
            }

            if (!string.IsNullOrEmpty(localrecordtesttype))
                locRecordTestMethod = Conversions.ToInteger(Conversion.Val(localDictionaryCodeLookup()));

            // The local function reads localrecordtesttype from the enclosing method. It passes
            // fresh empty dictionary arrays and an empty table name, and only its return value is
            // used.
            string localDictionaryCodeLookup()
            {
                var ANTLookup = Array.Empty<DictionaryInfoEntry>();
                var ANTLookupMaster = Array.Empty<DictionaryInfoEntry>();
                var tempZoneEq = false;
                var trackNewCodes = true;
                var lookupPotency = string.Empty;
                var tempCode = string.Empty;
                var tempPotency = string.Empty;
                var tempMatchCodes = string.Empty;
                var interpretationZone = string.Empty;
                var matchCodes = string.Empty;

                return DictionaryCodeLookup(localrecordtesttype, ref ANTLookup, ref ANTLookupMaster, ref lookupPotency, ref Globals.FieldNumber.TestMethod, string.Empty, ref tempCode, ref tempPotency, ref tempMatchCodes, ref tempZoneEq, ref interpretationZone, ref matchCodes, trackNewCodes);
            }
        }

        private static void DetermineRecordTestGuideline(ref string locRecordTestGuideline, string[] localvalue)
        {
            // Determine the guideline; this may not exist via fields but should pick up fixed values
            string localrecordguideline;

            // Same source order as the test method: the mapped column if it lies inside the
            // record, then the fixed value, then empty.
            if (Globals.BacLinkFields[Globals.FieldNumber.TestGuideline].ImportField.LocalFieldNumber > 0 && localvalue.Length > Globals.BacLinkFields[Globals.FieldNumber.TestGuideline].ImportField.LocalFieldNumber)
                localrecordguideline = localvalue[Globals.BacLinkFields[Globals.FieldNumber.TestGuideline].ImportField.LocalFieldNumber];
            else if (!String.IsNullOrEmpty(Globals.BacLinkFields[Globals.FieldNumber.TestGuideline].ImportField.LocalFixedValue))
                localrecordguideline = Globals.BacLinkFields[Globals.FieldNumber.TestGuideline].ImportField.LocalFixedValue;
            else
                localrecordguideline = string.Empty;

            // A blank or whitespace-only guideline is treated as absent and leaves the caller's
            // value unchanged. Otherwise the looked-up code is stored as a string without
            // conversion.
            if (!String.IsNullOrWhiteSpace(localrecordguideline))
            {
                var ANTLookup = Array.Empty<DictionaryInfoEntry>();
                var ANTLookupMaster = Array.Empty<DictionaryInfoEntry>();
                var tempZoneEq = false;
                var trackNewCodes = true;
                var lookupPotency = string.Empty;
                var tempCode = string.Empty;
                var tempPotency = string.Empty;
                var tempMatchCodes = string.Empty;
                var interpretationZone = string.Empty;
                var matchCodes = string.Empty;
                locRecordTestGuideline = DictionaryCodeLookup(localrecordguideline, ref ANTLookup, ref ANTLookupMaster, ref lookupPotency, ref Globals.FieldNumber.TestGuideline, string.Empty, ref tempCode, ref tempPotency, ref tempMatchCodes, ref tempZoneEq, ref interpretationZone, ref matchCodes, trackNewCodes);
            }
        }

        /// <summary>
        /// Scans Globals.CalnevioSpecimens from index 1 and returns on the first entry whose code
        /// matches.
        /// </summary>
        public static string GetSpecimenCodeLanguage(string TheLanguage, string TheSpecimenCode)
        {
            int i;
            string LocalSpecimen = String.Empty;
            int loopTo = Information.UBound(Globals.CalnevioSpecimens, 1);
            for (i = 1; i <= loopTo; i++)
            {
                ref var withBlock = ref Globals.CalnevioSpecimens[i];
                bool CodeFound = false;
                // Only the exact, case-sensitive language "ENGLISH" maps a local code to its
                // English form. Any other value, null included, maps an English code back to the
                // local one.
                switch (TheLanguage ?? "")
                {
                    case ("ENGLISH"):
                        {
                            // Null codes on either side compare as empty strings.
                            if ((TheSpecimenCode ?? "") == (withBlock.SpecimenCode ?? ""))
                            {
                                LocalSpecimen = withBlock.SpecimenCodeEnglish;
                                CodeFound = true;
                            }

                            break;
                        }

                    default:
                        {
                            if ((TheSpecimenCode ?? "") == (withBlock.SpecimenCodeEnglish ?? ""))
                            {
                                LocalSpecimen = withBlock.SpecimenCode;
                                CodeFound = true;
                            }

                            break;
                        }
                }

                if (CodeFound)
                {
                    break;
                }
            }

            // Example: language "ENGLISH" and code "X" matching an entry whose English code is "Y"
            // returns "Y". With no match, or an empty translation, the input code is returned
            // unchanged.
            if (!String.IsNullOrEmpty(LocalSpecimen))
            {
                return LocalSpecimen;
            }
            else
            {
                return TheSpecimenCode;
            }
        }
    }
}
