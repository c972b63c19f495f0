/*
 * Module-level state of the analysis routines: the current file and organism of the run, running
 * counts and rates per antibiotic, regression sums, the BacTrack database and the prepared inserts
 * of the summary tables, and the previous run's options that decide what must be re-read.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        // Position of the run
        internal static int m1_AnalysisFileNumber;
        internal static int m1_AnalysisFileIterationNumber;
        internal static int m1_OrganismIterationNumber;
        // The text file the run's output wrote last, the organism iteration that wrote it, where that organism's rows start,
        // the columns of the organism before it and its own columns (SaveRecordsetToTextFile)
        internal static (string File, int Iteration, long Start, List<TorroTec.DataField> Before, List<TorroTec.DataField> Columns) s_textFileOfRun;
        internal static bool m1_AnalyzingPartTwo;
        internal static bool m1_DisplayMessages;
        internal static bool m1_ClusterAlertsNeedsProfiles;
        internal static ClusterAnalysisMethod m1_AnalysisClusterAlgorithm;
        internal static DataFieldOtherInfo[] m1_OutputFileFieldsOtherInfo;
        internal static int[] m1_ProfileDrugsPrimaryCurrent;
        internal static int[] m1_ProfileDrugsTotalCurrent;
        /// <summary>
        /// Allocated once, when the type is first used, with 201 elements, so valid indices run
        /// from 0 through 200.
        /// </summary>
        internal static string[] m1_SummaryColumnHeadings = new string[201];
        internal static NHSN_MDRO m_MDROOrganisms;

        internal static long s_iterationCountTotal;
        internal static long s_iterationCountOrg;
        internal static long s_iterationCountOrgSelection;
        /// <summary>
        /// For a susceptibility summary study, MakeSuscSummaryTempFile takes the row's isolate
        /// count from this field and its patient count from the next one, and writes no row when
        /// both are zero. Both are long, but they are cast to int there, so a value above
        /// int.MaxValue does not fit.
        /// </summary>
        internal static long s_thisOrganismRecordCount;
        internal static long s_thisOrganismPatientCount;
        /// <summary>
        /// Indexed by m1_AnalysisFileNumber. Every study other than the susceptibility summary
        /// reads its row counts from this array and the next one, so both need an element at each
        /// file number in use.
        /// </summary>
        internal static long[] s_thisFileCountOrgSelection;
        internal static long[] s_thisFileCountPatientSelection;
        internal static bool[] s_patientColumnFlag;
        internal static int[] s_expertRuleCount;
        internal static string[] s_currentEpisodePhenotypes;
        internal static string[] s_laboratorCodesFound;
        /// <summary>
        /// This code and s_fileLabCode go into the country and laboratory columns of every
        /// susceptibility summary row that is written.
        /// </summary>
        internal static string s_fileCountryCode;
        internal static string s_fileLabCode;
        internal static string s_dataFileFormat;
        internal static string s_summaryColumnFieldType;
        /// <summary>
        /// A Microsoft.VisualBasic Collection, whose items are numbered from 1 rather than 0.
        /// </summary>
        internal static Microsoft.VisualBasic.Collection s_columnCollection;
        internal static DateTime s_lowestDate;
        internal static DateTime s_highestDate;
        internal static float s_ageStartValue;
        internal static float s_ageEndValue;
        internal static int s_numAnalysisAntibiotics;
        /// <summary>
        /// Inclusive upper bound of the drug loops in MakeSuscSummaryTempFile, which start at index
        /// 1. The per-antibiotic rate arrays and Globals.s_numTestedByDrug are read up to this
        /// index, so each needs at least this value plus one elements.
        /// </summary>
        internal static int s_numAnalysisAntibioticsTruncated;
        internal static bool s_analysisNeedsExpertAlerts;
        internal static bool s_retrieveImplicatedAntibiotics;
        internal static bool s_modifyAnalysisRecordsetInterpretations;

        // Options of the previous run
        internal static bool s_analyzeFilesSeparatelyPrevious;
        internal static bool s_calculateAgeGroupRowsPrevious;
        internal static bool s_groupOrganismsPrevious;
        internal static bool s_modifyAnalysisRecordsetInterpretationsPrevious;
        internal static string s_laboratoryConfigurationFilePrevious;

        // Per antibiotic: this isolate's result (flags), counts and rates
        internal static int[] s_resistantFlag;
        internal static int[] s_intermediateFlag;
        internal static int[] s_susceptibleFlag;
        internal static int[] s_susceptibleDoseDependentFlag;
        internal static int[] s_nonSusceptibleFlag;
        internal static int[] s_wildTypeFlag;
        internal static int[] s_nonWildTypeFlag;
        internal static int[] s_unknownFlag;
        internal static int[] s_resistantUnkFlag;
        internal static int[] s_intermediateUnkFlag;
        internal static int[] s_susceptibleUnkFlag;
        internal static int[] s_susceptibleDoseDependentUnknownFlag;
        internal static int[] s_nonSusceptibleUnkFlag;
        internal static int[] s_wildTypeUnkFlag;
        internal static int[] s_nonWildTypeUnkFlag;

        internal static int[] s_resistantCount;
        internal static int[] s_intermediateCount;
        internal static int[] s_susceptibleCount;
        internal static int[] s_susceptibleDoseDependentCount;
        internal static int[] s_nonSusceptibleCount;
        internal static int[] s_wildTypeCount;
        internal static int[] s_nonWildTypeCount;
        internal static int[] s_unknownCount;
        internal static int[] s_resistantUnkCount;
        internal static int[] s_intermediateCountUnk;
        internal static int[] s_susceptibleUnkCount;
        internal static int[] s_susceptibleDoseDependentUnkCount;
        internal static int[] s_nonSusceptibleUnkCount;
        internal static int[] s_wildTypeUnkCount;
        internal static int[] s_nonWildTypeUnkCount;

        /// <summary>
        /// Worked example for the resistant summary column: a rate of 30 here plus 3.33 in
        /// s_resistantUnknownRates gives 33.33, which is stored as 33.3 once it is formatted to one
        /// decimal.
        /// </summary>
        internal static float[] s_resistantRates;
        internal static float[] s_intermediateRates;
        /// <summary>
        /// Worked example for the non-resistant summary column: susceptible 60, intermediate 10 and
        /// susceptible-dose-dependent 5, with every other summed rate at 0, give 75.
        /// </summary>
        internal static float[] s_susceptibleRates;
        internal static float[] s_susceptibleDoseDependentRates;
        internal static float[] s_nonSusceptibleRates;
        internal static float[] s_wildTypeRates;
        internal static float[] s_nonWildTypeRates;
        internal static float[] s_unknownRates;
        internal static float[] s_resistantUnknownRates;
        internal static float[] s_intermediateUnknownRates;
        internal static float[] s_susceptibleUnknownRates;
        internal static float[] s_susceptibleDoseDependentUnknownRates;
        internal static float[] s_nonSusceptibleUnknownRates;
        internal static float[] s_wildTypeUnknownRates;
        internal static float[] s_nonWildTypeUnknownRates;
        internal static float[] s_notTested;
        internal static float[] s_logmicsum;

        // Beta-lactamase and ESBL results
        internal static int s_betaPosFlag;
        internal static int s_betaNegFlag;
        internal static int s_betaPosCount;
        internal static int s_betaNegCount;
        internal static int s_betatot;
        internal static float s_betapos;
        internal static float s_betaneg;
        internal static int s_esblPosFlag;
        internal static int s_esblNegFlag;
        internal static int s_esblPosCount;
        internal static int s_esblNegCount;
        internal static int s_esbltot;
        internal static float s_esblpos;
        internal static float s_esblneg;

        // Scatterplot regression
        internal static int s_graphTot;
        internal static int s_regressTot;
        internal static float s_sumx;
        internal static float s_sumy;
        internal static float s_sumx2;
        internal static float s_sumy2;
        internal static float s_sumxy;
        internal static float s_regressionSlope;
        internal static float s_yIntercept;

        // BacTrack database and the prepared inserts of the summary tables
        internal static SQLiteConnection BacTrackConnection;
        internal static SQLiteTransaction s_bacTrackInsertTrans;
        internal static bool s_bacTrackLookUpRisFile;
        internal static int s_numBacTrackSuscAntibiotics;
        internal static SQLiteCommand s_bacTrackRisDictionaryInsertCmd;
        internal static Dictionary<string, int> s_bacTrackRisDictionaryParameters;
        /// <summary>
        /// Built on the first summary row that has any isolates or patients, then reused. Each
        /// later row resets its parameters and binds them again, and the command stays on the
        /// connection passed to that first call. Setting this field to null makes the next row
        /// build a new command.
        /// </summary>
        internal static SQLiteCommand s_multiSuscInsertCmd;
        /// <summary>
        /// Filled through the ref argument when the command above is built, and passed to every
        /// AddParameterByName call together with that command. It is rebuilt only when the command
        /// is.
        /// </summary>
        internal static Dictionary<string, int> s_multiSuscParameters;
    }
}
