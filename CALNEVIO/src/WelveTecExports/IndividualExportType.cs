/*
 * Builds the individual line-listing export, where the drugs kept for an isolate depend on its
 * pathogen and specimen type. SetupDrugRestrictions builds a static two-level table once, mapping
 * a pathogen code and then a specimen type to the allowed drug codes.
 * PopulateExportSpecificIsolateFields filters the guideline drug pairs through that table and
 * stores only exportable LineListingDrugResult objects. ToString writes one line per stored
 * result, or one line with empty drug values, and appends AB_CLASS as the last column to match
 * GetHeader. IndividualExport runs the inherited GenerateCommonExport with this type and passes
 * default(DateTime) for both period dates, unlike the fungal export.
 */
using System;
using System.Linq;
using System.Data;
using System.Collections.Generic;
using TorroTec;
using TorroTec.GLASS.Library;

namespace CALNEVIO.WelveTecExports
{
    class IndividualExportType : WelveTecBase
    {
        public IndividualExportType() : base() { }

        /// <summary>
        /// Static, so a single value is shared by every instance; it starts empty and is written as
        /// the last column of each row.
        /// </summary>
        public static string AB_CLASS { get; private set; } = String.Empty;

        /// <summary>
        /// Initialised once when the type is first used, and its sets are shared by every isolate,
        /// so changing a set here would affect all later filtering.
        /// </summary>
        private static readonly Dictionary<string, Dictionary<string, HashSet<string>>> s_individualDrugRestrictions = SetupDrugRestrictions();
        protected override void PopulateExportSpecificIsolateFields(IDataReader measurementReader, IDataReader interpretationReader, Dictionary<string, int> readerDataFields, Dictionary<string, Dictionary<string, Dictionary<TorroTec.Drug.TestCodes, List<string>>>> antibioticLookup, List<Tuple<string, string>> guidelineDrugCodeSets, string calnevioOrganismCode)
        {
            // Both lookups use the dictionary indexer, so a PATHOGEN with no entry, or a SPECIMEN
            // missing under that pathogen, throws KeyNotFoundException. The sets use the default
            // case-sensitive comparer, so "sxt" does not match "SXT", unlike the fungal filter.
            var individualDrugCodes = guidelineDrugCodeSets.Where(d => s_individualDrugRestrictions[PATHOGEN][SPECIMEN].Contains(d.Item2)).ToList();
            individualDrugCodes.ForEach(group =>
            {
                // Item2 is the drug code just checked and goes before Item1; the false flag is
                // where this call differs from the fungal one.
                var antibioticResult = new LineListingDrugResult(measurementReader, interpretationReader, group.Item2, group.Item1, false, calnevioOrganismCode, antibioticLookup);
                // Only exportable results are stored, so an isolate whose drugs all fail this
                // check ends up on the single empty-result line in ToString.
                if (antibioticResult.IsExportable())
                {
                    AntibioticResults.Add(antibioticResult);
                }
            });
        }
        protected override List<string> GetHeader()
        {
            // The columns are CommonHeader plus AB_CLASS, which ToString appends last on every
            // line.
            return new List<string>(LorneRia_DataFields.CommonHeader.Concat(new[] {
                WHO_Individual_Headers.AB_CLASS.Export_Name
            }));
        }
        public override string ToString()
        {
            var results = new List<string>();
            var commonValues_FirstSet = GetRepetedNonAntibioticValues_FirstSet();
            var commonValues_SecondSet = GetRepetedNonAntibioticValues_SecondSet();

            if (AntibioticResults.Count == 0)
            {
                // This keeps one line per isolate even with no drug results: PATIENT_ID is built
                // from an empty string and the empty template fills the drug columns.
                results.Add(commonValues_FirstSet.Concat(new[] { PATIENT_ID(string.Empty) }).Concat(commonValues_SecondSet).Concat(LineListingDrugResult.EmptyCommonExportValueTemplate).Concat(new[] { AB_CLASS }).ToLine(",", false, "\"\""));
            }
            else
            {
                foreach (var antibioicResult in AntibioticResults)
                    results.Add(commonValues_FirstSet.Concat(new[] { PATIENT_ID(antibioicResult.ANTIBIOTIC) }).Concat(commonValues_SecondSet).Concat(antibioicResult.GetCommonExportValues()).Concat(new[] { AB_CLASS }).ToLine(",", false, "\"\""));
            }

            // Lines are joined with CRLF, with none after the last; an isolate with three results
            // yields three lines that share the same non-drug values.
            return String.Join("\r\n", results);
        }

        private const string IndividualReportFileName = "Individual.rpt";

