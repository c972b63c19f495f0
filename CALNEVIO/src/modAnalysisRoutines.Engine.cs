/*
 * The pieces of the analysis engine that the other modAnalysisRoutines files call and that no
 * file held: the output and SaTScan tables of the run, table naming, sorting, the expansion of
 * abridged drug criteria and small readers of the current record.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        private const string ModuleName = "modAnalysisRoutines";

        /// <summary>The analysis organism a FindSpecies helper works on (index into s_analysisOrganisms).</summary>
        private struct cx_AnalysisOrganisms
        {
            public int i;
        }

        // Fields of the output tables, without the row index column, as the insert commands use them
        internal static DataField[] ProfileListingFields;
        internal static DataField[] ProfileSummaryFields;
        internal static DataField[] BacTrackRisDictionaryFields;
        internal static DataField[] ClusterAlertsDetailsFields;
        internal static DataField[] ClusterListingFields;
        internal static DataField[] ClusterAlertsSummaryFields;

        /// <summary>
        /// The name of an output table of the run: the study's base name, "_File_", the file iteration,
        /// "_Org_" and the organism iteration (as the DalmeRix and profile lookups read them), so that each file and organism analysed separately has its own table.
        /// </summary>
        internal static string AdjustOutputRecordsetName(ref string theRecordsetName, ref int theFileIterationNumber, ref int theOrganismIterationNumber)
        {
            return string.Format(CultureInfo.InvariantCulture, "{0}_File_{1}_Org_{2}", theRecordsetName, theFileIterationNumber, theOrganismIterationNumber);
        }


        /// <summary>The nosocomial listing study writes one table, whatever the file or organism.</summary>
        internal static partial class NosocomialListing
        {
            internal static string OutputRecordsetName { get; } = "NosocomialListing";
        }

        /// <summary>
        /// ORDER BY text from the sort fields in order: blank fields are left out, plain column
        /// names are bracketed and expressions (holding brackets or parentheses) kept as written.
        /// </summary>
        private static string MakeSortExpression(params string[] sortFields)
        {
            return string.Join(", ", sortFields.Where(field => !string.IsNullOrWhiteSpace(field))
                .Select(field => field.IndexOfAny(new[] { '[', '(' }) >= 0 ? field : "[" + field + "]"));
        }

        /// <summary>
        /// Rebuilds the drug criteria of a rule from its abridged form. An abridged criterion holds one
        /// antibiotic (or list of antibiotics) with all its comparisons in TextValues, as tab-separated
        /// pairs of comparison type and value; the drug criteria hold one comparison each. Slot 0 of
        /// both arrays is unused.
        /// </summary>
        internal static void ParseDrugCriteriaAbridged(ref Criteria[] theDrugCriteria, ref Criteria[] theDrugCriteriaAbridged)
        {
            var expanded = new List<Criteria> { theDrugCriteria != null && theDrugCriteria.Length > 0 ? theDrugCriteria[0] : new Criteria() };
            for (int x = 1; x <= Information.UBound(theDrugCriteriaAbridged, 1); x++)
            {
                Criteria abridged = theDrugCriteriaAbridged[x];
                string[] values = (abridged.TextValues ?? string.Empty).Split(new[] { '\t' }, StringSplitOptions.RemoveEmptyEntries);
                for (int pair = 0; pair + 1 < values.Length; pair += 2)
                {
                    Criteria criterion = abridged;
                    criterion.AntibioticComparisonType = (int)Math.Round(Conversion.Val(values[pair]));
                    criterion.AntibioticComparisonValue = (float)Conversion.Val(values[pair + 1]);
                    expanded.Add(criterion);
                }
            }
            theDrugCriteria = expanded.ToArray();
        }

        /// <summary>The laboratory antibiotic (1-based index in s_labDrugs) with this code, or 0.</summary>
        internal static int GetAntibioticNumber(ref string theAntibioticCode)
        {
            string code = (theAntibioticCode ?? string.Empty).Trim();
            for (int i = 1; i <= Information.UBound(Globals.s_labDrugs, 1); i++)
            {
                if (string.Equals(Globals.s_labDrugs[i].DrugCodeComplete, code, StringComparison.OrdinalIgnoreCase) || string.Equals(Globals.s_labDrugs[i].DrugCode, code, StringComparison.OrdinalIgnoreCase))
                    return i;
            }
            return 0;
        }

        /// <summary>
        /// Reads a zone diameter as a number: a leading relation sign (&lt;, &gt;, =) is dropped.
        /// False when no number remains.
        /// </summary>
        internal static bool TryParseZoneDiameter(ref string theResultString, ref float theValue)
        {
            string text = (theResultString ?? string.Empty).Trim().TrimStart('<', '>', '=').Trim();
            return float.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out theValue);
        }

        /// <summary>
        /// The quarter of a date, as Week gives the week: "Q1-24" stored, or the first letter of the
        /// localized word for display.
        /// </summary>
        public static string Quarter(DateTime theDate, bool ifDisplay = false)
        {
            string quarter = DateAndTime.DatePart(DateInterval.Quarter, theDate).ToString(CultureInfo.InvariantCulture) + $"-{theDate.ToInvarientString("yy")}";
            return ifDisplay ? Strings.Left(TorroTec.TorroTec_Resources.Resources.Quarter, 1) + quarter : "Q" + quarter;
        }

        /// <summary>
        /// GLASS origin of an infection: an origin given in the record (HO or CO) is kept;
        /// outpatients (location types out, com, eme, nur and o) are of community origin;
        /// otherwise a specimen taken on the third day in hospital or later (the day of admission
        /// is day 1) is of hospital origin, an earlier one of community origin. Without both dates
        /// the origin is unknown.
        /// </summary>
        internal static string CalculateGLASSInfectionOrigin(DateTime theDateOfAdmission, DateTime theSpecimenDate, string theWardType, string theInfectionOrigin)
        {
            string origin = (theInfectionOrigin ?? string.Empty).Trim().ToUpperInvariant();
            if (origin == TorroTec.GLASS.Library.StratifierCodes.Origin.Hospital || origin == TorroTec.GLASS.Library.StratifierCodes.Origin.Community)
                return origin;
            if (s_outpatientLocationTypes.Contains((theWardType ?? string.Empty).Trim().ToLowerInvariant()))
                return TorroTec.GLASS.Library.StratifierCodes.Origin.Community;
            if (theDateOfAdmission == default || theSpecimenDate == default)
                return TorroTec.GLASS.Library.StratifierCodes.UNKNOWN;
            return (theSpecimenDate.Date - theDateOfAdmission.Date).TotalDays >= 2
                ? TorroTec.GLASS.Library.StratifierCodes.Origin.Hospital
                : TorroTec.GLASS.Library.StratifierCodes.Origin.Community;
        }

        /// <summary>The distinct phenotypes of an episode, in their first order (both lists 1-based).</summary>
        private static void DetermineUniquePhenotypes(ref string[] thePhenotypes, ref string[] theUniquePhenotypes)
        {
            var unique = new List<string> { null };
            for (int i = 1; i <= Information.UBound(thePhenotypes, 1); i++)
            {
                if (!unique.Skip(1).Contains(thePhenotypes[i] ?? string.Empty)) unique.Add(thePhenotypes[i] ?? string.Empty);
            }
            theUniquePhenotypes = unique.ToArray();
        }

        /// <summary>The organism named in summary rows: the current organism (or group) name.</summary>
        internal static string SummarizedAnalysisOrganismsName(string theOrganismName)
        {
            return (theOrganismName ?? string.Empty).Trim();
        }

        /// <summary>The isolate criteria of the analysis, as shown to the user, joined for summary rows.</summary>
        internal static string SummarizedAnalysisCriteria()
        {
            return string.Join("; ", (Globals.s_criteria ?? Array.Empty<Criteria>()).Skip(1).Select(criterion => criterion.DisplayText).Where(text => !string.IsNullOrWhiteSpace(text)));
        }
    }
}
