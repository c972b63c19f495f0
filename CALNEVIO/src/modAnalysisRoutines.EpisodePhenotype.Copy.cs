/*
 * Holds the shared state and helper routines for an antimicrobial analysis run: table names, field
 * arrays, location code sets and scratch arrays used across the analysis module. Breakpoint lookup
 * resolves a drug slot to its breakpoints and test method, and that test method then decides how a
 * raw result read from a SQLite row is turned into a number. SummaryEpisodePhenotype folds one
 * episode's per-drug counts and flags into running rate totals according to the chosen
 * one-per-patient option, then resets the flags for the next episode. Other helpers fill SQLite
 * command parameters, build a study description, define the alert summary table, check a patient
 * ID's check digit, realign field arrays after the row-index column is dropped, and parse numbers
 * in invariant culture.
 */
namespace CALNEVIO
{
    using System;
    using System.Collections.Generic;
    using System.Data.SQLite;
    using System.Linq;

    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;

    using TorroTec;

    using TorroTec_Resources = TorroTec.TorroTec_Resources;

    internal static partial class modAnalysisRoutines
    {
        #region Public Fields

        public static int NoneOptionValue { get; private set; } = -1;

        public static string StudyDataTable = string.Empty;

        // Creates lists as global variables
        public static string IsolateLineListingTable = string.Empty;

        /// <summary>
        /// Starts as an empty array rather than null, so Length and enumeration work before a
        /// listing has been defined.
        /// </summary>
        public static DataField[] IsolateLineListingFields = Array.Empty<DataField>();

        public static string IsolateSummaryLineListingTable = string.Empty;

        /// <summary>
        /// Defaults to this table name and can only be reassigned inside this class.
        /// </summary>
        public static string ScatterplotTable { get; private set; } = "ANALYSISOUTPUT";

        #endregion

        #region Private Fields

        public static bool DataProtectionOptionsChanged { get; set; } = false;

        /// <summary>
        /// HashSet uses the default case-sensitive string comparer, so a location type must already
        /// be lowercase for Contains to match any of these codes.
        /// </summary>
        private static readonly HashSet<string> s_inpatientLocationTypes = new HashSet<string> { "in", "inx", "icu", "int", "i" };

        /// <summary>
        /// Also lowercase and case-sensitive; no code appears in both this set and the inpatient
        /// set.
        /// </summary>
        private static readonly HashSet<string> s_outpatientLocationTypes = new HashSet<string> { "out", "com", "eme", "nur", "o" };

        private static Organism[] s_analysisOrganismsPrevious = Array.Empty<Organism>();

        private static Criteria[] s_analysisCriteriaPrevious = Array.Empty<Criteria>();

        private static Criteria[] s_analysisDrugCriteriaPrevious = Array.Empty<Criteria>();

        /// <summary>
        /// Readonly only stops the field from being reassigned; the contents of the positions
        /// object can still be changed.
        /// </summary>
        private static readonly CoreFieldPositions s_labFieldsFieldNumber = new CoreFieldPositions();

        private static FileNameInfo[] s_analysisDataFiles = Array.Empty<FileNameInfo>();

        private static Analysis s_analysisPrevious = new Analysis();

        private static AnalysisOptions s_analysisOptionsPrevious = new AnalysisOptions();

        /// <summary>
        /// Compiled once and reused; matches a string that is exactly one digit character, and is
        /// used to tell a numeric check character apart from a letter.
        /// </summary>
        private static readonly System.Text.RegularExpressions.Regex s_decimalDigit = new System.Text.RegularExpressions.Regex(@"^\d$", System.Text.RegularExpressions.RegexOptions.Compiled);

        private static string s_isolateAlertsSummaryTableName = string.Empty;

        private static string s_multiRisTableName = string.Empty;

        private static string s_multiSuscTableName = string.Empty;

        public static string ProfileListingTableName = string.Empty;

        private static string s_profileOrgTotalsTableName = string.Empty;

        public static string ProfileSummaryTableName = string.Empty;

        public static string ClusterAlertsDetailsTableName = string.Empty;

        public static string ClusterAlertsSummaryTableName = string.Empty;

        public static string BacTrackDictionaryParametersTableName = string.Empty;

        public static string BacTrackAntibioticsTableName = string.Empty;

        public static string BacTrackRisDictionaryTableName = string.Empty;

        /// <summary>
        /// Placeholder of size 1x1; DefineAlertSummaryTable reallocates it with one row per
        /// combined expert rule and a single column.
        /// </summary>
        private static int[,] s_expertRuleByLaboratoryCount = new int[1, 1];

        private static int[] s_numDrugQuantResults = new int[1];

        private static float[,] s_drugQuantResults = new float[1, 1];

        /// <summary>
        /// Two rows by one column until it is reallocated; the starting sizes of these arrays only
        /// keep them non-null.
        /// </summary>
        private static float[,] s_micRange = new float[2, 1];

        private static int[,] s_nxy = new int[1, 1];

        #endregion

