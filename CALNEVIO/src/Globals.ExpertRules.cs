/*
 * The part of the shared state that holds the laboratory's expert rules.
 */
namespace CALNEVIO
{
    internal static partial class Globals
    {
        /// <summary>
        /// No field here has an initializer, so each is null until assigned; unlike the 1-based
        /// selection arrays, no one-element empty array stands in for an empty rule set.
        /// </summary>
        public static ExpertRule[] s_expertRulesUserDefined;
        public static ExpertRule[] s_expertRulesPreDefined;
        public static ExpertRule[] s_expertRulesAlertCombined;
        public static ExpertRule[] s_expertRulesAlertCombinedDataEntry;
        /// <summary>
        /// This is a single rule, not an array, and it is also null until set.
        /// </summary>
        public static ExpertRule s_expertRuleUserDefinedTemp;
        public static ExpertRule[] s_expertRulesAbxReporting;
        public static ExpertRule[] s_expertRulesAbxReportingDataEntry;
        public static ExpertRule s_expertRulesAbxReportingTemp;
        public static ExpertRule[] s_expertRulesAbxInterpretation;
        public static ExpertRule[] s_expertRulesAbxInterpretationDataEntry;
    }
}
