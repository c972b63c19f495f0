/*
 * Builds or extends the laboratory configuration held in Globals so that it carries the
 * EARS-Net/CAESAR drugs, data fields, breakpoints and departments. On an update it checks which of
 * three surveillance fields the lab already has, asks the user to confirm, and then merges in the
 * module's missing fields. For a new lab it rebuilds the default setup and asks for a guideline.
 * It then generates disk, MIC and Etest drug entries with their panel memberships, trims the
 * shared panel arrays to the drug count, and asks for a cefoxitin method to set an organism "sau"
 * breakpoint. After refreshing breakpoints and profile names it merges fields and installs the
 * fixed department list. All shared arrays are 1-based with slot 0 unused.
 */
using Microsoft.VisualBasic;
using System;
using System.Data;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;
using static TorroTec.FormHelper;

namespace CALNEVIO.EARS_Net
{
    /// <summary>
    /// Holds only the static routine below, which works entirely on the shared Globals state and
    /// returns whether the configuration was applied.
    /// </summary>
    public class Configuration
    {
        /// <summary>
        /// Returns false when the lab is already up to date, when the user declines, or when a
        /// new-lab dialog is cancelled; returns true otherwise. The update path only touches data
        /// fields. The new-lab path replaces drugs, panels, breakpoints and departments.
        /// UpdateEarssLab is read but never assigned here.
        /// </summary>
        public static bool CreateUpdateLabEarss(Form parentForm_, ref bool UpdateEarssLab)
        {
            // Create modification of CALNEVIO .lab file for compatibility with
            // The European Antimicrobial Resistance Survey

            string testCode;
            bool ReportFixed;
            // Running count of generated drug entries; it doubles as the 1-based index of the slot
            // being filled and later sizes every per-drug array.
            int drugCount = 0;
            string guideline = "";
            string cefoxitinMethod = "";
            string potency = "";

            // Receives the EARS-Net/CAESAR module's field definitions from ReadModuleFields; the
            // empty start means nothing is merged if that read fails.
            DataField[] micDataFields = Array.Empty<DataField>();
            bool FieldPresent;

            // Default value used to clear an inserted slot in s_labDataFields before
            // DefineDataField fills it.
            DataField emptyField = default(DataField);

            CodeText[] EARS_departments = Array.Empty<CodeText>();
            bool departmentFound;

            // Set when the guideline or cefoxitin dialog returns nothing. The new-lab work still
            // runs to the breakpoint update, and then the method returns false before restoring
            // the lab identity or merging fields.
            bool AbortOp = false;

            // Stays empty on the new-lab path, so the comparisons with "2001" below make an empty
            // value count as "not 2001".
            string UpdateVersion = "";
            // Index in s_labDrugs of the disk cefoxitin entry that the species breakpoint points
            // at.
            int targetOXArow_a;
            // The two limits written to the cefoxitin special breakpoint. They stay 0 unless the
            // chosen cefoxitin method matches one of the three cases below.
            int low_oxa_a = 0;
            int high_oxa_a = 0;
            // True only when an existing "sau" breakpoint for the target drug code was updated in
            // place; otherwise a new breakpoint row is appended.
            bool OXA_SADI_update = false;

            // Each flag records that the lab already has one of the three surveillance fields;
            // together they decide whether an update is needed and which items the prompt lists.
            bool editCarbapenems = false;
            bool editEARSS_MecA = false;
            bool editEARSS_PBP2 = false;

            // Captured before CreateNewLabDefault runs and written back at the end of the new-lab
            // branch, so the lab keeps its country, code and name through the reset.
            string currentCountryCode = Globals.Laboratory.CountryCode;
            string currentLaboratoryCode = Globals.Laboratory.LaboratoryCode;
            string currentLaboratoryName = Globals.Laboratory.LaboratoryName;

            if (UpdateEarssLab == true)
            {
                // Because UpdateVersion is set just before the check below, an update always takes
                // the 2010 branch.
                UpdateVersion = "2010"; //This must be hard coded. Otherwise, create a message inviting the user to download an updated installer
                // Opening text of the confirmation prompt; the items still missing are appended
                // after the scan below.
                string modText = Globals.Laboratory.LaboratoryName + Constants.vbCrLf + Constants.vbCrLf + Resources.DoYouWantToUpdateThisLaboratoryWithTheMostRecentEARSNetCAESARDataFieldsAndCodes + Constants.vbCrLf + Constants.vbCrLf;
                if ((UpdateVersion ?? "") == "2010")
                {
                    // Scans every existing lab data field from index 1 and sets the flag for each
                    // surveillance field found; a field found more than once just sets the same
                    // flag again.
                    for (int i = 1, loopTo = Information.UBound(Globals.s_labDataFields, 1); i <= loopTo; i++)
                    {
                        // A null dbName becomes empty so that the string cases below compare
                        // safely.
                        var labDbName = Globals.s_labDataFields[i].dbName ?? "";
                        switch (labDbName)
                        {
                            case var Case0 when Case0 == CommonFields.Microbiology.CarbapenemResistance:
                                {
                                    editCarbapenems = true;
                                    break;
                                }

                            // Either name counts as the MecA PCR field, so a lab holding the
                            // EARSS_MECA field is not asked to add it again.
                            case "EARSS_MECA":
                            case var Case1 when Case1 == CommonFields.Microbiology.MecA_PCR:
                                {
                                    {
                                        editEARSS_MecA = true;
                                        break;
                                    }
                                }

                            // Either name counts as the PBP2a agglutination field.
                            case "PBP2A_AGGL":
                            case "EARSS_PBP2":
                                {
                                    {
                                        editEARSS_PBP2 = true;
                                        break;
                                    }
                                }
                        }
                    }

                    // All three fields present means nothing to add: the user is told so and the
                    // method returns false without touching any configuration.
                    if (editCarbapenems & editEARSS_MecA & editEARSS_PBP2)
                    {
                        // The prompt is rebuilt from scratch here, replacing the question text
                        // assembled above.
                        modText = Globals.Laboratory.LaboratoryName + "\r\r";
                        modText = modText + Resources.YourLaboratoryIsUpToDate + "\r";
                        modText = modText + Resources.NoModificationsAreRequired;

                        MessageBox.Show(modText, Resources.UpdateAnEARSNetCAESARLaboratory, MessageBoxButtons.OK);
                        return false;
                    }
                    // Lists only the fields that are missing; for example, a lab with carbapenem
                    // resistance and EARSS_PBP2 but no MecA field sees only the PCR for MecA line.
                    modText = modText + Resources.ThisRoutineWillAdd + "\r";
                    if (!editCarbapenems)
                        modText = modText + "    " + Resources.CarbapenemResistance + "\r";
                    if (!editEARSS_MecA)
                        modText = modText + "    " + Resources.PCRforMecA + "\r";
                    if (!editEARSS_PBP2)
                        modText = modText + "    " + Resources.PBP2aLatexAgglutination + "\r";
                    // Answering No leaves the lab untouched. Yes falls through to the data-field
                    // merge shared with the new-lab path.
                    if (MessageBox.Show(modText, Resources.UpdateAnEARSNetCAESARLaboratory, MessageBoxButtons.YesNo) == DialogResult.No)
                    {
                        return false;
                    }
                }
            }
            else // Create a new lab
            {
                // Resets the lab to its default configuration before the EARS-Net drug set is
                // built over it.
                modConfigurationRoutines.CreateNewLabDefault(false, false);

                // There are 118 slots because index 0 is left unused (arrays here are 1-based).
                // 117 is the upper bound on rows generated below: 39 antibiotics times three test
                // methods. In practice only 84 are used: 39 disk + 39 MIC + 6 Etest.
                Globals.s_labDrugs = new Drug[118];
                // Every slot from 1 to 117 is initialized, so entries that are filled later start
                // from a clean state; slot 0 keeps its default.
                for (int i = 1; i <= 117; i++)
                {
                    Globals.s_labDrugs[i].Initialize();
                }
                // The panel arrays are first sized for the 117-drug upper bound and are trimmed
                // once the real count is known.
                Globals.s_drugPanels = new int[Globals.s_numPanels + 1, 118];
                Globals.s_drugPanelsSelective = new int[Globals.s_numPanels + 1, 118];
                Globals.s_expertRulesAbxPanels = new ExpertAbxSelectivePanels[Globals.s_numPanels + 1];

                // The dialog is opened in "GUIDELINES" mode and reports the chosen guideline
                // through RetrieveFormOptions; it is disposed on leaving the using block.
                using (GuidelineSelection fGuidelineSelection = new GuidelineSelection())
                {
                    string sFormCall = "GUIDELINES";
                    fGuidelineSelection.LoadForm(ref sFormCall);
                    ShowModalChild(parentForm_, fGuidelineSelection, false, FormStartPosition.CenterParent);
                    fGuidelineSelection.RetrieveFormOptions(ref guideline);  //Guidelines used
                }
                // An empty choice is treated as a cancel. Drugs are still generated, but with an
                // empty guideline and no potency, and the method later returns false.
                if (!string.IsNullOrEmpty(guideline))
                {
                    // The value returned by GetGuidelines is stored on every drug and also used as
                    // a column name in the potency filter.
                    guideline = Drug.GetGuidelines(ref guideline);
                }
                else
                {
                    AbortOp = true;
                }

                // One view over the shared antibiotics table; its RowFilter is reset for each disk
                // drug, so only the current filter applies.
                DataView abxTable = new DataView(Globals.s_antibioticsTable);
                // The outer loop fixes the order of s_labDrugs: all disk entries first (AMK is drug
                // 1), then the MIC entries, then the Etest ones. Line 570 relies on
                // drug 1 being the first disk entry.
                foreach (Drug.TestCodes testMethod in new Drug.TestCodes[] { Drug.TestCodes.Zone, Drug.TestCodes.MIC, Drug.TestCodes.ETest })
                {
                    // The case number fixes each drug's position within its test-method block; for
                    // example, CIP is case 8, so its MIC entry lands at drug 47 (39 disk entries
                    // plus 8).
                    for (int EARSabx = 1; EARSabx <= 39; EARSabx++)
                    {
                        // All flags are reset on each pass so that no drug inherits panel
                        // memberships from the previous one.
                        testCode = "";
                        ReportFixed = false;
                        bool RDisk = false;
                        bool RMic = false;
                        bool AdjustTo = false;
                        bool MRSArelated = false;
                        bool Monitor = false;
                        bool ExtraPanels = false;
                        // Each case sets the drug code and the flags that choose its panels. Flags
                        // apply to every test method of that drug; for example, CIP's disk entry
                        // is marked on panels 1, 3, 6, 7, 9 and 10.
                        switch (EARSabx)
                        {
                            case 1: // Amikacin
                                testCode = "AMK";
                                MRSArelated = true;
                                Monitor = true;
                                ExtraPanels = true;
                                break;
                            case 2: // Amoxicillin
                                testCode = "AMX";
                                MRSArelated = true;
                                Monitor = true;
                                AdjustTo = true;
                                break;
                            case 3: // Ampicillin
                                testCode = "AMP";
                                MRSArelated = true;
                                Monitor = true;
                                AdjustTo = true;
                                break;
                            case 4: // Cefotaxime
                                testCode = "CTX";
                                ReportFixed = true;
                                RMic = true;
                                MRSArelated = true;
                                Monitor = true;
                                break;
                            case 5: // Cefoxitin
                                testCode = "FOX";
                                RDisk = true;
                                break;
                            case 6: // Ceftazidime
                                testCode = "CAZ";
                                MRSArelated = true;
                                Monitor = true;
                                ExtraPanels = true;
                                break;
                            case 7: // Ceftriaxone
                                testCode = "CRO";
                                ReportFixed = true;
                                RMic = true;
                                MRSArelated = true;
                                Monitor = true;
                                break;
                            case 8: // Ciprofloxacin
                                testCode = "CIP";
                                ReportFixed = true;
                                RDisk = true;
                                RMic = true;
                                MRSArelated = true;
                                Monitor = true;
                                ExtraPanels = true;
                                break;
                            case 9: // Clindamycin
                                testCode = "CLI";
                                RDisk = true;
                                RMic = true;
                                break;
                            case 10: // Erythromycin
                                testCode = "ERY";
                                RDisk = true;
                                RMic = true;
                                AdjustTo = true;
                                break;
                            case 11: // Fusidic acid
                                testCode = "FUS";
                                RDisk = true;
                                break;
                            case 12: // Gentamicin
                                testCode = "GEN";
                                RDisk = true;
                                MRSArelated = true;
                                Monitor = true;
                                AdjustTo = true;
                                break;
                            case 13: // Gentamicin high level
                                testCode = "GEH";
                                AdjustTo = true;
                                break;
                            case 14: // Imipenem
                                testCode = "IPM";
                                MRSArelated = true;
                                Monitor = true;
                                ExtraPanels = true;
                                break;
                            case 15: // Levofloxacin
                                testCode = "LVX";
                                RMic = true;
                                Monitor = true;
                                ExtraPanels = true;
                                break;
                            case 16: // Linezolid
                                testCode = "LNZ";
                                RDisk = true;
                                AdjustTo = true;
                                break;
                            case 17: // Meropenem
                                testCode = "MEM";
                                MRSArelated = true;
                                Monitor = true;
                                ExtraPanels = true;
                                break;
                            case 18: // Methicillin
                                testCode = "MET";
                                RDisk = true;
                                break;
                            case 19: // Moxifloxacin
                                testCode = "MFX";
                                RMic = true;
                                break;
                            case 20: // Nalidixic acid
                                testCode = "NAL";
                                MRSArelated = true;
                                break;
                            case 21: // Ofloxacin
                                testCode = "OFX";
                                MRSArelated = true;
                                Monitor = true;
                                break;
                            case 22: // Oxacillin
                                testCode = "OXA";
                                ReportFixed = true;
                                RMic = true;
                                RDisk = true;
                                break;
                            case 23: // Penicillin
                                testCode = "PEN";
                                ReportFixed = true;
                                RMic = true;
                                break;
                            case 24: // Piperacillin
                                testCode = "PIP";
                                MRSArelated = true;
                                ExtraPanels = true;
                                break;
                            case 25: // Piperacillin-Tazobactam
                                testCode = "TZP";
                                MRSArelated = true;
                                Monitor = true;
                                ExtraPanels = true;
                                break;
                            case 26: // Quinupristin-Dalfopristin
                                testCode = "QDA";
                                AdjustTo = true;
                                break;
                            case 27: // Rifampicin
                                testCode = "RIF";
                                RDisk = true;
                                RMic = true;
                                break;
                            case 28: // Streptomycin
                                testCode = "STR";
                                RDisk = true;
                                AdjustTo = true;
                                break;
                            case 29: // Teicoplanin
                                testCode = "TEC";
                                AdjustTo = true;
                                break;
                            case 30: // Tetracycline
                                testCode = "TCY";
                                RDisk = true;
                                RMic = true;
                                MRSArelated = true;
                                AdjustTo = true;
                                break;
                            case 31: // Tobramycin
                                testCode = "TOB";
                                MRSArelated = true;
                                Monitor = true;
                                ExtraPanels = true;
                                break;
                            case 32: // Sulfa-trimethoprim
                                testCode = "SXT";
                                MRSArelated = true;
                                Monitor = true;
                                AdjustTo = true;
                                break;
                            case 33: // Vancomycin
                                testCode = "VAN";
                                ReportFixed = true;
                                RDisk = true;
                                RMic = true;
                                AdjustTo = true;
                                break;
                            case 34: // Doripenem
                                testCode = "DOR";
                                break;
                            case 35: // Ceftazidime-avibactam
                                testCode = "CZA";
                                MRSArelated = true;
                                Monitor = true;
                                ExtraPanels = true;
                                break;
                            case 36: // Ceftolozane-tazobactam
                                testCode = "CZT";
                                MRSArelated = true;
                                Monitor = true;
                                ExtraPanels = true;
                                break;
                            case 37: // Cefepime-enmetazobactam
                                testCode = "FDC";
                                MRSArelated = true;
                                Monitor = true;
                                ExtraPanels = true;
                                break;
                            case 38: // Imipenem-relebactam
                                testCode = "IMR";
                                MRSArelated = true;
                                Monitor = true;
                                ExtraPanels = true;
                                break;
                            case 39: // Meropenem-vaborbactam
                                testCode = "MEV";
                                MRSArelated = true;
                                Monitor = true;
                                ExtraPanels = true;
                                break;
                        }

                        // Get potency
                        if (testMethod == Drug.TestCodes.Zone && !string.IsNullOrEmpty(guideline))
                        {
                            potency = "";
                            // Potency is looked up only for disk tests; MIC and Etest entries
                            // keep an empty potency. The code is escaped for the row filter, but
                            // the guideline is inserted as a bracketed column name.
                            abxTable.RowFilter = $"[CALNEVIO_ABX_CODE] = '{testCode.EscapeRowFilterTerm()}' AND [{guideline}] = 1";
                            // Only the first matching row supplies the potency.
                            if (abxTable.Count >= 1)
                            {
                                potency = DatabaseHelper.NullSafeString(abxTable[0]["POTENCY"]);
                            }
                            else if (guideline != "CLSI")
                            {
                                // The fallback to the CLSI column is used only when the lab's
                                // guideline found nothing; if CLSI also has no row, potency stays
                                // empty.
                                abxTable.RowFilter = $"[CALNEVIO_ABX_CODE] = '{testCode.EscapeRowFilterTerm()}' AND [CLSI] = 1"; // If there is no potency for this particular guideline, try CLSI
                                if (abxTable.Count >= 1)
                                {
                                    potency = DatabaseHelper.NullSafeString(abxTable[0]["POTENCY"]);
                                }
                            }
                        }
                        else
                        {
                            potency = "";
                        }

                        // Disk and MIC entries are always added. An Etest
                        // entry is added only for drugs marked ReportFixed (CTX, CRO, CIP, OXA,
                        // PEN, VAN), giving 39 + 39 + 6 = 84 drugs.
                        if (testMethod != Drug.TestCodes.ETest | ReportFixed)
                        {
                            // drugCount is incremented before it is used, so the first stored drug
                            // is at index 1 and slot 0 stays unused.
                            drugCount = drugCount + 1;
                            // A ref local, so the assignments below write straight into the shared
                            // array slot.
                            ref Drug abx = ref Globals.s_labDrugs[drugCount];
                            abx.DrugCode = testCode;
                            abx.DiskPotency = potency;
                            abx.DrugGuideline = guideline;
                            abx.TestMethod = testMethod;
                            bool add = true;
                            // The complete code is built from the four attributes just set, so
                            // they must be assigned before this call.
                            abx.DrugCodeComplete = modConfigurationRoutines.MakeDrugCodeComplete(abx.DrugCode, abx.DrugGuideline, abx.TestMethod, abx.DiskPotency, add);
                            // A value of -1 in row p, column drugCount marks this drug as a member
                            // of panel p; panels a drug is not flagged for stay 0.
                            if (RDisk == true)
                                Globals.s_drugPanels[1, drugCount] = -1; // 1= R disk ; 
                            if (RMic == true)
                                Globals.s_drugPanels[3, drugCount] = -1; // 3= R MIC ; 
                            if (AdjustTo == true)
                                Globals.s_drugPanels[5, drugCount] = -1;
                            // Either flag puts the drug on both panels 6 and 7.
                            if (MRSArelated == true | Monitor == true)
                            {
                                Globals.s_drugPanels[6, drugCount] = -1; // Most of the MRSA detection related drugs are normally drawn on the SDD panel (6) meaning that if one has a plate with 8-10 drugs only, we still don't get to see them. So the easiest fix in EARS-Net is to add them to panel 7 as well (which otherwise only contains a subset of all drugs)
                                Globals.s_drugPanels[7, drugCount] = -1; // This redundancy takes care of this. Obviously, for MIC panels, the list of relevant drugs is already quite long.
                            }
                            if (ExtraPanels == true)
                            {
                                Globals.s_drugPanels[9, drugCount] = -1;
                                Globals.s_drugPanels[10, drugCount] = -1;
                            }
                        }
                    }
                }

                // Trims the drug array to the entries actually made; with 84 drugs it holds 85
                // slots, index 0 unused.
                Array.Resize<Drug>(ref Globals.s_labDrugs, drugCount + 1);

                // Rebuilds the panel matrix with 21 rows and drugCount + 1 columns. Array.Copy
                // treats a 2-D array as one row-major run, so each row is copied from its own
                // offset. With 118 old columns and 85 new ones, each row copies 85 values and
                // drops the unused columns 85 to 117.
                int[,] tempPanels = Globals.s_drugPanels;
                Globals.s_drugPanels = new int[21, drugCount + 1];
                if (tempPanels != null)
                {
                    for (long row = 0L; row <= tempPanels.Length / tempPanels.GetLength(1) - 1; row++)
                        Array.Copy(tempPanels, row * tempPanels.GetLength(1), Globals.s_drugPanels, row * Globals.s_drugPanels.GetLength(1), Math.Min(tempPanels.GetLength(1), Globals.s_drugPanels.GetLength(1)));
                }

                // The same row-by-row trim for the selective panels; UBound of the trimmed drug
                // array equals drugCount, so the width matches the main panel matrix.
                tempPanels = Globals.s_drugPanelsSelective;
                Globals.s_drugPanelsSelective = new int[21, Information.UBound(Globals.s_labDrugs, 1) + 1];
                if (tempPanels != null)
                {
                    for (long row = 0L; row <= tempPanels.Length / tempPanels.GetLength(1) - 1; row++)
                        Array.Copy(tempPanels, row * tempPanels.GetLength(1), Globals.s_drugPanelsSelective, row * Globals.s_drugPanelsSelective.GetLength(1), Math.Min(tempPanels.GetLength(1), Globals.s_drugPanelsSelective.GetLength(1)));
                }

                // Fixes the expert-rule panel array at 21 entries, matching the 21 panel rows
                // above.
                Array.Resize<ExpertAbxSelectivePanels>(ref Globals.s_expertRulesAbxPanels, 21);

                // The profile matrix gets 31 rows and is narrowed to the drug count with the same
                // row-by-row copy.
                tempPanels = Globals.s_profileDrugs;
                Globals.s_profileDrugs = new int[31, drugCount + 1];
                if (tempPanels != null)
                {
                    for (long row = 0L; row <= tempPanels.Length / tempPanels.GetLength(1) - 1; row++)
                        Array.Copy(tempPanels, row * tempPanels.GetLength(1), Globals.s_profileDrugs, row * Globals.s_profileDrugs.GetLength(1), Math.Min(tempPanels.GetLength(1), Globals.s_profileDrugs.GetLength(1)));
                }

                // Cefoxitin breakpoints to use

                if (!UpdateEarssLab || UpdateVersion != "2001")
                {
                    using (GuidelineSelection fGuidelineSelection = new GuidelineSelection())
                    {
                        string sFormCall1 = "CEFOXITIN";
                        fGuidelineSelection.LoadForm(ref sFormCall1);
                        ShowModalChild(parentForm_, fGuidelineSelection, false, FormStartPosition.CenterParent);
                        // An empty answer aborts the operation, while "NOT TESTED" skips the
                        // breakpoint without aborting.
                        fGuidelineSelection.RetrieveFormOptions(ref cefoxitinMethod); //Guideline used
                    }

                    if (!string.IsNullOrEmpty(cefoxitinMethod))
                    {
                        if (cefoxitinMethod != "NOT TESTED")
                        {
                            Drug breakpointTarget = new Drug();
                            breakpointTarget.DrugCode = "FOX";
                            breakpointTarget.DrugGuideline = guideline;
                            breakpointTarget.TestMethod = Drug.TestCodes.Zone;
                            // The cefoxitin breakpoint always targets a disk FOX entry under the
                            // lab's guideline, with the potency chosen here. In each pair,
                            // LowSpecial is one above HighSpecial; for example, MH30 gives 20 and
                            // 19.
                            switch (cefoxitinMethod ?? "")
                            {
                                case "ISO10":
                                    {
                                        breakpointTarget.DiskPotency = "10ug";
                                        low_oxa_a = 18;
                                        high_oxa_a = 17;
                                        break;
                                    }

                                case "MH10":
                                    {
                                        breakpointTarget.DiskPotency = "10ug";
                                        low_oxa_a = 15;
                                        high_oxa_a = 14;
                                        break;
                                    }

                                case "MH30":
                                    {
                                        breakpointTarget.DiskPotency = "30ug";
                                        low_oxa_a = 20;
                                        high_oxa_a = 19;
                                        break;
                                    }
                            }

                            bool add = true;
                            // This complete code is used both to find an existing lab drug and to
                            // match an existing species breakpoint, so it must be built the same
                            // way as for the generated drugs.
                            breakpointTarget.DrugCodeComplete = modConfigurationRoutines.MakeDrugCodeComplete(breakpointTarget.DrugCode, breakpointTarget.DrugGuideline, breakpointTarget.TestMethod, breakpointTarget.DiskPotency, add);
                            // A result of 0 means no lab drug has this complete code. This happens
                            // when the disk FOX entry built earlier has a different potency from
                            // the one chosen here.
                            targetOXArow_a = modAnalysisRoutines.GetAntibioticNumber(ref breakpointTarget.DrugCodeComplete);
                            // The new FOX disk entry is appended at the end. Drug, panel and
                            // selective-panel arrays are each grown by one column and existing
                            // rows are copied across. The entry then gets the target's attributes
                            // and becomes the breakpoint's drug number.
                            if (targetOXArow_a == 0)
                            {
                                // Grows the drug array by one slot; the UBound taken just after
                                // this is the new last index.
                                Array.Resize(ref Globals.s_labDrugs, Information.UBound(Globals.s_labDrugs, 1) + 1 + 1);
                                Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)].Initialize();
                                int[,] tempDrugPanels = Globals.s_drugPanels;
                                // Here the panel rows come from s_numPanels + 1 rather than the
                                // fixed 21 used in the trim above.
                                Globals.s_drugPanels = new int[Globals.s_numPanels + 1, Information.UBound(Globals.s_labDrugs, 1) + 1];
                                if (tempDrugPanels != null)
                                {
                                    for (long row = 0L; row <= tempDrugPanels.Length / tempDrugPanels.GetLength(1) - 1; row++)
                                        Array.Copy(tempDrugPanels, row * tempDrugPanels.GetLength(1), Globals.s_drugPanels, row * Globals.s_drugPanels.GetLength(1), Math.Min(tempDrugPanels.GetLength(1), Globals.s_drugPanels.GetLength(1)));
                                }
                                int[,] tempSelectivePanels = Globals.s_drugPanelsSelective;
                                Globals.s_drugPanelsSelective = new int[Globals.s_numPanels + 1, Information.UBound(Globals.s_labDrugs, 1) + 1];
                                if (tempSelectivePanels != null)
                                {
                                    for (long row = 0L; row <= tempSelectivePanels.Length / tempSelectivePanels.GetLength(1) - 1; row++)
                                        Array.Copy(tempSelectivePanels, row * tempSelectivePanels.GetLength(1), Globals.s_drugPanelsSelective, row * Globals.s_drugPanelsSelective.GetLength(1), Math.Min(tempSelectivePanels.GetLength(1), Globals.s_drugPanelsSelective.GetLength(1)));
                                }
                                Array.Resize(ref Globals.s_expertRulesAbxPanels, Globals.s_numPanels + 1);
                                ref Drug drugTarget_a = ref Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)];
                                drugTarget_a.DrugCode = breakpointTarget.DrugCode;
                                drugTarget_a.DiskPotency = breakpointTarget.DiskPotency;
                                drugTarget_a.DrugGuideline = breakpointTarget.DrugGuideline;
                                drugTarget_a.TestMethod = breakpointTarget.TestMethod;
                                drugTarget_a.DrugCodeComplete = breakpointTarget.DrugCodeComplete;
                                targetOXArow_a = Information.UBound(Globals.s_labDrugs, 1);
                                // Reloads drug information for the whole array so that the
                                // appended entry is filled in like the generated ones.
                                modConfigurationRoutines.GetDrugInformation(ref Globals.s_labDrugs);
                            }
                            else
                            {
                                // Looks for a breakpoint that already exists for this drug code
                                // and organism "sau"; only the first match is updated.
                                for (int bpIndex = 1, loopToBp = Information.UBound(Globals.s_configFileSpeciesSpecificBreakpoints, 1); bpIndex <= loopToBp; bpIndex++)
                                {
                                    ref SpecialBreakpoint specialBp = ref Globals.s_configFileSpeciesSpecificBreakpoints[bpIndex];
                                    if ((specialBp.DrugCodeComplete ?? "") == (breakpointTarget.DrugCodeComplete ?? "") && specialBp.OrganismCode == "sau")
                                    {
                                        specialBp.LowSpecial = low_oxa_a;
                                        specialBp.HighSpecial = high_oxa_a;
                                        OXA_SADI_update = true;
                                        break;
                                    }
                                }
                            }

                            // Reached both after appending a new drug and when no matching
                            // breakpoint exists. Either way one new "sau" breakpoint row is
                            // appended, pointing at targetOXArow_a.
                            if (!OXA_SADI_update)
                            {
                                // Grows the breakpoint array by one, so the UBound read next is
                                // the slot to fill.
                                Array.Resize(ref Globals.s_configFileSpeciesSpecificBreakpoints, Information.UBound(Globals.s_configFileSpeciesSpecificBreakpoints, 1) + 1 + 1);
                                ref SpecialBreakpoint specialBp_a = ref Globals.s_configFileSpeciesSpecificBreakpoints[Information.UBound(Globals.s_configFileSpeciesSpecificBreakpoints, 1)];
                                specialBp_a.OrganismCode = "sau";
                                specialBp_a.DrugNumber = targetOXArow_a;
                                specialBp_a.DrugCodeComplete = breakpointTarget.DrugCodeComplete;
                                specialBp_a.LowSpecial = low_oxa_a;
                                specialBp_a.HighSpecial = high_oxa_a;
                            }
                        }
                    }
                    else
                    {
                        AbortOp = true;
                    }
                }

                // Runs for all drugs, including any appended cefoxitin entry, before the defaults
                // below read drug 1.
                modConfigurationRoutines.GetDrugInformation(ref Globals.s_labDrugs);

                if (Information.UBound(Globals.s_labDrugs, 1) >= 1)
                {
                    // The lab's default guideline and test method are taken from drug 1, which is
                    // the first disk entry because of the loop order above. If no drugs exist, the
                    // default falls back to CLSI.
                    Globals.Laboratory.BreakpointReference = Globals.s_labDrugs[1].DrugGuideline;
                    Globals.Laboratory.DefaultTestMethod = (int)Globals.s_labDrugs[1].TestMethod;
                }
                else
                {
                    Globals.Laboratory.BreakpointReference = "CLSI";
                }

                // The wait cursor is shown only while the breakpoints are recalculated.
                parentForm_.Cursor = Cursors.WaitCursor;
                modConfigurationRoutines.UpdateBreakpoints();
                parentForm_.Cursor = Cursors.Arrow;
                // Profile names are set even when the run is being aborted.
                modConfigurationRoutines.SetProfileNames();
                // On abort the drugs, panels and breakpoints built above stay in Globals, but the
                // saved identity is not restored and no fields or departments are added.
                if (AbortOp)
                {
                    return false;
                }
                // Writes back the values captured at entry.
                Globals.Laboratory.CountryCode = currentCountryCode;
                Globals.Laboratory.LaboratoryCode = currentLaboratoryCode;
                Globals.Laboratory.LaboratoryName = currentLaboratoryName;
            }

            string labModule;
            labModule = DataFieldModules.EARS_Net_CAESAR;
            // When the module fields cannot be read, no fields are merged and the method goes on
            // to departments.
            if (modDatabaseTools.ReadModuleFields(Globals.s_dataFieldsTable, labModule, ref micDataFields, false))
            {
                // Each module field is checked against every lab field; a match by exact name
                // ignores case.
                for (int mic = 1, loopTo1 = Information.UBound(micDataFields, 1); mic <= loopTo1; mic++)
                {
                    FieldPresent = false;
                    ref DataField micField = ref micDataFields[mic];
                    for (int lab = 1, loopTo2 = Information.UBound(Globals.s_labDataFields, 1); lab <= loopTo2; lab++)
                    {
                        if (Strings.StrComp(micField.dbName, Globals.s_labDataFields[lab].dbName, CompareMethod.Text) == 0)
                        {
                            FieldPresent = true;
                            break;
                        }
                        else
                        {
                            bool labDataFieldsLoopEnd = false;
                            string micDbName = micField.dbName ?? "";
                            // Besides an exact name match, the module's MecA PCR field is treated
                            // as present when the lab has EARSS_MECA, and PBP2A_AGGL when it has
                            // EARSS_PBP2. The alias is checked only in that direction.
                            if (micDbName == CommonFields.Microbiology.MecA_PCR)
                            {
                                if (Globals.s_labDataFields[lab].dbName == "EARSS_MECA")
                                {
                                    FieldPresent = true;
                                    labDataFieldsLoopEnd = true;
                                }
                            }
                            else if (micDbName == "PBP2A_AGGL")
                            {
                                if (Globals.s_labDataFields[lab].dbName == "EARSS_PBP2")
                                {
                                    FieldPresent = true;
                                    labDataFieldsLoopEnd = true;
                                }
                            }
                            if (labDataFieldsLoopEnd)
                            {
                                break;
                            }
                        }
                    }

                    // A missing field is inserted right after the last non-antibiotic field, ahead
                    // of the antibiotic fields. For example, with 10 such fields and 20 in total,
                    // the count becomes 11, the array grows to 21, entries 11 to 20 shift to 12 to
                    // 21, and slot 11 receives the new field.
                    if (!FieldPresent)
                    {
                        Globals.s_numLabDataFieldsWithoutAbx++;
                        Array.Resize(ref Globals.s_labDataFields, Information.UBound(Globals.s_labDataFields, 1) + 1 + 1);
                        // Shifts from the end downward so that no entry is overwritten before it
                        // has been moved.
                        for (int la = Information.UBound(Globals.s_labDataFields, 1), loopTo3 = Globals.s_numLabDataFieldsWithoutAbx + 1; la >= loopTo3; la -= 1)
                            Globals.s_labDataFields[la] = Globals.s_labDataFields[la - 1];
                        Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx] = emptyField;
                        // Fills the cleared slot at the new count from the module field's
                        // definition, passing each attribute by reference.
                        modDatabaseTools.DefineDataField(ref Globals.s_numLabDataFieldsWithoutAbx, ref Globals.s_labDataFields, ref micField.dbName, ref micField.dbLength, ref micField.dbType, ref micField.Description, ref micField.Category, ref micField.CodeList.DictListType, ref micField.CodeList.DictFilePath, ref micField.CodeList.DictFileName, ref micField.CodeList.DictFieldNameCalnevioCode, ref micField.CodeList.DictFieldNameDescription, ref micField.Human, ref micField.Animal, ref micField.Food, ref micField.Environment, ref micField.IsolateListing);
                    }
                }
            }

            // With UpdateVersion set to "2010" on update, the department list is built only when a
            // new lab is created.
            if (!UpdateEarssLab || UpdateVersion == "2001")
            {
                // Entries are filled by index, so the case number sets each department's position,
                // with "xxx" for Unknown last at 12.
                EARS_departments = new CodeText[13]; // 1 to 12 (12 = "Unknown")
                for (int i = 1, loopTo4 = Information.UBound(EARS_departments, 1); i <= loopTo4; i++)
                {
                    ref var dept = ref EARS_departments[i];
                    switch (i)
                    {
                        case 1: // *** Surgery
                            {
                                dept.Code = "sur";
                                dept.Text = "Surgery";
                                break;
                            }

                        case 2: // *** Internal medicine
                            {
                                dept.Code = "med";
                                dept.Text = "Internal medicine";
                                break;
                            }

                        case 3: // *** Infectious diseases
                            {
                                dept.Code = "inf";
                                dept.Text = "Infectious diseases";
                                break;
                            }

                        case 4: // *** Obstetrics/Gynecology
                            {
                                dept.Code = "obg";
                                dept.Text = "Obstetrics/Gynecology";
                                break;
                            }

                        case 5: // *** Intensive care unit
                            {
                                dept.Code = "icu";
                                dept.Text = "Intensive care unit";
                                break;
                            }

                        case 6: // *** Emergency
                            {
                                dept.Code = "eme";
                                dept.Text = "Emergency";
                                break;
                            }

                        case 7: // *** Urology
                            {
                                dept.Code = "uro";
                                dept.Text = "Urology";
                                break;
                            }

                        case 8: // *** Hematology/Oncology
                            {
                                dept.Code = "hao";
                                dept.Text = "Haematology/Oncology";
                                break;
                            }

                        case 9: // *** Pediatrics/Neonatal (Standard)
                            {
                                dept.Code = "pdn";
                                dept.Text = "Pediatric/Neonatal";
                                break;
                            }

                        case 10: // *** Pediatrics/Intensive care neonatal
                            {
                                dept.Code = "pni";
                                dept.Text = "Pediatric/Neonatal ICU";
                                break;
                            }

                        case 11:
                            {
                                dept.Code = "oth";
                                dept.Text = "Other";
                                break;
                            }// *** Other

                        case 12: // *** Unknown (still mandatory to fill the EARS database)
                            {
                                dept.Code = "xxx";
                                dept.Text = "Unknown";
                                break;
                            }
                    }
                    // The display text is copied from the plain text for every department.
                    dept.TextDisplay = dept.Text;
                }
            }

            // A new lab has its department list replaced outright by the twelve entries.
            if (UpdateEarssLab is false)
            {
                // Add all EARS-Net departments
                Globals.s_departments = new CodeText[13];
                for (int deptIndex = 1, loopTo5 = Information.UBound(EARS_departments, 1); deptIndex <= loopTo5; deptIndex++)
                {
                    Globals.s_departments[deptIndex] = EARS_departments[deptIndex];
                }
            }
            else if (UpdateVersion == "2001")
            {
                // Only reached when UpdateVersion equals "2001"; each EARS-Net code that is
                // missing is appended, comparing codes exactly with null treated as empty.
                for (int deptIndex = 1, loopTo6 = Information.UBound(EARS_departments, 1); deptIndex <= loopTo6; deptIndex++)
                {
                    departmentFound = false;
                    for (int i = 1, loopTo7 = Information.UBound(Globals.s_departments, 1); i <= loopTo7; i++)
                    {
                        // Add department if does not exist
                        if ((Globals.s_departments[i].Code ?? "") == (EARS_departments[deptIndex].Code ?? ""))
                        {
                            departmentFound = true;
                            break;
                        }
                    }
                    if (departmentFound == false)
                    {
                        // Grows the department array by one and writes the missing entry into the
                        // new last slot.
                        Array.Resize(ref Globals.s_departments, Information.UBound(Globals.s_departments, 1) + 1 + 1);
                        Globals.s_departments[Information.UBound(Globals.s_departments, 1)] = EARS_departments[deptIndex];
                    }
                }
            }

            // Reached after a confirmed update or after a new lab that was not aborted.
            return true;
        }
    }
}
