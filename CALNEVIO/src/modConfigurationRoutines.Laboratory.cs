/*
 * Resets, fills and rewrites the laboratory configuration kept in shared `Globals` state. Nearly
 * every array here is 1-based: slot 0 is left spare and `Information.UBound` gives the count of
 * real entries, so an array of length 1 means "empty". `InitializeLaboratory` restores default
 * settings and empty arrays. `UpdateLabEUCAST` reads a configuration file into those globals,
 * retargets or appends drugs, widens the parallel panel and profile arrays to match, and saves
 * only if the user agrees. `SetGlobalVariablesWithLanguage` rebuilds every language-dependent name
 * after a culture change. `InitializeLaboratory` writes into `s_profileNames` but never allocates
 * it, so `SetProfileNames` must run first.
 */
using System;
using System.Collections;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using TorroTec;

using AMRIE.Library;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Resources = TorroTec.TorroTec_Resources.Resources;
using Application = System.Windows.Forms.Application;
using FormStartPosition = System.Windows.Forms.FormStartPosition;
using MessageBox = System.Windows.Forms.MessageBox;
using MessageBoxButtons = System.Windows.Forms.MessageBoxButtons;
using Settings = CALNEVIO.Properties.Settings;
using StringComparison = System.StringComparison;
using DictionaryEntry = TorroTec.DictionaryInfoEntry;
namespace CALNEVIO
{
    internal static partial class modConfigurationRoutines
    {
        /// <summary>
        /// Returns the lab code and passes the country code back through `outputCountryCode`, both
        /// read from `Globals.Laboratory.ConfigurationFile` and not from `configFileType`.
        /// `countryName` changes only when `CountryList` holds an entry whose code matches.
        /// </summary>
        private static string GetCountryAndLabCodesFromConfigFileName(string configFileType, ref string outputCountryCode, ref string countryName)
        {
            string functionReturnValue = null;
            // `Strings.InStr` is 1-based and returns 0 when no "." exists, so a missing dot fails
            // the check below just as a short name does.
            int intPoint = Strings.InStr(Globals.Laboratory.ConfigurationFile, ".", CompareMethod.Binary);
            string countryCode = string.Empty;
            string labCode = string.Empty;
            // A dot at position 6 or later leaves at least two characters from position 4 onward
            // for the country code. Any shorter name, or a name with no dot, returns empty codes
            // for both.
            if (intPoint >= 6)
            {
                // Worked example: for "ABCDEF.GHI" the dot is at 7, so Mid(s,4,3) is "DEF" and the
                // result is "DEF". For "ABCDE.X", Mid gives "DE", padding makes "DE ", and the
                // trailing space stays in the code.
                countryCode = Strings.Left(Strings.Mid(Globals.Laboratory.ConfigurationFile, 4, intPoint - 4) + Strings.Space(3), 3).NullSafeUpperInvariant();
                // For "DOS" files, the code taken from the file name is discarded.
                // `OldUpdateCountryCode` supplies it instead and may also rewrite the laboratory's
                // own country code and name through the refs.
                if (configFileType == "DOS")
                {
                    { string var_ref = Globals.Laboratory.CountryCode;
                        // Properties cannot be passed by ref, so the values are copied into
                        // locals, passed in, and written back afterwards.
                        string refparam = Globals.Laboratory.CountryName;
                        countryCode = modLang.OldUpdateCountryCode(ref var_ref, ref refparam);
                        Globals.Laboratory.CountryCode = var_ref;
                        Globals.Laboratory.CountryName = refparam; }
                }
                // Everything after the first dot, uppercased. In "ABCDEF.GHI" this is "GHI", and
                // it may itself contain further dots.
                labCode = Strings.Mid(Globals.Laboratory.ConfigurationFile, intPoint + 1).NullSafeUpperInvariant();
            }
            functionReturnValue = labCode;
            outputCountryCode = countryCode;
            // Null on either side is treated as empty. An empty country code can therefore match a
            // list entry whose code is null or empty.
            var prContryIntem = CountryList.FirstOrDefault(c => (c.Item2 ?? "") == (countryCode ?? ""));
            if (prContryIntem != null)
                countryName = prContryIntem.Item1;
            return functionReturnValue;
        }

