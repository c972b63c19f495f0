/*
 * Turns the form's antibiotic fields into a 1-based drug list, and keeps the per-record entry
 * state in step with the text boxes. SetupAntibioticFields matches each antibiotic field first
 * against the laboratory's configured drugs, then against the antibiotics table, and records the
 * rest as unknown. It fills DataEntryDrugs, DrugToField, the panel tables and the species-specific
 * breakpoints, all keyed by the same drug number. InitializeRecord needs those arrays and
 * NumDrugsInFile already set; it clears the group boxes the mode doesn't keep, resets organism,
 * drug and panel state, and calls LoadFieldValuesFromTextBoxes to copy visible and hidden values
 * into DataEntryFieldsOtherInfo. TextBoxGotFocus takes the focused box's Tag as the field index
 * and refreshes the code list or grid for that field.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;

namespace CALNEVIO
{
    partial class DataEntryForm : TorroTec.FormTemplate
    {
        /// <summary>
        /// Builds DataEntryDrugs with one entry per antibiotic field, indexed by a drug number k
        /// from 1. The same k indexes DrugToField (k back to the field index) and the second
        /// dimension of the panel tables. Arrays start at NumDrugsInFile + 1 and are trimmed to k +
        /// 1 at the end, when NumDrugsInFile takes the count actually placed. InitializeRecord
        /// reads these, so this has to run first.
        /// </summary>
        private void SetupAntibioticFields()
        {
            // Collects the dbName of every field that matched no drug, comma separated, for one
            // warning at the end.
            string missingAntibiotics = string.Empty;

            bool foundDrugCode = false;
            int numLocalDrugs = 0;

            var localDrugNames = Array.Empty<int>();
            var localAntibioticcodes = Array.Empty<string>();
            var localCalnevioCodes = Array.Empty<string>();
            var localCalnevioCodesDisplay = Array.Empty<string>();
            var localAntibioticNames = Array.Empty<string>();
            var localBreakpointsDiskpotency = Array.Empty<string>();
            // The starting size is the incoming NumDrugsInFile + 1, with slot 0 left out by the
            // 1-based loops below.
            DataEntryDrugs = new TorroTec.Drug[NumDrugsInFile + 1];
            DataEntryCurrentDrugs = new CurrentDrug[NumDrugsInFile + 1];
            Globals.s_bactrackComment = new int[DataEntryDrugs.GetUpperBound(0) + 1];
            DrugToField = new int[NumDrugsInFile + 1];
            // The panel tables have 21 rows, so panel numbers 1 to 20 fit in the first dimension;
            // the second dimension is the drug number k.
            _dataEntryDrugPanels = new int[21, NumDrugsInFile + 1];
            _dataEntryDrugPanelsSelective = new int[21, NumDrugsInFile + 1];
            _dataEntryDrugPanelsSelectiveCurrent = new int[21, NumDrugsInFile + 1];
            _drugNumberInPanelSequence = new int[3, NumDrugsInFile + 1];
            // isCopied marks fields already matched by the first pass, so the second pass handles
            // only the leftover antibiotic fields.
            bool[] isCopied = new bool[DataEntryFields.GetUpperBound(0) + 1];
            // k is shared by both passes and always holds the number of the latest drug placed, so
            // configured lab drugs come first, in lab-drug order, followed by the leftover fields
            // in field order.
            int k = 0;
            // First pass: for each configured lab drug, find the antibiotic field whose dbName
            // equals the drug's complete code. Example: if lab drug 5 matches field 12 first, it
            // becomes k = 1, DrugToField[1] = 12, and panel column 1 is copied from lab column 5.
            for (int i = 1, loopTo = Globals.s_labDrugs.GetUpperBound(0); i <= loopTo; i++)
            {
                int loopTo1 = DataEntryFields.GetUpperBound(0);
                for (int j = 1; j <= loopTo1; j++)
                {
                    // The ?? "" on both sides makes a null compare equal to an empty string, which
                    // is how every string comparison in this file is written.
                    if ((DataEntryFields[j].dbType ?? "") == (TorroTec.FieldTypes.Antibiotic ?? ""))
                    {
                        if ((DataEntryFields[j].dbName ?? "") == (Globals.s_labDrugs[i].DrugCodeComplete ?? ""))
                        {
                            isCopied[j] = true;
                            k += 1;
                            DataEntryDrugs[k] = Globals.s_labDrugs[i];
                            int loopTo2 = Globals.s_numPanels;
                            for (int l = 1; l <= loopTo2; l++)
                            {
                                // Panel membership is copied per panel from the lab drug's column
                                // i into the form's column k, for panels 1 to s_numPanels.
                                _dataEntryDrugPanels[l, k] = Globals.s_drugPanels[l, i];
                                _dataEntryDrugPanelsSelective[l, k] = Globals.s_drugPanelsSelective[l, i];
                                // The current selective table starts as a copy of the selective
                                // one; InitializeRecord copies it back for each new record.
                                _dataEntryDrugPanelsSelectiveCurrent[l, k] = Globals.s_drugPanelsSelective[l, i];
                            }

                            _dataEntryDrugPanels[0, k] = k;
                            _dataEntryDrugPanels[0, k] = Conversions.ToInteger(true);
                            DrugToField[k] = j;
                            // Only the first field with the matching dbName is taken for a lab
                            // drug; any other field with the same name stays unmarked for the
                            // second pass.
                            break;
                        }
                    }
                }
            }


            // The local library for the leftover columns: one entry per row of the antibiotics
            // table, so kk below is the drug's position in that list. The display code comes from
            // the column of the laboratory's antibiotic code setting.
            numLocalDrugs = Globals.s_antibioticsTable.Rows.Count;
            // Sized so kk runs from 1 to the row count, with row kk - 1 of the table stored at
            // index kk.
            localDrugNames = new int[numLocalDrugs + 1];
            localAntibioticcodes = new string[numLocalDrugs + 1];
            localCalnevioCodes = new string[numLocalDrugs + 1];
            localCalnevioCodesDisplay = new string[numLocalDrugs + 1];
            localAntibioticNames = new string[numLocalDrugs + 1];
            localBreakpointsDiskpotency = new string[numLocalDrugs + 1];
            // The lab's antibiotic code setting picks the column for display codes; any other
            // setting gives null, the display codes stay empty, and DrugCodeDisplay later falls
            // back to the three-letter code.
            string displayCodeColumn = Globals.s_antibioticCodes switch { "CALNEVIO" => "CALNEVIO_ABX_CODE", "WHO" => "WHO_CODE", "DIN" => "DIN_CODE", "JSC" => "JAC_CODE", "USER" => "USER_CODE", _ => null };
            for (int kk = 1; kk <= numLocalDrugs; kk++)
            {
                DataRow row = Globals.s_antibioticsTable.Rows[kk - 1];
                // Conversion.Val reads only the leading number, so "12a" gives 12 and an empty or
                // non-numeric value gives 0.
                localDrugNames[kk] = Convert.ToInt32(Conversion.Val(DatabaseHelper.NullSafeString(row["ABX_NUMBER"])));
                localAntibioticcodes[kk] = DatabaseHelper.NullSafeString(row["CALNEVIO_ABX_CODE"]);
                // Both arrays hold the same value: localAntibioticcodes is matched against the
                // field's code, and localCalnevioCodes is stored as DrugCodeCalnevio4.
                localCalnevioCodes[kk] = localAntibioticcodes[kk];
                localCalnevioCodesDisplay[kk] = displayCodeColumn == null ? string.Empty : DatabaseHelper.NullSafeString(row[displayCodeColumn]);
                localAntibioticNames[kk] = DatabaseHelper.NullSafeString(row["ANTIBIOTIC"]);
                localBreakpointsDiskpotency[kk] = DatabaseHelper.NullSafeString(row["POTENCY"]);
            }

            // Now handle rogue AntibioticFields
            int testMethodNumber = 0;
            // Second pass: every antibiotic field the lab drugs didn't claim gets its own drug
            // number. It is resolved as an X code, looked up in the antibiotics table, or recorded
            // as not found.
            int loopTo3 = DataEntryFields.GetUpperBound(0);
            for (int j = 1; j <= loopTo3; j++)
            {
                if ((DataEntryFields[j].dbType ?? "") == (TorroTec.FieldTypes.Antibiotic ?? ""))
                {
                    if (isCopied[j] == false)
                    {
                        foundDrugCode = false;
                        // The dbName is read by position: characters 1-3 are the drug code,
                        // character 5 the guideline letter, character 6 the test method letter and
                        // anything from character 7 on is the disk potency. Shorter names give
                        // empty parts, and an unknown method letter leaves testMethodNumber as set by
                        // the previous field.
                        string shortDrugName = Strings.Left(DataEntryFields[j].dbName, 3);
                        string drugGuideline = Strings.Mid(DataEntryFields[j].dbName, 5, 1);
                        string testMethod = Strings.Mid(DataEntryFields[j].dbName, 6, 1);
                        string diskPotency = string.Empty;
                        // The method letter is upper-cased here, so "d" and "D" both count; the
                        // switch for fields not found further down compares the letter as written.
                        switch (TorroTec.String_Ext.NullSafeUpperInvariant(testMethod) ?? "")
                        {
                            case "D":
                                {
                                    testMethodNumber = (int)TorroTec.Drug.TestCodes.DiskDiffusion;
                                    // Only disk diffusion keeps the potency part of the name; for
                                    // MIC and ETest diskPotency stays empty in this branch.
                                    diskPotency = Strings.Mid(DataEntryFields[j].dbName, 7);
                                    break;
                                }

                            case "M":
                                {
                                    testMethodNumber = (int)TorroTec.Drug.TestCodes.MIC;
                                    break;
                                }

                            case "E":
                                {
                                    testMethodNumber = (int)TorroTec.Drug.TestCodes.ETest;
                                    break;
                                }
                        }

                        // Codes starting with X skip the library lookup: code, display code, name
                        // and complete code are all taken from the field name, and the list
                        // position, old number and default breakpoints are zero.
                        if ((Strings.Left(shortDrugName, 1) ?? "") == "X")
                        {
                            foundDrugCode = true;
                            k += 1;
                            DataEntryDrugs[k].DrugCode = shortDrugName;
                            DataEntryDrugs[k].DrugCodeCalnevio4 = DataEntryDrugs[k].DrugCode;
                            DataEntryDrugs[k].DrugCodeDisplay = DataEntryDrugs[k].DrugCode;
                            DataEntryDrugs[k].DiskPotency = diskPotency;
                            DataEntryDrugs[k].TestMethod = (TorroTec.Drug.TestCodes)testMethodNumber;
                            DataEntryDrugs[k].DrugCodeComplete = DataEntryFields[j].dbName;
                            DataEntryDrugs[k].DrugCodeCompleteDisplay = DataEntryDrugs[k].DrugCodeComplete;
                            DataEntryDrugs[k].WhoListPosition = 0;
                            DataEntryDrugs[k].DrugNameEnglish = shortDrugName;
                            DataEntryDrugs[k].DrugName = shortDrugName;
                            DataEntryDrugs[k].OldNcclsNumber = 0;
                            DataEntryDrugs[k].LowBreakpointDefault = 0f;
                            DataEntryDrugs[k].HighBreakpointDefault = 0f;
                        }
                        else
                        {
                            // Several table rows may share the three-letter code, for example for
                            // different potencies. notFoundYet makes k advance only once, so each
                            // matching row overwrites the same entry, and the last match wins
                            // unless the potency test below ends the loop earlier.
                            bool notFoundYet = true;
                            for (int kk = 1, loopTo4 = numLocalDrugs; kk <= loopTo4; kk++)
                            {
                                if ((shortDrugName ?? "") == (localAntibioticcodes[kk] ?? ""))
                                {
                                    foundDrugCode = true;
                                    if (notFoundYet)
                                    {
                                        notFoundYet = false;
                                        k += 1;
                                    }

                                    DataEntryDrugs[k].DrugCode = shortDrugName;
                                    DataEntryDrugs[k].DrugCodeCalnevio4 = localCalnevioCodes[kk];
                                    // An empty display code for this row falls back to the plain
                                    // three-letter code.
                                    if (!string.IsNullOrEmpty(localCalnevioCodesDisplay[kk]))
                                    {
                                        DataEntryDrugs[k].DrugCodeDisplay = localCalnevioCodesDisplay[kk];
                                    }
                                    else
                                    {
                                        DataEntryDrugs[k].DrugCodeDisplay = DataEntryDrugs[k].DrugCode;
                                    }
                                    DataEntryDrugs[k].DiskPotency = diskPotency;
                                    DataEntryDrugs[k].DrugGuideline = TorroTec.Drug.GetGuidelines(ref drugGuideline);
                                    DataEntryDrugs[k].TestMethod = (TorroTec.Drug.TestCodes)testMethodNumber;

                                    DataEntryDrugs[k].DrugCodeComplete = DataEntryFields[j].dbName;
                                    // DrugCodeCompleteDisplay is built from the display code and
                                    // the parts read from the field name, with the last argument
                                    // false; DrugCodeComplete is rebuilt further down with true.
                                    DataEntryDrugs[k].DrugCodeCompleteDisplay = modConfigurationRoutines.MakeDrugCodeComplete(DataEntryDrugs[k].DrugCodeDisplay, DataEntryDrugs[k].DrugGuideline, DataEntryDrugs[k].TestMethod, DataEntryDrugs[k].DiskPotency, false);
                                    // WhoListPosition records the table row kk the entry came
                                    // from.
                                    DataEntryDrugs[k].WhoListPosition = kk;
                                    DataEntryDrugs[k].DrugNameEnglish = modConfigurationRoutines.StripParenth(ref localAntibioticNames[kk]);
                                    DataEntryDrugs[k].DrugName = TorroTec.DynamicTranslator.Antibiotic(DataEntryDrugs[k].DrugNameEnglish);
                                    DataEntryDrugs[k].OldNcclsNumber = localDrugNames[kk];
                                    // For disk diffusion, a low default of 1 and a high default of
                                    // -1 are both reset to 0.
                                    if (DataEntryDrugs[k].TestMethod == TorroTec.Drug.TestCodes.DiskDiffusion)
                                    {
                                        if (DataEntryDrugs[k].LowBreakpointDefault == 1f)
                                        {
                                            DataEntryDrugs[k].LowBreakpointDefault = 0f;
                                        }

                                        if (DataEntryDrugs[k].HighBreakpointDefault == -1f)
                                        {
                                            DataEntryDrugs[k].HighBreakpointDefault = 0f;
                                        }
                                    }

                                    string calculatedDiskPotency;
                                    // Turns the row's POTENCY into the form used in field names.
                                    // Examples: 1000 gives "1000", whose first character plus "g"
                                    // is "1g"; 2500 gives "2g"; 30 gives "30"; 0.5 gives "0.5"; 0
                                    // or a non-numeric value gives an empty string.
                                    if (Conversion.Val(localBreakpointsDiskpotency[kk]) >= 1000d)
                                    {
                                        calculatedDiskPotency = Strings.Left(Conversion.Val(localBreakpointsDiskpotency[kk]).ToInvariant().Trim(), 1) + "g";
                                    }
                                    else if (Conversion.Val(localBreakpointsDiskpotency[kk]) == 0d)
                                    {
                                        calculatedDiskPotency = string.Empty;
                                    }
                                    else
                                    {
                                        // For example CTX 30
                                        calculatedDiskPotency = Strings.Left(Conversion.Val(localBreakpointsDiskpotency[kk]).ToInvariant().Trim(), 3);
                                    }

                                    // The search stops at the first row whose potency, passed
                                    // through ValidateDBaseFieldName, equals the potency in the
                                    // field name, so that row's values stay in the entry. Example:
                                    // a field potency of "10" ends the loop at a row with POTENCY
                                    // 10.
                                    if ((diskPotency ?? "") == (modDatabaseTools.ValidateDBaseFieldName(calculatedDiskPotency) ?? ""))
                                    {
                                        break;
                                    }
                                }
                            }
                        }

                        // Neither an X code nor a table match: a drug is still placed so the field
                        // keeps a slot, and its name goes into the warning list.
                        if (!foundDrugCode)
                        {
                            // not found 
                            k += 1;

                            if (string.IsNullOrEmpty(missingAntibiotics))
                            {
                                missingAntibiotics = DataEntryFields[j].dbName;
                            }
                            else
                            {
                                missingAntibiotics = missingAntibiotics + ", " + DataEntryFields[j].dbName;
                            }

                            DataEntryDrugs[k].DrugCode = Strings.Left(DataEntryFields[j].dbName, 3);
                            DataEntryDrugs[k].DrugCodeCalnevio4 = DataEntryDrugs[k].DrugCode;
                            DataEntryDrugs[k].DrugCodeDisplay = DataEntryDrugs[k].DrugCode;
                            // Despite its name, secondChar is the fifth character of dbName, the
                            // guideline letter.
                            string secondChar = Strings.Mid(DataEntryFields[j].dbName, 5, 1);
                            DataEntryDrugs[k].DrugGuideline = TorroTec.Drug.GetGuidelines(ref secondChar);
                            DataEntryDrugs[k].DiskPotency = Strings.Mid(DataEntryFields[j].dbName, 7);
                            DataEntryDrugs[k].OldNcclsNumber = 0;
                            DataEntryDrugs[k].WhoListPosition = 0;
                            // This comparison is case-sensitive, so a lower-case method letter
                            // leaves TestMethod unset here.
                            switch (Strings.Mid(DataEntryFields[j].dbName, 6, 1) ?? "")
                            {
                                case "D":
                                    {
                                        DataEntryDrugs[k].TestMethod = TorroTec.Drug.TestCodes.DiskDiffusion;
                                        break;
                                    }

                                case "M":
                                    {
                                        DataEntryDrugs[k].TestMethod = TorroTec.Drug.TestCodes.MIC;
                                        break;
                                    }

                                case "E":
                                    {
                                        DataEntryDrugs[k].TestMethod = TorroTec.Drug.TestCodes.ETest;
                                        break;
                                    }
                            }

                            DataEntryDrugs[k].LowBreakpointDefault = 0f;
                            DataEntryDrugs[k].HighBreakpointDefault = 0f;
                            bool useTwoGCharacter = true;
                            // DrugCodeComplete is rebuilt from code, guideline, method and potency
                            // with useTwoGCharacter true, so it need not equal the original
                            // dbName; the names are then set from it.
                            DataEntryDrugs[k].DrugCodeComplete = modConfigurationRoutines.MakeDrugCodeComplete(DataEntryDrugs[k].DrugCode, DataEntryDrugs[k].DrugGuideline, DataEntryDrugs[k].TestMethod, DataEntryDrugs[k].DiskPotency, useTwoGCharacter);
                            DataEntryDrugs[k].DrugCodeCompleteDisplay = DataEntryDrugs[k].DrugCodeComplete;
                            DataEntryDrugs[k].DrugNameEnglish = DataEntryDrugs[k].DrugCodeComplete;
                            DataEntryDrugs[k].DrugName = DataEntryDrugs[k].DrugCodeComplete;
                            // The code-based name is wrapped in double quotes before the complete
                            // names are made from it.
                            string tempDrugNameEnglish = "\"" + DataEntryDrugs[k].DrugNameEnglish + "\"";
                            DataEntryDrugs[k].DrugNameCompleteEnglish = modConfigurationRoutines.MakeDrugNameComplete(ref tempDrugNameEnglish, ref DataEntryDrugs[k].DrugGuideline, ref DataEntryDrugs[k].TestMethod, ref DataEntryDrugs[k].DiskPotency);
                            string tempDrugName = "\"" + DataEntryDrugs[k].DrugName + "\"";
                            DataEntryDrugs[k].DrugNameComplete = modConfigurationRoutines.MakeDrugNameComplete(ref tempDrugName, ref DataEntryDrugs[k].DrugGuideline, ref DataEntryDrugs[k].TestMethod, ref DataEntryDrugs[k].DiskPotency);
                        }
                        else
                        {
                            // Matched and X-coded drugs get complete names from their English and
                            // translated names, and their DrugCodeComplete is rebuilt from its
                            // parts with useTwoGCharacter true.
                            DataEntryDrugs[k].DrugNameCompleteEnglish = modConfigurationRoutines.MakeDrugNameComplete(ref DataEntryDrugs[k].DrugNameEnglish, ref DataEntryDrugs[k].DrugGuideline, ref DataEntryDrugs[k].TestMethod, ref DataEntryDrugs[k].DiskPotency);
                            DataEntryDrugs[k].DrugNameComplete = modConfigurationRoutines.MakeDrugNameComplete(ref DataEntryDrugs[k].DrugName, ref DataEntryDrugs[k].DrugGuideline, ref DataEntryDrugs[k].TestMethod, ref DataEntryDrugs[k].DiskPotency);
                            bool useTwoGCharacter = true;
                            DataEntryDrugs[k].DrugCodeComplete = modConfigurationRoutines.MakeDrugCodeComplete(DataEntryDrugs[k].DrugCode, DataEntryDrugs[k].DrugGuideline, DataEntryDrugs[k].TestMethod, DataEntryDrugs[k].DiskPotency, useTwoGCharacter);
                            DrugToField[k] = j;
                        }

                        DrugToField[k] = j;
                    }
                }
            }

            // From here on NumDrugsInFile is the number of drugs the form actually uses.
            NumDrugsInFile = k;

            // Size the arrays so don't take space for antibiotics they don't use
            var resizedDrugs = DataEntryDrugs;
            // Array.Resize keeps the first NumDrugsInFile + 1 elements and drops the unused tail.
            Array.Resize(ref resizedDrugs, NumDrugsInFile + 1);
            DataEntryDrugs = resizedDrugs;
            var resizedCurrentDrugs = DataEntryCurrentDrugs;
            Array.Resize(ref resizedCurrentDrugs, NumDrugsInFile + 1);
            DataEntryCurrentDrugs = resizedCurrentDrugs;
            var resizedDrugToField = DrugToField;
            Array.Resize(ref resizedDrugToField, NumDrugsInFile + 1);
            DrugToField = resizedDrugToField;
            // A two-dimensional array can't be passed to Array.Resize, so _dataEntryDrugPanels is
            // rebuilt and copied one panel row at a time. Array.Copy treats both arrays as flat
            // row-major data. Example: going from 31 to 11 columns, row 2 copies 11 elements from
            // offset 62 to offset 22. Only this panel table is trimmed; the selective tables keep
            // their original column count.
            int[,] temp = _dataEntryDrugPanels;
            _dataEntryDrugPanels = new int[21, NumDrugsInFile + 1];
            if (temp != null)
            {
                // temp.Length / temp.GetLength(1) is the number of rows, here 21.
                for (int jj = 0, loopTo5 = temp.Length / temp.GetLength(1) - 1; jj <= loopTo5; jj++)
                    Array.Copy(temp, jj * temp.GetLength(1), _dataEntryDrugPanels, jj * _dataEntryDrugPanels.GetLength(1), Math.Min(temp.GetLength(1), _dataEntryDrugPanels.GetLength(1)));
            }

            // A panel with no drug in this form would show nothing, so its row is filled with
            // every drug number. Example: with 8 drugs, panel i gets 1, 2, ..., 8 in columns 1 to
            // 8.
            int loopTo6 = Globals.s_numPanels;
            for (int i = 1; i <= loopTo6; i++)
            {
                bool anyDrugInPanelInFile = false;
                int loopTo7 = DataEntryDrugs.GetUpperBound(0);
                for (int j = 1; j <= loopTo7; j++)
                {
                    if (_dataEntryDrugPanels[i, j] != 0)
                    {
                        anyDrugInPanelInFile = true;
                        break;
                    }
                }

                if (anyDrugInPanelInFile == false)
                {
                    int loopTo8 = DataEntryDrugs.GetUpperBound(0);
                    for (int j = 1; j <= loopTo8; j++)
                        _dataEntryDrugPanels[i, j] = j;
                }
            }

            // Setup list of species / bug -- antibiotic combinations
            // that have different species-specific breakpoints 
            DataEntrySpeciesBreakpoints = new SpecialBreakpoint[Globals.s_configFileSpeciesSpecificBreakpoints.GetUpperBound(0) + 1];
            int current = 0;
            int loopTo10 = Globals.s_configFileSpeciesSpecificBreakpoints.GetUpperBound(0);
            for (int i = 1; i <= loopTo10; i++)
            {
                int loopTo11 = DataEntryDrugs.GetUpperBound(0);
                for (int j = 1; j <= loopTo11; j++)
                {
                    // A configured breakpoint is kept when its lab drug's complete code equals a
                    // form drug's DrugCodeComplete; DrugNumber is then changed to the form's drug
                    // number j, so later lookups index DataEntryDrugs directly.
                    if ((DataEntryDrugs[j].DrugCodeComplete ?? "") == (Globals.s_labDrugs[Globals.s_configFileSpeciesSpecificBreakpoints[i].DrugNumber].DrugCodeComplete ?? ""))
                    {
                        current += 1;
                        DataEntrySpeciesBreakpoints[current].OrganismCode = Globals.s_configFileSpeciesSpecificBreakpoints[i].OrganismCode;
                        DataEntrySpeciesBreakpoints[current].DrugCodeComplete = Globals.s_configFileSpeciesSpecificBreakpoints[i].DrugCodeComplete;
                        DataEntrySpeciesBreakpoints[current].DrugNumber = j;
                        DataEntrySpeciesBreakpoints[current].LowSpecial = Globals.s_configFileSpeciesSpecificBreakpoints[i].LowSpecial;
                        DataEntrySpeciesBreakpoints[current].HighSpecial = Globals.s_configFileSpeciesSpecificBreakpoints[i].HighSpecial;
                        DataEntrySpeciesBreakpoints[current].SiteOfInfection = Globals.s_configFileSpeciesSpecificBreakpoints[i].SiteOfInfection;
                        DataEntrySpeciesBreakpoints[current].Host = Globals.s_configFileSpeciesSpecificBreakpoints[i].Host;
                        DataEntrySpeciesBreakpoints[current].BreakpointType = Globals.s_configFileSpeciesSpecificBreakpoints[i].BreakpointType;
                        DataEntrySpeciesBreakpoints[current].IntermediateRange = Globals.s_configFileSpeciesSpecificBreakpoints[i].IntermediateRange;
                        DataEntrySpeciesBreakpoints[current].SDD_Range = Globals.s_configFileSpeciesSpecificBreakpoints[i].SDD_Range;
                    }
                }
            }

            var resizedSpeciesBreakpoints = DataEntrySpeciesBreakpoints;
            Array.Resize(ref resizedSpeciesBreakpoints, current + 1);
            DataEntrySpeciesBreakpoints = resizedSpeciesBreakpoints;

            // All fields not found are reported in one message after setup, not one at a time.
            if (!string.IsNullOrEmpty(missingAntibiotics))
            {
                modMiscellaneous.WarningMsg(TorroTec.TorroTec_Resources.Resources.CodedefinitionsNotfoundAntibiotics + ":" + "\r\n" + "\r\n" + missingAntibiotics, "");
            }
        }

        /// <summary>
        /// Runs when a text box takes focus: its Tag gives the field index, and the list box or
        /// code grid beside the form is refilled for that field.
        /// </summary>
        private void TextBoxGotFocus()
        {
            // This should be the textbox the just got focus
            if (!(ActiveControl is TextBox))
            {
                return;
            }
            // Conversion.Val on the Tag gives 0 for a missing or non-numeric tag.
            CurrentDataEntryField = (int)Math.Round(Conversion.Val(ActiveControl.Tag));

            CurrentTextBoxNumber = FieldTextBoxNumber[(int)Math.Round(Conversion.Val(ActiveControl.Tag))];
            AdjustDataEntryPosition();
            bool showCodeTable;
            // dField refers to the array element itself, so values written through it, including
            // the ref arguments below, change DataEntryFields[CurrentDataEntryField].
            ref TorroTec.DataField dField = ref DataEntryFields[CurrentDataEntryField];
            var addEARSNetCAESAR_textBoxes = AddEARSNetCAESAR_StandardTextBoxLabels(dField.dbName);
            // Selection from the code list is blocked while it is refilled; it is released below
            // only on the grid path.
            BlockCodeListSelection = true;
            CodeValueListBox.Visible = false;
            CodeDataGridView.Visible = false;
            // UpdateValueList takes these by ref, so they are copied to locals and the results are
            // written back to the fields and properties afterwards.
            int dataEntryField = CurrentDataEntryField;
            TorroTec.DataField[] dataFields = DataEntryFields;
            string fieldDescription = TorroTec.DynamicTranslator.DataField(dField.Description);
            string originType = OriginType;
            bool blockSelection = false;
            string organismCode = _dataEntryOrg.Code;
            // A true result means the values go in the grid, false means the list box; the list
            // length choice is passed as the selected item's text.
            showCodeTable = modConfigurationRoutines.UpdateValueList(ref dataEntryField, ref dataFields, ref dField.dbName, ref dField.dbType, ref fieldDescription, CodeValueListBox, Conversions.ToString(ListLengthBox.SelectedItem), ref dField.dbLength, ref originType, ref blockSelection, ref organismCode, addEARSNetCAESAR_textBoxes, ref CodeDataGridView, false);
            CurrentDataEntryField = dataEntryField;
            DataEntryFields = dataFields;
            OriginType = originType;
            _dataEntryOrg.Code = organismCode;
            if (showCodeTable)
            {
                CodeDataGridView.Visible = true;
                CodeDataGridView.ClearSelection();
                // For serotypes only the code column shows, across the whole usable width; in a
                // two-column grid the code column is 100 wide and the description takes the rest.
                if ((dField.dbName ?? "") == (TorroTec.CommonFields.Microbiology.Serotype ?? ""))
                {
                    CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Code].Width = CodeDataGridView.GetUsableGridWidth();
                    CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Description].Visible = false;
                }
                else if (CodeDataGridView.ColumnCount == 2)
                {
                    CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Description].Visible = true;
                    CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Code].Width = 100;
                    CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Description].Width = CodeDataGridView.GetUsableGridWidth() - CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Code].Width;
                }
                else
                {
                    CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Description].Visible = true;
                }

                BlockCodeListSelection = false;
            }
            else
            {
                CodeValueListBox.Visible = true;
            }
            // Antibiotic fields show the selective reporting box in place of the search panel;
            // other fields show the search panel only when the grid is in use.
            if (TorroTec.Misc.IsAntibioticField(DataEntryFields[CurrentDataEntryField].dbName) == true)
            {
                SearchPanel.Visible = false;
                SelectiveAntibioticReportingGroupBox.Visible = true;
            }
            else
            {
                SelectiveAntibioticReportingGroupBox.Visible = false;
                SearchPanel.Visible = showCodeTable;
            }

            // The list length choice applies only to organism, specimen type and animal species
            // fields.
            switch (DataEntryFields[CurrentDataEntryField].dbName ?? "")
            {
                case var @case when @case == (TorroTec.CommonFields.Microbiology.Organism ?? ""):
                case var case1 when case1 == (TorroTec.CommonFields.Specimen.SpecimenType ?? ""):
                case var case2 when case2 == (TorroTec.VetFields.AnimalSpecies ?? ""):
                    {
                        ListLengthBox.Visible = true;
                        break;
                    }

                default:
                    {
                        ListLengthBox.Visible = false;
                        break;
                    }
            }
        }

        /// <summary>
        /// Keeps the data entry panel at most 30 less than the form's height; does nothing while no
        /// field is current.
        /// </summary>
        private void AdjustDataEntryPosition()
        {
            if ((CurrentDataEntryField == 0))
            {
                return;
            }
            if ((DataEntryPanel.Height > Height - 30))
            {
                DataEntryPanel.Height = Height - 30;
            }
        }

        /// <summary>
        /// Prepares a blank record. The mode decides which group boxes keep their text:
        /// ContinueSpecimen keeps Origin, Location and Specimen, ContinuePatient keeps Origin and
        /// Location, ContinueLocation keeps Location. ClearAll and Editing keep none and also
        /// rebuild DataEntryFieldsOtherInfo; the continue modes keep the existing one.
        /// </summary>
        private void InitializeRecord(DataEntryInitMode InitMode)
        {
            var excludedPanelsFromClearing = new HashSet<string>();
            switch (InitMode)
            {
                case DataEntryInitMode.ClearAll:
                    {
                        // A fresh array with one slot per field, each marked FieldFoundInFile from
                        // index 1.
                        DataEntryFieldsOtherInfo = new DataFieldOtherInfo[DataEntryFields.GetUpperBound(0) + 1];
                        for (int i = 1, loopTo = DataEntryFieldsOtherInfo.Count() - 1; i <= loopTo; i++)  // Skip i=0 because are 1-based
                            DataEntryFieldsOtherInfo[i].FieldFoundInFile = true;
                        break;
                    }

                case DataEntryInitMode.ContinueSpecimen:
                    {
                        excludedPanelsFromClearing.Add("Origin");
                        excludedPanelsFromClearing.Add("Location");
                        excludedPanelsFromClearing.Add("Specimen");
                        break;
                    }

                case DataEntryInitMode.ContinuePatient:
                    {
                        excludedPanelsFromClearing.Add("Origin");
                        excludedPanelsFromClearing.Add("Location");
                        break;
                    }

                case DataEntryInitMode.ContinueLocation:
                    {
                        excludedPanelsFromClearing.Add("Location");
                        break;
                    }

                case DataEntryInitMode.Editing:
                    {
                        DataEntryFieldsOtherInfo = new DataFieldOtherInfo[DataEntryFields.GetUpperBound(0) + 1];
                        for (int i = 1, loopTo1 = DataEntryFieldsOtherInfo.Count() - 1; i <= loopTo1; i++)  // Skip i=0 because are 1-based
                            DataEntryFieldsOtherInfo[i].FieldFoundInFile = true;
                        break;
                    }
            }

            // Finds the first panel named DataEntryContainerLabel (First throws if there is none)
            // and keeps the group boxes whose Tag, as a string, isn't in the excluded set; a null
            // Tag converts to an empty string and is cleared.
            var dataEntryPanels = Controls.OfType<Panel>().First(thisPanel => (thisPanel.Name ?? "") == DataEntryContainerLabel).Controls.OfType<GroupBox>().Where(gb => !excludedPanelsFromClearing.Contains(Convert.ToString(gb.Tag)));
            dataEntryPanels.ToList().ForEach(grouping => grouping.Controls.OfType<TextBox>().ToList().ForEach(input =>
            {
                // The glass origin box keeps its text in every mode.
                if ((input.Name ?? "") != (GlassOriginFieldControlName ?? ""))
                    // reset textbox to blank
                    input.Clear();
            }));

            // Code description labels, antibiotic boxes and interpretation labels are cleared in
            // every mode.
            foreach (var currentLabel in _codeDescriptionLabels)
                currentLabel.Text = string.Empty;
            foreach (var currentTextBox in _antibioticTextBoxes)
                currentTextBox.Clear();
            foreach (var currentLabel in _antibioticInterpretationLabels)
                currentLabel.Text = string.Empty;
            // The specimen code number survives only when continuing the same specimen.
            if (InitMode != DataEntryInitMode.ContinueSpecimen)
                DataEntrySpecimenCodeNumber = string.Empty;
            _dataEntryOrg.Code = string.Empty;
            _dataEntryOrg.GenusCode = string.Empty;
            _dataEntryOrg.SetGroups(new HashSet<string>());
            CurrentPanelNumber = 0;
            _dataEntryOrg.TypeString = string.Empty;
            DataEntryCountryCode = Globals.Laboratory.CountryCode;
            DataEntryLaboratoryCode = Globals.Laboratory.LaboratoryCode;
            // DateTime.MinValue stands for no entry date.
            DataEntryEntryDate = DateTime.MinValue;
            // Runs after the boxes are cleared and the form values reset, so
            // DataEntryFieldsOtherInfo picks up blanks for cleared panels and the kept text for
            // the others.
            LoadFieldValuesFromTextBoxes();
            DataEntryHiddenFieldValue = new object[DataEntryFields.GetUpperBound(0) + 1];
            // Each drug's current breakpoints start from its defaults, so DataEntryDrugs must hold
            // at least NumDrugsInFile + 1 entries, as SetupAntibioticFields leaves it.
            DataEntryCurrentDrugs = new CurrentDrug[NumDrugsInFile + 1];
            DataEntryAdditionalBreakpoints = new CurrentDrug[1];
            for (int i = 1, loopTo2 = DataEntryCurrentDrugs.Count() - 1; i <= loopTo2; i++)
            {
                ref var tempvar = ref DataEntryCurrentDrugs[i];
                tempvar.LowBreakPoint = DataEntryDrugs[i].LowBreakpointDefault;
                tempvar.HighBreakPoint = DataEntryDrugs[i].HighBreakpointDefault;
                tempvar.CurrentOrganism = string.Empty;
                tempvar.CurrentOrganismType = -1;
                tempvar.ProxyTestMethodsFound = string.Empty;
                tempvar.TestResultString = string.Empty;
            }

            Globals.s_bactrackComment = new int[DataEntryDrugs.GetUpperBound(0) + 1];
            // The default test method option is checked again for each new record.
            _testMethodOptions[DefaultTestMethod].Checked = true;
            F9KeyOn = false;
            // Array.Copy copies the whole two-dimensional table as flat data, putting back the
            // selective reporting state set up for the form.
            Array.Copy(_dataEntryDrugPanelsSelective, _dataEntryDrugPanelsSelectiveCurrent, _dataEntryDrugPanelsSelective.Length);
            Globals.s_bactrackComment = new int[DataEntryDrugs.GetUpperBound(0) + 1];
            CurrentPanelNumber = 0;
            // SelectedIndex is set only when the combo box has items, since index 0 would be out
            // of range on an empty list.
            if (AntibioticPanelsComboBox.Items.Count > 0)
            {
                AntibioticPanelsComboBox.SelectedIndex = CurrentPanelNumber;
            }

            QCStrainFound = false;
            // One alert flag per combined expert rule alert, all false for the new record.
            HighPriorityAlert = new bool[Globals.s_expertRulesAlertCombinedDataEntry.GetUpperBound(0) + 1];
            int testMethodInt = 0;
            AdjustAntibioticBackgroundAndInterpretation(ref testMethodInt, true);
            // Cleared last, so the record counts as unmodified after all the resets above.
            DataIsModified = false;
        }

        /// <summary>
        /// Walks the whole control tree depth first, returning each control before its children.
        /// </summary>
        private static IEnumerable<Control> EnumerateNestedControls(Control.ControlCollection controls)
        {
            foreach (Control c in controls)
            {
                yield return c;
                foreach (Control child in EnumerateNestedControls(c.Controls))
                    yield return child;
            }
        }

        /// <summary>
        /// Copies values into DataEntryFieldsOtherInfo: first from text boxes in the selected
        /// sections, by field type, then hidden fields from the form's own state.
        /// </summary>
        private void LoadFieldValuesFromTextBoxes()
        {
            // Do controls first
            foreach (Control ctrl in EnumerateNestedControls(Controls))
            {
                if (ctrl is TextBox)
                {
                    // A box counts when its direct parent's Text equals the Text of section 0, 4,
                    // 6, 7, 8 or 9 of _dataEntrySections; boxes in other sections are skipped.
                    string parentString = ctrl.Parent.Text;
                    if ((parentString ?? "") == (_dataEntrySections.ElementAt(0).Text ?? "") || (parentString ?? "") == (_dataEntrySections.ElementAt(4).Text ?? "") || (parentString ?? "") == (_dataEntrySections.ElementAt(6).Text ?? "") || (parentString ?? "") == (_dataEntrySections.ElementAt(7).Text ?? "") || (parentString ?? "") == (_dataEntrySections.ElementAt(8).Text ?? "") || (parentString ?? "") == (_dataEntrySections.ElementAt(9).Text ?? ""))
                    {
                        int textboxTag = (int)Math.Round(Conversion.Val(ctrl.Tag));
                        // A Tag of 0 or a non-numeric Tag means the box isn't tied to a field.
                        if (textboxTag > 0)
                        {
                            string textboxType = DataEntryFields[textboxTag].dbType ?? "";
                            // Only Text and Date fields are copied here; other field types keep
                            // their stored values.
                            switch (textboxType)
                            {
                                case var @case when @case == (TorroTec.FieldTypes.Text ?? ""):
                                    {
                                        DataEntryFieldsOtherInfo[textboxTag].CurrentText = ctrl.Text;
                                        break;
                                    }

                                case var case1 when case1 == (TorroTec.FieldTypes.Date_ ?? ""):
                                    {
                                        // Empty or unparseable text stores DateTime.MinValue, the
                                        // same marker InitializeRecord uses for no date.
                                        if (Information.IsDate(ctrl.Text))
                                        {
                                            DataEntryFieldsOtherInfo[textboxTag].CurrentDate = Conversions.ToDate(ctrl.Text);
                                        }
                                        else
                                        {
                                            DataEntryFieldsOtherInfo[textboxTag].CurrentDate = DateTime.MinValue;
                                        }

                                        break;
                                    }
                            }
                        }
                    }
                }
            }

            // Then hidden field (and a few others)
            int i = 0;
            int loopTo = DataEntryFields.GetUpperBound(0);
            for (i = 1; i <= loopTo; i++)
            {
                // Hidden fields have no text box; their values come from form state and go to
                // fixed slots from DataFileFieldNumber rather than to slot i.
                if ((DataEntryFields[i].Category ?? "") == (TorroTec.DataFieldSections.Hidden ?? ""))
                {
                    string testFieldName = DataEntryFields[i].dbName ?? "";
                    switch (testFieldName ?? "")
                    {
                        case var case3 when case3 == (TorroTec.CommonFields.Hidden.Country_A ?? ""):
                            {
                                DataEntryFieldsOtherInfo[DataFileFieldNumber.Country].CurrentText = DataEntryCountryCode;
                                break;
                            }

                        case var case4 when case4 == (TorroTec.CommonFields.Hidden.Laboratory ?? ""):
                            {
                                DataEntryFieldsOtherInfo[DataFileFieldNumber.Laboratory].CurrentText = DataEntryLaboratoryCode;
                                break;
                            }

                        case var case5 when case5 == (TorroTec.CommonFields.Hidden.DateOfDataEntry ?? ""):
                            {
                                DataEntryFieldsOtherInfo[DataFileFieldNumber.DateDataEntry].CurrentDate = DataEntryEntryDate;
                                break;
                            }

                        case var case6 when case6 == (TorroTec.CommonFields.Hidden.SpecimenTypeNumeric ?? ""):
                            {
                                DataEntryFieldsOtherInfo[DataFileFieldNumber.SpecimenTypeNumber].CurrentText = DataEntrySpecimenCodeNumber;
                                break;
                            }

                        case var case7 when case7 == (TorroTec.CommonFields.Hidden.OrganismType ?? ""):
                            {
                                DataEntryFieldsOtherInfo[DataFileFieldNumber.OrganismType].CurrentText = _dataEntryOrg.TypeString;
                                break;
                            }

                        case var case8 when case8 == (TorroTec.CommonFields.Hidden.Origin ?? ""):
                            {
                                DataEntryFieldsOtherInfo[DataFileFieldNumber.Origin].CurrentText = DataEntryOrigin;
                                break;
                            }
                    }
                }
            }
        }
    }
}
