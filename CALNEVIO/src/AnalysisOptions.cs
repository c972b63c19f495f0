/*
 * Options of the analysis being run: one isolate per patient, test methods, histogram ranges,
 * profile and line-listing options. A structure, copied and compared field by field like Analysis.
 */
namespace CALNEVIO
{
    internal partial struct AnalysisOptions
    {
        /// <summary>
        /// NONE is declared first, so it is the zero value and the unit that a default
        /// AnalysisOptions holds.
        /// </summary>
        internal enum AnalysisDuplicateUnitModes
        {
            NONE,
            ByIsolate,
            ByPatient,
            ByTimeIntervalOrPhenotype,
        }

        /// <summary>
        /// NotSet is the zero member, so a default AnalysisOptions holds NotSet rather than None,
        /// which has the value 1. This lets an option that was never assigned be told apart from
        /// one set to None.
        /// </summary>
        internal enum OnePerPatientOptions
        {
            NotSet,
            None,
            AllIsolates,
            NoOnePerPatient,
            NoPatientFilter,
            FirstIsolate,
            FirstIsolate_Adjusted,
            FirstIsolateWithAbxResults,
            FirstIsolateDuringEpisode,
            FirstIsolatePerYear,
            MostResistantResultByAbx,
            MostSusceptibleResultByAbx,
            AverageResultByAbx,
            OneResultForEachInterpretationByAbx,
            MoreSevereOrganismDuringEpisode,
            SequentialIsolates,
            EARSNetRules,
            EucastMentioned,
            FullYear,
            Hospital_Isolate,
            SizeAlone,
            AlwaysCloneByPatientID,
            CloneIfDifferentDrugResults,
            CloneIfDifferentOrganism,
        }

        public OnePerPatientOptions OnePerPatientOption;
        public AnalysisDuplicateUnitModes AnalysisDuplicateUnit;
        /// <summary>
        /// Each episode and phenotype int or array sits beside a bool with a matching name. The
        /// struct holds both independently, so a stored value stays in place when its flag is
        /// false.
        /// </summary>
        public bool EpisodeIntervalUse;
        public int EpisodeIntervalFirst;
        public bool EpisodeIntervalPreviousUse;
        public int EpisodeIntervalPrevious;
        public bool PhenotypeDefinitionUse;
        public bool PhenotypeAntibioticsAllUse;
        public bool PhenotypeDifferencesMajorUse;
        /// <summary>
        /// Null in a default value. Copying the struct shares this array with the source, as it
        /// does NumBarsHistogram.
        /// </summary>
        public int[] ByPhenotypeAntibiotics;

        public bool UseExpertInterpretations;
        public bool UseDynamicBreakpoints;
        public bool CombineTestMethods;
        public int CombineTestMethodsPriority;
        public bool DoNotRoundHalfDilutions;
        public bool RISCounts;
        public bool EncryptPatientInfo;

        /// <summary>
        /// Disk bounds are ints while the MIC bounds are floats, so the MIC limits can hold
        /// fractional concentrations such as 0.125.
        /// </summary>
        public int LowDiskValue;
        public int HighDiskValue;
        public float LowMicValue;
        public float HighMicValue;
        public short[] NumBarsHistogram;
        public bool HistogramQCLines;
        public string HistogramQCStrain;
        public bool HistogramEnableMICPanels;
        public string HistogramMICPanel;
        public bool HistogramShowLegend;
        public bool ScatterPlotCounts;
        public bool RegressionLine;

        /// <summary>
        /// Each minimum is paired with an enable flag, and the number is kept even while its flag
        /// is off.
        /// </summary>
        public bool RIS_EnableMinimumNumberOfIsolates;
        public int RIS_MinimumNumberOfIsolates;
        public bool RIS_EnableMinimumPercentageOfIsolates;
        public int RIS_MinimumPercentageOfIsolates;

        public bool ResistanceProfilesSortVariable;
        public bool ProfilesOmitWithMissingAbx;
        public int ProfilesOmitNumMissingAbx;
        public bool ProfileIntWithSusc;
        public bool ProfileSummaryByIsolate;
        public bool LineListSummaryByIsolate;
        public bool LineListTestInterpretations;
        public bool HorizontalAntimicrobialResults;
        public string NosocomialListingScreenColumnName;
        public string OrganismGroupFile;
    }
}