        /// <summary>
        /// Rebuilds `s_expertRulesAlertCombined` as the user-defined rules followed by the
        /// predefined rules, both taken from their 1-based arrays.
        /// </summary>
        public static void ResetExpertRulesCombined()
        {
            // The upper bound is the sum of the two counts. With 2 user rules and 3 predefined
            // rules the length is 6: user rules go to slots 1–2 and predefined rules to slots 3–5.
            Globals.s_expertRulesAlertCombined = new ExpertRule[Information.UBound(Globals.s_expertRulesUserDefined, 1) + Information.UBound(Globals.s_expertRulesPreDefined, 1) + 1];
            // Both source lists are empty, so only the spare slot 0 exists; it is initialized and
            // no copying is needed.
            if (Information.UBound(Globals.s_expertRulesAlertCombined, 1) == 0)
            {
                Globals.s_expertRulesAlertCombined[0].Initialize();
                return;
            }

            int i;
            var loopTo = Information.UBound(Globals.s_expertRulesUserDefined, 1);
            for (i = 1; i <= loopTo; i++)
                Globals.s_expertRulesAlertCombined[i] = Globals.s_expertRulesUserDefined[i];
            var loopTo1 = Information.UBound(Globals.s_expertRulesPreDefined, 1);
            // Predefined rules are placed after the last user rule. With 2 user rules, predefined
            // rule 1 lands in slot 3.
            for (i = 1; i <= loopTo1; i++)
                Globals.s_expertRulesAlertCombined[Information.UBound(Globals.s_expertRulesUserDefined, 1) + i] = Globals.s_expertRulesPreDefined[i];
        }

        /// <summary>
        /// Checks the codes of every non-antibiotic lab data field against the configuration file,
        /// one field at a time, through `RetrieveUserCodes`.
        /// </summary>
        private static void ReadValidCodes(ref string configFilePath, ref string configFileName)
        {
            var configLines = new DictionaryEntry[1];

            // Static list for all data fields without user-defined antibiotics
            var loopTo = Globals.s_numLabDataFieldsWithoutAbx;
            // Only fields 1 to `s_numLabDataFieldsWithoutAbx` are visited. The loop index is
            // passed by ref, so the callee can move the loop position.
            for (int i = 1; i <= loopTo; i++)
            {
                // Both flags start false again for each field. `configLines`, however, is one
                // buffer shared by every call.
                bool convertFromOldFormat = false;
                bool encryptionSettingsAvailable = false;

                // Validate codes
                RetrieveUserCodes(ref i, ref Globals.s_labDataFields, ref configFilePath, ref configFileName, ref configLines, ref convertFromOldFormat, ref encryptionSettingsAvailable);
            }
        }