        /// <summary>Sets individual breakpoints.</summary>
        /// <param name="theDrugs">The current drugs.</param>
        /// <param name="theDrugNum">The drug number.</param>
        /// <param name="theCurrentDrugNumber">The current drug number.</param>
        /// <param name="theAdditionalBreakpointNumber">The additional breakpoint number.</param>
        /// <param name="theTestMethod">The test method.</param>
        /// <param name="theLowBreakpoint">The low breakpoint.</param>
        /// <param name="theHighBreakpoint">The high breakpoint.</param>
        /// <param name="theOrganism">The organism.</param>
        /// <param name="theBreakpointType">Type of the breakpoint.</param>
        private static void GetAntibioticBreakpointIndividual(CurrentDrug[] theDrugs, int theDrugNum, ref int theCurrentDrugNumber, ref int theAdditionalBreakpointNumber, ref int theTestMethod, ref float theLowBreakpoint, ref float theHighBreakpoint, ref string theOrganism, ref string theBreakpointType, ref bool intermediateRangeIsSDD)
        {
            // set the breakpoints
            if (theDrugNum <= Information.UBound(theDrugs, 1))
            {
                // A slot up to the upper bound of theDrugs is a primary lab drug, so the
                // additional-breakpoint number is set to 0 to show that no extra breakpoint is in
                // use; the values are read from the global lab drug array at the same index.
                theAdditionalBreakpointNumber = 0;
                ref CurrentDrug breakpoint = ref Globals.s_analysisCurrentLabDrugs[theDrugNum];
                theCurrentDrugNumber = breakpoint.DrugNumber;
                theLowBreakpoint = breakpoint.LowBreakPoint;
                theHighBreakpoint = breakpoint.HighBreakPoint;
                theOrganism = breakpoint.CurrentOrganism;
                theBreakpointType = breakpoint.BreakpointType;
                // The intermediate range is treated as susceptible-dose-dependent whenever the
                // breakpoint carries any SDD range text.
                intermediateRangeIsSDD = !String.IsNullOrEmpty(breakpoint.SDD_Range);
            }
            else
            {
                // Slots past the upper bound map onto the additional breakpoint array, e.g. upper
                // bound 10 and theDrugNum 12 give additional breakpoint 2.
                theAdditionalBreakpointNumber = theDrugNum - Information.UBound(theDrugs, 1);
                ref CurrentDrug currentDrugAdditionalBreakpoint = ref Globals.s_analysisCurrentDrugAdditionalBreakpoints[theAdditionalBreakpointNumber];
                theCurrentDrugNumber = currentDrugAdditionalBreakpoint.DrugNumber;
                theLowBreakpoint = currentDrugAdditionalBreakpoint.LowBreakPoint;
                theHighBreakpoint = currentDrugAdditionalBreakpoint.HighBreakPoint;
                theOrganism = currentDrugAdditionalBreakpoint.CurrentOrganism;
                theBreakpointType = currentDrugAdditionalBreakpoint.BreakpointType;
                intermediateRangeIsSDD = !String.IsNullOrEmpty(currentDrugAdditionalBreakpoint.SDD_Range);
            }

            // The test method is looked up from the drug number stored in the breakpoint, not from
            // the slot index, so an additional breakpoint takes the test method of the drug it
            // belongs to.
            theTestMethod = (int)s_analysisLabDrugs[theCurrentDrugNumber].TestMethod;
        }

        /// <summary>Atomize Antibiotic results to individual values.</summary>
        /// <param name="inputReader">The input reader.</param>
        /// <param name="theTestMethod">The test method.</param>
        /// <param name="theDrugNumber">The drug number.</param>
        /// <param name="theAntibioticResultIndividualValue">The antibiotic result individual value.</param>
        /// <returns>System.String.</returns>
        private static string GetAntibioticResultIndividualString(System.Data.SQLite.SQLiteDataReader inputReader, int theTestMethod, int theDrugNumber, ref float theAntibioticResultIndividualValue)
        {
            // Defaults returned when the drug column is missing from the file or the cell is
            // blank: empty text and a value of 0.
            string theAntibioticResultIndividual = string.Empty;
            float theResult = (float)0.0;
            // Only drugs flagged as found in the input file are read; reading a column that is
            // absent from the reader would fail.
            if (Globals.s_analysisCurrentLabDrugs[theDrugNumber].DrugFoundInFile)
            {
                // The column is addressed by the drug's complete code, and the null-safe helper
                // keeps a database null from reaching the parsing below.
                theAntibioticResultIndividual = TorroTec.DatabaseHelper.NullSafeString(inputReader[s_analysisLabDrugs[theDrugNumber].DrugCodeComplete]);
                if (!string.IsNullOrWhiteSpace(theAntibioticResultIndividual))
                {
                    // The string is passed by ref, so the text returned from this method is
                    // whatever GetDrugResultValue leaves in it, and the numeric value depends on
                    // the test method given.
                    theResult = modAnalysisRoutines.GetDrugResultValue(ref theAntibioticResultIndividual, (TorroTec.Drug.TestCodes)theTestMethod);
                }
            }

            // A whitespace-only cell is still returned as text, but its value stays 0.
            theAntibioticResultIndividualValue = theResult;
            return theAntibioticResultIndividual;
        }

