using System;
using System.Data.SQLite;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// ProcessNonHierarchicalRecord of the VB module modImportRoutines (modImportRoutines.NonHierarchical.Copy.vb),
    /// which only the VB twin held; ProcessGeneric calls it for files without a record hierarchy.
    /// </summary>
    static partial class ImportRoutines
    {
        /// <summary>
        /// Handles one row of a file where an isolate may span several rows, with one or more
        /// antibiotics per row. It decides whether the row starts a new isolate, flushes the
        /// previous isolate if so, stores the row's field values, and appends its antibiotic
        /// results after those already collected.
        /// </summary>
        private static void ProcessNonHierarchicalRecord(ref string[] CurrentRecord, ref string[] PreviousRecord, ref int LOCALDRUGCOUNT, int locRecordTestMethod,
            string locRecordTestGuideline, bool RECORDHIERARCHY, ref bool l_FirstIsolate, bool l_NewSpecimen, bool l_NewPatient, int l_NarmsGenusFieldNumber,
            int l_NarmsExcludeFieldNumber, int l_NarmsSpeciesFieldNumber, ref bool l_CancelConversion, SQLiteCommand sqliteInsertCmd)
        {
            string[] record = CurrentRecord;
            bool HasValue(int fieldNumber) => fieldNumber > 0 && record.Length > fieldNumber && !string.IsNullOrEmpty(record[fieldNumber]);

            // Is there anything on the record to be imported? A row holding only an antibiotic
            // result or qualitative result still counts as having data. Rows with no data are
            // dropped completely: they neither start an isolate nor replace PreviousRecord.
            bool recordHasValues = Globals.BacLinkFields.Skip(1).Any(f => HasValue(f.ImportField.LocalFieldNumber))
                || Globals.ImportFileDrugs.Skip(1).Any(d => HasValue(d.DrugResultFieldNumber) || HasValue(d.DrugQualResultFieldNumber));
            if (!recordHasValues)
                return;

            // Multi-row mode: compare this row with PreviousRecord to find the boundary between
            // isolates. newIsolate = true means the row starts a new isolate.
            if (!Globals.BaclinkConfig.ImportFile.SingleRows)
            {
                bool newIsolate = false;
                Type_StandardFields fn = Globals.FieldNumber;
                int[] fdhSkippedFields = { fn.Organism, fn.IsolateNumber, fn.SpecimenType, fn.Serotype, fn.BetaLactamase, fn.ESBL, fn.MRSAScreeningTest, fn.InducibleClindamycin };
                for (int i = 1; i < Globals.BacLinkFields.Length; i++)
                {
                    // The test method is skipped: with methods per drug there is more than one
                    // test method per line.
                    if (i == fn.TestMethod)
                        continue;
                    int locField = Globals.BacLinkFields[i].ImportField.LocalFieldNumber;
                    if (locField <= 0)
                        continue;
                    if (Globals.BaclinkConfig.ImportFile.FileFormat == BacLinkInputFileFormats.MEDITECH)
                    {
                        // A difference in the AST_PROC field alone does not start a new isolate.
                        if (Globals.BacLinkFields[i].ImportField.LocalFieldName == "AST_PROC")
                            continue;
                    }
                    else if (Globals.BaclinkConfig.CountryCode == "USA" && Globals.BaclinkConfig.LaboratoryCode == "FDH" && fdhSkippedFields.Contains(i))
                    {
                        continue;
                    }

                    // PreviousRecord is replaced only when a new isolate starts, so every row is
                    // compared with the first row of its isolate. When either row is too short
                    // for the field, a missing value counts as a difference only if the other row
                    // has a value there.
                    if (CurrentRecord.Length > locField && PreviousRecord.Length > locField)
                    {
                        if ((CurrentRecord[locField] ?? string.Empty) != (PreviousRecord[locField] ?? string.Empty))
                            newIsolate = true;
                    }
                    else if ((CurrentRecord.Length > locField && !string.IsNullOrEmpty(CurrentRecord[locField]))
                        || (PreviousRecord.Length > locField && !string.IsNullOrEmpty(PreviousRecord[locField])))
                    {
                        newIsolate = true;
                    }
                    if (newIsolate)
                        break;
                }

                // A drug code already collected for this isolate means this row begins a new
                // isolate. With more than one test method, the stored method must also match.
                if (Globals.BaclinkConfig.IfRepeatAntibioticThenNewIsolate && !newIsolate)
                {
                    for (int i = 1; i < Globals.ImportFileDrugs.Length; i++)
                    {
                        for (int drug = 1; drug <= LOCALDRUGCOUNT; drug++)
                        {
                            int nameField = Globals.ImportFileDrugs[i].DrugNameFieldNumber;
                            if (nameField != 0 && CurrentRecord.Length > nameField && s_importAntibioticResults[drug].ResultDrugCode == (Globals.BaclinkConfig.ImportFile.FileFormat == BacLinkInputFileFormats.MEDITECH ? CurrentRecord[nameField]?.Replace("*", string.Empty) : CurrentRecord[nameField]))
                            {
                                if (s_numTestMethods == 1)
                                {
                                    newIsolate = true;
                                }
                                else
                                {
                                    DetermineRecordTestMethod(ref locRecordTestMethod, CurrentRecord);
                                    if (s_importAntibioticResults[drug].ResultTestMethod == locRecordTestMethod.ToInvariant())
                                        newIsolate = true;
                                }
                            }
                            // Leaves only the inner loop; newIsolate stays true for the rest.
                            if (newIsolate)
                                break;
                        }
                    }
                }

                if (newIsolate)
                {
                    // An all-empty previous row, such as before the first isolate, has nothing to
                    // flush. The finished isolate is flushed before this row's values are stored.
                    bool allEmpty = !PreviousRecord.Skip(1).Any(v => !string.IsNullOrEmpty(v));
                    if (!allEmpty)
                        CheckProcessIsolate(RECORDHIERARCHY, l_FirstIsolate, ref l_NewPatient, ref l_NewSpecimen, ref LOCALDRUGCOUNT, ref locRecordTestMethod, ref locRecordTestGuideline, ref l_CancelConversion, sqliteInsertCmd);

                    // A copy, so later changes to CurrentRecord do not alter the comparison row.
                    PreviousRecord = (string[])CurrentRecord.Clone();
                    bool initPatient = true, initSpecimen = true;
                    ImportInitIsolate(ref initPatient, ref initSpecimen);
                }
            }

            // Fields beyond this row's length keep the value they already had. The test method
            // is read separately through DetermineRecordTestMethod.
            for (int i = 1; i < Globals.BacLinkFields.Length; i++)
            {
                int locField = Globals.BacLinkFields[i].ImportField.LocalFieldNumber;
                if (locField > 0 && i != Globals.FieldNumber.TestMethod && CurrentRecord.Length > locField)
                    Globals.BacLinkFields[i].ImportField.CurrentLocalValue = CurrentRecord[locField];
            }

            ref Type_ImportNormalFields organism = ref Globals.BacLinkFields[Globals.FieldNumber.Organism].ImportField;
            string fileFormat = Globals.BaclinkConfig.ImportFile.FileFormat;
            if (fileFormat == BacLinkInputFileFormats.Cerner_Millennium)
            {
                // The leading "C " of the specimen code and the "(P)" of the organism are removed,
                // e.g. "E. coli (P)" becomes "E. coli".
                ref Type_ImportNormalFields specimenType = ref Globals.BacLinkFields[Globals.FieldNumber.SpecimenType].ImportField;
                if (Strings.Left(specimenType.CurrentLocalValue, 2) == "C ")
                    specimenType.CurrentLocalValue = Strings.Mid(specimenType.CurrentLocalValue, 3);
                int charPos1 = Strings.InStr(organism.CurrentLocalValue, "(");
                int charPos2 = Strings.InStr(organism.CurrentLocalValue, ")");
                if (charPos1 > 0 && charPos2 > charPos1)
                    organism.CurrentLocalValue = Strings.Trim(Strings.Left(organism.CurrentLocalValue, charPos1 - 1) + " " + Strings.Mid(organism.CurrentLocalValue, charPos2 + 1));
            }
            else if (fileFormat == BacLinkInputFileFormats.NARMS)
            {
                organism.CurrentLocalValue = Globals.BacLinkFields[l_NarmsGenusFieldNumber].ImportField.CurrentLocalValue + " " + Globals.BacLinkFields[l_NarmsSpeciesFieldNumber].ImportField.CurrentLocalValue;
                // Only the exact text "True" becomes "X".
                ref Type_ImportNormalFields exclude = ref Globals.BacLinkFields[l_NarmsExcludeFieldNumber].ImportField;
                exclude.CurrentLocalValue = exclude.CurrentLocalValue == "True" ? "X" : string.Empty;
            }
            else if (fileFormat == "WHOAFRO-BACTERIOLOGYLAB")
            {
                // Integer ages are left untouched. Fractional ages become whole years, months or
                // days: "2.7" gives "2", "0.5" gives "6m", "0.05" gives "18d", a negative one blank.
                ref Type_ImportNormalFields age = ref Globals.BacLinkFields[Globals.FieldNumber.Age].ImportField;
                if (Information.IsNumeric(age.CurrentLocalValue) && Conversion.Int(Conversions.ToDouble(age.CurrentLocalValue)).ToString() != age.CurrentLocalValue)
                {
                    double localSubValue = Conversion.Val(age.CurrentLocalValue);
                    double years = Conversions.ToDouble(age.CurrentLocalValue);
                    if (localSubValue == 0)
                    {
                    }
                    else if (localSubValue < 0)
                        age.CurrentLocalValue = string.Empty;
                    else if (localSubValue >= 1)
                        age.CurrentLocalValue = Conversion.Int(years).ToString();
                    else if (localSubValue >= 0.08493150684931507)
                        age.CurrentLocalValue = Conversion.Int(years * 12).ToString() + "m";
                    else
                        age.CurrentLocalValue = Conversion.Int(years * 365).ToString() + "d";
                }
            }
            else if (fileFormat == BacLinkInputFileFormats.TextDelimited && Globals.BaclinkConfig.CountryCode == "SEN" && Globals.BaclinkConfig.LaboratoryCode == "FAN")
            {
                // Senegal: the specimen type is the text after the last "/" of the specimen
                // number, e.g. "12/A/U" gives "U"; a number without "/" gives a blank type.
                string specimenNumber = Globals.BacLinkFields[Globals.FieldNumber.SpecimenNumber].ImportField.CurrentLocalValue ?? string.Empty;
                Globals.BacLinkFields[Globals.FieldNumber.SpecimenType].ImportField.CurrentLocalValue =
                    specimenNumber.Contains("/") ? specimenNumber.Substring(specimenNumber.LastIndexOf('/') + 1) : string.Empty;
                // The age loses its spaces and its year words, and its month and day words become
                // "m" and "d": "12 ans" gives "12", "3 mois" "3m", "15 jours" "15d".
                ref Type_ImportNormalFields age = ref Globals.BacLinkFields[Globals.FieldNumber.Age].ImportField;
                age.CurrentLocalValue = Strings.LCase((age.CurrentLocalValue ?? string.Empty).Replace(" ", "")).Replace("ans", "").Replace("an", "").Replace("nas", "")
                    .Replace("mois", "m").Replace("moi", "m").Replace("jours", "d").Replace("jour", "d").Replace("/", "").Replace("?", "");
            }

            // The record's test method, when the test method field is mapped and present in the
            // row, or when a fixed value is configured.
            ref Type_ImportNormalFields testMethod = ref Globals.BacLinkFields[Globals.FieldNumber.TestMethod].ImportField;
            if ((testMethod.LocalFieldNumber > 0 && CurrentRecord.Length > testMethod.LocalFieldNumber) || !string.IsNullOrEmpty(testMethod.LocalFixedValue))
                DetermineRecordTestMethod(ref locRecordTestMethod, CurrentRecord);

            for (int i = 1; i < Globals.ImportFileDrugs.Length; i++)
            {
                // Once every slot is filled, the remaining drugs on the row are dropped.
                if (LOCALDRUGCOUNT >= s_importAntibioticResults.Length - 1)
                    break;
                Type_ImportAntibioticFields drugField = Globals.ImportFileDrugs[i];
                // In files with a variable sequence, a drug needs a code plus a result or a
                // qualitative result; fixed layouts take every configured drug.
                if (Globals.BaclinkConfig.ImportFile.VariableSequence
                    && !(HasValue(drugField.DrugResultFieldNumber) && HasValue(drugField.DrugNameFieldNumber))
                    && !(HasValue(drugField.DrugQualResultFieldNumber) && HasValue(drugField.DrugNameFieldNumber)))
                    continue;

                LOCALDRUGCOUNT++;
                ref Type_AntibioticResults result = ref s_importAntibioticResults[LOCALDRUGCOUNT];
                // Values missing from the row leave the slot's earlier contents in place.
                if (drugField.DrugNameFieldNumber > 0 && CurrentRecord.Length > drugField.DrugNameFieldNumber)
                    result.ResultDrugCode = CurrentRecord[drugField.DrugNameFieldNumber];
                if (drugField.DrugResultFieldNumber > 0 && CurrentRecord.Length > drugField.DrugResultFieldNumber)
                    result.ResultTestResult = CurrentRecord[drugField.DrugResultFieldNumber];
                if (drugField.DrugMicModifierFieldNumber > 0 && CurrentRecord.Length > drugField.DrugMicModifierFieldNumber)
                    result.ResultMicModifier = CurrentRecord[drugField.DrugMicModifierFieldNumber];
                if (drugField.DrugQualResultFieldNumber > 0 && CurrentRecord.Length > drugField.DrugQualResultFieldNumber)
                {
                    result.ResultTestQualResult = CurrentRecord[drugField.DrugQualResultFieldNumber];
                    // The qualitative result fills in only when the main result is empty.
                    if (string.IsNullOrEmpty(result.ResultTestResult) && !string.IsNullOrEmpty(result.ResultTestQualResult))
                        result.ResultTestResult = result.ResultTestQualResult;
                }

                // The drug's own test method, even for Vitek, else the record's (-1 when none).
                if ((s_numTestMethods == 1 && fileFormat != BacLinkInputFileFormats.Vitek_Observa) || Globals.BaclinkConfig.ImportFile.MultipleMethodsPerLine)
                    result.ResultTestMethod = drugField.DrugTestMethod.ToInvariant();
                else
                    result.ResultTestMethod = locRecordTestMethod.ToInvariant();

                // MEDITECH marks interpreted results with "*", removed for matching.
                if (fileFormat == BacLinkInputFileFormats.MEDITECH)
                    result.ResultDrugCode = result.ResultDrugCode.Replace("*", string.Empty);
            }

            // In single-row mode each row is a complete isolate, flushed right after its drugs.
            if (Globals.BaclinkConfig.ImportFile.SingleRows)
                CheckProcessIsolate(RECORDHIERARCHY, l_FirstIsolate, ref l_NewPatient, ref l_NewSpecimen, ref LOCALDRUGCOUNT, ref locRecordTestMethod, ref locRecordTestGuideline, ref l_CancelConversion, sqliteInsertCmd);
        }
    }
}