        /// <summary>
        /// Asks the user if they want to update the lab configuration to EUCAST.
        /// Updates the configuration.
        /// </summary>
        public static bool UpdateLabEUCAST(ref string TheConfigFilePath, ref string TheConfigFileName)
        {
            // Updates configuration according to EUCAST recommendations
            bool resultSuccess = false;
            // Asks for consent and then loads the given configuration. Non-EUCAST disk-diffusion
            // and Etest drugs are switched to EUCAST, and an added drug is proposed where EUCAST
            // recommends a different disk potency. Breakpoints are then refreshed, and the file is
            // saved only after a second confirmation.
            string strMessage;
            string proposedDrugCodeComplete, drugCode, drugPot, strProposedDrugNameComplete, drugNameComplete;
            string[] arrAmendments = null;
            string[] arrAmendmentsNames = null;
            // Holds indexes into `s_labDrugs` for disk tests whose potency EUCAST does not list.
            // Slot 0 is spare, so a non-zero `UBound` means at least one was found.
            int[] numDPIgnored = null;
            bool blnAmendmentUnique;
            string strDrugsChanged = string.Empty;
            string strAmendments;
            string strDPIgnored = string.Empty;
            bool unchanged = true;
            // Message lines are separated by "\r" only, which is how the text is built for the
            // message box.
            strMessage = Resources.ThisRoutineWillUpdateYourAntibioticConfigurationAccordingToEucastMethodsAndBreakpoints + "\r\r";
            strMessage += Resources.PleaseBackupYourCurrentLaboratoryConfigurationBeforeProceeding + "\r";
            strMessage += Resources.LaboratoryConfiguration + ":  " + Globals.s_applicationConfigPath + TheConfigFileName + "\r\r";
            strMessage += Resources.DoYouWantToUpdateTheAntibiotics + "\r";
            if (MessageBox.Show(strMessage, Resources.UpdateLaboratoryToEucast, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                // `ReadConfigurationFile` takes no path, so the folder and file name must be
                // placed in the globals before it runs. Both stay changed after this method
                // returns.
                String pathFolder = TheConfigFilePath;
                string fileName = TheConfigFileName;
                Globals.s_applicationConfigPath = pathFolder;
                Globals.Laboratory.ConfigurationFile = fileName;
                ReadConfigurationFile(false, false);
                // Each list starts with only the spare slot 0; entries are appended from index 1
                // onward.
                Array.Resize(ref arrAmendments, 1);
                Array.Resize(ref arrAmendmentsNames, 1);
                Array.Resize(ref numDPIgnored, 1);
                // A single view over the antibiotics table is reused: each lookup below replaces
                // its `RowFilter` and reads `Count` and row 0 from the result.
                DataView dSubset = new DataView(Globals.s_antibioticsTable);
                {
                    var withBlock = dSubset;
                    var loopTo = Information.UBound(Globals.s_labDrugs, 1);
                    for (int i = 1; i <= loopTo; i++)
                    {
                        // Drugs already on EUCAST are skipped, and any test method other than the
                        // three handled below is left untouched.
                        if (Globals.s_labDrugs[i].DrugGuideline != "EUCAST")
                        {
                            switch (Globals.s_labDrugs[i].TestMethod)
                            {
                                case TorroTec.Drug.TestCodes.DiskDiffusion:
                                    {
                                        drugCode = Globals.s_labDrugs[i].DrugCode;
                                        drugPot = Globals.s_labDrugs[i].DiskPotency;
                                        // check to make sure the drug is EUCAST valid
                                        withBlock.RowFilter = $"[CALNEVIO_ABX_CODE] = '{drugCode.EscapeRowFilterTerm()}' AND [POTENCY] = '{drugPot.EscapeRowFilterTerm()}'";
                                        bool matching = withBlock.Count > 0;
                                        // If the code and potency pair is not in the antibiotics
                                        // table at all, the drug is left unchanged and nothing is
                                        // reported for it.
                                        if (matching)
                                        {
                                            if (withBlock[0]["EUCAST"].NullSafeBool())
                                            {

                                                // A drug is switched only when the EUCAST version of
                                                // its complete code is not already used by another
                                                // drug. Otherwise two lab drugs would share one
                                                // complete code.
                                                proposedDrugCodeComplete = MakeDrugCodeComplete(Globals.s_labDrugs[i].DrugCode, "EUCAST", Globals.s_labDrugs[i].TestMethod, Globals.s_labDrugs[i].DiskPotency, true);
                                                // `Skip(1)` leaves out the spare slot 0. The drug
                                                // being checked still carries its old guideline, so
                                                // it does not match itself.
                                                bool duplicate = Globals.s_labDrugs.Skip(1).Any(d => (d.DrugCodeComplete ?? "") == (proposedDrugCodeComplete ?? ""));
                                                // `continue` here leaves the switch and moves on to
                                                // the next drug in the `for` loop.
                                                if (duplicate) continue;
                                                Globals.s_labDrugs[i].DrugGuideline = "EUCAST";
                                                Globals.s_labDrugs[i].DrugCodeComplete = MakeDrugCodeComplete(Globals.s_labDrugs[i].DrugCode, Globals.s_labDrugs[i].DrugGuideline, Globals.s_labDrugs[i].TestMethod, Globals.s_labDrugs[i].DiskPotency, true);
                                            }
                                            else
                                            {
                                                // This potency is not EUCAST-approved, so the code
                                                // looks for any approved potency of the same
                                                // antibiotic. The first matching row decides which
                                                // potency is proposed.
                                                withBlock.RowFilter = $"[CALNEVIO_ABX_CODE] ='{drugCode.EscapeRowFilterTerm()}' AND [EUCAST] = 1";
                                                if (withBlock.Count > 0)
                                                {
                                                    // The drug index is recorded as soon as an approved
                                                    // alternative exists, even if the proposed drug is
                                                    // later rejected as a duplicate. The existing drug
                                                    // itself is never retargeted.
                                                    Array.Resize(ref numDPIgnored, Information.UBound(numDPIgnored, 1) + 1 + 1);
                                                    numDPIgnored[Information.UBound(numDPIgnored, 1)] = i;
                                                    drugNameComplete = withBlock[0]["ANTIBIOTIC"].NullSafeString();
                                                    // `drugPot` now holds the EUCAST potency, not the
                                                    // lab's potency, so both the proposed code and the
                                                    // proposed name use it.
                                                    drugPot = withBlock[0]["POTENCY"].NullSafeString();
                                                    proposedDrugCodeComplete = MakeDrugCodeComplete(Globals.s_labDrugs[i].DrugCode, "EUCAST", Globals.s_labDrugs[i].TestMethod, drugPot, true);
                                                    // `MakeDrugNameComplete` takes every argument by
                                                    // ref, so the guideline must be held in a local
                                                    // variable rather than passed as a literal.
                                                    string eucastGuideline = "EUCAST";
                                                    strProposedDrugNameComplete = MakeDrugNameComplete(ref Globals.s_labDrugs[i].DrugName, ref eucastGuideline, ref Globals.s_labDrugs[i].TestMethod, ref drugPot);
                                                    // A proposal is kept only if no current drug has
                                                    // that complete code and no earlier proposal in this
                                                    // run does. Two lab drugs with the same antibiotic
                                                    // therefore yield one addition.
                                                    blnAmendmentUnique = true;
                                                    var loopTo1 = Information.UBound(Globals.s_labDrugs, 1);
                                                    for (int ii = 1; ii <= loopTo1; ii++)
                                                    {
                                                        if ((Globals.s_labDrugs[ii].DrugCodeComplete ?? "") == (proposedDrugCodeComplete ?? ""))
                                                        {
                                                            blnAmendmentUnique = false;
                                                            break;
                                                        }
                                                    }

                                                    if (blnAmendmentUnique)
                                                    {
                                                        var loopTo2 = Information.UBound(arrAmendments, 1);
                                                        for (int ii = 1; ii <= loopTo2; ii++)
                                                        {
                                                            if ((arrAmendments[ii] ?? "") == (proposedDrugCodeComplete ?? ""))
                                                            {
                                                                blnAmendmentUnique = false;
                                                                break;
                                                            }
                                                        }
                                                    }

                                                    if (blnAmendmentUnique)
                                                    {
                                                        // `arrAmendments` and `arrAmendmentsNames` grow
                                                        // together, so index i in one always matches index i
                                                        // in the other.
                                                        Array.Resize(ref arrAmendments, Information.UBound(arrAmendments, 1) + 1 + 1);
                                                        Array.Resize(ref arrAmendmentsNames, Information.UBound(arrAmendmentsNames, 1) + 1 + 1);
                                                        arrAmendments[Information.UBound(arrAmendments, 1)] = proposedDrugCodeComplete;
                                                        arrAmendmentsNames[Information.UBound(arrAmendmentsNames, 1)] = strProposedDrugNameComplete;
                                                    }
                                                }
                                            }
                                        }

                                        break;
                                    }
                                case TorroTec.Drug.TestCodes.ETest:
                                    {
                                        {
                                            // Etest drugs keep their current potency. Only the
                                            // guideline changes, and only if the resulting
                                            // complete code is not already taken.
                                            var currentDrugCode = Globals.s_labDrugs[i].DrugCode;
                                            var drugTestCode = Globals.s_labDrugs[i].TestMethod;
                                            var diskPotency = Globals.s_labDrugs[i].DiskPotency;
                                            string NMITcode = "EUCAST";
                                            bool CLSIdet = true;
                                            var proposedNMITcode = MakeDrugCodeComplete(currentDrugCode, NMITcode, drugTestCode, diskPotency, CLSIdet);

                                            if (!Globals.s_labDrugs.Skip(1).Any(d => (d.DrugCodeComplete ?? "") == (proposedNMITcode ?? "")))
                                            {
                                                Globals.s_labDrugs[i].DrugGuideline = "EUCAST";
                                                Globals.s_labDrugs[i].DrugCodeComplete = MakeDrugCodeComplete(Globals.s_labDrugs[i].DrugCode, Globals.s_labDrugs[i].DrugGuideline, Globals.s_labDrugs[i].TestMethod, Globals.s_labDrugs[i].DiskPotency, true);
                                            }
                                        }
                                        break;
                                    }
                            }
                        }
                    }
                }

                strDPIgnored = string.Empty;
                // The first message lists the full names of the drugs with unrecommended
                // potencies. Their breakpoints are left as they are.
                if (Information.UBound(numDPIgnored, 1) > 0)
                {
                    strDPIgnored = Resources.EucastDoesNotRecommendTheUseOfTheFollowingDiskPotencies + "\r";
                    strDPIgnored += Resources.CALNEVIOWillNotChangeTheBreakpointsForTheseAntibiotics + "\r\r";
                    var loopTo3 = Information.UBound(numDPIgnored, 1);
                    for (int i = 1; i <= loopTo3; i++)
                        strDPIgnored += Globals.s_labDrugs[numDPIgnored[i]].DrugNameComplete + "\r";
                    strDPIgnored += "\r\r";
                }

                strAmendments = string.Empty;
                if (Information.UBound(arrAmendments, 1) > 0)
                {
                    strAmendments = Resources.EucastRecommendsTheDiskPotenciesIndicatedBelow + "  ";
                    strAmendments += Resources.TheseAntibioticsWillBeAddedToYourAntibioticList + "\r\r";
                    var loopTo4 = Information.UBound(arrAmendments, 1);
                    // Each proposal becomes a new drug at the end of `s_labDrugs`, and the panel,
                    // selective-panel and profile tables gain a matching column.
                    for (int i = 1; i <= loopTo4; i++)
                    {
                        // Update main lab drug array
                        Array.Resize(ref Globals.s_labDrugs, Information.UBound(Globals.s_labDrugs, 1) + 1 + 1);
                        // The new drug starts from initialized defaults and receives only its
                        // complete code below. Its guideline, test method and potency are not
                        // filled in here.
                        Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)].Initialize();

                        // Create new panel array with one drug and resize it to match the drug array
                        var previousPanels = Globals.s_drugPanels;
                        // Panel tables are rectangular, with one row per panel (0–20) and one
                        // column per drug slot. They are rebuilt one column wider so that drug
                        // indexes remain valid as column indexes.
                        Globals.s_drugPanels = new int[21, Information.UBound(Globals.s_labDrugs, 1) + 1];
                        // `Array.Copy` treats a rectangular array as a flat row-major sequence, so
                        // each row is copied with its own offsets. Example: going from 4 to 5
                        // columns, row 2 starts at 8 in the old array and at 10 in the new one,
                        // and its 4 cells are copied over. The new last column stays 0.
                        if (previousPanels != null)
                            for (int row = 0, loopTo5 = previousPanels.Length / previousPanels.GetLength(1) - 1; row <= loopTo5; row++)
                                Array.Copy(previousPanels, row * previousPanels.GetLength(1), Globals.s_drugPanels, row * Globals.s_drugPanels.GetLength(1), Math.Min(previousPanels.GetLength(1), Globals.s_drugPanels.GetLength(1)));
                        var prevSelPanels = Globals.s_drugPanelsSelective;
                        Globals.s_drugPanelsSelective = new int[21, Information.UBound(Globals.s_labDrugs, 1) + 1];
                        if (prevSelPanels != null)
                            for (int row = 0, loopTo6 = prevSelPanels.Length / prevSelPanels.GetLength(1) - 1; row <= loopTo6; row++)
                                Array.Copy(prevSelPanels, row * prevSelPanels.GetLength(1), Globals.s_drugPanelsSelective, row * Globals.s_drugPanelsSelective.GetLength(1), Math.Min(prevSelPanels.GetLength(1), Globals.s_drugPanelsSelective.GetLength(1)));

                        // Create new profile array with one drug and resize it to match the drug array
                        var prevAbx = Globals.s_profileDrugs;
                        // Profile tables use the same layout with 31 rows, one for each profile
                        // slot 0–30, and are widened the same way.
                        Globals.s_profileDrugs = new int[31, Information.UBound(Globals.s_labDrugs, 1) + 1];
                        if (prevAbx != null)
                            for (int row = 0, loopTo7 = prevAbx.Length / prevAbx.GetLength(1) - 1; row <= loopTo7; row++)
                                Array.Copy(prevAbx, row * prevAbx.GetLength(1), Globals.s_profileDrugs, row * Globals.s_profileDrugs.GetLength(1), Math.Min(prevAbx.GetLength(1), Globals.s_profileDrugs.GetLength(1)));

                        // Update main lab drug array
                        Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)].DrugCodeComplete = arrAmendments[i];
                        strAmendments += arrAmendmentsNames[i] + "\r";
                    }

