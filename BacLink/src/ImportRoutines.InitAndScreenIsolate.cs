/*
 * Prepares the shared import state for each new isolate and builds the on-screen preview of the
 * current record. ImportInitIsolate clears field values at isolate, specimen or patient scope,
 * depending on its two flags. It also reallocates the import results array and blanks the export
 * results. ImportScreenRecord then reads those same global fields and export results to refill the
 * two sample DataTables. Both methods treat their arrays as 1-based: they loop from index 1 to
 * UBound and never touch element 0.
 */
using Microsoft.VisualBasic;
using System;
using System.Data;
using System.Linq;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace BacLink
{
    internal static partial class ImportRoutines
    {
        //Imports operations to be performed prior to the input of a new isolate level of data. Only the isolate-level
        //variables are cleared, as specimen and record level variables would need to be preserved.
        private static void ImportInitIsolate(ref bool locNewPatient, ref bool locNewSpecimen)
        {
            int Count;
            // A new patient always implies a new specimen, and because the flag is passed by ref
            // the caller also sees it set to true.
            if (locNewPatient)
            {
                locNewSpecimen = true;
            }

            // Reset isolate level local values.
            {
                var withBlock = Globals.FieldNumber;
                var loopTo = Microsoft.VisualBasic.Information.UBound(Globals.BacLinkFields, 1);
                // Each field falls into one of three scopes. Organism-related fields are cleared
                // on every call, specimen fields only when locNewSpecimen is set, and every other
                // field only when locNewPatient is set. A second isolate from the same specimen
                // therefore keeps its patient and specimen values.
                for (Count = 1; Count <= loopTo; Count++)
                {
                    if (Count == withBlock.Organism || Count == withBlock.OrganismOriginal || Count == withBlock.OrganismType || Count == withBlock.Serotype || Count == withBlock.BetaLactamase || Count == withBlock.ESBL)
                    {
                        Globals.BacLinkFields[Count].ImportField.CurrentLocalValue = string.Empty;
                    }
                    else if (Count == withBlock.SpecimenTypeOriginal)
                    {
                        // SpecimenTypeOriginal is matched here first, so it follows the same
                        // specimen rule as the fields in the next branch.
                        if (locNewSpecimen)
                        {
                            Globals.BacLinkFields[Count].ImportField.CurrentLocalValue = string.Empty;
                        }
                    }
                    else if (Count == withBlock.SpecimenDate || Count == withBlock.SpecimenNumber || Count == withBlock.SpecimenReason || Count == withBlock.SpecimenType || Count == withBlock.SpecimenTypeNumber || Count == withBlock.SpecimenTypeOriginal)
                    {
                        if (locNewSpecimen)
                        {
                            Globals.BacLinkFields[Count].ImportField.CurrentLocalValue = string.Empty;
                        }
                    }
                    else
                    {
                        if (locNewPatient)
                        {
                            Globals.BacLinkFields[Count].ImportField.CurrentLocalValue = string.Empty;
                        }
                    }
                }
            }

            // Clear all results-related arrays in prep for next
            if (Globals.BaclinkConfig.ImportFile.SingleRows)
            {
                // In single-row files the array length is the UBound of ImportFileDrugs plus one,
                // so its indices line up with the 1-based drug positions. For example, an upper
                // bound of 20 gives 21 elements, and the loop below fills indices 1 to 20.
                s_importAntibioticResults = new Type_AntibioticResults[Microsoft.VisualBasic.Information.UBound(Globals.ImportFileDrugs, 1) + 1];
            }
            else
            {
                // Otherwise the fixed length of 106 gives usable indices 1 to 105.
                s_importAntibioticResults = new Type_AntibioticResults[106];
            }

            Count = Microsoft.VisualBasic.Information.UBound(s_importAntibioticResults, 1);
            var loopTo1 = Count;
            for (Count = 1; Count <= loopTo1; Count++)
            {
                // When exactly one test method is configured, every result slot is preset to it.
                // Otherwise "-1" marks the method of each slot as not yet known.
                if (s_numTestMethods == 1) // We have a specified test method
                {
                    s_importAntibioticResults[Count].ResultTestMethod = s_singleTestMethod.ToString();
                }
                else
                {
                    s_importAntibioticResults[Count].ResultTestMethod = "-1";
                }
            }

            // The export array is not reallocated; only its three result fields are blanked. Other
            // fields, such as ResultDrugCode, carry over to the next isolate.
            Count = Microsoft.VisualBasic.Information.UBound(s_exportAntibioticResults, 1);
            var loopTo2 = Count;
            for (Count = 1; Count <= loopTo2; Count++)
            {
                s_exportAntibioticResults[Count].ResultTestResult = string.Empty;
                s_exportAntibioticResults[Count].ResultMicModifier = string.Empty;
                s_exportAntibioticResults[Count].ResultTestQualResult = string.Empty;
            }

            // The current specimen and patient numbers are blanked only at the scope that changed.
            if (locNewSpecimen)
            {
                s_currentSpecimenNumber = string.Empty;
            }

            if (locNewPatient)
            {
                s_currentPatientNumber = string.Empty;
            }
        }

        // This procedure clears and fills the contents of the screenSample Datatable with the current input record contents
        private static void ImportScreenRecord()
        {
            int Count,
                Row,
                Column,
                Index;
            try
            {
                // The table is emptied first so that each call shows only the current record. If
                // an exception occurs later, the rows added up to that point remain.
                s_conversionSampleDataTable.Rows.Clear();
                {
                    var loopTo = Microsoft.VisualBasic.Information.UBound(Globals.BacLinkFields, 1);
                    for (Count = 1; Count <= loopTo; Count++)
                    {
                        // TestMethod and TestGuideline are never listed. Any other field is shown
                        // when it is marked for display or when its export database name is in
                        // RequiredFields.
                        if (Count != Globals.FieldNumber.TestMethod && Count != Globals.FieldNumber.TestGuideline)
                        {
                            if (Globals.BacLinkFields[Count].ImportField.IncludeInDisplay || RequiredFields.Contains(Globals.BacLinkFields[Count].ExportField.dbName))
                            {
                                DataRow newRow;

                                // add a new row to the datatable
                                newRow = s_conversionSampleDataTable.NewRow();
                                // LeftDoubleByte cuts both the translated description and the
                                // local value to the MaxLength of their column.
                                newRow["FieldName"] = MainModule.LeftDoubleByte(DynamicTranslator.DataField(Globals.BacLinkFields[Count].ImportField.CalnevioDescription), s_conversionSampleDataTable.Columns["FieldName"].MaxLength);
                                newRow["LocalVal"] = MainModule.LeftDoubleByte(Globals.BacLinkFields[Count].ImportField.CurrentLocalValue, s_conversionSampleDataTable.Columns["LocalVal"].MaxLength);
                                // The export dbType decides how the converted value is rendered. A
                                // null type becomes an empty string and falls through to the
                                // default text case.
                                switch (Globals.BacLinkFields[Count].ExportField.dbType ?? "")
                                {
                                    case "DATE":
                                        {
                                            // DateTime.MinValue stands for no converted date and
                                            // is shown as a blank cell.
                                            if (Globals.BacLinkFields[Count].ImportField.CurrentCalnevioDate != DateTime.MinValue)
                                            {
                                                newRow["CalnevioVal"] = Globals.BacLinkFields[Count].ImportField.CurrentCalnevioDate.ToString(DateFormatStrings.ThreeLetterMonth);
                                            }
                                            else
                                            {
                                                newRow["CalnevioVal"] = string.Empty;
                                            }

                                            break;
                                        }

                                    case "BOOLEAN":
                                        {
                                            if (Globals.BacLinkFields[Count].ImportField.CurrentCalnevioBoolean)
                                            {
                                                // Booleans are shown with the localized Yes and No
                                                // resource strings rather than true or false.
                                                newRow["CalnevioVal"] = TorroTec.TorroTec_Resources.Resources.Yes;
                                            }
                                            else
                                            {
                                                newRow["CalnevioVal"] = TorroTec.TorroTec_Resources.Resources.No;
                                            }

                                            break;
                                        }

                                    default:
                                        {
                                            // Text is cut to the smaller of the export field
                                            // length and the column limit. For example, a dbLength
                                            // of 10 with a MaxLength of 50 allows at most 10.
                                            newRow["CalnevioVal"] = MainModule.LeftDoubleByte(Globals.BacLinkFields[Count].ImportField.CurrentCalnevioText, Math.Min(Globals.BacLinkFields[Count].ExportField.dbLength, s_conversionSampleDataTable.Columns["CalnevioVal"].MaxLength));
                                            break;
                                        }
                                }

                                s_conversionSampleDataTable.Rows.Add(newRow);
                            }
                        }
                    }
                }

                // Only results with a non-blank ResultTestResult take a cell, so Index counts
                // shown results, not array positions. Cells fill three per row, with Column =
                // Index % 3 and Row = Index / 3. With five results, Index 0 to 2 fill row 0, and
                // Index 3 and 4 fill columns 0 and 1 of row 1.
                Index = 0; // We always start with the first column on the left.

                s_conversionSampleAntibioticDataTable.Rows.Clear();
                var loopTo1 = Microsoft.VisualBasic.Information.UBound(s_exportAntibioticResults, 1);
                for (Count = 1; Count <= loopTo1; Count++)
                {
                    if (string.IsNullOrWhiteSpace(s_exportAntibioticResults[Count].ResultTestResult) == false)
                    {
                        Column = Index % 3;
                        if (Column == 0)
                        {
                            // add a new row to the datatable
                            var NewRow = s_conversionSampleAntibioticDataTable.NewRow();
                            {
                                var withBlock = NewRow;
                                //  We enter data to the newrow on the right to left basis, and once we reach the maximum number of columns we enter a row.
                                withBlock[Column] = string.Format("{0} = {1}", s_exportAntibioticResults[Count].ResultDrugCode, s_exportAntibioticResults[Count].ResultTestResult);
                                // A row is added only when column 0 is written. Columns 1 and 2
                                // are then set through Rows[Row], which relies on that row already
                                // existing.
                                s_conversionSampleAntibioticDataTable.Rows.Add(NewRow);
                            }
                        }
                        else
                        {
                            Row = Index / 3;
                            s_conversionSampleAntibioticDataTable.Rows[Row][Column] = string.Format("{0} = {1}", s_exportAntibioticResults[Count].ResultDrugCode, s_exportAntibioticResults[Count].ResultTestResult);
                        }

                        Index += 1; // Next Antibiotic count.
                    }
                }
            }
            catch (Exception ex)
            {
                // The cancel flag is passed by ref but not read afterwards, so the error is
                // reported and the method simply returns.
                bool cancel = false;
                MainModule.SystemErrorHandler(ex, "ImportScreenRecord", ModuleName, false, ref cancel);
            }
        }
    }
}