        /// <summary>
        /// Runs once per patient episode after the per-drug counts and flags have been filled,
        /// adding that episode's contribution to the running rate arrays and to the tested-per-drug
        /// counter.
        /// </summary>
        private static void SummaryEpisodePhenotype()
        {
            int theTotalCount;
            int iCount;
            // compute cumulative phenotype ratios for each patient (episode)-drug combination
            int numOfDrugs = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1);
            // Drug slots are 1-based and cover primary drugs followed by additional breakpoints,
            // e.g. upper bounds 20 and 3 give slots 1 to 23; slot 0 is never touched.
            for (iCount = 1; iCount <= numOfDrugs; iCount++)
            {
                switch (Globals.s_analysisOptions.OnePerPatientOption)
                {
                    case AnalysisOptions.OnePerPatientOptions.AverageResultByAbx:
                        {
                            // Sums all fifteen interpretation counts, so the fifteen ratios added
                            // below add up to 1 for each episode that has any result.
                            theTotalCount = s_resistantCount[iCount] +
                                s_intermediateCount[iCount] +
                                s_intermediateCountUnk[iCount] +
                                s_susceptibleCount[iCount] +
                                s_unknownCount[iCount] +
                                s_nonSusceptibleCount[iCount] +
                                s_nonSusceptibleUnkCount[iCount] +
                                s_resistantUnkCount[iCount] +
                                s_susceptibleUnkCount[iCount] +
                                s_wildTypeCount[iCount] +
                                s_wildTypeUnkCount[iCount] +
                                s_nonWildTypeCount[iCount] +
                                s_nonWildTypeUnkCount[iCount] +
                                s_susceptibleDoseDependentCount[iCount] +
                                s_susceptibleDoseDependentUnkCount[iCount];

                            // compute cumulative phenotype ratios
                            if (theTotalCount != 0)
                            {
                                // Each rate gains this episode's share of that interpretation,
                                // e.g. 2 resistant and 1 susceptible give resistant +0.667 and
                                // susceptible +0.333, so every episode carries the same total
                                // weight of 1.
                                s_resistantRates[iCount] += (float)s_resistantCount[iCount] / theTotalCount;
                                s_intermediateRates[iCount] += (float)s_intermediateCount[iCount] / theTotalCount;
                                s_susceptibleRates[iCount] += (float)s_susceptibleCount[iCount] / theTotalCount;
                                s_unknownRates[iCount] += (float)s_unknownCount[iCount] / theTotalCount;
                                s_resistantUnknownRates[iCount] += (float)s_resistantUnkCount[iCount] / theTotalCount;
                                s_intermediateUnknownRates[iCount] += (float)s_intermediateCountUnk[iCount] / theTotalCount;
                                s_susceptibleUnknownRates[iCount] += (float)s_susceptibleUnkCount[iCount] / theTotalCount;
                                s_nonSusceptibleRates[iCount] += (float)s_nonSusceptibleCount[iCount] / theTotalCount;
                                s_nonSusceptibleUnknownRates[iCount] += (float)s_nonSusceptibleUnkCount[iCount] / theTotalCount;
                                s_susceptibleDoseDependentRates[iCount] += (float)s_susceptibleDoseDependentCount[iCount] / theTotalCount;
                                s_susceptibleDoseDependentUnknownRates[iCount] += (float)s_susceptibleDoseDependentUnkCount[iCount] / theTotalCount;
                                s_wildTypeRates[iCount] += (float)s_wildTypeCount[iCount] / theTotalCount;
                                s_wildTypeUnknownRates[iCount] += (float)s_wildTypeUnkCount[iCount] / theTotalCount;
                                s_nonWildTypeRates[iCount] += (float)s_nonWildTypeCount[iCount] / theTotalCount;
                                s_nonWildTypeUnknownRates[iCount] += (float)s_nonWildTypeUnkCount[iCount] / theTotalCount;
                                // The drug counts as tested only when the episode had at least one
                                // result; an episode with a zero total changes nothing, which also
                                // avoids dividing by zero.
                                Globals.s_numTestedByDrug[iCount]++;
                            }

                            break;
                        }

                    case AnalysisOptions.OnePerPatientOptions.MostResistantResultByAbx:
                        {
                            // Exactly one rate is raised, taking the first set flag in order from
                            // most resistant (resistant, resistant unknown, non-susceptible and so
                            // on) down to susceptible unknown, with plain unknown last.
                            if (s_resistantFlag[iCount] == 1)
                                s_resistantRates[iCount] += 1;
                            else if (s_resistantUnkFlag[iCount] == 1)
                                s_resistantUnknownRates[iCount] += 1;
                            else if (s_nonSusceptibleFlag[iCount] == 1)
                                s_nonSusceptibleRates[iCount] += 1;
                            else if (s_nonSusceptibleUnkFlag[iCount] == 1)
                                s_nonSusceptibleUnknownRates[iCount] += 1;
                            else if (s_intermediateFlag[iCount] == 1)
                                s_intermediateRates[iCount] += 1;
                            else if (s_intermediateUnkFlag[iCount] == 1)
                                s_intermediateUnknownRates[iCount] += 1;
                            else if (s_susceptibleDoseDependentFlag[iCount] == 1)
                                s_susceptibleDoseDependentRates[iCount] += 1;
                            else if (s_susceptibleDoseDependentUnknownFlag[iCount] == 1)
                                s_susceptibleDoseDependentUnknownRates[iCount] += 1;
                            else if (s_susceptibleFlag[iCount] == 1)
                                s_susceptibleRates[iCount]++;
                            else if (s_susceptibleUnkFlag[iCount] == 1)
                                s_susceptibleUnknownRates[iCount] += 1;
                            else if (s_unknownFlag[iCount] == 1)
                                s_unknownRates[iCount] += 1;

                            // The tested count goes up once when any of the eleven listed flags is
                            // positive, matching the episodes that could have raised a rate above.
                            if (new[] { s_resistantFlag[iCount], s_intermediateFlag[iCount], s_susceptibleFlag[iCount], s_unknownFlag[iCount], s_nonSusceptibleFlag[iCount], s_nonSusceptibleUnkFlag[iCount], s_resistantUnkFlag[iCount], s_susceptibleUnkFlag[iCount], s_susceptibleDoseDependentFlag[iCount], s_susceptibleDoseDependentUnknownFlag[iCount], s_intermediateUnkFlag[iCount] }.Any(v => v > 0))
                            {
                                Globals.s_numTestedByDrug[iCount]++;
                            }

                            break;
                        }

                    case AnalysisOptions.OnePerPatientOptions.MostSusceptibleResultByAbx:
                        {
                            // The same single pick with the order reversed: susceptible first,
                            // resistant unknown last, and plain unknown still only when nothing
                            // else is set.
                            if (s_susceptibleFlag[iCount] == 1)
                                s_susceptibleRates[iCount] += 1;
                            else if (s_susceptibleUnkFlag[iCount] == 1)
                                s_susceptibleUnknownRates[iCount] += 1;
                            else if (s_susceptibleDoseDependentFlag[iCount] == 1)
                                s_susceptibleDoseDependentRates[iCount] += 1;
                            else if (s_susceptibleDoseDependentUnknownFlag[iCount] == 1)
                                s_susceptibleDoseDependentUnknownRates[iCount] += 1;
                            else if (s_intermediateFlag[iCount] == 1)
                                s_intermediateRates[iCount] += 1;
                            else if (s_intermediateUnkFlag[iCount] == 1)
                                s_intermediateUnknownRates[iCount] += 1;
                            else if (s_nonSusceptibleFlag[iCount] == 1)
                                s_nonSusceptibleRates[iCount] += 1;
                            else if (s_nonSusceptibleUnkFlag[iCount] == 1)
                                s_nonSusceptibleUnknownRates[iCount] += 1;
                            else if (s_resistantFlag[iCount] == 1)
                                s_resistantRates[iCount] += 1;
                            else if (s_resistantUnkFlag[iCount] == 1)
                                s_resistantUnknownRates[iCount] += 1;
                            else if (s_unknownFlag[iCount] == 1)
                                s_unknownRates[iCount] += 1;

                            if (new[] { s_resistantFlag[iCount], s_intermediateFlag[iCount], s_susceptibleFlag[iCount], s_unknownFlag[iCount], s_nonSusceptibleFlag[iCount], s_nonSusceptibleUnkFlag[iCount], s_resistantUnkFlag[iCount], s_susceptibleUnkFlag[iCount], s_susceptibleDoseDependentFlag[iCount], s_susceptibleDoseDependentUnknownFlag[iCount], s_intermediateUnkFlag[iCount] }.Any(v => v > 0))
                            {
                                Globals.s_numTestedByDrug[iCount]++;
                            }

                            break;
                        }

                    case AnalysisOptions.OnePerPatientOptions.OneResultForEachInterpretationByAbx:
                        {
                            // Each set flag raises its own rate independently, so an episode with
                            // both resistant and susceptible flags adds 1 to both rates while
                            // still being counted as tested only once.
                            if (s_resistantFlag[iCount] == 1) s_resistantRates[iCount] += 1;
                            if (s_intermediateFlag[iCount] == 1) s_intermediateRates[iCount] += 1;
                            if (s_intermediateUnkFlag[iCount] == 1) s_intermediateUnknownRates[iCount] += 1;
                            if (s_susceptibleFlag[iCount] == 1) s_susceptibleRates[iCount] += 1;
                            if (s_unknownFlag[iCount] == 1) s_unknownRates[iCount] += 1;
                            if (s_resistantUnkFlag[iCount] == 1) s_resistantUnknownRates[iCount] += 1;
                            if (s_susceptibleUnkFlag[iCount] == 1) s_susceptibleUnknownRates[iCount] += 1;
                            if (s_nonSusceptibleFlag[iCount] == 1) s_nonSusceptibleRates[iCount] += 1;
                            if (s_nonSusceptibleUnkFlag[iCount] == 1) s_nonSusceptibleUnknownRates[iCount] += 1;
                            if (s_susceptibleDoseDependentFlag[iCount] == 1) s_susceptibleDoseDependentRates[iCount] += 1;
                            if (s_susceptibleDoseDependentUnknownFlag[iCount] == 1) s_susceptibleDoseDependentUnknownRates[iCount] += 1;
                            if (new[] { s_resistantFlag[iCount], s_intermediateFlag[iCount], s_susceptibleFlag[iCount], s_unknownFlag[iCount], s_nonSusceptibleFlag[iCount], s_nonSusceptibleUnkFlag[iCount], s_resistantUnkFlag[iCount], s_susceptibleUnkFlag[iCount], s_susceptibleDoseDependentFlag[iCount], s_susceptibleDoseDependentUnknownFlag[iCount], s_intermediateUnkFlag[iCount] }.Any(v => v > 0))
                            {
                                Globals.s_numTestedByDrug[iCount]++;
                            }

                            break;
                        }
                }
            }