                    strAmendments += "\r\r";
                }

                // Breakpoints are refreshed only after the drug list is final, so the added drugs
                // are included.
                UpdateBreakpoints();
                strMessage = strDPIgnored + strAmendments + Resources.DoYouWantToSaveTheChanges;
                // Answering No skips only the file write. Retargeted and added drugs, and the
                // global path and file name, remain in memory.
                if (MessageBox.Show(strMessage, Resources.UpdateLaboratoryToEucast, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    SaveConfigurationFile(false);
                    if (AskReviewConfiguration())
                    {
                        // `FirstOrDefault` gives null when the main form is not open; the dialog
                        // is then shown with no owner form.
                        var mainForm = Application.OpenForms.OfType<CALNEVIO_MainForm>().FirstOrDefault();
                        using (var modifyLaboratory = new ModifyLaboratory())
                        {
                            FormHelper.ShowModalChild(mainForm, modifyLaboratory, false, FormStartPosition.CenterParent);
                        }
                    }
                }
            }

            // `unchanged` is never assigned after its declaration, so this returns true whatever
            // the user answers.
            resultSuccess = unchanged;
            return resultSuccess;
        }

        /// <summary>
        /// Sets all global variables with culture specific
        /// on Language change.
        /// </summary>
        public static void SetGlobalVariablesWithLanguage()
        {
            // Each library lookup list rebuilds its display text for the current language before
            // the per-category translators are set below.
            TorroTec.DepartmentTypes.ResetLanguage();
            TorroTec.PatientTypes.ResetLanguage();
            TorroTec.LocationTypes.ResetLanguage();
            TorroTec.AnimalSpecies.ResetLanguage();
            TorroTec.AnimalSpeciesGroup.ResetLanguage();
            TorroTec.AnimalTypes.ResetLanguage();
            TorroTec.SexCategories.ResetLanguage();
            TorroTec.SpecimenReasons.ResetLanguage();
            TorroTec.OrganismTypeCodes.ResetLanguage();
            TorroTec.MarketCategories.ResetLanguage();

            // Dynamic Translators for datafields
            DynamicTranslator.SetDataFieldsCulture(Settings.Default.DataFieldsCultureCode);

            // Dynamic Translators for antibiotics
            DynamicTranslator.SetAntibioticsCulture(Settings.Default.AntibioticsCultureCode);

            // Dynamic Translators for countries
            DynamicTranslator.SetCountriesCulture(Settings.Default.CountriesCultureCode);

            // Dynamic Translators for expert rules
            DynamicTranslator.SetExpertRulesCulture(Settings.Default.ExpertRulesCultureCode);

            // Dynamic Translators for organisms
            DynamicTranslator.SetOrganismsLanguage(Settings.Default.OrganismsCultureCode);

            // code lists
            DynamicTranslator.SetCodeListLanguage(Settings.Default.CodeListsCultureCode);

            // reports
            DynamicTranslator.SetReportsLanguage(Settings.Default.ReportsCultureCode);

            // Dynamic Translators for specimens
            SpecimenTranslator.SetSpecimenLanguage(Settings.Default.SpecimensCultureCode);
            // The specimen list is reloaded only after the specimen language has been set, so the
            // list is built in that language.
            CALNEVIO_Main.LoadSpecimenList();

            // Drug names are translated again from the stored English name, not from the current
            // display name. This way, repeated language changes do not compound.
            for (int i= 1, loopTo = Information.UBound(Globals.s_labDrugs, 1); i <= loopTo; i++)
            {
                // A ref local writes directly into the array element, so the new names are stored
                // in `s_labDrugs` itself.
                ref var drug = ref Globals.s_labDrugs[i];
                drug.DrugName = DynamicTranslator.Antibiotic(drug.DrugNameEnglish);
                // The complete name is built from the translated name plus guideline, test method
                // and potency, so it has to be rebuilt after every translation.
                drug.DrugNameComplete = MakeDrugNameComplete(ref drug.DrugName, ref drug.DrugGuideline, ref drug.TestMethod, ref drug.DiskPotency);
            }
            // Every rule array, including the combined alert list, is translated in place, so
            // nothing keeps the previous language's text.
            modAnalysisRoutines.ExpertRules.TranslateExpertRules( ref Globals.s_expertRulesAlertCombined);
            modAnalysisRoutines.ExpertRules.TranslateExpertRules( ref Globals.s_expertRulesUserDefined);
            modAnalysisRoutines.ExpertRules.TranslateExpertRules( ref Globals.s_expertRulesPreDefined);
            modAnalysisRoutines.ExpertRules.TranslateExpertRules(ref Globals.s_expertRulesAbxReporting);
            modAnalysisRoutines.ExpertRules.TranslateExpertRules(ref Globals.s_expertRulesAbxInterpretation);

            // The output format list is rebuilt on every language change so display names follow
            // the current culture. Slot 0 is spare and slots 1–16 are filled.
            Globals.s_outputFormats = new OutputFormat[17];
            Globals.s_outputFormats[1].Name = DataFileFormats.Screen;
            Globals.s_outputFormats[1].DisplayName = Resources.Screen;
            Globals.s_outputFormats[2].Name = DataFileFormats.Text;
            Globals.s_outputFormats[2].DisplayName = Resources.Text;
            Globals.s_outputFormats[3].Name = DataFileFormats.Excel;

            // Some display names come from non-translated resources, so they look the same in
            // every language.
            Globals.s_outputFormats[3].DisplayName = TorroTec.Properties.Resources.NonTranslatedResources.Excel;
            Globals.s_outputFormats[4].Name = DataFileFormats.dBASE;
            Globals.s_outputFormats[4].DisplayName = Resources.dBASE;
            // Slots 4 and 5 share the dBASE `Name` and differ only in display name. Code that
            // looks up by `Name` alone cannot tell them apart.
            Globals.s_outputFormats[5].Name = DataFileFormats.dBASE;
            Globals.s_outputFormats[5].DisplayName = Resources.WHONETdBASE;
            Globals.s_outputFormats[6].Name = DataFileFormats.EARSNetCAESAR;

            Globals.s_outputFormats[6].DisplayName = TorroTec.Properties.Resources.NonTranslatedResources.EARSNet_CAESAR;
            Globals.s_outputFormats[7].Name = DataFileFormats.SaTScan;

            Globals.s_outputFormats[7].DisplayName = TorroTec.Properties.Resources.NonTranslatedResources.SaTScan;
            Globals.s_outputFormats[8].Name = DataFileFormats.Text_CALNEVIO;
            Globals.s_outputFormats[8].DisplayName = $"{Resources.Text} ({TorroTec.Properties.Resources.NonTranslatedResources.CALNEVIO})";
            Globals.s_outputFormats[9].Name = DataFileFormats.Access;

            Globals.s_outputFormats[9].DisplayName = TorroTec.Properties.Resources.NonTranslatedResources.Access;
            Globals.s_outputFormats[10].Name = DataFileFormats.Text_Pipe;
            Globals.s_outputFormats[10].DisplayName = $"{Resources.Text}-{Resources.VerticalBar}";
            Globals.s_outputFormats[11].Name = DataFileFormats.DalmeRix;

            Globals.s_outputFormats[11].DisplayName = TorroTec.Properties.Resources.NonTranslatedResources.DalmeRix;
            Globals.s_outputFormats[12].Name = DataFileFormats.Folder;
            Globals.s_outputFormats[12].DisplayName = $"{Resources.Folder} ({Resources.Japan})";
            Globals.s_outputFormats[13].Name = DataFileFormats.SQLite;

            Globals.s_outputFormats[13].DisplayName = TorroTec.Properties.Resources.NonTranslatedResources.SQLite;
            Globals.s_outputFormats[14].Name = DataFileFormats.CALNEVIO_SQLite;
            Globals.s_outputFormats[14].DisplayName = TorroTec.Properties.Resources.NonTranslatedResources.CALNEVIO_SQLite;
            Globals.s_outputFormats[15].Name = DataFileFormats.DHIS2;

            Globals.s_outputFormats[15].DisplayName = TorroTec.Properties.Resources.NonTranslatedResources.DHIS2;
            Globals.s_outputFormats[16].Name = DataFileFormats.PDF;
            // The PDF entry uses the format name itself as its display name.
            Globals.s_outputFormats[16].DisplayName = DataFileFormats.PDF;
        }

        /// <summary>
        /// Replaces `s_profileNames` with 31 slots: slot 0 is spare, slots 1–20 hold fixed profile
        /// names, and slots 21–30 are left null until `InitializeLaboratory` clears them. Any
        /// custom names stored before the call are discarded.
        /// </summary>
        public static void SetProfileNames()
        {
            Globals.s_profileNames = new string[31];

            // These names are fixed strings and are not passed through any translator.
            Globals.s_profileNames[1] = "Staphylococcus sp.";
            Globals.s_profileNames[2] = "Streptococcus sp.";
            Globals.s_profileNames[3] = "Streptococcus pneumoniae";
            Globals.s_profileNames[4] = "Streptococcus viridans";
            Globals.s_profileNames[5] = "Enterococcus sp.";
            Globals.s_profileNames[6] = "Gram positive urine";
            Globals.s_profileNames[7] = "Gram negative";
            Globals.s_profileNames[8] = "Gram negative urine";
            Globals.s_profileNames[9] = "Salmonella sp.";
            Globals.s_profileNames[10] = "Shigella sp.";
            Globals.s_profileNames[11] = "Pseudomonas sp.";
            Globals.s_profileNames[12] = "Non-fermenters";
            Globals.s_profileNames[13] = "Haemophilus sp.";
            Globals.s_profileNames[14] = "Campylobacter sp.";
            Globals.s_profileNames[15] = "Neisseria gonorrhoeae";
            Globals.s_profileNames[16] = "Neisseria meningitidis";
            Globals.s_profileNames[17] = "Anaerobes";
            Globals.s_profileNames[18] = "Mycobacteria";
            Globals.s_profileNames[19] = "Fungi";
            Globals.s_profileNames[20] = "Parasites";
        }

        /// <summary>
        /// Returns the text before the first "(", with spaces trimmed. For example, "Amikacin
        /// (disk)" gives "Amikacin", and "(x)" gives an empty string. Text without "(" comes back
        /// as it was, untrimmed. `Word` is taken by ref but never changed.
        /// </summary>
        public static string StripParenth(ref string Word)
        {
            int endPar = Strings.InStr(Word, "(", CompareMethod.Binary);
            string ret;
            if (endPar > 0)
            {
                ret = Strings.Left(Word, endPar - 1).Trim();
            }
            else
            {
                ret = Word;
            }

            return ret;
        }
        public static void SwapValues(ref int a, ref int B)
        {
            int tempValue = a;
            a = B;
            B = tempValue;
        }

        /// <summary>
        /// Puts `Globals.Laboratory` and every configuration array back to defaults. The result is
        /// a human-only lab with no drugs, panels, locations or rules, and `GlassConfiguration`
        /// copied into `GlassMode`.
        /// </summary>
        public static void InitializeLaboratory(bool GlassConfiguration = false)
        {
            // A ref local writes directly into `Globals.Laboratory`, so each assignment below
            // changes the shared configuration itself.
            ref var defaultConfiguration = ref Globals.Laboratory;
            defaultConfiguration.ConfigFileVersion = "g";
            defaultConfiguration.CountryCode = string.Empty;
            defaultConfiguration.CountryName = string.Empty;
            defaultConfiguration.LaboratoryCode = string.Empty;
            defaultConfiguration.LaboratoryName = string.Empty;
            defaultConfiguration.HumanLab = true;
            defaultConfiguration.AnimalLab = false;
            defaultConfiguration.FoodLab = false;
            defaultConfiguration.EnvironmentalLab = false;
            defaultConfiguration.BreakpointReference = string.Empty;
            defaultConfiguration.Caliper = false;
            defaultConfiguration.CaliperPort = string.Empty;
            defaultConfiguration.DefaultTestMethod = 0;
            // Two slots, with slot 0 spare, so exactly one predefined rule set is enabled by
            // default.
            defaultConfiguration.PredefinedExpertRuleSets = new string[1 + 1];

            defaultConfiguration.PredefinedExpertRuleSets[1] = DataFileFormats.CALNEVIO;
            defaultConfiguration.GlassMode = GlassConfiguration;
            defaultConfiguration.EGASP_Mode = false;
            defaultConfiguration.EncryptionSettings = new LaboratoryInfo.EncryptionSettingsContainer();
            defaultConfiguration.CodeListFileOrigin = string.Empty;
            defaultConfiguration.CodeListCodePage = 0;
            // The legacy and dynamic breakpoint notification and recommendation fields start at
            // zero and `DateTime.MinValue`.
            defaultConfiguration.LegacyBreakpointsNotificationYear = 0;
            defaultConfiguration.LegacyBreakpointsNotificationRevisionNumber = 0;
            defaultConfiguration.LegacyBreakpointsNotificationDate = DateTime.MinValue;
            defaultConfiguration.UseDynamicBreakpoints = true;
            defaultConfiguration.DynamicBreakpointsNotificationYear = 0;
            defaultConfiguration.DynamicBreakpointsNotificationDate = DateTime.MinValue;
            defaultConfiguration.DynamicBreakpointsRecommendationYear = 0;
            defaultConfiguration.DynamicBreakpointsRecommendationDate = DateTime.MinValue;
            defaultConfiguration.AMR_EngineConfig = InterpretationConfiguration.DefaultConfiguration();

            // `s_numPanels` must be set before the panel arrays are sized. Its 20 panels plus slot
            // 0 give the 21 rows that `UpdateLabEUCAST` also uses when it widens these tables.
            Globals.s_numPanels = 20;

            // One spare slot means no drugs, so each panel and profile table starts with a single
            // column, for drug slot 0.
            Globals.s_labDrugs = new Drug[1];
            Globals.s_drugPanels = new int[Globals.s_numPanels + 1, Information.UBound(Globals.s_labDrugs, 1) + 1];
            Globals.s_profileDrugs = new int[31, Information.UBound(Globals.s_labDrugs, 1) + 1];
            Globals.s_drugPanelsSelective = new int[Globals.s_numPanels + 1, Information.UBound(Globals.s_labDrugs, 1) + 1];
            Globals.s_expertRulesAbxPanels = new ExpertAbxSelectivePanels[Globals.s_numPanels + 1];
            Globals.s_configFileSpeciesSpecificBreakpoints = new SpecialBreakpoint[1];
            Globals.s_numProfileDrugsPrimary = new int[31];
            Globals.s_numProfileDrugsTotal = new int[31];
            // Slots 21–30 hold customized profile names. They are written into the existing
            // `s_profileNames`, so `SetProfileNames` must have allocated it first.
            for (int i = 21; i <= 30; i++) // customized profiles
                Globals.s_profileNames[i] = string.Empty;
            // Each selective-panel rule set, including slot 0, is reset in place.
            for (int i= 1, loopTo = Information.UBound(Globals.s_expertRulesAbxPanels, 1); i <= loopTo; ++i)
                Globals.s_expertRulesAbxPanels[i].Initialize();
            Globals.s_locations = new Location[1];
            Globals.s_institutions = new CodeText[1];
            Globals.s_departments = new CodeText[1];
            Globals.s_numLabDataFieldsWithoutAbx = 0;
            Globals.s_labDataFields = new DataField[1];
            // The clinical report field, heading and footer lists each keep only their spare slot
            // 0.
            Globals.s_clinicalReportFormat.DataFieldsClinical1 = new int[1];
            Globals.s_clinicalReportFormat.DataFieldsClinical2 = new int[1];
            Globals.s_clinicalReportFormat.DataFieldsResults = new int[1];
            Globals.s_clinicalReportFormat.ReportHeading = new string[1];
            Globals.s_clinicalReportFormat.ReportHeadingFont = new FontInfo[1];
            Globals.s_clinicalReportFormat.ReportHeadingAlignment = new int[1];
            Globals.s_clinicalReportFormat.ReportFooter = new string[1];
            Globals.s_clinicalReportFormat.ReportFooterFont = new FontInfo[1];
            Globals.s_clinicalReportFormat.ReportFooterAlignment = new int[1];
            Globals.s_expertRulesAlertCombined = new ExpertRule[1];
            Globals.s_expertRulesUserDefined = new ExpertRule[1];
            Globals.s_expertRulesPreDefined = new ExpertRule[1];
            Globals.s_expertRulesAbxReporting = new ExpertRule[1];
            Globals.s_expertRulesAbxInterpretation = new ExpertRule[1];
            // Six flags, indexes 0–5, all start false.
            Globals.s_expertRuleModifyAbxInterpretationInsufficientInfo = new bool[5 + 1];
            Globals.s_disabledPredefinedExpertRulesSource = new string[1];
            Globals.s_disabledPredefinedExpertRulesDescriptionShort = new string[1];
            // Slot 0 of these rule arrays is initialized. Code that reads slot 0 when a list is
            // empty then sees initialized default values.
            Globals.s_expertRulesAbxReporting[0].Initialize();
            Globals.s_expertRulesUserDefined[0].Initialize();
            Globals.s_expertRulesPreDefined[0].Initialize();
            Globals.s_expertRulesAlertCombined[0].Initialize();
            // The temporary valid-entries file from the previous configuration is deleted so its
            // codes are not carried into the reset one.
            if (File.Exists(Globals.TemporaryFilesPath + Globals.TempFileValidEntriesSession))
                File.Delete(Globals.TemporaryFilesPath + Globals.TempFileValidEntriesSession);
        }
    }
}