        public static void IndividualExport(FileNameInfo[] inputFiles, bool encryptSpecimenNumber, int dataYear,
            string exportFilePath, string exportFileName)
        {
            GenerateCommonExport<IndividualExportType>(inputFiles, encryptSpecimenNumber, dataYear, Globals.ApplicationGLASS_IndividualMacroTemplatePath, IndividualReportFileName, exportFilePath, exportFileName, default(DateTime), default(DateTime));
        }

        /// <summary>
        /// Builds the pathogen, then specimen type, then drug-code table. A set passed in directly,
        /// such as stdGenTobra under ACISPP, is the same HashSet instance under several specimen
        /// keys, while a set wrapped in new HashSet is a separate copy. A specimen type not listed
        /// under a pathogen, such as URINE under ACISPP, has no entry at all.
        /// </summary>
        private static Dictionary<string, Dictionary<string, HashSet<string>>> SetupDrugRestrictions()
        {
            // Each local is a reusable drug code set; the codes it lists, not the local's name,
            // decide which drugs are kept.
            var stdGenTobra = new HashSet<string> { "TGC", "MNO", "GEN", "AMK", "IPM", "MEM", "DOR", "COL" };
            var sxtCipLvxCtxCroCazFepImiMerEtpColDorCxm = new HashSet<string> { "SXT", "CIP", "LVX", "CRO", "CTX", "CAZ", "FEP", "IPM", "MEM", "ETP", "DOR", "COL", "CXM" };
            var mecSxtCipLvxCtxCroCazFepImiMerEtpColDorNitCxm = new HashSet<string>{ "MEC", "SXT", "CIP", "LVX", "CRO", "CTX", "CAZ", "FEP", "IPM", "MEM", "ETP", "DOR", "COL", "CXM" };
            var gatCxmCfmAzmSptCip = new HashSet<string> { "GEN", "CRO", "CFM", "AZM", "SPT", "CIP" };
            var pxtRifAxcGatCtx = new HashSet<string> { "PEN", "RIF", "CIP", "CRO", "CTX" };
            var cmpAmcSxtCipLvxCtxCroCazAzm = new HashSet<string> { "CHL", "AMP", "SXT", "CIP", "LVX", "CRO", "CTX", "CAZ", "AZM" };
            var sxtCipLvxCtxCroCazImiMerEtpDor = new HashSet<string> { "SXT", "CIP", "LVX", "CRO", "CTX", "CAZ", "IPM", "MEM", "ETP", "DOR" };
            var foxOxa = new HashSet<string> { "FOX", "OXA" };
            var exxAxcCtxCroSxtCxm = new HashSet<string> { "PEN", "OXA", "CRO", "CTX", "SXT", "CXM" };
            var cazTicTmpGatAmkTbmImiMerDorCol = new HashSet<string> { "CAZ", "TZP", "GEN", "AMK", "TOB", "IPM", "MEM", "DOR", "COL" };

            // Keys come from the Pathogens and SpecimenTypes constants. Supporting a new specimen
            // type for a pathogen means adding an entry here, or the filter in
            // PopulateExportSpecificIsolateFields throws for isolates of that kind.
            var retVal = new Dictionary<string, Dictionary<string, HashSet<string>>>()
            {
                { Pathogens.ACISPP, new Dictionary<string, HashSet<string>>() {
                    { SpecimenTypes.BLOOD, stdGenTobra },
                    { SpecimenTypes.CEREBROSPINAL_FLUID, stdGenTobra },
                    { SpecimenTypes.LOWER_RESPIRATORY_TRACT, stdGenTobra}
                } },
                { Pathogens.KLEPNE, new Dictionary<string, HashSet<string>>() {
                    { SpecimenTypes.BLOOD, sxtCipLvxCtxCroCazFepImiMerEtpColDorCxm },
                    { SpecimenTypes.CEREBROSPINAL_FLUID, sxtCipLvxCtxCroCazFepImiMerEtpColDorCxm },
                    { SpecimenTypes.LOWER_RESPIRATORY_TRACT, sxtCipLvxCtxCroCazFepImiMerEtpColDorCxm },
                    { SpecimenTypes.URINE, new HashSet<string>(mecSxtCipLvxCtxCroCazFepImiMerEtpColDorNitCxm) },
                 } },
                { Pathogens.ESCCOL, new Dictionary<string, HashSet<string>>() {
                    { SpecimenTypes.BLOOD, sxtCipLvxCtxCroCazFepImiMerEtpColDorCxm },
                    { SpecimenTypes.CEREBROSPINAL_FLUID, sxtCipLvxCtxCroCazFepImiMerEtpColDorCxm },
                    { SpecimenTypes.LOWER_RESPIRATORY_TRACT, sxtCipLvxCtxCroCazFepImiMerEtpColDorCxm },
                    { SpecimenTypes.URINE, new HashSet<string>{ "SXT","CIP","LVX","CRO","CTX", "CAZ","FEP","IPM","MEM","ETP","DOR","COL","NIT","MEC",
                    "CXM"} },
                } },
                { Pathogens.HAEINF, new Dictionary<string, HashSet<string>>() {
                    { SpecimenTypes.BLOOD, new HashSet<string>{ "AMP", "AMC", "CRO", "CTX", "SXT", "CXM", "CLR" } },
                    { SpecimenTypes.CEREBROSPINAL_FLUID, new HashSet<string>{ "AMP", "AMC", "CRO", "CTX", "SXT", "CXM"} },
                    { SpecimenTypes.LOWER_RESPIRATORY_TRACT, new HashSet<string>{ "AMP", "AMC", "CRO", "CTX", "CIP", "LVX", "SXT", "CXM", "CLR"} },
                } },
                { Pathogens.NEIGON, new Dictionary<string, HashSet<string>>() {
                    { SpecimenTypes.ANORECTAL, new HashSet<string>(gatCxmCfmAzmSptCip) },
                    { SpecimenTypes.PHARYNGEAL, new HashSet<string>(gatCxmCfmAzmSptCip) },
                    { SpecimenTypes.UROGENITAL, new HashSet<string>(gatCxmCfmAzmSptCip) },
                } },
                { Pathogens.NEIMEN, new Dictionary<string, HashSet<string>>() {
                    { SpecimenTypes.BLOOD, new HashSet<string>(pxtRifAxcGatCtx) },
                    { SpecimenTypes.CEREBROSPINAL_FLUID, new HashSet<string>(pxtRifAxcGatCtx) },
                } },
                { Pathogens.PSEAER, new Dictionary<string, HashSet<string>>() {
                    { SpecimenTypes.BLOOD, new HashSet<string>(cazTicTmpGatAmkTbmImiMerDorCol) },
                    { SpecimenTypes.CEREBROSPINAL_FLUID, new HashSet<string>(cazTicTmpGatAmkTbmImiMerDorCol) },
                } },
                { Pathogens.SALSPP, new Dictionary<string, HashSet<string>>() {
                    { SpecimenTypes.BLOOD, new HashSet<string>{"CIP","LVX","CRO","CAZ","CTX","IPM","MEM","ETP","DOR"} },
                    { SpecimenTypes.STOOL, new HashSet<string>(sxtCipLvxCtxCroCazImiMerEtpDor) },
                } },
                { Pathogens.SALTYP, new Dictionary<string, HashSet<string>>() {
                    { SpecimenTypes.BLOOD, new HashSet<string>(cmpAmcSxtCipLvxCtxCroCazAzm) },
                    { SpecimenTypes.STOOL, new HashSet<string>(sxtCipLvxCtxCroCazImiMerEtpDor) },
                } },
                { Pathogens.SALPAR, new Dictionary<string, HashSet<string>>() {
                    { SpecimenTypes.BLOOD, new HashSet<string>(cmpAmcSxtCipLvxCtxCroCazAzm) },
                    { SpecimenTypes.STOOL, new HashSet<string>(sxtCipLvxCtxCroCazImiMerEtpDor) },
                } },
                { Pathogens.SHISPP, new Dictionary<string, HashSet<string>>() {
                    { SpecimenTypes.STOOL, new HashSet<string>{ "SXT", "CIP", "LVX", "CRO", "CTX", "CAZ", "AZM" } },
                } },
                { Pathogens.STAAUR, new Dictionary<string, HashSet<string>>() {
                    { SpecimenTypes.BLOOD, new HashSet<string>(foxOxa) },
                    { SpecimenTypes.CEREBROSPINAL_FLUID, new HashSet<string>(foxOxa) },
                    { SpecimenTypes.LOWER_RESPIRATORY_TRACT, new HashSet<string>(foxOxa) },
                } },
                { Pathogens.STRPNE, new Dictionary<string, HashSet<string>>() {
                    { SpecimenTypes.BLOOD, new HashSet<string>{ "PEN","OXA","CRO", "CTX", "SXT", "ERY", "CXM" } },
                    { SpecimenTypes.LOWER_RESPIRATORY_TRACT, new HashSet<string>(exxAxcCtxCroSxtCxm) },
                    { SpecimenTypes.CEREBROSPINAL_FLUID, new HashSet<string>(exxAxcCtxCroSxtCxm) },
                } }
            };
            return retVal;
        }
    }

}
