/*
 * Adds the CYRETIX module's data fields and a fixed set of macrolide disk-test drugs to the
 * laboratory configuration held in Globals, then writes matching species-specific breakpoint
 * limits. The steps run in one pass. Missing data fields are appended to s_labDataFields, and the
 * three base drugs plus two dated variants of each are appended to s_labDrugs and marked in panel
 * 7. The panel and profile matrices are resized to the new drug count, then drug details and
 * breakpoints are refreshed and special limits are written for nine drug codes. All the arrays are
 * 1-based with slot 0 left aside, and the panel matrices are indexed [panel, drug], so their
 * column count must track s_labDrugs.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Microsoft.VisualBasic;
using TorroTec;
using static TorroTec.String_Ext;
using static TorroTec.DatabaseHelper;

namespace CALNEVIO.CYRETIX
{
    public class Library
    {
        /// <summary>
        /// Base drug codes; each yields three drugs below (the base code and two dated X_
        /// variants), so the drug array grows by up to three times this count.
        /// </summary>
        private static List<string> DrugList { get; set; } = new List<string>(3) { "AZM", "CLR", "ERY" };
        /// <summary>
        /// Returns true once all steps complete and has no false path; a failed field read only
        /// skips the field step. It requires s_numPanels of at least 7, since panel row 7 is
        /// written directly.
        /// </summary>
        public static bool CreateUpdateLabCYRETIX()
        {
            // Placeholder that ReadModuleFields replaces by ref; the loop below reads from index
            // 1, leaving slot 0 aside.
            var cyretixFields = new[] { new DataField() };
            string currModule = DataFieldModules.CYRETIX;
            if (modDatabaseTools.ReadModuleFields(Globals.s_dataFieldsTable, currModule, ref cyretixFields, false))
            {
                for (int i = 1, loopTo = cyretixFields.Length - 1; i <= loopTo; i++)
                {
                    var cyretixField = cyretixFields[i];
                    // Compares dbName case-insensitively with the fields already installed (slot 0
                    // skipped), so a field already in the lab is not added again.
                    if (Globals.s_labDataFields.Skip(1).Any(existingField => existingField.dbName.ToUpperInvariant() == cyretixField.dbName.ToUpperInvariant()))
                    {
                        continue;
                    }
                    // The counter is also the last used index: it is raised first, the array is
                    // resized to counter+1 slots, and the field goes at the counter. E.g. with 12
                    // fields the counter becomes 13 and the array gets 14 slots.
                    Globals.s_numLabDataFieldsWithoutAbx += 1;
                    Array.Resize(ref Globals.s_labDataFields, Globals.s_numLabDataFieldsWithoutAbx + 1);
                    Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx] = cyretixField;
                    modDatabaseTools.DefineDataField(ref Globals.s_numLabDataFieldsWithoutAbx, ref Globals.s_labDataFields, ref cyretixField.dbName, ref cyretixField.dbLength, ref cyretixField.dbType, ref cyretixField.Description, ref cyretixField.Category, ref cyretixField.CodeList.DictListType, ref cyretixField.CodeList.DictFilePath, ref cyretixField.CodeList.DictFileName, ref cyretixField.CodeList.DictFieldNameCalnevioCode, ref cyretixField.CodeList.DictFieldNameDescription, ref cyretixField.Human, ref cyretixField.Animal, ref cyretixField.Food, ref cyretixField.Environment, ref cyretixField.IsolateListing);
                }
            }

            // Install new drugs
            var labDrugs = Globals.s_labDrugs.ToArray();
            var lastdrug = labDrugs.Length - 1;
            // Reserves room for every possible new drug: 3 codes times 3 variants = 9 slots;
            // unused ones are trimmed after the loop.
            var newlastdrug = lastdrug + DrugList.Count * 3;
            Array.Resize(ref labDrugs, newlastdrug + 1);

            // Working panel matrices sized to the reserved drug count so writes for new drug
            // columns stay in range; CopyPanelRows carries over the existing marks.
            int[,] tempPanelDefs = new int[Globals.s_numPanels + 1, newlastdrug + 1];
            int[,] tempSelectiveDefs = new int[Globals.s_numPanels + 1, newlastdrug + 1];
            modConfigurationRoutines.CopyPanelRows(Globals.s_drugPanels, tempPanelDefs);
            modConfigurationRoutines.CopyPanelRows(Globals.s_drugPanelsSelective, tempSelectiveDefs);

            using (DataView workDataView = new DataView(Globals.s_antibioticsTable))
            {
                // 0 - "AZM"
                // 1 - "CLR"
                // 2 - "ERY"
                int tIndex = 0;
                int firstEntry = 0;

                foreach (string currValue in DrugList)
                {
                    // The guideline is fixed to CLSI here, so the potency comes from the first
                    // antibiotics row for this code flagged in the CLSI column; with no match it
                    // stays empty.
                    string guideline = "CLSI";
                    string disk = string.Empty;

                    workDataView.RowFilter = $"[CALNEVIO_ABX_CODE] = '{currValue.EscapeRowFilterTerm()}' AND [{guideline}] = 1";
                    if (workDataView.Count >= 1)
                    {
                        disk = NullSafeString(workDataView[0]["POTENCY"]);
                    }
                    else if (guideline != "CLSI")
                    {
                        workDataView.RowFilter = $"[CALNEVIO_ABX_CODE] = '{currValue.EscapeRowFilterTerm()}' AND [CLSI] = 1";
                        if (workDataView.Count >= 1)
                        {
                            disk = NullSafeString(workDataView[0]["POTENCY"]);
                        }
                    }

                    var tempdrug = modConfigurationRoutines.MakeDrugCodeComplete(currValue, guideline, Drug.TestCodes.Disk, disk, true);

                    // Pass 1 handles the base code; passes 2 and 3 make the Day 5 and Day 7
                    // variants.
                    for (int i = 1; i <= 3; i++)
                    {
                        var drugCodeEx = currValue;
                        var drugName = string.Empty;
                        if (i > 1)
                        {
                            switch (currValue ?? "")
                            {
                                case "AZM":
                                    {
                                        tIndex = 0;
                                        drugName = "Azithromycin";
                                        break;
                                    }

                                case "CLR":
                                    {
                                        tIndex = 1;
                                        drugName = "Clarithromycin";
                                        break;
                                    }

                                case "ERY":
                                    {
                                        tIndex = 2;
                                        drugName = "Erythromycin";
                                        break;
                                    }
                            }

                            if (i == 2)
                            {
                                drugName = drugName + "-Day 5";
                            }
                            else
                            {
                                drugName = drugName + "-Day 7";
                            }
                            // Variant codes are numbered two per drug as tIndex*2 + (i-1): AZM (0)
                            // gives X_1 and X_2, CLR (1) gives X_3 and X_4, ERY (2) gives X_5 and
                            // X_6, the codes the breakpoint step below expects.
                            drugCodeEx = $"X_{(tIndex * 2 + (i - 1)).ToString()}";
                            tempdrug = modConfigurationRoutines.MakeDrugCodeComplete(drugCodeEx, guideline, Drug.TestCodes.Disk, disk, true);
                        }

                        var newdrug = false;
                        // Searches the drugs already in Globals.s_labDrugs from index 1; a hit
                        // sets newdrug to true and keeps the index in firstEntry, so an existing
                        // drug is reused rather than appended.
                        for (int k = 1, loopTo = Information.UBound(Globals.s_labDrugs, 1); k <= loopTo; k++)
                        {
                            if ((tempdrug ?? "") == (Globals.s_labDrugs[k].DrugCodeComplete ?? ""))
                            {
                                newdrug = true;
                                firstEntry = k;
                                break;
                            }
                        }

                        int definedDrugIndex;
                        if (!newdrug)
                        {
                            // Appends into the next reserved slot; lastdrug stays the index of the
                            // last filled slot.
                            lastdrug += 1;
                            definedDrugIndex = lastdrug;
                            labDrugs[definedDrugIndex].DrugCode = drugCodeEx;
                            labDrugs[definedDrugIndex].DiskPotency = disk;
                            labDrugs[definedDrugIndex].DrugGuideline = guideline;
                            labDrugs[definedDrugIndex].TestMethod = Drug.TestCodes.Disk;
                            labDrugs[definedDrugIndex].DrugCodeComplete = modConfigurationRoutines.MakeDrugCodeComplete(labDrugs[definedDrugIndex].DrugCode, labDrugs[definedDrugIndex].DrugGuideline, labDrugs[definedDrugIndex].TestMethod, labDrugs[definedDrugIndex].DiskPotency, true);
                            // Only the dated variants get a name here; the complete name uses a
                            // fixed suffix rather than one built from guideline and disk.
                            if (!string.IsNullOrEmpty(drugName))
                            {
                                labDrugs[definedDrugIndex].DrugName = drugName;
                                labDrugs[definedDrugIndex].DrugNameEnglish = labDrugs[definedDrugIndex].DrugName;
                                labDrugs[definedDrugIndex].DrugNameComplete = drugName + "_CLSI_Disk_15";
                                labDrugs[definedDrugIndex].DrugNameCompleteEnglish = labDrugs[definedDrugIndex].DrugNameComplete;
                            }
                        }
                        else
                        {
                            definedDrugIndex = firstEntry;
                        }

                        // 7th Panel
                        tempPanelDefs[7, definedDrugIndex] = -1;
                    }
                }
            }

            // Trims the reserved slots left unused because a drug already existed; e.g. if two of
            // the nine were found, two trailing slots go.
            Array.Resize(ref labDrugs, lastdrug + 1);

            // Rebuilds the panel matrix as 21 rows by the final drug count. Array.Copy treats a
            // 2-D array as one row-major run, so each row is copied at offset r times the row
            // length and only up to the shorter width; source rows past 21 are dropped.
            int[,] temp = new int[21, lastdrug + 1];
            for (int r = 0, rows = Math.Min(tempPanelDefs.GetLength(0), temp.GetLength(0)); r < rows; r++)
            {
                Array.Copy(tempPanelDefs, r * tempPanelDefs.GetLength(1), temp, r * temp.GetLength(1), Math.Min(tempPanelDefs.GetLength(1), temp.GetLength(1)));
            }
            tempPanelDefs = (int[,])temp.Clone();

            int[,] temp1 = new int[21, lastdrug + 1];
            for (int r = 0, rows = Math.Min(tempSelectiveDefs.GetLength(0), temp1.GetLength(0)); r < rows; r++)
            {
                Array.Copy(tempSelectiveDefs, r * tempSelectiveDefs.GetLength(1), temp1, r * temp1.GetLength(1), Math.Min(tempSelectiveDefs.GetLength(1), temp1.GetLength(1)));
            }
            tempSelectiveDefs = (int[,])temp1.Clone();

            // Define current set of drugs for labinformation table
            Globals.s_labDrugs = labDrugs.ToArray();

            // Define current panel configuration
            Globals.s_drugPanels = new int[tempPanelDefs.GetLength(0), tempPanelDefs.GetLength(1)];
            // Arrays of equal shape, so copying Length elements moves every cell to the same
            // position.
            Array.Copy(tempPanelDefs, Globals.s_drugPanels, tempPanelDefs.Length);
            Globals.s_drugPanelsSelective = new int[tempSelectiveDefs.GetLength(0), tempSelectiveDefs.GetLength(1)];
            Array.Copy(tempSelectiveDefs, Globals.s_drugPanelsSelective, tempSelectiveDefs.Length);

            // Reset profile
            Globals.s_profileDrugs = new int[31, lastdrug + 1];

            // The profile matrix was just replaced by an all-zero 31-row matrix, so earlier
            // profile choices are not kept. GetDrugInformation then works on the new global drug
            // array by ref.
            modConfigurationRoutines.GetDrugInformation(ref Globals.s_labDrugs);

            // The lab-wide breakpoint reference and default test method follow the first drug;
            // with no drugs only the reference falls back to CLSI.
            if (Information.UBound(Globals.s_labDrugs, 1) >= 1)
            {
                Globals.Laboratory.BreakpointReference = Globals.s_labDrugs[1].DrugGuideline;
                Globals.Laboratory.DefaultTestMethod = (int)Globals.s_labDrugs[1].TestMethod;
            }
            else
            {
                Globals.Laboratory.BreakpointReference = "CLSI";
            }

            modConfigurationRoutines.UpdateBreakpoints();

            // SpecBreakpoints
            var AzithromycinList = new[] { "AZM_ND15", "CLR_ND15", "ERY_ND15" }.Concat(Enumerable.Range(1, 6)
                .Select(idx => string.Format("X_{0}_ND15", idx)));

            // The nine codes are the three base codes and X_1 to X_6, each with the _ND15 suffix;
            // they are matched against DrugCodeComplete, so they take effect only where
            // MakeDrugCodeComplete produced these strings. Each variant shares its base drug's
            // value: LowSpecial gets it and HighSpecial one less, e.g. CLR codes get High 22 and
            // Low 23.
            var lowest = new Dictionary<string, float> {
                { "AZM_ND15", 41 }, { "X_1_ND15", 41 }, { "X_2_ND15", 41 },
                { "CLR_ND15", 23 }, { "X_3_ND15", 23 }, { "X_4_ND15", 23 },
                { "ERY_ND15", 39 }, { "X_5_ND15", 39 }, { "X_6_ND15", 39 }
            };

            foreach (var codecomplete in AzithromycinList)
            {
                // One entry per organism code, bpe and bpa, so up to 18 entries are written.
                foreach (var bpMicAbx in new[] { "bpe", "bpa" })
                {
                    int breakpointIndex = 0;
                    // Reuses an entry with the same code and organism, searched from index 1;
                    // index 0 means none, so one empty slot is appended at the end.
                    for (int k = 1, loopTo = Globals.s_configFileSpeciesSpecificBreakpoints.Length - 1; k <= loopTo; k++)
                    {
                        if ((Globals.s_configFileSpeciesSpecificBreakpoints[k].DrugCodeComplete ?? "") == codecomplete &&
                            (Globals.s_configFileSpeciesSpecificBreakpoints[k].OrganismCode ?? "") == bpMicAbx)
                        {
                            breakpointIndex = k;
                            break;
                        }
                    }

                    if (breakpointIndex == 0)
                    {
                        Array.Resize(ref Globals.s_configFileSpeciesSpecificBreakpoints, Globals.s_configFileSpeciesSpecificBreakpoints.Length + 1);
                        breakpointIndex = Globals.s_configFileSpeciesSpecificBreakpoints.Length - 1;
                    }

                    int drugIndex = 0;
                    // The entry is filled only when the drug is in the lab; DrugNumber stores its
                    // index in s_labDrugs.
                    for (int k = 1, loopTo = Globals.s_labDrugs.Length - 1; k <= loopTo; k++)
                    {
                        if (Globals.s_labDrugs[k].DrugCodeComplete == codecomplete)
                        {
                            drugIndex = k;
                            break;
                        }
                    }

                    if (drugIndex != 0)
                    {
                        Globals.s_configFileSpeciesSpecificBreakpoints[breakpointIndex].DrugCodeComplete = codecomplete;
                        Globals.s_configFileSpeciesSpecificBreakpoints[breakpointIndex].DrugNumber = drugIndex;
                        Globals.s_configFileSpeciesSpecificBreakpoints[breakpointIndex].OrganismCode = bpMicAbx;
                        Globals.s_configFileSpeciesSpecificBreakpoints[breakpointIndex].BreakpointType = "Human";
                        Globals.s_configFileSpeciesSpecificBreakpoints[breakpointIndex].Host = "Human";
                        Globals.s_configFileSpeciesSpecificBreakpoints[breakpointIndex].SiteOfInfection = string.Empty;
                        Globals.s_configFileSpeciesSpecificBreakpoints[breakpointIndex].HighSpecial = lowest[codecomplete] - 1;
                        Globals.s_configFileSpeciesSpecificBreakpoints[breakpointIndex].LowSpecial = lowest[codecomplete];
                    }
                }
            }
            return true;
        }
    }
}
