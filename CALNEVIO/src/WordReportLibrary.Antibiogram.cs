/*
 * Turns a %Susceptible summary of the analysis (the SUSC layout of modReports as a text output
 * writes it: 10 fixed columns - macro, laboratory, file, organism code, organism name, code and
 * description of the first and second row variables, number tested; the country is not exported -
 * then one %S column per antibiotic, then one count column per antibiotic) into an antibiogram
 * table and its legend. The table has the organism (and, when stratified, the first row
 * variable), the number tested and the %S of each antibiotic that has a result in at least one
 * row, headed by the antibiotic code. The legend lists "code, antibiotic name" three to a row.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    public partial class WordReportLibrary
    {
        private const int SusceptibilitySummaryFixedColumns = 10;

        protected internal static void GenerateAntibiogramFile(string percentSusceptibleFile, string antibiogramFile, string legendFile, bool stratified)
        {
            if (!File.Exists(percentSusceptibleFile))
                return;

            string[] header = { };
            var rows = new List<string[]>();
            using (var reader = new StreamReader(percentSusceptibleFile))
            {
                int fieldCount = 0;
                Misc.ParseDelimitedLine(reader.ReadLine(), Conversions.ToString(','), true, ref fieldCount, ref header);
                while (!reader.EndOfStream)
                {
                    string[] row = { };
                    Misc.ParseDelimitedLine(reader.ReadLine(), Conversions.ToString(','), true, ref fieldCount, ref row);
                    rows.Add(row);
                }
            }

            // The parsed lines are one-based: the fixed columns are 1 to 10.
            int drugCount = (header.Length - 1 - SusceptibilitySummaryFixedColumns) / 2;
            var drugColumns = Enumerable.Range(SusceptibilitySummaryFixedColumns + 1, drugCount)
                .Where(column => rows.Any(row => column < row.Length && !string.IsNullOrWhiteSpace(row[column])))
                .ToList();
            var drugCodes = drugColumns.Select(column => header[column].Split(new[] { '\r', '\n', ' ' }, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault() ?? string.Empty).ToList();

            var outputHeader = new List<string> { header[5] };
            if (stratified)
                outputHeader.Add(header[7]);
            outputHeader.Add(header[10]);
            outputHeader.AddRange(drugCodes);
            using (var writer = new StreamWriter(antibiogramFile))
            {
                writer.WriteLine(outputHeader.ToLine(Conversions.ToString(','), false, "\"\""));
                foreach (string[] row in rows)
                {
                    var line = new List<string> { row[5] };
                    if (stratified)
                        line.Add(string.IsNullOrEmpty(row[7]) ? row[6] : row[7]);
                    line.Add(row[10]);
                    line.AddRange(drugColumns.Select(column => column < row.Length ? row[column] : string.Empty));
                    writer.WriteLine(line.ToLine(Conversions.ToString(','), false, "\"\""));
                }
            }

            Drug[] labDrugs = Globals.s_labDrugs ?? Array.Empty<Drug>();
            using (var writer = new StreamWriter(legendFile))
            {
                writer.WriteLine(new[] { Resources.Code, Resources.Antibiotic, Resources.Code, Resources.Antibiotic, Resources.Code, Resources.Antibiotic }.ToLine(Conversions.ToString(','), false, "\"\""));
                for (int first = 0; first < drugCodes.Count; first += 3)
                {
                    var line = new List<string>();
                    foreach (string code in drugCodes.Skip(first).Take(3))
                    {
                        Drug drug = labDrugs.FirstOrDefault(d => d.DrugCodeDisplay == code || d.DrugCodeCompleteDisplay == code);
                        line.Add(code);
                        line.Add(string.IsNullOrEmpty(drug.DrugNameComplete) ? code : drug.DrugNameComplete);
                    }
                    // The last row is filled up to the six columns of the header.
                    while (line.Count < 6)
                        line.Add(string.Empty);
                    writer.WriteLine(line.ToLine(Conversions.ToString(','), false, "\"\""));
                }
            }
        }
    }
}
