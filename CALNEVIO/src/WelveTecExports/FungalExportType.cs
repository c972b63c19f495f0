/*
 * Builds fungal line-listing export rows for each isolate. PopulateExportSpecificIsolateFields
 * keeps the guideline drug pairs whose code is in the fungal set, wraps each in a
 * LineListingDrugResult and stores those that carry a result. It then reads the AST and
 * identification method columns when the reader has them. ToString writes one line per stored drug
 * result, or one line with empty drug values, in the column order of GetHeader. FungalExport
 * starts the run through the inherited GenerateCommonExport with this type, the fungal template
 * path and the report file name.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using TorroTec;

namespace CALNEVIO.WelveTecExports
{
    class FungalExportType : WelveTecBase
    {
        /// <summary>
        /// Public table from lowercase three-letter keys to the fungal drug codes listed for each
        /// key, compared case-sensitively for both keys and codes; ISV and FCT, though in
        /// s_fungalDrugs, appear in none of these sets.
        /// </summary>
        public static readonly Dictionary<string, HashSet<string>> DrugBugInterpretationRestrictions = new Dictionary<string, HashSet<string>>
        {
            { "cal", new HashSet<string> { "ANI","CAS","FLU","MIF","VOR","AMB","ITR","POS" } },
            { "can", new HashSet<string> { "ANI","CAS","FLU","MIF","VOR","AMB","ITR","POS" } },
            { "cgl", new HashSet<string> { "ANI","CAS","FLU","MIF","VOR","AMB" } },
            { "cgu", new HashSet<string> { "ANI","CAS","MIF" } },
            { "ckr", new HashSet<string> { "ANI","CAS","FLU","MIF","VOR","AMB" } },
            { "cpa", new HashSet<string> { "ANI","CAS","FLU","MIF","VOR","AMB","ITR","POS" } },
            { "ctr", new HashSet<string> { "ANI","CAS","FLU","MIF","VOR","AMB","ITR","POS" } },
            { "cdu", new HashSet<string> { "ANI","CAS","FLU","MIF","VOR","AMB","ITR","POS" }}
        };

        private string _astMethod;
        private string _identMethod;

        public FungalExportType() : base() {
        }

        // Define a readonly HashSet of drug codes for Fungal exports
        private static readonly HashSet<string> s_fungalDrugs = new HashSet<string>(new[] { "FLU", "VOR", "POS", "ISV", "ANI", "CAS", "MIF", "AMB", "FCT", "ITR" }, StringComparer.InvariantCultureIgnoreCase);

        protected override void PopulateExportSpecificIsolateFields(IDataReader measurementReader, IDataReader interpretationReader, Dictionary<string, int> readerDataFields, Dictionary<string, Dictionary<string, Dictionary<TorroTec.Drug.TestCodes, List<string>>>> antibioticLookup, List<Tuple<string, string>> guidelineDrugCodeSets, string calnevioOrganismCode)
        {
            // The match against s_fungalDrugs ignores case, so a pair with drug code "flu" is
            // kept; duplicate pairs are not merged, and each yields its own result.
            var fungalDrugCodes = guidelineDrugCodeSets.Where(d => FungalExportType.s_fungalDrugs.Contains(d.Item2)).ToList();
            fungalDrugCodes.ForEach(group =>
            {
                var antibioticResult = new LineListingDrugResult(measurementReader, interpretationReader, group.Item2, group.Item1, true, calnevioOrganismCode, antibioticLookup);
                // A result is kept when it is exportable or when any zone, MIC or Etest value text
                // is present, so a result with IsExportable false but a MIC value of "0.5" is
                // still written; the individual export keeps exportable results only.
                if (antibioticResult.IsExportable() || !String.IsNullOrEmpty(antibioticResult.RESULTZONEVALUE) || !String.IsNullOrEmpty(antibioticResult.RESULTMICVALUE) || !String.IsNullOrEmpty(antibioticResult.RESULTETESTVALUE))
                {
                    AntibioticResults.Add(antibioticResult);
                }
            });

            // Columns are read by CALNEVIO_Name only if the reader has them; otherwise the field
            // keeps its previous value, which is null on a new instance.
            if (readerDataFields.ContainsKey(WHO_Fungal_Headers.AST_METHOD.CALNEVIO_Name))
            {
                _astMethod = DatabaseHelper.NullSafeString(measurementReader[WHO_Fungal_Headers.AST_METHOD.CALNEVIO_Name]);
            }
            if (readerDataFields.ContainsKey(WHO_Fungal_Headers.IDENT_METHOD.CALNEVIO_Name))
            {
                _identMethod = DatabaseHelper.NullSafeString(measurementReader[WHO_Fungal_Headers.IDENT_METHOD.CALNEVIO_Name]);
            }
        }

        protected override List<string> GetHeader()
        {
            // CommonHeader comes first, then the three fungal columns; ToString must append its
            // values in this same order.
            return new List<string>( LorneRia_DataFields.CommonHeader.Concat(new[]
            {
                WHO_Fungal_Headers.AST_METHOD.Export_Name, WHO_Fungal_Headers.IDENT_METHOD.Export_Name, WHO_Fungal_Headers.PERFORMED_TEST.Export_Name
            }));
        }

        public override string ToString()
        {
            var results = new List<string>();
            var commonValues_firstSet = GetRepetedNonAntibioticValues_FirstSet();
            var commonValues_SecondSet = GetRepetedNonAntibioticValues_SecondSet();

            // With no stored drug results the isolate still produces one line, with the empty
            // value template filling the drug columns and an empty PERFORMED_TEST.
            if (AntibioticResults.Count == 0)
            {
                results.Add(commonValues_firstSet.Concat(new[] { PATIENT_ID(string.Empty) }).Concat(commonValues_SecondSet).Concat(LineListingDrugResult.EmptyCommonExportValueTemplate).Concat(new[] { AST_METHOD, IDENT_METHOD, string.Empty }).ToLine(",", false, "\"\""));
            }
            else
            {
                foreach (var antibioicResult in AntibioticResults)
                {
                    // PATIENT_ID is built from the current result's drug code, and the three
                    // trailing values line up with the fungal columns of GetHeader.
                    results.Add(commonValues_firstSet.Concat(new[] {  PATIENT_ID(antibioicResult.ANTIBIOTIC) }).Concat(commonValues_SecondSet).Concat(antibioicResult.GetCommonExportValues()).Concat(new[] { AST_METHOD, IDENT_METHOD, antibioicResult.PERFORMED_TEST }).ToLine(",", false, "\"\""));
                }
            }

            return String.Join("\r\n", results);
        }

        private const string FungalReportFileName = "Fungal.rpt";
        /// <summary>
        /// The getter maps the raw value with MapToExportCode on every read, while the setter
        /// stores the value unmapped.
        /// </summary>
        public string AST_METHOD { get => WHO_Fungal_Headers.AST_METHOD.MapToExportCode(_astMethod); set => _astMethod = value; }
        public string IDENT_METHOD { get => WHO_Fungal_Headers.IDENT_METHOD.MapToExportCode(_identMethod); set => _identMethod = value; }

        public static void FungalExport(FileNameInfo[] inputFiles, bool encryptSpecimenNumber, int dataYear,
            string exportFilePath, string exportFileName, DateTime reportingPeriodStartDate, DateTime reportingPeriodEndDate)
        {
            GenerateCommonExport<FungalExportType>(inputFiles, encryptSpecimenNumber, dataYear, Globals.ApplicationGLASS_FungalMacroTemplatePath, FungalReportFileName, exportFilePath, exportFileName, reportingPeriodStartDate, reportingPeriodEndDate);
        }
    }
}