            // Now add values for beta-lactams
            switch (Globals.s_analysisOptions.OnePerPatientOption)
            {
                // Beta-lactamase and ESBL results are folded in once per episode, outside the
                // per-drug loop, using the same option.
                case AnalysisOptions.OnePerPatientOptions.AverageResultByAbx:
                    {
                        // compute overall beta-lac ratios
                        theTotalCount = s_betaPosCount + s_betaNegCount;
                        if (theTotalCount != 0)
                        {
                            // Adds this episode's fractions, e.g. 1 positive and 3 negative give
                            // +0.25 and +0.75, and the totals counter grows only when there was at
                            // least one result.
                            s_betapos += (float)s_betaPosCount / theTotalCount;
                            s_betaneg += (float)s_betaNegCount / theTotalCount;
                            s_betatot++;
                        }

                        // compute overall esbl ratios
                        theTotalCount = s_esblPosCount + s_esblNegCount;
                        if (theTotalCount != 0)
                        {
                            s_esblpos += (float)s_esblPosCount / theTotalCount;
                            s_esblneg += (float)s_esblNegCount / theTotalCount;
                            s_esbltot++;
                        }

                        break;
                    }

                case AnalysisOptions.OnePerPatientOptions.MostResistantResultByAbx:
                    {
                        // Positive wins over negative, so an episode with both flags counts only
                        // as positive.
                        if (s_betaPosFlag == 1)
                            s_betapos++;
                        else if (s_betaNegFlag == 1) s_betaneg++;
                        // The total counts episodes with either flag, independent of which side
                        // was chosen.
                        if (s_betaPosFlag + s_betaNegFlag > 0) s_betatot++;
                        if (s_esblPosFlag == 1)
                            s_esblpos++;
                        else if (s_esblNegFlag == 1) s_esblneg++;
                        if (s_esblPosFlag + s_esblNegFlag > 0) s_esbltot++;
                        break;
                    }

                case AnalysisOptions.OnePerPatientOptions.MostSusceptibleResultByAbx:
                    {
                        // Negative wins over positive here, the reverse of the most-resistant
                        // rule.
                        if (s_betaNegFlag == 1)
                            s_betaneg++;
                        else if (s_betaPosFlag == 1) s_betapos++;
                        if (s_betaPosFlag + s_betaNegFlag > 0) s_betatot++;
                        if (s_esblNegFlag == 1)
                            s_esblneg++;
                        else if (s_esblPosFlag == 1) s_esblpos++;
                        if (s_esblPosFlag + s_esblNegFlag > 0) s_esbltot++;
                        break;
                    }

                case AnalysisOptions.OnePerPatientOptions.OneResultForEachInterpretationByAbx:
                    {
                        // Both positive and negative can be counted for the same episode, but the
                        // total still grows by one.
                        if (s_betaPosFlag == 1) s_betapos++;
                        if (s_betaNegFlag == 1) s_betaneg++;
                        if (s_betaPosFlag + s_betaNegFlag > 0) s_betatot++;
                        if (s_esblPosFlag == 1) s_esblpos++;
                        if (s_esblNegFlag == 1) s_esblneg++;
                        if (s_esblPosFlag + s_esblNegFlag > 0) s_esbltot++;
                        break;
                    }
            }

