/*
 * Walks the user through four dialogs to choose data-field modules, drug panels, a breakpoint
 * guideline and a short or full field list, then adds that configuration to the laboratory state
 * held in Globals. Closing the module, panel or list dialog without OK, or ending with an empty
 * guideline, returns false before the settings save and lab changes. After that the lab-type flags
 * are set from the chosen modules and missing data fields are appended. A fixed list of MIC drugs
 * is then appended and marked in the chosen panels, and the panel and profile matrices are resized
 * to the final drug count. Drug details and breakpoints are then refreshed from the new global
 * arrays.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using Global_Settings = CALNEVIO.Properties.Settings;
using static TorroTec.DatabaseHelper;
using static TorroTec.String_Ext;

namespace CALNEVIO.QUARIVAN_AnimalHealth
{
    public class Library
    {
        public class DataFieldCategories
        {
            public const string Human = "Human";
            public const string HealthyAnimals = "HealthyAnimals";
            public const string DiseasedAnimals = "DiseasedAnimals";
            public const string Aquaculture = "Aquaculture";
            public const string Food = "Food";
        }
        /// <summary>
        /// Returns true once the configuration is written and false when the user backs out. It
        /// requires s_numPanels of at least 14, since panel rows 1, 5, 7 and 14 are written
        /// directly.
        /// </summary>
        public static bool CreateUpdateLabQUARIVAN_AnimalHealth(Form parentForm, bool updateLab)
        {
            var dataFieldModules = new List<string>();
            using (var datafieldsSelection = new QUARIVAN_DatafieldSelection())
            {
                // Each dialog's choices feed the next: the selected modules are passed to the
                // panel dialog.
                if (FormHelper.ShowModalChild(parentForm, datafieldsSelection, false, FormStartPosition.CenterParent) == DialogResult.OK)
                {
                    dataFieldModules = datafieldsSelection.RetrieveFormOptions();
                }
                else
                {
                    return false;
                }
            }

            var panels = new List<string>();
            using (var panelConfiguration = new QUARIVAN_PanelConfiguration(dataFieldModules))
            {
                if (FormHelper.ShowModalChild(parentForm, panelConfiguration, false, FormStartPosition.CenterParent) == DialogResult.OK)
                {
                    panels = panelConfiguration.RetrieveFormOptions();
                }
                else
                {
                    return false;
                }
            }

            var guideline = "CLSI";
            using (var guidelineSelection = new GuidelineSelection())
            {
                var configType = "GUIDELINES";
                guidelineSelection.LoadForm(ref configType);
                // The guideline dialog's result is not checked; whatever RetrieveFormOptions
                // leaves in guideline decides whether to go on, and an empty value aborts.
                FormHelper.ShowModalChild(parentForm, guidelineSelection, false, FormStartPosition.CenterParent);
                guidelineSelection.RetrieveFormOptions(ref guideline);
            }
            if (!string.IsNullOrEmpty(guideline))
            {
                // The converted value is stored as each drug's guideline and also used as a column
                // name in the antibiotics row filter below.
                guideline = Drug.GetGuidelines(ref guideline);
            }
            else
            {
                return false;
            }

            bool isFullList;
            using (var shortOrLongList = new QUARIVAN_ShortOrLongList())
            {
                if (FormHelper.ShowModalChild(parentForm, shortOrLongList, false, FormStartPosition.CenterParent) == DialogResult.OK)
                {
                    isFullList = shortOrLongList.FullConfigurationRequested();
                }
                else
                {
                    return false;
                }
            }

            Global_Settings.Default.LastDataEntryOriginSelection = "a";
            Global_Settings.Default.Save();

            // && binds tighter than ||, so each flag is (updateLab and its current value) or a
            // module test; with updateLab true a flag already set stays set. E.g. a new lab
            // (updateLab false) choosing only QUARIVAN_HealthyAnimals gets HumanLab false and the
            // other three true; only Standard drives HumanLab.
            Globals.Laboratory.HumanLab =
                updateLab && Globals.Laboratory.HumanLab ||
                dataFieldModules.Contains(DataFieldModules.Standard);
            // The animal, food and environmental flags test the same three modules, so with
            // updateLab false they always come out equal.
            Globals.Laboratory.AnimalLab =
                updateLab && Globals.Laboratory.AnimalLab ||
                dataFieldModules.Contains(DataFieldModules.QUARIVAN_HealthyAnimals) ||
                dataFieldModules.Contains(DataFieldModules.QUARIVAN_DiseasedAnimals) ||
                dataFieldModules.Contains(DataFieldModules.QUARIVAN_DiseasedAquaticAnimals);
            Globals.Laboratory.FoodLab =
                updateLab && Globals.Laboratory.FoodLab ||
                dataFieldModules.Contains(DataFieldModules.QUARIVAN_HealthyAnimals) ||
                dataFieldModules.Contains(DataFieldModules.QUARIVAN_DiseasedAnimals) ||
                dataFieldModules.Contains(DataFieldModules.QUARIVAN_DiseasedAquaticAnimals);
            Globals.Laboratory.EnvironmentalLab =
                updateLab && Globals.Laboratory.EnvironmentalLab ||
                dataFieldModules.Contains(DataFieldModules.QUARIVAN_HealthyAnimals) ||
                dataFieldModules.Contains(DataFieldModules.QUARIVAN_DiseasedAnimals) ||
                dataFieldModules.Contains(DataFieldModules.QUARIVAN_DiseasedAquaticAnimals);

            // install fields
            foreach (var currModule in dataFieldModules)
            {
                var fields = new[] { new DataField() };
                // A module whose fields cannot be read is skipped without stopping the others.
                if (!modDatabaseTools.ReadModuleFields(Globals.s_dataFieldsTable, currModule, ref fields, false))
                {
                    continue;
                }

                // Field arrays are read from index 1; slot 0 is left aside.
                for (int i = 1, loopTo = fields.Length - 1; i <= loopTo; i++)
                {
                    var thisField = fields[i];
                    
                    // With the short list chosen, only fields whose dbName is in s_shortFieldList
                    // are kept; that test is case-sensitive, while the duplicate test below
                    // ignores case.
                    if (!(isFullList || s_shortFieldList.Contains(thisField.dbName)))
                    {
                        continue;
                    }
                    
                    // Skips a field already in the lab, so a field shared by two chosen modules is
                    // added once.
                    if (Globals.s_labDataFields.Skip(1).Any(existingField =>
                            existingField.dbName.ToUpperInvariant() == thisField.dbName.ToUpperInvariant()))
                    {
                        continue;
                    }

                    // The counter is the last used index: raised, array resized to counter+1
                    // slots, field stored at the counter.
                    Globals.s_numLabDataFieldsWithoutAbx += 1;
                    Array.Resize(ref Globals.s_labDataFields, Globals.s_numLabDataFieldsWithoutAbx + 1);

                    Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx] = thisField;

                    modDatabaseTools.DefineDataField(ref Globals.s_numLabDataFieldsWithoutAbx,
                        ref Globals.s_labDataFields, ref thisField.dbName, ref thisField.dbLength, ref thisField.dbType,
                        ref thisField.Description, ref thisField.Category, ref thisField.CodeList.DictListType,
                        ref thisField.CodeList.DictFilePath, ref thisField.CodeList.DictFileName,
                        ref thisField.CodeList.DictFieldNameCalnevioCode, ref thisField.CodeList.DictFieldNameDescription,
                        ref thisField.Human, ref thisField.Animal, ref thisField.Food, ref thisField.Environment,
                        ref thisField.IsolateListing);
                }
            }

            // install drugs
            var labDrugs = Globals.s_labDrugs.ToArray();
            var lastdrug = labDrugs.Length - 1;
            // One slot is reserved per listed drug; slots left unused because the drug already
            // exists are trimmed after the loop.
            var newlastdrug = lastdrug + QUARIVAN_AnimalHealthDrugList.Count;
            Array.Resize(ref labDrugs, newlastdrug + 1);

            // Working panel matrices sized for the reserved drugs; CopyPanelRows carries over the
            // existing marks.
            var tempPanelDefs = new int[Globals.s_numPanels + 1, newlastdrug + 1];
            var tempSelectiveDefs = new int[Globals.s_numPanels + 1, newlastdrug + 1];
            modConfigurationRoutines.CopyPanelRows(Globals.s_drugPanels, tempPanelDefs);
            modConfigurationRoutines.CopyPanelRows(Globals.s_drugPanelsSelective, tempSelectiveDefs);

            using (var workDataView = new DataView(Globals.s_antibioticsTable))
            {
                var firstEntry = 0;
                foreach (var currValue in QUARIVAN_AnimalHealthDrugList)
                {
                    var disk = string.Empty;

                    // Potency comes from the first antibiotics row with this code flagged in the
                    // chosen guideline's column. For a guideline other than CLSI with no such row,
                    // the CLSI row is tried, and with no match the potency stays empty.
                    workDataView.RowFilter = string.Format("[CALNEVIO_ABX_CODE] = '{0}' AND [{1}] = 1",
                        currValue.EscapeRowFilterTerm(), guideline);
                    if (workDataView.Count >= 1)
                    {
                        disk = NullSafeString(workDataView[0]["POTENCY"]);
                    }
                    else if (guideline != "CLSI")
                    {
                        workDataView.RowFilter = string.Format("[CALNEVIO_ABX_CODE] = '{0}' AND [CLSI] = 1",
                            currValue.EscapeRowFilterTerm());
                        if (workDataView.Count >= 1)
                        {
                            disk = NullSafeString(workDataView[0]["POTENCY"]);
                        }
                    }

                    // The drug is set up for MIC testing; the potency found above still goes into
                    // the complete code.
                    var definedDrug = modConfigurationRoutines.MakeDrugCodeComplete(currValue, guideline, Drug.TestCodes.MIC, disk, true);

                    var drugExists = false;

                    var definedDrugIndex = 0;

                    // Searches only the drugs already in Globals.s_labDrugs from index 1, not
                    // those appended in this loop; a match reuses that index via firstEntry.
                    for (int i = 1, loopTo1 = Information.UBound(Globals.s_labDrugs, 1); i <= loopTo1; i++)
                    {
                        if ((definedDrug ?? "") == (Globals.s_labDrugs[i].DrugCodeComplete ?? ""))
                        {
                            drugExists = true;
                            firstEntry = i;
                            break;
                        }
                    }

                    if (!drugExists)
                    {
                        // New drugs go into the next reserved slot; lastdrug remains the last
                        // filled index.
                        lastdrug += 1;
                        definedDrugIndex = lastdrug;
                        labDrugs[definedDrugIndex].DrugCode = currValue;
                        labDrugs[definedDrugIndex].DiskPotency = disk;
                        labDrugs[definedDrugIndex].DrugGuideline = guideline;
                        labDrugs[definedDrugIndex].TestMethod = Drug.TestCodes.MIC;
                        labDrugs[definedDrugIndex].DrugCodeComplete = definedDrug;
                    }
                    else
                    {
                        definedDrugIndex = firstEntry;
                    }

                    // Panel rows are marked -1 at the drug's column only when the panel was chosen
                    // and lists the code. Row 5 takes ASEN; row 7 takes ASSEC, BOPO7, CVM1AMA,
                    // AVIAN1 and ASAq_GramNegative; row 1 takes BOPO7, CVM1AMA and AVIAN1; row 14
                    // takes ASCAM. E.g. TCY with ASSEC and BOPO7 chosen is marked in rows 7 and 1.
                    // Marks are only set, never cleared, so earlier panel contents stay.
                    if (panels.Contains("ASEN") && ASEN.Contains(currValue))
                    {
                        tempPanelDefs[5, definedDrugIndex] = -1;
                    }

                    if (panels.Contains("ASSEC") && ASSEC.Contains(currValue) ||
                        panels.Contains("BOPO7") && BOPO7.Contains(currValue) ||
                        panels.Contains("CVM1AMA") && CVM1AMA.Contains(currValue) ||
                        panels.Contains("AVIAN1") && AVIAN1.Contains(currValue) ||
                        panels.Contains("ASAq_GramNegative") && ASAq_GramNegative.Contains(currValue))
                    {
                        tempPanelDefs[7, definedDrugIndex] = -1;
                    }

                    if (panels.Contains("BOPO7") && BOPO7.Contains(currValue) ||
                        panels.Contains("CVM1AMA") && CVM1AMA.Contains(currValue) ||
                        panels.Contains("AVIAN1") && AVIAN1.Contains(currValue))
                    {
                        tempPanelDefs[1, definedDrugIndex] = -1;
                    }

                    if (panels.Contains("ASCAM") && ASCAM.Contains(currValue))
                    {
                        tempPanelDefs[14, definedDrugIndex] = -1;
                    }
                }
            }

            // Trims the reserved slots that were not used.
            Array.Resize(ref labDrugs, lastdrug + 1);

            // Reshapes the panel matrix to 21 rows by the final drug count. The row count is
            // Length divided by row length, and each row is copied as a flat run at offset i times
            // the row length, trimmed to the shorter width, since Array.Copy treats a 2-D array as
            // one row-major sequence.
            var temp = tempPanelDefs;
            tempPanelDefs = new int[21, lastdrug + 1];
            if (temp != null)
            {
                for (int i = 0, loopTo3 = temp.Length / temp.GetLength(1) - 1; i <= loopTo3; i += 1)
                {
                    Array.Copy(temp, i * temp.GetLength(1), tempPanelDefs, i * tempPanelDefs.GetLength(1),
                        Math.Min(temp.GetLength(1), tempPanelDefs.GetLength(1)));
                }
            }

            // Same reshaping for the selective panel matrix.
            var temp1 = tempSelectiveDefs;
            tempSelectiveDefs = new int[21, lastdrug + 1];



            if (temp1 != null)
            {
                for (int i = 0, loopTo4 = temp1.Length / temp1.GetLength(1) - 1; i <= loopTo4; i += 1)
                {
                    Array.Copy(temp1, i * temp1.GetLength(1), tempSelectiveDefs, i * tempSelectiveDefs.GetLength(1),
                        Math.Min(temp1.GetLength(1), tempSelectiveDefs.GetLength(1)));
                }
            }

            // Define current set of drugs for labinformation table
            Globals.s_labDrugs = labDrugs.ToArray();

            // Define current panel configuration
            Globals.s_drugPanels = new int[tempPanelDefs.GetLength(0), tempPanelDefs.GetLength(1)];
            Array.Copy(tempPanelDefs, Globals.s_drugPanels, tempPanelDefs.Length);
            Globals.s_drugPanelsSelective = new int[tempSelectiveDefs.GetLength(0), tempSelectiveDefs.GetLength(1)];
            Array.Copy(tempSelectiveDefs, Globals.s_drugPanelsSelective, tempSelectiveDefs.Length);

            // Define profile drugs: Save profile drugs in memory.
            var temp2 = Globals.s_profileDrugs;
            // Profile choices are kept: the old rows are copied into a new 31-row matrix sized to
            // the final drug count, so marks for existing drugs survive and new drug columns start
            // at 0.
            Globals.s_profileDrugs = new int[31, lastdrug + 1];
            if (temp2 != null)
            {
                for (int i = 0, loopTo6 = temp2.Length / temp2.GetLength(1) - 1; i <= loopTo6; i += 1)
                {
                    Array.Copy(temp2, i * temp2.GetLength(1), Globals.s_profileDrugs,
                        i * Globals.s_profileDrugs.GetLength(1),
                        Math.Min(temp2.GetLength(1), Globals.s_profileDrugs.GetLength(1)));
                }
            }

            // GetDrugInformation works on the new global drug array by ref; the lab-wide
            // breakpoint reference and default test method then follow the first drug, and with no
            // drugs only the reference falls back to CLSI.
            modConfigurationRoutines.GetDrugInformation(ref Globals.s_labDrugs);

            if (Information.UBound(Globals.s_labDrugs, 1) >= 1)
            {
                Globals.Laboratory.BreakpointReference = Globals.s_labDrugs[1].DrugGuideline;
                Globals.Laboratory.DefaultTestMethod = (int)Globals.s_labDrugs[1].TestMethod;
            }
            else
            {
                Globals.Laboratory.BreakpointReference = "CLSI";
            }

            // Breakpoints are refreshed only after the drug array and panels are final.
            modConfigurationRoutines.UpdateBreakpoints();

            return true;
        }

       
        /// <summary>
        /// Drugs installed by the method above, in this order; each gets at most one new slot.
        /// </summary>
        static List<string> QUARIVAN_AnimalHealthDrugList { get; set; } = new List<string>(50)
        {
            "GEN", "KAN", "NEO", "SPT", "STR", "RIF", "MEM", "CTX", "CAZ", "TIO", "CRO", "CEP", "AMX", "AMP", "OXA", "PEN",
            "PNO", "SUD", "SOX", "TMP", "SXT", "FOS", "TEC", "VAN", "CLI", "PRL", "COL", "DAP", "LNZ", "TGC", "TYL", "AZM",
            "ERY", "TIL", "TUL", "NIT", "CHL", "FLR", "TIA", "NOV", "CIP", "ENR", "FLM", "NAL", "OXO", "QDA", "CTE", "DOX",
            "OXY", "TCY"
        };

        /// <summary>
        /// Panel drug sets tested by membership against each listed drug code; which panel row each
        /// set marks is decided in the install loop above.
        /// </summary>
        public static HashSet<string> ASSEC { get; private set; } = new HashSet<string>()
        {
            "GEN", "STR", "MEM", "CTX", "CAZ", "AMP", "COL", "AZM", "CIP", "NAL", "SMX", "TMP", "TGC", "CHL", "TCY"
        };

        public static HashSet<string> ASEN { get; private set; } = new HashSet<string>()
        {
            "GEN", "STR", "AMP", "TEC", "VAN", "LNZ", "TGC", "ERY", "CHL", "QDA", "TCY"
        };

        public static HashSet<string> ASCAM { get; private set; } = new HashSet<string>()
        {
            "GEN", "MEM", "AZM", "ERY", "FLR", "CIP", "NAL", "TCY", "CLI"
        };

        public static HashSet<string> BOPO7 { get; private set; } = new HashSet<string>()
        {
            "GEN", "AMP", "PEN", "FLR", "TCY", "TIA", "TIP", "TYL", "TIL", "NEO", "TUL", "ENR", "CLI", "DAN", "TIO", "GAM",
            "SPT", "SUD", "SXT", "CTE", "OXY"
        };

        public static HashSet<string> CVM1AMA { get; private set; } = new HashSet<string>()
        {
            "CEP", "AMP", "PEN", "OXA", "PNO", "ERY", "TCY", "PRL", "TIO", "SUD"
        };

        public static HashSet<string> AVIAN1 { get; private set; } = new HashSet<string>()
        {
            "GEN", "STR", "PEN", "PNO", "ERY", "FLR", "TCY", "TYL", "NEO", "ENR", "CLI", "TIO", "SPT", "SUD", "SXT", "AMX",
            "OXY"
        };

        public static HashSet<string> ASAq_GramNegative { get; private set; } = new HashSet<string>()
        {
            "GEN", "MEM", "CAZ", "AMP", "ERY", "FLR", "ENR", "SXT", "OXY", "OXO"
        };

        /// <summary>
        /// dbNames kept when the short field list is chosen; List.Contains compares them exactly,
        /// including case.
        /// </summary>
        private static readonly List<string> s_shortFieldList = new List<string>(38)
        {
            CommonFields.Hidden.Country_A,
            CommonFields.Hidden.Laboratory, 
            CommonFields.Hidden.Origin,
            CommonFields.Hidden.DateOfDataEntry,
            CommonFields.Origin.PatientID,
            VetFields.FundingSource,
            VetFields.AnimalSpecies,
            VetFields.AnimalType,
            VetFields.MarketCategory,
            CommonFields.Origin.Sex,
            CommonFields.Origin.Age,
            CommonFields.Origin.AgeGroup,
            VetFields.HealthStatus,
            VetFields.SuspectedDisease,
            CommonFields.Location.Ward,
            CommonFields.Location.WardType,
            CommonFields.Location.Region,
            CommonFields.Location.District,
            CommonFields.Location.City,
            VetFields.WaterType,
            CommonFields.Location.FarmNumber,
            CommonFields.Location.FarmType,
            CommonFields.Specimen.SpecimenNumber,
            CommonFields.Specimen.SpecimenDate,
            CommonFields.Specimen.SpecimenType,
            CommonFields.Hidden.SpecimenTypeNumeric,
            CommonFields.Hidden.IsolateNumber,
            CommonFields.Microbiology.Organism,
            CommonFields.Hidden.OrganismType,
            CommonFields.Microbiology.Serotype,
            CommonFields.Microbiology.BetaLactamase,
            CommonFields.Microbiology.ESBL,
            CommonFields.Microbiology.CarbapenemResistance,
            CommonFields.Microbiology.InducibleClindamycinResistance,
            CommonFields.Microbiology.MRSA,
            CommonFields.Microbiology.StorageLocation,
            CommonFields.Microbiology.StorageNumber,
            CommonFields.Other.Comment
        };
    }
}
