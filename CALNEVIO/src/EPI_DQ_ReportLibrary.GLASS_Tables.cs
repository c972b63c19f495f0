/*
 * The WHO GLASS tables of the report's section 5.2 (and of the MIMETIA report's section 9) and the
 * SDG 3.d.2 figures of section 5.3. They are made from the two GLASS files that the report's run of
 * GLASS.Output.RunExport left in the temporary files folder (WordReportLibrary.
 * GLASS_AnalysisOutputFiles): the patients per specimen type (sample file), the patients per
 * specimen type and pathogen, and the %RIS per specimen type, pathogen and antibiotic (RIS file).
 * Each SDG file holds one line, the % resistant with the counts, and is written only where the
 * combination was tested. A missing or empty GLASS file writes nothing.
 */
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using CALNEVIO.GLASS.Validation;
using TorroTec.GLASS.Library;

namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        protected class GLASS_FilteredOutputFiles
        {
            public static SessionFile SpecimenSummary { get; private set; } = new SessionFile("GLASS_SpecimenSummary.txt");
            public static SessionFile SpecimenPathogenSummary { get; private set; } = new SessionFile("GLASS_SpecimenPathogenSummary.txt");
            public static SessionFile RIS_Summary { get; private set; } = new SessionFile("GLASS_RIS_Summary.txt");

            // SDG 3.d.2: MRSA and third-generation cephalosporin-resistant E. coli in blood.
            public static SessionFile RIS_sau_OXA { get; private set; } = new SessionFile("GLASS_RIS_sau_OXA.txt");
            public static SessionFile RIS_sau_FOX { get; private set; } = new SessionFile("GLASS_RIS_sau_FOX.txt");
            public static SessionFile RIS_eco_Cefotaxime { get; private set; } = new SessionFile("GLASS_RIS_eco_CTX.txt");
            public static SessionFile RIS_eco_Ceftazidime { get; private set; } = new SessionFile("GLASS_RIS_eco_CAZ.txt");
            public static SessionFile RIS_eco_Ceftriaxone { get; private set; } = new SessionFile("GLASS_RIS_eco_CRO.txt");
        }

        protected class GLASS_Tables
        {
            public static TableInfo GLASS_SpecimenSummary { get; private set; } = new TableInfo(GLASS_FilteredOutputFiles.SpecimenSummary, new int[] { 0, -1 }, new int[] { 0 });
            public static TableInfo GLASS_SpecimenPathogenSummary { get; private set; } = new TableInfo(GLASS_FilteredOutputFiles.SpecimenPathogenSummary, new int[] { 0, -1 }, new int[] { 0, 1 });
            public static TableInfo GLASS_RIS_Summary { get; private set; } = new TableInfo(GLASS_FilteredOutputFiles.RIS_Summary, new int[] { 0, -1 }, new int[] { 0, 1, 2 });
        }

        protected static void GenerateGLASS_Tables()
        {
            string samplesFile = Globals.TemporaryFilesPath + GLASS_AnalysisOutputFiles.Samples.FileName;
            if (File.Exists(samplesFile))
            {
                var samples = Samples.Summarize(CommonRoutines.ReadFile(samplesFile), null);
                WriteGLASS_Table(GLASS_FilteredOutputFiles.SpecimenSummary, new[] { "Specimen type", "Number of patients" },
                    samples.Rows.Cast<DataRow>().Select(r => new[] { r[0].ToString(), r[1].ToString() }));
            }

            string risFile = Globals.TemporaryFilesPath + GLASS_AnalysisOutputFiles.RIS.FileName;
            if (!File.Exists(risFile))
                return;

            var ris = RIS.Summarize(CommonRoutines.ReadFile(risFile), null).Rows.Cast<DataRow>().ToList();

            // Every antibiotic row of a pathogen counts the patients infected with it, tested or
            // not, so the largest of them is the number of patients with the pathogen.
            WriteGLASS_Table(GLASS_FilteredOutputFiles.SpecimenPathogenSummary, new[] { "Specimen type", "Pathogen", "Number of patients" },
                ris.GroupBy(r => new { Specimen = r["Specimen"].ToString(), Pathogen = r["Pathogen"].ToString() })
                   .Select(g => new[] { g.Key.Specimen, g.Key.Pathogen, g.Max(r => (int)r["Number infected"]).ToString() }));

            WriteGLASS_Table(GLASS_FilteredOutputFiles.RIS_Summary, new[] { "Specimen type", "Pathogen", "Antibiotic", "Number of patients", "Number with AST", "%R", "%I", "%S" },
                ris.Select(r => new[] { r["Specimen"].ToString(), r["Pathogen"].ToString(), r["Antibiotic"].ToString(), r["Number infected"].ToString(),
                                        r["Number with AST"].ToString(), Invariant(r["% Resistant"]), Invariant(r["% Intermediate"]), Invariant(r["% Susceptible"]) }));

            WriteGLASS_Indicator(ris, Pathogens.STAAUR, "OXA", GLASS_FilteredOutputFiles.RIS_sau_OXA);
            WriteGLASS_Indicator(ris, Pathogens.STAAUR, "FOX", GLASS_FilteredOutputFiles.RIS_sau_FOX);
            WriteGLASS_Indicator(ris, Pathogens.ESCCOL, "CTX", GLASS_FilteredOutputFiles.RIS_eco_Cefotaxime);
            WriteGLASS_Indicator(ris, Pathogens.ESCCOL, "CAZ", GLASS_FilteredOutputFiles.RIS_eco_Ceftazidime);
            WriteGLASS_Indicator(ris, Pathogens.ESCCOL, "CRO", GLASS_FilteredOutputFiles.RIS_eco_Ceftriaxone);
        }

        private static string Invariant(object value) => System.Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture);

        private static void WriteGLASS_Table(SessionFile outputFile, string[] header, IEnumerable<string[]> rows)
        {
            var rowList = rows.ToList();
            if (rowList.Count == 0)
                return;

            using (var writer = new StreamWriter(Globals.TemporaryFilesPath + outputFile.FileName))
            {
                writer.WriteLine(string.Join(",", header));
                foreach (string[] row in rowList)
                    writer.WriteLine(string.Join(",", row));
            }
        }

        // "12.5% (4/32)": the % resistant of the blood isolates of the pathogen tested with the
        // antibiotic, then the numbers resistant and tested.
        private static void WriteGLASS_Indicator(List<DataRow> ris, string pathogen, string antibiotic, SessionFile outputFile)
        {
            DataRow row = ris.FirstOrDefault(r => r["Specimen"].ToString() == SpecimenTypes.BLOOD && r["Pathogen"].ToString() == pathogen && r["Antibiotic"].ToString() == antibiotic);
            if (row == null || (int)row["Number with AST"] == 0)
                return;

            File.WriteAllText(Globals.TemporaryFilesPath + outputFile.FileName, $"{Invariant(row["% Resistant"])}% ({row["Number resistant"]}/{row["Number with AST"]})");
        }
    }
}