            // set Rs flags to 0 for next analysis
            var drugCount = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1);
            // The same drug count as the loop above is passed to reset the one-per-patient flags,
            // and this must run last because every branch above reads those flags.
            modAnalysisRoutines.RisAnalysisRoutines.InitializeRisOnePerPatientFlags(false, drugCount);
        }

        /// <summary>Add an ordered parameter to an SQLite command. Parameters must be added positionally in order.</summary>
        /// <param name="cmd">The command.</param>
        /// <param name="paramValue">The parameter value.</param>
        /// <param name="paramIndex">The current index of the parameter to add to.</param>
        /// <remarks>How command parameters work in Microsoft Data SQLite or System Data SQLite (depends on .NET version):
        /// You can assign values to parameters in any order and assignment can be by name or position.
        /// However, the SQLite engine currently only accepts them in the order in which they appear.
        /// Therefore the way that parameter order is determined by MicrosoftData.SQLite or System.Data.SQLite is:
        /// If any parameters are unnamed, then order of the parameters follows the order in which they were added to SqliteParameterCollection.
        /// They are matched based on the position at which they were added to the collection (not the position of the "?" in the command string).
        /// Parameter name (when matching parameters) begins with either ":" or "@"
        /// If all parameters are named, will be matched by their position in the command. Position of first "?" is 1. Posotion of second "?" is 2, etc etc
        /// If two paramters have the same name, then the both will be bound to the same first "?" appears in the command (only one "?" with that name).
        /// If the number of paramters added does not equal the number of paramaters in the command, then an exception is thrown.
        /// </remarks>
        private static void AddOrderedParameter(SQLiteCommand cmd, object paramValue, ref int paramIndex)
        {
            // Writes into a parameter that must already exist in the command at this position,
            // then advances the index, so successive calls fill slots 0, 1, 2 and so on in the
            // order of the calls.
            cmd.Parameters[paramIndex].Value = paramValue;
            paramIndex++;
        }

        /// <summary>
        /// The dictionary maps a parameter name to its position in the collection; a name that is
        /// not in it makes the dictionary indexer throw KeyNotFoundException.
        /// </summary>
        public static void AddParameterByName(SQLiteCommand cmd, string paramName, Dictionary<string, int> paramDictionary, object paramValue)
        {
            cmd.Parameters[paramDictionary[paramName]].Value = paramValue;
        }

        private static void ResetAllParameters(SQLiteCommand cmd)
        {
            // Sets every parameter to DBNull so that a reused command does not carry values from
            // the previous row into parameters the next row leaves unset.
            for (int i = 0, loopTo = cmd.Parameters.Count - 1; i <= loopTo; i++)
                cmd.Parameters[i].Value = DBNull.Value;
        }

        /// <summary>
        /// Returns a short description of the current study type, either in English or in the
        /// translated resource text.
        /// </summary>
        internal static string GetAnalysisDescription(bool translateDescription)
        {
            string englishDescription = String.Empty;
            string translatedDescription = String.Empty;
            ref Analysis thisanalysis = ref Globals.Analysis;
            // Study types not listed here, and profile options not matched by the inner switch,
            // leave both strings empty, so the method then returns an empty string.
            switch (thisanalysis.Study)
            {
                case AnalysisStudyTypes.RIS:
                    {
                        englishDescription = "RIS and test measurements";
                        translatedDescription = TorroTec_Resources.Resources.RisAndTestMeasurements;
                        break;
                    }

                case AnalysisStudyTypes.ScatterplotSameTestMethod:
                case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                    {
                        englishDescription = "Scatterplot";
                        translatedDescription = TorroTec_Resources.Resources.Scatterplot;
                        // The qualitative suffix is added to both the English and the translated
                        // text, so both stay in step.
                        if (Globals.Analysis.ScatterPlotQualitative)
                        {
                            englishDescription += " (with test interpretations)";
                            translatedDescription += $" ({TorroTec_Resources.Resources.WithTestInterpretations})";
                        }

                        break;
                    }

                case AnalysisStudyTypes.ResistanceProfiles:
                    {
                        switch (thisanalysis.ProfileListingAndSummaryOption)
                        {
                            case ResistanceProfileAnalysisOptions.Listing:
                                {
                                    englishDescription = "Resistance profiles listing";
                                    translatedDescription = TorroTec_Resources.Resources.ResistanceProfilesListing;
                                    break;
                                }

                            case ResistanceProfileAnalysisOptions.Summary:
                                {
                                    englishDescription = "Resistance profiles summary";
                                    translatedDescription = TorroTec_Resources.Resources.ResistanceProfilesSummary;
                                    break;
                                }

                            case ResistanceProfileAnalysisOptions.ListingAndSummary:
                                {
                                    englishDescription = "Resistance profiles listing and summary";
                                    translatedDescription = TorroTec_Resources.Resources.ResistanceProfilesListingAndSummary;
                                    break;
                                }
                        }

                        break;
                    }

                case AnalysisStudyTypes.SusceptibilitySummary:
                    {
                        englishDescription = "Susceptibility summary";
                        translatedDescription = TorroTec_Resources.Resources.SusceptibilitySummary;
                        break;
                    }

                case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                    {
                        if (thisanalysis.MultiSuscAndRis)
                        {
                            englishDescription = "Multi-File %RIS and susceptibility summary";
                            translatedDescription = TorroTec_Resources.Resources.MultiFilePercentRisAndSusceptibilitySummary;
                        }
                        else
                        {
                            englishDescription = "Multi-File susceptibility summary";
                            translatedDescription = TorroTec_Resources.Resources.MultiFileSusceptibilitySummary;
                        }

                        break;
                    }

                case AnalysisStudyTypes.MultiFileRisAndDistributions:
                    {
                        englishDescription = "Multi-File %RIS and distributions";
                        translatedDescription = TorroTec_Resources.Resources.MultiFilePercentRisAndDistributions;
                        break;
                    }

                case AnalysisStudyTypes.IsolateListing:
                    {
                        if (thisanalysis.LineListingAndSummary)
                        {
                            englishDescription = "Isolate listing and summary";
                            translatedDescription = TorroTec_Resources.Resources.IsolateListingAndSummary;
                        }
                        else
                        {
                            englishDescription = "Isolate listing";
                            translatedDescription = TorroTec_Resources.Resources.IsolateListing;
                        }

                        break;
                    }

                case AnalysisStudyTypes.IsolateListingSummary:
                    {
                        englishDescription = "Isolate listing summary";
                        translatedDescription = TorroTec_Resources.Resources.IsolateListingSummary;
                        break;
                    }

                case AnalysisStudyTypes.BacTrack:
                    {
                        englishDescription = "Create dictionary";
                        translatedDescription = TorroTec_Resources.Resources.CreateDictionary;
                        break;
                    }

                case AnalysisStudyTypes.IsolateAlerts:
                    {
                        englishDescription = "Isolate alerts";
                        translatedDescription = TorroTec_Resources.Resources.MicrobiologicalAlerts;
                        break;
                    }

                case AnalysisStudyTypes.CompareDictionaries:
                    {
                        englishDescription = "Compare dictionaries";
                        translatedDescription = TorroTec_Resources.Resources.CompareDictionaries;
                        break;
                    }

                case AnalysisStudyTypes.ClusterAlerts:
                    {
                        englishDescription = "Cluster alerts";
                        translatedDescription = TorroTec_Resources.Resources.ClusterAlerts;
                        break;
                    }

                case AnalysisStudyTypes.SynchronizeClusters:
                    {
                        englishDescription = "Synchronize clusters";
                        translatedDescription = TorroTec_Resources.Resources.SynchronizeClusters;
                        break;
                    }
            }

            string retVal;
            // The English text is used when translation is not requested or when the translated
            // resource is empty, so a missing resource string never yields an empty result while
            // English text exists.
            if (!translateDescription || String.IsNullOrEmpty(translatedDescription))
            {
                retVal = englishDescription;
            }
            else
            {
                retVal = translatedDescription;
            }

            return retVal;
        }

        // creates table structure for alert summary results
        private static void DefineAlertSummaryTable()
        {
            // Sizes the counters to one slot per combined expert rule (upper bound + 1) and resets
            // the laboratory code list to a single slot, clearing totals from any earlier run.
            s_expertRuleCount = new int[Information.UBound(Globals.s_expertRulesAlertCombined, 1) + 1];
            s_expertRuleByLaboratoryCount = new int[Information.UBound(Globals.s_expertRulesAlertCombined, 1) + 1, 1];
            s_laboratorCodesFound = new string[1];
            string genStepDataTable = "AlertSummary";
            // The final table name is derived from the base name and the current file and organism
            // iteration numbers.
            s_isolateAlertsSummaryTableName = AdjustOutputRecordsetName(ref genStepDataTable, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
            int theOutNumFields = 0;
            int n = 0;
            string objOutputString = "";
            // These dates, the field count, the index and the output string are only placeholders
            // needed for the by-ref arguments of the call below.
            DateTime theTestDate1 = DateTime.Parse("0001-01-01");
            DateTime theTestDate2 = DateTime.Parse("0001-01-01");
            // Fills the output field arrays, column headings and other info by ref for the alert
            // summary table and creates an empty parameters table.
            modReports.DefineOutputDataFields(ref s_isolateAlertsSummaryTableName, ref m1_AnalysisLabDataFields, ref m1_OutputFileFields, ref m1_OutputFileFieldsOtherInfo,
                                              ref m1_SummaryColumnHeadings, ref theOutNumFields, ref m1_ProfileDrugsTotalCurrent, ref n, ref objOutputString, ref theTestDate1, ref theTestDate2, createEmptyParametersTable: true);
            // The table is created in the session SQLite file while the field list still includes
            // the row-index field; only after that is the in-memory list realigned.
            TorroTec.SQLite_Database.CreateSQLiteTableDef((Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite), s_isolateAlertsSummaryTableName, m1_OutputFileFields);
            // Both arrays are stripped the same way so that field positions and their extra info
            // stay aligned.
            m1_OutputFileFields = RemoveRowIndexField(m1_OutputFileFields);
            m1_OutputFileFieldsOtherInfo = RemoveRowIndexFieldOtherInfo(m1_OutputFileFieldsOtherInfo);
        }

        // Copied from php code from https://mail.python.org/pipermail/cnp/2014-February/000373.html
        // Source web archive at https://web.archive.org/web/20140321065716/http://www.python.org/ftp/cnp/scripts/RUTVALORPAC.py
        private static bool CheckChileanPatientID(ref string theOriginalID)
        {
            // Checks a mod-11 check digit: body digits are weighted 2 to 7 from the right,
            // repeating, and the last character must equal 11 minus the weighted sum modulo 11,
            // with K standing for 10 and 0 for 11.
            bool retVal;

            // quit if blank
            if (string.IsNullOrEmpty(theOriginalID)) { return true; }

            // IDs whose first four characters are one of these two prefixes, in any case, are
            // accepted without a check.
            string sCompare = Strings.Left(theOriginalID, 4).NullSafeLowerInvariant();
            if (sCompare == "atcc" || sCompare == "nctc") { return true; }

            // Conversion.Val reads only the leading numeric part, so text without a leading
            // nonzero number, such as a value starting with a letter, is rejected.
            if (Conversion.Val(theOriginalID) == 0)
                return false;

            // remove decimal and hyphen if included
            var removeDecimalID = theOriginalID.Replace(".", "");
            // Dots and hyphens are removed so that formatted and plain IDs give the same digit
            // string, e.g. "12-4" becomes "124".
            var removeHyphenID = removeDecimalID.Replace("-", "");

            // extract patient ID *******************
            var theOriginalIDLength = removeHyphenID.Length - 1;
            // The body is every character except the last; more than 9 characters after cleaning
            // are rejected.
            if (removeHyphenID.Length > 9) { return false; }

            // move checksum digit; replace K with 10
            var checksumDigitChile = Strings.Right(removeHyphenID, 1).NullSafeUpperInvariant();
            string checksumDigit;
            // A digit is used as is, K in any case becomes 10, and any other character becomes 12,
            // which can never match because the computed check value only ranges from 1 to 11.
            if (s_decimalDigit.IsMatch(checksumDigitChile))
            {
                checksumDigit = Strings.Right(removeHyphenID, 1);
            }
            else if (checksumDigitChile == "K")
            {
                // equivalent to "k"
                checksumDigit = "10";
            }
            else
            {
                // not a digit
                checksumDigit = "12";
            }

            // check part of calculation
            int sumValue = 0;
            // Positions are weighted by their distance from the right end of the body: distances 1
            // to 6 get weights 2 to 7, and distance 7 wraps back to 2, distance 8 to 3.
            var theOriginalIDLengthFix = theOriginalIDLength;
            for (int i = 1, loopTo = theOriginalIDLengthFix; i <= loopTo; i++)
            {
                int intCounter2 = theOriginalIDLength - i + 1;
                int counter;
                int i2c = intCounter2;
                if (1 <= i2c && i2c <= 6)
                {
                    counter = intCounter2 + 1;
                }
                else
                {
                    counter = (intCounter2 % 7) + 2;
                }

                // Conversion.Val of a single non-digit character gives 0, so a stray letter inside
                // the body adds nothing to the sum.
                sumValue = (int)Math.Round(sumValue + (Conversion.Val((Strings.Mid(removeHyphenID, i, 1)))) * counter);
            }

            // check the remainder
            var nCheck = 11 - (sumValue % 11);
            // Example: for "12-4" the body is 1 and 2 with weights 3 and 2, the sum is 7 and the
            // check value is 11 - 7 = 4, so it passes; a check value of 11 passes only when the
            // check character is 0.
            if (Conversions.ToDouble(checksumDigit) == 0 && nCheck == 11)
            {
                retVal = true;
            }
            else if (nCheck == Conversions.ToDouble(checksumDigit))
            {
                retVal = true;
            }
            else
            {
                retVal = false;
            }

            return retVal;
        }

        #region Removal of row index field:

        // used to adjust the record structure after standardized data
        // removes the Excel row index field from the database table def
        // database query begins with "0" for first positional field instead of "1"
        public static DataField[] RemoveRowIndexField(DataField[] inputFields)
        {
            // Keeps a leading empty slot so that field numbering stays 1-based, then drops the
            // first two input entries, e.g. [empty, rowIndex, A, B] becomes [empty, A, B], one
            // element shorter than the input.
            DataField[] retVal;
            DataField[] emptyFieldArray;
            emptyFieldArray = new DataField[1];
            var resultList = new List<DataField>();
            resultList.AddRange(emptyFieldArray);
            resultList.AddRange(inputFields.Skip(2));
            retVal = resultList.ToArray();
            return retVal;
        }

        /// <summary>
        /// Same realignment for the companion info array; it must be applied together with
        /// RemoveRowIndexField so that indexes keep matching.
        /// </summary>
        public static DataFieldOtherInfo[] RemoveRowIndexFieldOtherInfo(DataFieldOtherInfo[] otherInfo)
        {
            DataFieldOtherInfo[] emptyFieldArray = new DataFieldOtherInfo[1];
            var resultList = new List<DataFieldOtherInfo>();
            resultList.AddRange(emptyFieldArray);
            resultList.AddRange(otherInfo.Skip(2));
            return resultList.ToArray();
        }
        #endregion

        internal static bool TryParseFloat(ref string drugResultString, ref float retVal)
        {
            // Whole-number and decimal text such as "0.5" both parse. On failure the
            // output becomes 0 and false is returned.
            bool retValBool = float.TryParse(drugResultString, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out float floatRetVal);
            // Invariant culture with NumberStyles.Float accepts signs, a dot as the decimal
            // separator and exponents such as "1e3", but a comma in "1,5" makes parsing fail; the
            // input string is never changed.
            retVal = floatRetVal;
            return retValBool;
        }
    }
}
