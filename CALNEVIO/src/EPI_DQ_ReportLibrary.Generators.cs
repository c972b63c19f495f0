/*
 * Filtered tables that the epidemiology and data quality sections read: the sorted (and top-ten)
 * isolate listing summaries, with or without the sex columns, and the specimen category totals.
 * Like GenerateTopTenLocationsFile they read a comma-delimited isolate listing summary from the
 * temporary files folder, keep the columns 4, 9, 10, 11 and 13 (value, count, count of good
 * results, % good) and sort on the count in column 9, highest first. A missing summary file
 * writes nothing.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        /// <summary>
        /// Both the header and every data row are built from this one array, so their columns stay
        /// in the same order. Every row must have at least 14 fields, because the highest index
        /// read is 13.
        /// </summary>
        private static readonly int[] s_summaryPriorityIndexes = { 4, 9, 10, 11, 13 };

        /// <summary>
        /// The limit of 10 is applied after sorting, so the ten highest counts are kept. A summary
        /// with fewer than ten rows is written in full.
        /// </summary>
        private static void GenerateTopTenOrganismsFile()
        {
            GenerateSortedIsolateListingSummary(AnalysisOutputFiles.Tables.IsolateListingSummary.Organism, FilteredOutputFiles.TopTenOrganisms, 10);
        }

        /// <summary>
        /// This uses the same limit of ten as the organism table, but each row also gets its sex
        /// columns appended.
        /// </summary>
        private static void GenerateTopTenOrganismsBySexFile()
        {
            GenerateSortedIsolateListingSummaryBySex(AnalysisOutputFiles.Tables.IsolateListingSummary.OrganismBySex, FilteredOutputFiles.TopTenOrganismsBySex, 10);
        }

        /// <summary>
        /// No limit is passed, so the default int.MaxValue keeps every organism type, only sorted
        /// by count.
        /// </summary>
        private static void GenerateOrganismTypesFile()
        {
            GenerateSortedIsolateListingSummary(AnalysisOutputFiles.Tables.IsolateListingSummary.OrganismType, FilteredOutputFiles.OrganismTypes);
        }

        /// <summary>
        /// With the default of int.MaxValue, Take in the writer never drops a row.
        /// </summary>
        private static void GenerateSortedIsolateListingSummary(SessionFile inputFile, SessionFile outputFile, int maximumRows = int.MaxValue)
        {
            WriteSortedIsolateListingSummary(inputFile, outputFile, maximumRows, false);
        }

        /// <summary>
        /// The sex columns start at column 14; TranslateSexColumnNames picks them and names them.
        /// </summary>
        private static void GenerateSortedIsolateListingSummaryBySex(SessionFile inputFile, SessionFile outputFile, int maximumRows = int.MaxValue)
        {
            // With true, sexIndexes is filled, and each row gets its sex columns after the five
            // fixed ones.
            WriteSortedIsolateListingSummary(inputFile, outputFile, maximumRows, true);
        }

        /// <summary>
        /// This reads the summary and builds the header from the fixed columns, plus the sex
        /// columns when asked. It then writes the header followed by the rows, sorted by count and
        /// cut to maximumRows.
        /// </summary>
        private static void WriteSortedIsolateListingSummary(SessionFile inputFile, SessionFile outputFile, int maximumRows, bool bySex)
        {
            // This starts empty; ReadSummaryFile replaces it through the ref parameter with the
            // fields of the file's first line.
            string[] columnNames = { };
            List<string[]> rows = ReadSummaryFile(inputFile, ref columnNames);
            // Null means the summary file is missing. The output file is then neither created nor
            // overwritten.
            if (rows == null)
                return;

            // The header takes its names from the same indexes as the rows, so the first line of
            // the input must also have at least 14 fields.
            var header = s_summaryPriorityIndexes.Select(index => columnNames[index]).ToList();
            var sexIndexes = new List<int>();
            // The row loop appends values at whatever indexes end up in sexIndexes. So sexIndexes
            // and header must grow in step for the extra columns to line up with their names.
            if (bySex)
                TranslateSexColumnNames(columnNames, 14, sexIndexes, header);

            // The path is plain concatenation, so TemporaryFilesPath must end with a separator.
            // The writer is disposed, and the file flushed, when the method returns.
            using var writer = new StreamWriter(Globals.TemporaryFilesPath + outputFile.FileName);
            writer.WriteLine(((IEnumerable<string>)header).ToLine(Conversions.ToString(','), false, "\"\""));
            // int.Parse throws on an empty or non-numeric count. OrderByDescending is stable, so
            // tied counts keep their file order. With counts 5, 12, 12, 3 and maximumRows 2, the
            // two rows counting 12 are written, in their original order.
            foreach (string[] row in rows.OrderByDescending(r => int.Parse(r[9])).Take(maximumRows))
                writer.WriteLine(s_summaryPriorityIndexes.Concat(sexIndexes).Select(index => row[index]).ToLine(Conversions.ToString(','), false, "\"\""));
        }

        /// <summary>
        /// One line per specimen category whose summary exists: the category and its number of
        /// isolates (the sum of column 9), for the pie chart; and the most frequent organism of
        /// each category with its count, for the table beside the charts.
        /// </summary>
        private static void GenerateSpecimenCategoryFiles()
        {
            // Each pair is a display name and its summary file. This order becomes the line order
            // of both output files.
            var categories = new[]
            {
                (Resources.Blood, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Blood),
                (Resources.Urine, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Urine),
                (Resources.Respiratory, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Respiratory),
                (Resources.Stool, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Stool),
                (Resources.SoftTissueAndBodyFluids, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.SoftTissueAndBodyFluids),
                (Resources.Genital, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Genital),
                (Resources.Environmental, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Environmental),
                (Resources.Food, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Food),
                (Resources.Other, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Other)
            };
            // Passing the second file here makes the most-frequent-organism table be written
            // alongside the totals.
            WriteSpecimenCategoryTotals(categories, FilteredOutputFiles.SpecimenCategoryTotals, FilteredOutputFiles.MostFrequentOrganismPerSpecimenCategory);
        }

        private static void GenerateSpecimenCategoryBySexFiles()
        {
            var female = new[]
            {
                (Resources.Blood, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Female.Blood),
                (Resources.Urine, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Female.Urine),
                (Resources.Respiratory, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Female.Respiratory),
                (Resources.Stool, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Female.Stool),
                (Resources.SoftTissueAndBodyFluids, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Female.SoftTissueAndBodyFluids),
                (Resources.Genital, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Female.Genital),
                (Resources.Environmental, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Female.Environmental),
                (Resources.Food, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Female.Food),
                (Resources.Other, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Female.Other)
            };
            var male = new[]
            {
                (Resources.Blood, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Male.Blood),
                (Resources.Urine, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Male.Urine),
                (Resources.Respiratory, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Male.Respiratory),
                (Resources.Stool, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Male.Stool),
                (Resources.SoftTissueAndBodyFluids, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Male.SoftTissueAndBodyFluids),
                (Resources.Genital, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Male.Genital),
                (Resources.Environmental, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Male.Environmental),
                (Resources.Food, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Male.Food),
                (Resources.Other, AnalysisOutputFiles.Tables.IsolateListingSummary.SpecimenCategories.Male.Other)
            };
            // Null skips the most-frequent file, so each sex gets only a totals file.
            WriteSpecimenCategoryTotals(female, FilteredOutputFiles.SpecimenCategoryFemaleTotals, null);
            WriteSpecimenCategoryTotals(male, FilteredOutputFiles.SpecimenCategoryMaleTotals, null);
        }

        /// <summary>
        /// Every category runs the same steps: read its summary, skip it if it is missing or has no
        /// rows, then add one totals line and one top-organism line. The totals file is always
        /// written, even with only its header when no category has data.
        /// </summary>
        private static void WriteSpecimenCategoryTotals((string Name, SessionFile File)[] categories, SessionFile totalsFile, SessionFile mostFrequentFile)
        {
            var totals = new List<string[]>();
            var mostFrequent = new List<string[]>();
            foreach (var category in categories)
            {
                // A fresh array is used for each category; the header it receives is not used
                // here.
                string[] columnNames = { };
                List<string[]> rows = ReadSummaryFile(category.File, ref columnNames);
                // A summary with a header but no rows is skipped like a missing one, so no zero
                // line is written. This check also guarantees that First below has a row to
                // return.
                if (rows == null || rows.Count == 0)
                    continue;
                // Counts are summed as long. For counts 4, 7 and 1, the line holds "12". A
                // non-numeric count throws.
                totals.Add(new[] { category.Name, rows.Sum(r => long.Parse(r[9])).ToString() });
                // After a stable descending sort, ties go to the row that comes first in the file.
                string[] top = rows.OrderByDescending(r => long.Parse(r[9])).First();
                // A row whose column 4 is "A" with count "7" becomes "A (7)".
                mostFrequent.Add(new[] { category.Name, string.Format("{0} ({1})", top[4], top[9]) });
            }

            using (var writer = new StreamWriter(Globals.TemporaryFilesPath + totalsFile.FileName))
            {
                writer.WriteLine(new[] { Resources.SpecimenCategory, Resources.NumberOfIsolates }.ToLine(Conversions.ToString(','), false, "\"\""));
                foreach (string[] line in totals)
                    writer.WriteLine(line.ToLine(Conversions.ToString(','), false, "\"\""));
            }
            if (mostFrequentFile == null)
                return;
            // This is only reached when a file was given; the lines collected above are written
            // under their own header.
            using (var writer = new StreamWriter(Globals.TemporaryFilesPath + mostFrequentFile.FileName))
            {
                writer.WriteLine(new[] { Resources.SpecimenCategory, Resources.Organism }.ToLine(Conversions.ToString(','), false, "\"\""));
                foreach (string[] line in mostFrequent)
                    writer.WriteLine(line.ToLine(Conversions.ToString(','), false, "\"\""));
            }
        }

        /// <summary>
        /// The data rows of a summary file, and its header in columnNames; null when the file is
        /// missing.
        /// </summary>
        private static List<string[]> ReadSummaryFile(SessionFile summaryFile, ref string[] columnNames)
        {
            // The name is joined to the temporary folder by concatenation, the same way the
            // writers build their output paths.
            string fileName = Globals.TemporaryFilesPath + summaryFile.FileName;
            // Returning null instead of an empty list lets callers tell a missing file apart from
            // one that has no data rows.
            if (!File.Exists(fileName))
                return null;
            var rows = new List<string[]>();
            using var reader = new StreamReader(fileName);
            // The same counter is passed by ref to the header call and to every row call.
            int lineCount = 0;
            Misc.ParseDelimitedLine(reader.ReadLine(), Conversions.ToString(','), true, ref lineCount, ref columnNames, 0, false);
            // Each remaining line is parsed into its own array and kept, blank lines included.
            while (!reader.EndOfStream)
            {
                // A new array for each line keeps the list entries separate from one another.
                string[] row = { };
                Misc.ParseDelimitedLine(reader.ReadLine(), Conversions.ToString(','), true, ref lineCount, ref row, 0, false);
                rows.Add(row);
            }
            return rows;
        }
    }
}
