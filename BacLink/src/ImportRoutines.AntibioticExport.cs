using System;
using System.Data;
using Microsoft.VisualBasic;
using TorroTec;

namespace BacLink
{
    internal static partial class ImportRoutines
    {

        private static void GetAntibioticExportField(ref string drugCode, ref int exportAntibioticNumber, int I)
        {
            int A;
            string drugName = string.Empty;
            bool betaLactamaseFlag;
            bool carbapenemaseFlag, inducibleClindamycinFlag, esblFlag;
            string emptyDecision = string.Empty;
            // One-element placeholder passed as both dictionary arrays when a special result is
            // looked up by field number rather than in the antibiotic dictionary.
            DictionaryInfoEntry[] EmptyDictionaryEntry = new DictionaryInfoEntry[1];

            // Starts at 0, not -1. Only GetExportAntibioticNumber sets -1, so the copy at the end
            // also runs, into slot 0, whenever no slot search takes place, for example for special
            // rows or rows that fail the test below.
            exportAntibioticNumber = 0;
            string outDrugCodeComplete = string.Empty;

            // A row counts only if it has a qualitative result, or a numeric result that is not a
            // method-0 zero. Example: method "0" with result "0" is skipped unless DiskZeroIsSixMM
            // is on, while method "1" with result "0", or method "0" with result "22", passes. The
            // method is compared untrimmed and the result trimmed.
            if (!string.IsNullOrWhiteSpace(s_importAntibioticResults[I].ResultTestQualResult)
                || (!string.IsNullOrWhiteSpace(s_importAntibioticResults[I].ResultTestResult)
                    && (((s_importAntibioticResults[I].ResultTestMethod ?? "") != "0")
                        || (((s_importAntibioticResults[I].ResultTestResult.Trim() ?? "") != "0")
                            || Globals.BaclinkConfig.DiskZeroIsSixMM))))
            {

                int ImportDrugCodeIndex;


                // Fixed sequence: the drug is implied by the row's position and repeats through
                // the configured drug list.
                if (Globals.BaclinkConfig.ImportFile.VariableSequence == false)
                {

                    ImportDrugCodeIndex = (I - 1) % Information.UBound(Globals.ImportFileDrugs, 1) + 1;

                    // Special Calnevio codes do not become export antibiotics; their result text
                    // goes into the matching BacLink import field instead.
                    switch (Globals.ImportFileDrugs[ImportDrugCodeIndex].DrugCalnevioCode ?? "")
                    {
                        case "BETA":
                            
                            {
                                string ResultTestResult = s_importAntibioticResults[I].ResultTestResult;
                                // Only a positive field number is updated; otherwise this method
                                // does not store the row's value anywhere.
                                if (Globals.FieldNumber.BetaLactamase > 0)
                                {
                                    // The raw result is kept as the local value, and its
                                    // translated text from DictionaryCodeLookup is kept as the
                                    // Calnevio text.
                                    Globals.BacLinkFields[Globals.FieldNumber.BetaLactamase].ImportField.CurrentLocalValue = ResultTestResult;
                                    bool v_nhsnLocationSave = false;
                                    bool v_trackNewCodes = true;
                                    string v_emptyDecision = string.Empty;
                                    string v_emptyDecision1 = string.Empty;
                                    string v_emptyDecision2 = string.Empty;
                                    string v_emptyDecision3 = string.Empty;
                                    string v_emptyDecision4 = string.Empty;
                                    string v_emptyDecision5 = string.Empty;
                                    // The field number is passed by reference, so the lookup can
                                    // change the global Globals.FieldNumber value itself. The v_
                                    // locals only receive the other ref outputs and are then
                                    // discarded; v_trackNewCodes is true for every lookup in this
                                    // method.
                                    Globals.BacLinkFields[Globals.FieldNumber.BetaLactamase].ImportField.CurrentCalnevioText = DictionaryCodeLookup(
                                        ResultTestResult,
                                        ref EmptyDictionaryEntry, ref EmptyDictionaryEntry, ref v_emptyDecision, ref Globals.FieldNumber.BetaLactamase, string.Empty, 
                                        ref v_emptyDecision1, ref v_emptyDecision2, ref v_emptyDecision3, ref v_nhsnLocationSave, ref v_emptyDecision4, ref v_emptyDecision5, v_trackNewCodes);
                                }
                            }
                            break;

                        // Same steps as BETA, aimed at the ESBL field.
                        case "ESBL":
                            
                            {
                                string ResultTestResult = s_importAntibioticResults[I].ResultTestResult;
                                if (Globals.FieldNumber.ESBL > 0)
                                {
                                    Globals.BacLinkFields[Globals.FieldNumber.ESBL].ImportField.CurrentLocalValue = ResultTestResult;
                                    bool v_nhsnLocationSave = false;
                                    bool v_trackNewCodes = true;
                                    string v_emptyDecision = string.Empty;
                                    string v_emptyDecision1 = string.Empty;
                                    string v_emptyDecision2 = string.Empty;
                                    string v_emptyDecision3 = string.Empty;
                                    string v_emptyDecision4 = string.Empty;
                                    string v_emptyDecision5 = string.Empty;
                                    Globals.BacLinkFields[Globals.FieldNumber.ESBL].ImportField.CurrentCalnevioText = DictionaryCodeLookup(
                                        ResultTestResult,
                                        ref EmptyDictionaryEntry, ref EmptyDictionaryEntry, ref v_emptyDecision, ref Globals.FieldNumber.ESBL, string.Empty,
                                        ref v_emptyDecision1, ref v_emptyDecision2, ref v_emptyDecision3, ref v_nhsnLocationSave, ref v_emptyDecision4, ref v_emptyDecision5, v_trackNewCodes);

                                }
                            }
                            break;
                        // Same steps as BETA, aimed at the inducible clindamycin field.
                        case "INDUC_CLI":
                            
                            {
                                string ResultTestResult = s_importAntibioticResults[I].ResultTestResult;
                                if (Globals.FieldNumber.InducibleClindamycin > 0)
                                {
                                    Globals.BacLinkFields[Globals.FieldNumber.InducibleClindamycin].ImportField.CurrentLocalValue = ResultTestResult;
                                    bool v_nhsnLocationSave = false;
                                    bool v_trackNewCodes = true;
                                    string v_emptyDecision = string.Empty;
                                    string v_emptyDecision1 = string.Empty;
                                    string v_emptyDecision2 = string.Empty;
                                    string v_emptyDecision3 = string.Empty;
                                    string v_emptyDecision4 = string.Empty;
                                    string v_emptyDecision5 = string.Empty;
                                    Globals.BacLinkFields[Globals.FieldNumber.InducibleClindamycin].ImportField.CurrentCalnevioText = DictionaryCodeLookup(
                                        ResultTestResult,
                                        ref EmptyDictionaryEntry, ref EmptyDictionaryEntry, ref v_emptyDecision, ref Globals.FieldNumber.InducibleClindamycin, string.Empty,
                                        ref v_emptyDecision1, ref v_emptyDecision2, ref v_emptyDecision3, ref v_nhsnLocationSave, ref v_emptyDecision4, ref v_emptyDecision5, v_trackNewCodes);
                                }
                            }
                            break;

                        // Same steps as BETA, aimed at the carbapenemase field.
                        case "CARBAPENEM":
                            
                            {
                                string ResultTestResult = s_importAntibioticResults[I].ResultTestResult;
                                if (Globals.FieldNumber.Carbapenemase > 0)
                                {
                                    Globals.BacLinkFields[Globals.FieldNumber.Carbapenemase].ImportField.CurrentLocalValue = ResultTestResult;
                                    bool v_nhsnLocationSave = false;
                                    bool v_trackNewCodes = true;
                                    string v_emptyDecision = string.Empty;
                                    string v_emptyDecision1 = string.Empty;
                                    string v_emptyDecision2 = string.Empty;
                                    string v_emptyDecision3 = string.Empty;
                                    string v_emptyDecision4 = string.Empty;
                                    string v_emptyDecision5 = string.Empty;
                                    Globals.BacLinkFields[Globals.FieldNumber.Carbapenemase].ImportField.CurrentCalnevioText = DictionaryCodeLookup(
                                        ResultTestResult,
                                        ref EmptyDictionaryEntry, ref EmptyDictionaryEntry, ref v_emptyDecision, ref Globals.FieldNumber.Carbapenemase, string.Empty,
                                        ref v_emptyDecision1, ref v_emptyDecision2, ref v_emptyDecision3, ref v_nhsnLocationSave, ref v_emptyDecision4, ref v_emptyDecision5, v_trackNewCodes);
                                }
                            }
                            break;

                        default:
                            // Val reads the leading number of the method text, so an empty method
                            // counts as 0 and passes. A negative method leaves no slot searched
                            // and the number at 0.
                            if (Conversion.Val(s_importAntibioticResults[I].ResultTestMethod) >= 0d)
                            {
                                // Only the first three characters become drugCode, while the full
                                // code still goes into MakeDrugCodeComplete; the dictionary branch
                                // below returns the whole looked-up code instead.
                                drugCode = Strings.Left(Globals.ImportFileDrugs[ImportDrugCodeIndex].DrugCalnevioCode, 3);
                                // Convert.ToInt32 rounds the double from Val to the nearest
                                // integer, with halves going to the even number, so "2.5" becomes
                                // 2.
                                int MethodNumber = Convert.ToInt32(Conversion.Val(s_importAntibioticResults[I].ResultTestMethod));
                                // The complete code is built from drug code, guideline, method
                                // number and potency. It is the key GetExportAntibioticNumber
                                // matches, so two rows share a slot only when this call gives them
                                // the same string.
                                outDrugCodeComplete = modDatabaseRoutines.MakeDrugCodeComplete(Globals.ImportFileDrugs[ImportDrugCodeIndex].DrugCalnevioCode, s_importAntibioticResults[I].ResultTestGuideline, MethodNumber, Globals.ImportFileDrugs[ImportDrugCodeIndex].DrugCalnevioPotency);

                                GetExportAntibioticNumber(outDrugCodeComplete, ref exportAntibioticNumber);
                            }
                            break;
                    }
                }
                else
                {
                    // Variable sequence: each row names its own drug in ResultDrugCode. The row is
                    // tested against the special lists in the order beta-lactamase, ESBL,
                    // inducible clindamycin, carbapenemase, and is treated as an ordinary
                    // antibiotic only when none matches. The first match wins.
                    A = 0;
                    betaLactamaseFlag = false;
                    inducibleClindamycinFlag = false;
                    esblFlag = false;
                    carbapenemaseFlag = false;
                    int ubound = s_betaCodes.Length - 1;
                    // Here the flag only marks a match in s_betaCodes. Index 0 of each list is
                    // left empty by CheckValidCalnevioDrugs, and the IsNullOrEmpty test stops an
                    // empty local code from matching it.
                    for (A = 0; A <= ubound; A++)
                    {
                        if (StringComparer.InvariantCultureIgnoreCase.Equals(s_importAntibioticResults[I].ResultDrugCode, s_betaCodes[A]) && !string.IsNullOrEmpty(s_betaCodes[A]))
                        {
                            betaLactamaseFlag = true;
                            break;
                        }
                    }

                    // Same field update as the BETA case of the fixed sequence.
                    if (betaLactamaseFlag)
                    {
                        string ResultTestResult = s_importAntibioticResults[I].ResultTestResult;
                        if (Globals.FieldNumber.BetaLactamase > 0)
                        {
                            Globals.BacLinkFields[Globals.FieldNumber.BetaLactamase].ImportField.CurrentLocalValue = ResultTestResult;
                            bool v_nhsnLocationSave = false;
                            bool v_trackNewCodes = true;
                            string v_emptyDecision = string.Empty;
                            string v_emptyDecision1 = string.Empty;
                            string v_emptyDecision2 = string.Empty;
                            string v_emptyDecision3 = string.Empty;
                            string v_emptyDecision4 = string.Empty;
                            string v_emptyDecision5 = string.Empty;
                            Globals.BacLinkFields[Globals.FieldNumber.BetaLactamase].ImportField.CurrentCalnevioText = DictionaryCodeLookup(
                                ResultTestResult,
                                ref EmptyDictionaryEntry, ref EmptyDictionaryEntry, ref v_emptyDecision, ref Globals.FieldNumber.BetaLactamase, string.Empty,
                                ref v_emptyDecision1, ref v_emptyDecision2, ref v_emptyDecision3, ref v_nhsnLocationSave, ref v_emptyDecision4, ref v_emptyDecision5, v_trackNewCodes);
                        }
                    }
                    else
                    {
                        // The literal code ESBL is accepted, ignoring case, without being in the
                        // dictionary list; beta-lactamase has no such shortcut and relies on
                        // s_betaCodes alone.
                        if (StringComparer.InvariantCultureIgnoreCase.Equals(s_importAntibioticResults[I].ResultDrugCode, "ESBL"))
                        {
                            esblFlag = true;
                        }
                        else
                        {
                            ubound = s_esblCodes.Length - 1;
                            for (A = 0; A <= ubound; A++)
                            {
                                if (StringComparer.InvariantCultureIgnoreCase.Equals(s_importAntibioticResults[I].ResultDrugCode, s_esblCodes[A]) && !string.IsNullOrEmpty(s_esblCodes[A]))
                                {
                                    esblFlag = true;
                                    break;
                                }
                            }
                        }

                        // ESBL rows fill the ESBL field exactly as in the fixed sequence.
                        if (esblFlag)
                        {
                            string ResultTestResult = s_importAntibioticResults[I].ResultTestResult;
                            if (Globals.FieldNumber.ESBL > 0)
                            {
                                Globals.BacLinkFields[Globals.FieldNumber.ESBL].ImportField.CurrentLocalValue = ResultTestResult;
                                bool v_nhsnLocationSave = false;
                                bool v_trackNewCodes = true;
                                string v_emptyDecision = string.Empty;
                                string v_emptyDecision1 = string.Empty;
                                string v_emptyDecision2 = string.Empty;
                                string v_emptyDecision3 = string.Empty;
                                string v_emptyDecision4 = string.Empty;
                                string v_emptyDecision5 = string.Empty;
                                Globals.BacLinkFields[Globals.FieldNumber.ESBL].ImportField.CurrentCalnevioText=DictionaryCodeLookup(
                                    ResultTestResult,
                                    ref EmptyDictionaryEntry, ref EmptyDictionaryEntry, ref v_emptyDecision, ref Globals.FieldNumber.ESBL, string.Empty,
                                    ref v_emptyDecision1, ref v_emptyDecision2, ref v_emptyDecision3, ref v_nhsnLocationSave, ref v_emptyDecision4, ref v_emptyDecision5, v_trackNewCodes);

                            }
                        }
                        else
                        {
                            // As with ESBL, the literal INDUC_CLI matches before the list is
                            // searched.
                            if (StringComparer.InvariantCultureIgnoreCase.Equals(s_importAntibioticResults[I].ResultDrugCode, "INDUC_CLI"))
                            {
                                inducibleClindamycinFlag = true;
                            }
                            else
                            {
                                ubound = s_inducibleClindamycinCodes.Length - 1;
                                for (A = 0; A <= ubound; A++)
                                {
                                    if (StringComparer.InvariantCultureIgnoreCase.Equals(s_importAntibioticResults[I].ResultDrugCode, s_inducibleClindamycinCodes[A]) && !string.IsNullOrEmpty(s_inducibleClindamycinCodes[A]))
                                    {
                                        inducibleClindamycinFlag = true;
                                        break;
                                    }
                                }
                            }

                            if (inducibleClindamycinFlag)
                            {
                                string ResultTestResult = s_importAntibioticResults[I].ResultTestResult;
                                if (Globals.FieldNumber.InducibleClindamycin > 0)
                                {
                                    Globals.BacLinkFields[Globals.FieldNumber.InducibleClindamycin].ImportField.CurrentLocalValue = ResultTestResult;
                                    bool v_nhsnLocationSave = false;
                                    bool v_trackNewCodes = true;
                                    string v_emptyDecision = string.Empty;
                                    string v_emptyDecision1 = string.Empty;
                                    string v_emptyDecision2 = string.Empty;
                                    string v_emptyDecision3 = string.Empty;
                                    string v_emptyDecision4 = string.Empty;
                                    string v_emptyDecision5 = string.Empty;
                                    Globals.BacLinkFields[Globals.FieldNumber.InducibleClindamycin].ImportField.CurrentCalnevioText = DictionaryCodeLookup(
                                        ResultTestResult,
                                        ref EmptyDictionaryEntry, ref EmptyDictionaryEntry, ref v_emptyDecision, ref Globals.FieldNumber.InducibleClindamycin, string.Empty,
                                        ref v_emptyDecision1, ref v_emptyDecision2, ref v_emptyDecision3, ref v_nhsnLocationSave, ref v_emptyDecision4, ref v_emptyDecision5, v_trackNewCodes);
                                }
                            }
                            else
                            {
                                // As with ESBL, the literal CARBAPENEM matches before the list is
                                // searched.
                                if (StringComparer.InvariantCultureIgnoreCase.Equals(s_importAntibioticResults[I].ResultDrugCode, "CARBAPENEM"))
                                {
                                    carbapenemaseFlag = true;
                                }
                                else
                                {
                                    ubound = s_carbapenemaseCodes.Length - 1;
                                    for (A = 0; A <= ubound; A++)
                                    {
                                        if (StringComparer.InvariantCultureIgnoreCase.Equals(s_importAntibioticResults[I].ResultDrugCode, s_carbapenemaseCodes[A]) && !string.IsNullOrEmpty(s_carbapenemaseCodes[A]))
                                        {
                                            carbapenemaseFlag = true;
                                            break;
                                        }
                                    }
                                }

                                if (carbapenemaseFlag)
                                {
                                    string ResultTestResult = s_importAntibioticResults[I].ResultTestResult;
                                    if (Globals.FieldNumber.Carbapenemase > 0)
                                    {
                                        Globals.BacLinkFields[Globals.FieldNumber.Carbapenemase].ImportField.CurrentLocalValue = ResultTestResult;
                                        bool v_nhsnLocationSave = false;
                                        bool v_trackNewCodes = true;
                                        string v_emptyDecision = string.Empty;
                                        string v_emptyDecision1 = string.Empty;
                                        string v_emptyDecision2 = string.Empty;
                                        string v_emptyDecision3 = string.Empty;
                                        string v_emptyDecision4 = string.Empty;
                                        string v_emptyDecision5 = string.Empty;
                                        Globals.BacLinkFields[Globals.FieldNumber.Carbapenemase].ImportField.CurrentCalnevioText = DictionaryCodeLookup(
                                            ResultTestResult,
                                            ref EmptyDictionaryEntry, ref EmptyDictionaryEntry, ref v_emptyDecision, ref Globals.FieldNumber.Carbapenemase, string.Empty,
                                            ref v_emptyDecision1, ref v_emptyDecision2, ref v_emptyDecision3, ref v_nhsnLocationSave, ref v_emptyDecision4, ref v_emptyDecision5, v_trackNewCodes);
                                    }
                                }
                                else
                                {
                                    // antibioticFieldNumber is passed by reference as the field number for an
                                    // ANTIBIOTIC lookup. emptyDecision receives a value that is
                                    // later passed as the potency argument of
                                    // MakeDrugCodeComplete. drugName receives the name that is
                                    // copied into the export slot.
                                    int antibioticFieldNumber = 0;
                                    // Field name passed to the lookup for ordinary antibiotic
                                    // codes.
                                    string drugField = "ANTIBIOTIC";
                                    bool v_nhsnLocationSave = false;
                                    bool v_trackNewCodes = true;
                                    string v_emptyDecision = string.Empty;
                                    string v_emptyDecision1 = string.Empty;
                                    string v_emptyDecision2 = string.Empty;
                                    string v_emptyDecision3 = string.Empty;
                                    // Translates the row's local drug code through
                                    // s_antibioticDictionaryEntries, with
                                    // s_masterAntibioticDictionaryEntries passed alongside, into a
                                    // Calnevio code returned as drugCode. An empty return skips
                                    // the slot search below and leaves the slot number at 0.
                                    drugCode = DictionaryCodeLookup(
                                        s_importAntibioticResults[I].ResultDrugCode,
                                        ref s_antibioticDictionaryEntries, ref s_masterAntibioticDictionaryEntries, ref emptyDecision, ref antibioticFieldNumber, drugField,
                                        ref v_emptyDecision, ref v_emptyDecision1, ref v_emptyDecision2, ref v_nhsnLocationSave, ref v_emptyDecision3, ref drugName, v_trackNewCodes);

                                    // Same method rule as the fixed sequence: an empty method
                                    // counts as 0, and a negative one skips the slot search.
                                    if (!string.IsNullOrEmpty(drugCode) && Conversion.Val(s_importAntibioticResults[I].ResultTestMethod) >= 0d)
                                    {
                                        int MethodNumber = Convert.ToInt32(Conversion.Val(s_importAntibioticResults[I].ResultTestMethod));
                                        // Here the potency argument is the value the lookup wrote
                                        // into emptyDecision, not a potency from the import drug
                                        // list.
                                        outDrugCodeComplete = modDatabaseRoutines.MakeDrugCodeComplete(drugCode, s_importAntibioticResults[I].ResultTestGuideline, MethodNumber, emptyDecision);
                                        GetExportAntibioticNumber(outDrugCodeComplete, ref exportAntibioticNumber);
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Copies the identifying fields into the slot. Storing ResultDrugCode here is what
            // lets a later search for the same complete code find this slot. The result value is
            // written separately, by GetAntibioticExportResult.
            if (exportAntibioticNumber != -1)
            {
                s_exportAntibioticResults[exportAntibioticNumber].ResultTestMethod = s_importAntibioticResults[I].ResultTestMethod;
                s_exportAntibioticResults[exportAntibioticNumber].ResultTestGuideline = s_importAntibioticResults[I].ResultTestGuideline;
                s_exportAntibioticResults[exportAntibioticNumber].ResultDrugCode = outDrugCodeComplete;
                // drugName is filled only by the dictionary lookup, so fixed-sequence rows leave
                // the name empty.
                s_exportAntibioticResults[exportAntibioticNumber].ResultDrugName = drugName;
            }
        }

        /// <summary>
        /// Returns the export slot whose ResultDrugCode equals drugCodeComplete, or appends a new
        /// slot and returns its index. It returns -1 when there is no match and the array has
        /// reached its limit. The caller writes the code into a new slot afterwards, so later rows
        /// with the same code reuse it.
        /// </summary>
        private static void GetExportAntibioticNumber(string drugCodeComplete, ref int exportAntibioticNumber)
        {
            exportAntibioticNumber = -1;

            // Linear search, first match wins. Null and empty codes compare equal, so an empty
            // complete code matches the first slot that has no code.
            int ubound = s_exportAntibioticResults.Length - 1;
            for (int n = 0; n <= ubound; n++)
            {
                if ((drugCodeComplete ?? "") == (s_exportAntibioticResults[n].ResultDrugCode ?? ""))
                {
                    exportAntibioticNumber = n;
                    break;
                }
            }

            // Growth stops once UBound reaches 105, which caps the array at 106 slots (indices 0
            // to 105). Example: with 106 slots UBound is 105, the test fails and -1 is returned;
            // with 50 slots the array grows to 51 and 50 is returned.
            if (exportAntibioticNumber == -1 && (Information.UBound(s_exportAntibioticResults, 1) < 105))
            {
                // UBound + 1 is the current length, so this adds exactly one slot, with default
                // contents, at the end.
                Array.Resize(ref s_exportAntibioticResults, Information.UBound(s_exportAntibioticResults, 1) + 1 + 1);
                exportAntibioticNumber = s_exportAntibioticResults.Length - 1;
            }
        }

        /// <summary>
        /// Checks Calnevio drug codes against Globals.AntibioticsTable and shows the unrecognised
        /// ones in a message box, or on the console in batch mode. With checkDictionary false it
        /// checks the import file drug list. With true it walks the antibiotic dictionary, also
        /// refilling the four special-code lists and setting each entry's Calnevio antibiotic name.
        /// Exceptions are caught here and passed to SystemErrorHandler.
        /// </summary>
        private static void CheckValidCalnevioDrugs(bool checkDictionary)
        {
            string message;
            // drugCode collects the unrecognised codes, one per line, and decides at the end
            // whether a message is shown.
            string drugCode = string.Empty;
            try
            {
                // The header is added in both modes; the message is displayed only when at least
                // one code was collected.
                message = TorroTec_Resources.Resources.TheFollowingCALNEVIOAntibioticsWereNotRecognized + "\r";

                if (!checkDictionary)
                {
                    drugCode = string.Empty;
                    int ubound = Information.UBound(Globals.ImportFileDrugs, 1);
                    // Index 0 is skipped, matching the 1-based use of ImportFileDrugs in
                    // GetAntibioticExportField.
                    for (int i = 1; i <= ubound; i++)
                    {
                        // Empty codes and codes starting with X or x are not checked against the
                        // table.
                        if ((Globals.ImportFileDrugs[i].DrugCalnevioCode ?? "") == ""
                            || Strings.UCase(Strings.Left(Globals.ImportFileDrugs[i].DrugCalnevioCode, 1)) == "X")
                        {
                            continue;
                        }

                        {
                            // Builds a DataView row filter on CALNEVIO_ABX_CODE; the code passes
                            // through EscapeRowFilterTerm before it is placed inside the quotes.
                            string drugTemplateFilter = string.Format(
                                "[CALNEVIO_ABX_CODE] = '{0}'",
                                Globals.ImportFileDrugs[i].DrugCalnevioCode.EscapeRowFilterTerm());

                            // A new view over the shared table is made for each drug and disposed
                            // after use, so the filter does not touch the table's default view.
                            using (DataView antibioticView = new DataView(Globals.AntibioticsTable))
                            {
                                antibioticView.RowFilter = drugTemplateFilter;

                                // No matching row means the code is unknown. It is appended with a
                                // carriage return between entries, so "AAA" followed by "BBB"
                                // gives "AAA\rBBB".
                                if (antibioticView.Count == 0)
                                {
                                    if (!string.IsNullOrEmpty(drugCode))
                                    {
                                        drugCode = drugCode + "\r";
                                    }
                                    drugCode = drugCode + Globals.ImportFileDrugs[i].DrugCalnevioCode;
                                }
                            }
                        }
                    }

                    // The unknown codes are followed by a blank line and the advice text.
                    message = message + drugCode + "\r\r" + TorroTec_Resources.Resources.ReviewTheAntibioticConfigurationAndMakeAnyNeededCorrections + "\r\r";
                }
                else
                {
                    // Each special list is cut back to one element before refilling, so codes from
                    // an earlier run at index 1 and above are dropped.
                    Array.Resize(ref s_betaCodes, 1);
                    Array.Resize(ref s_esblCodes, 1);
                    Array.Resize(ref s_inducibleClindamycinCodes, 1);
                    Array.Resize(ref s_carbapenemaseCodes, 1);
                    int ubound = Information.UBound(s_antibioticDictionaryEntries, 1);
                    // Dictionary entries are read from index 1; index 0 is not examined.
                    for (int i = 1; i <= ubound; i++)
                    {

                        switch (s_antibioticDictionaryEntries[i].DictCalnevioCode ?? "")
                        {
                            // Entries mapped to 0 or to nothing are ignored entirely: they are
                            // neither listed as unknown nor given a name.
                            case "0":
                            case "":
                                break;
                            case "BETA":
                                // Grows the list by one and stores the local code at the new last
                                // index. Example: a list of length 1 becomes length 2 and the code
                                // goes to index 1; a second BETA entry goes to index 2.
                                Array.Resize(ref s_betaCodes, Information.UBound(s_betaCodes, 1) + 1 + 1);
                                s_betaCodes[Information.UBound(s_betaCodes, 1)] = s_antibioticDictionaryEntries[i].DictLocalCode;
                                break;

                            case "ESBL":
                                Array.Resize(ref s_esblCodes, Information.UBound(s_esblCodes, 1) + 1 + 1);
                                s_esblCodes[Information.UBound(s_esblCodes, 1)] = s_antibioticDictionaryEntries[i].DictLocalCode;
                                break;

                            case "INDUC_CLI":
                                Array.Resize(ref s_inducibleClindamycinCodes, Information.UBound(s_inducibleClindamycinCodes, 1) + 1 + 1);
                                s_inducibleClindamycinCodes[Information.UBound(s_inducibleClindamycinCodes, 1)] = s_antibioticDictionaryEntries[i].DictLocalCode;
                                break;

                            case "CARBAPENEM":
                                Array.Resize(ref s_carbapenemaseCodes, Information.UBound(s_carbapenemaseCodes, 1) + 1 + 1);
                                s_carbapenemaseCodes[Information.UBound(s_carbapenemaseCodes, 1)] = s_antibioticDictionaryEntries[i].DictLocalCode;
                                break;

                            default:
                                // Codes starting with X or x skip the table check and take the
                                // code itself as their name.
                                if (Strings.UCase(Strings.Left(s_antibioticDictionaryEntries[i].DictCalnevioCode, 1)) != "X")
                                {
                                    {
                                        string drugTemplateFilter = string.Format(
                                            "[CALNEVIO_ABX_CODE] = '{0}'",
                                            s_antibioticDictionaryEntries[i].DictCalnevioCode.EscapeRowFilterTerm());

                                        using (DataView antibioticView = new DataView(Globals.AntibioticsTable))
                                        {
                                            antibioticView.RowFilter = drugTemplateFilter;

                                            // Unknown dictionary codes are collected the same way
                                            // as import file codes, and their name field is left
                                            // as it was.
                                            if (antibioticView.Count == 0)
                                            {
                                                if (!string.IsNullOrEmpty(drugCode))
                                                {
                                                    drugCode = drugCode + "\r";
                                                }
                                                drugCode = drugCode + s_antibioticDictionaryEntries[i].DictCalnevioCode;

                                            }
                                            else
                                            {
                                                // The name comes from the ANTIBIOTIC column of the
                                                // first matching row, read through NullSafeString.
                                                s_antibioticDictionaryEntries[i].DictCalnevioAntibioticName = DatabaseHelper.NullSafeString(antibioticView[0]["ANTIBIOTIC"]);
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    s_antibioticDictionaryEntries[i].DictCalnevioAntibioticName = s_antibioticDictionaryEntries[i].DictCalnevioCode;
                                }

                                break;
                        }

                    }

                    // Same message tail as the other mode, here listing unknown DictCalnevioCode
                    // values.
                    message = message + drugCode + "\r\r" + TorroTec_Resources.Resources.ReviewTheAntibioticConfigurationAndMakeAnyNeededCorrections + "\r\r";
                }

                // Shown only when codes were collected; in batch mode the text goes to the console
                // instead of a modal box.
                if (!string.IsNullOrEmpty(drugCode))
                {
                    if (!Globals.BatchMode)
                        Interaction.MsgBox(message, MsgBoxStyle.Exclamation);
                    else
                        Console.WriteLine(message);
                }

                // A dictionary version of A is moved to B. This runs after the check in either
                // mode, but is skipped if an exception occurs first.
                if ((Globals.BaclinkConfig.AntibioticDictionary.DictVersion ?? "") == "A")
                {
                    Globals.BaclinkConfig.AntibioticDictionary.DictVersion = "B";
                }
            }
            catch (Exception exception)
            {
                // rethrow starts false and the handler may set it. Its value becomes
                // Globals.UserCancelConversion, and the exception is never rethrown from here.
                bool rethrow = false;
                MainModule.SystemErrorHandler(exception, "CheckValidCalnevioDrugs", ModuleName, false, ref rethrow);
                Globals.UserCancelConversion = rethrow;
            }
        }

        private static void GetAntibioticExportResult(string drugCode, int exportAntibioticNumber, int I)
        {
            if (exportAntibioticNumber > -1)
            {
                // The value is uppercased first, so the switch below sees uppercase text; the list
                // comparisons ignore case anyway.
                string result = Strings.UCase(s_importAntibioticResults[I].ResultTestResult);

                string micModifier = s_importAntibioticResults[I].ResultMicModifier;
                // A MIC modifier is put in front of the value, so "<=" and "2" give "<=2".
                if (!string.IsNullOrEmpty(micModifier))
                {
                    result = micModifier + result;
                }

                // The qualitative result is used only when both the modifier and the numeric
                // result are empty; a modifier with no number stays as the result.
                if (string.IsNullOrEmpty(result))
                {
                    result = s_importAntibioticResults[I].ResultTestQualResult;
                }

                // Everything from the first tilde on is dropped. In "8~X" the tilde is at position
                // 2, so Left(…, 1) leaves "8".
                int tildePosition = Strings.InStr(result, "~", Constants.vbBinaryCompare);
                if (tildePosition > 0)
                {
                    result = Strings.Left(result, tildePosition - 1);
                }

                // Trimming comes after the tilde cut, so spaces that stood before the tilde are
                // removed too.
                result = Strings.Trim(result);
                // An empty method reads as 0, which turns off the SXT translation below.
                int MethodNumber = Convert.ToInt32(Conversion.Val(s_importAntibioticResults[I].ResultTestMethod));

                // A trailing plus becomes a leading greater-than sign, so "16+" becomes ">16".
                if (Strings.Right(result, 1) == "+")
                {
                    result = ">" + Strings.Left(result, Strings.Len(result) - 1);
                }

                // Spaces are removed after trimming, so "<= 2" becomes "<=2" before the exact
                // comparisons that follow.
                result = result.Replace(" ", string.Empty);

                // Only the exact text "0.1" is rewritten; "0.10" and ".1" are left as they are.
                if ((result ?? "") == "0.1")
                {
                    result = ".12";
                }

                // The comparison is exact and case-sensitive, so drugCode must be exactly SXT; a
                // longer code does not match.
                if (drugCode == "SXT" && MethodNumber > 0)
                {
                    // A fixed table rewrites the listed values, and any other value passes through
                    // unchanged. Example: "<= 20" is "<=20" after space removal and becomes "<=1";
                    // "160" becomes "8"; "15" stays "15".
                    switch (result ?? "")
                    {
                        case "<=10":
                            result = "<=.5";
                            break;

                        case "<10":
                            result = "<=.25";
                            break;

                        case "<=20":
                            result = "<=1";
                            break;

                        case "<20":
                            result = "<=.5";
                            break;

                        case "20":
                            result = "1";
                            break;

                        case "40":
                            result = "2";
                            break;

                        case "80":
                            result = "4";
                            break;

                        case "160":
                            result = "8";
                            break;

                        case "320":
                            result = "16";
                            break;

                        case ">=160":
                            result = ">4";
                            break;

                        case ">160":
                            result = ">8";
                            break;

                        case ">=320":
                            result = ">8";
                            break;

                        case ">320":
                            result = ">16";
                            break;

                        case "9.5":
                            result = ".5";
                            break;

                        case "19":
                            result = "1";
                            break;

                        case "38":
                            result = "2";
                            break;

                        case ">38":
                            result = ">2";
                            break;
                    }
                }

                {
                    // The lists are tried in a fixed order (R, I, S, SDD, NS, WT, NWT, then the
                    // ignored codes), and the first list containing the value decides. A value
                    // present in two lists takes the earlier one.
                    bool found = false;
                    int ubound = s_resistantCodes.Length - 1;
                    for (int i = 0; i <= ubound; i++)
                    {
                        if (StringComparer.InvariantCultureIgnoreCase.Equals(result, s_resistantCodes[i]))
                        {
                            result = "R";
                            found = true;
                            break;
                        }
                    }


                    if (!found)
                    {
                        ubound = s_intermediateCodes.Length - 1;
                        for (int i = 0; i <= ubound; i++)
                        {
                            if (StringComparer.InvariantCultureIgnoreCase.Equals(result, s_intermediateCodes[i]))
                            {
                                result = "I";
                                found = true;
                                break;
                            }
                        }

                    }
                    if (!found)
                    {
                        ubound = s_susceptibleCodes.Length - 1;
                        for (int i = 0; i <= ubound; i++)
                        {
                            if (StringComparer.InvariantCultureIgnoreCase.Equals(result, s_susceptibleCodes[i]))
                            {
                                result = "S";
                                found = true;
                                break;
                            }
                        }
                    }

                    if (!found)
                    {
                        ubound = s_susceptibleDoseDependentCodes.Length - 1;
                        for (int i = 0; i <= ubound; i++)
                        {
                            if (StringComparer.InvariantCultureIgnoreCase.Equals(result, s_susceptibleDoseDependentCodes[i]))
                            {
                                result = "SDD";
                                found = true;
                                break;
                            }
                        }
                    }

                    if (!found)
                    {
                        ubound = s_nonSusceptibleCodes.Length - 1;
                        for (int i = 0; i <= ubound; i++)
                        {
                            if (StringComparer.InvariantCultureIgnoreCase.Equals(result, s_nonSusceptibleCodes[i]))
                            {
                                result = "NS";
                                found = true;
                                break;
                            }
                        }
                    }

                    if (!found)
                    {
                        ubound = s_wildTypeCodes.Length - 1;
                        for (int i = 0; i <= ubound; i++)
                        {
                            if (StringComparer.InvariantCultureIgnoreCase.Equals(result, s_wildTypeCodes[i]))
                            {
                                result = "WT";
                                found = true;
                                break;
                            }
                        }
                    }

                    if (!found)
                    {
                        ubound = s_nonWildTypeCodes.Length - 1;
                        for (int i = 0; i <= ubound; i++)
                        {
                            if (StringComparer.InvariantCultureIgnoreCase.Equals(result, s_nonWildTypeCodes[i]))
                            {
                                result = "NWT";
                                found = true;
                                break;
                            }
                        }
                    }

                    if (!found)
                    {
                        ubound = s_ignoredInterpretationCodes.Length - 1;
                        for (int i = 0; i <= ubound; i++)
                        {
                            if (StringComparer.InvariantCultureIgnoreCase.Equals(result, s_ignoredInterpretationCodes[i]))
                            {
                                // An ignored interpretation leaves an empty result rather than the
                                // raw text.
                                result = string.Empty;
                                found = true;
                                break;
                            }
                        }
                    }

                    if (!found)
                    {
                        // A value no list claims is handed to GetDrugResultValue with the method
                        // number, which may rewrite it in place.
                        GetDrugResultValue(ref result, MethodNumber);
                    }
                }
                // The final value replaces the slot's result; an empty string is stored when the
                // ignored list matched.
                s_exportAntibioticResults[exportAntibioticNumber].ResultTestResult = result;
            }
        }
    }
}
