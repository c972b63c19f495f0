using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using TorroTec.DalmeRix_To_CALNEVIO;

namespace TorroTec.DalmeRix_To_CALNEVIO
{
    /// <summary>
    /// One input row of 917 columns, holding up to five organisms with thirty drug results each,
    /// expanded into one output line per kept drug result.
    /// </summary>
    public class DalmeRix_Record
    {
        public const char FileDelimiter = ',';
        public static readonly string FileDelimiterStringVersion = FileDelimiter.ToString();

        // Column constants for data in original IXROVIO-Net format
        private const int RepeatingColumnCount = 10;
        private const int MaximumOrganismCount = 5;           // Organisms are included in the order they were tried
        private const int ColumnsPerDrug = 6;                 // Drug, Method, MIC Sign, MIC, Zone, S/I/R
        private const int DrugsPerOrganism = 30;
        private const int DrugResultColumnsPerOrganism = ColumnsPerDrug * DrugsPerOrganism;
        private const int TrailingColumnCount = 2;
        /// <summary>
        /// 10 + 5 * (180 + 1) + 2 = 917; the extra column per organism is its organism code.
        /// </summary>
        public const int TotalColumns = RepeatingColumnCount + (MaximumOrganismCount * (DrugResultColumnsPerOrganism + 1)) + TrailingColumnCount;   // 917

        // Blanks are initialized here, because otherwise "Quote" doesn't work, because it's not set
        // Simplify things by initializing them here, instead of defining them as nullable, or checking for null values
        private string[] RepeatingColumns { get; set; } = Array.Empty<string>();
        /// <summary>
        /// Shared by every record that has an organism with no usable results; it is never changed,
        /// so sharing one array is fine.
        /// </summary>
        private static string[] BlankDrug { get; set; } = CreateBlankDrugResult();
        private List<KeyValuePair<string, List<string[]>>> Isolates { get; set; } = new List<KeyValuePair<string, List<string[]>>>();
        private string[] TrailingColumns { get; set; } = Array.Empty<string> ();

        public DalmeRix_Record(string[] inputColumns)
        {
            // Handle the repeating columns, which describe the isolate
            RepeatingColumns = inputColumns.Skip(1).Take(RepeatingColumnCount - 1).ToArray();

            // Map codes to text for a few of these
            RepeatingColumns[3] = CodeLookup.MapHospitalStatus(RepeatingColumns[3]);
            // Indices are into RepeatingColumns, which has already dropped input column 0, so
            // index 3 is input column 4.
            RepeatingColumns[4] = CodeLookup.MapDepartment(RepeatingColumns[4]);
            RepeatingColumns[6] = CodeLookup.MapSpecimen(RepeatingColumns[6]);

            // The organism mapping includes some custom rules, and spreads out the column indices, because they don't match
            // the number of rows in the CALNEVIO output (the repeating columns are identical, but the organism and drug data
            // potentially vary).
            for (int i = RepeatingColumnCount; i <= 14; i++)
            {
                // Organism codes sit in input columns 10 to 14; an empty slot is skipped, but
                // later slots are still checked.
                if (!string.IsNullOrEmpty(inputColumns[i]))
                {
                    // Figure out where the drug columns start for organism 1-5, based on the organism index
                    IEnumerable<string> drugGroup = inputColumns.Skip(RepeatingColumnCount + MaximumOrganismCount + ((i - RepeatingColumnCount) * DrugResultColumnsPerOrganism));

                    // Get the mapped organism name
                    string organismName = CodeLookup.MapOrganism(inputColumns[i]);

                    // Organism name may be null or whitespace for unknown organisms that aren't mapped
                    if (!string.IsNullOrWhiteSpace(organismName))
                    {
                        // Create a blank key-value pair for the organism name and an associated list of drug info
                        KeyValuePair<string, List<string[]>> organism = new KeyValuePair<string, List<string[]>>(organismName, new List<string[]>());

                        // Loop through the organism's drug group, and process each individually
                        for (int x = 0; x <= DrugsPerOrganism - 1; x++)
                        {
                            // Take the next set of 6 data points
                            // These represent one drug and its results for the current organism
                            string[] drugResult = drugGroup.Skip(x * ColumnsPerDrug).Take(ColumnsPerDrug).Concat(new string[] { string.Empty }).ToArray();

                            // Map the drug only, to check if this is an empty record
                            drugResult[0] = CodeLookup.MapDrug(drugResult[0]);

                            // Stop when a drug isn't listed. The IXROVIO-net output format doesn't have an inclusion flag to evaluate, so we use
                            // the drug specification to determine if a record is blank.
                            if (string.IsNullOrEmpty(drugResult[0]))
                            {
                                // The first drug whose code maps to empty ends this organism's
                                // list, so any drugs after a gap are ignored.
                                break;
                            }

                            // Map the test method
                            drugResult[1] = CodeLookup.MapTestMethod(drugResult[1]);

                            // Map the MIC sign, but keep the blank value this way by not using a full mapping function
                            drugResult[2] = CodeLookup.MapMicSign(drugResult[2]);

                            // Evaluate the last three columns to determine a qualitative result for the analyte, if possible
                            string qualitativeResult = string.Empty;
                            // Priority is zone, then sign plus MIC such as "<=" + "0.5" giving
                            // "<=0.5", then the S/I/R text.
                            if (!string.IsNullOrEmpty(drugResult[4]))                                 // Zone diameter
                            {
                                qualitativeResult = drugResult[4];
                            }
                            else if (!string.IsNullOrEmpty(drugResult[3]))                            // MIC
                            {
                                qualitativeResult = $@"{drugResult[2]}{drugResult[3]}";
                            }
                            else if (!string.IsNullOrEmpty(drugResult[5]))                            // Interpretation
                            {
                                qualitativeResult = drugResult[5];                              // already contains a value
                            }

                            // Populate the merged result field and keep the drug result only if the result has something in it
                            if (!string.IsNullOrWhiteSpace(qualitativeResult))
                            {
                                // The seventh slot, added by the Concat above, holds the merged
                                // result so the header's "Merged Result" column lines up.
                                drugResult[drugResult.Count() - 1] = qualitativeResult;
                                organism.Value.Add(drugResult);
                            }
                        }

                        // If the organism had no drug results, create a dummy set of blank results
                        if (organism.Value.Count == 0)
                        {
                            // This keeps the organism on one output line with blank drug fields
                            // instead of dropping the isolate.
                            organism.Value.Add(BlankDrug);
                        }

                        // Finally, add the organism and its result set to the Isolates list
                        Isolates.Add(organism);
                    }
                }
            }

            // Handle the trailing columns in the original file, including the specimen ID
            TrailingColumns = inputColumns.Skip(915).Take(TrailingColumnCount - 1).ToArray();
        }

        /// <summary>
        /// Returns ColumnsPerDrug + 1 = 7 blanks, matching the six drug columns plus the
        /// merged-result slot.
        /// </summary>
        private static string[] CreateBlankDrugResult()
        {
            List<string> list = new List<string>();
            for (int i = 0; i <= ColumnsPerDrug; i++)
            {
                list.Add(string.Empty);
            }
            return list.ToArray();
        }

        /// <summary>
        /// Only the column count is checked; the output header is fixed and ignores the input
        /// header text.
        /// </summary>
        public static string FormatHeaderLine(int numberOfColumns)
        {
            if (numberOfColumns != TotalColumns)
            {
                throw new Exception($@"Incorrect data format detected. Expected {TotalColumns} columns, observed {numberOfColumns}.");
            }
            return string.Join(DalmeRix_Record.FileDelimiterStringVersion, new string[] {
                "ID"
                , "Sex"
                , "Date of Birth"
                , "Hospital Status"
                , "Department"
                , "Ward"
                , "Specimen Source"
                , "Specimen Reception Date"
                , "Specimen Collection Date"
                , "Isolated bacterium"
                , "Drug"
                , "AST method"
                , "MIC sign"
                , "MIC"
                , "Zone diameter"
                , "SIR"
                , "Merged Result"                   // Added on output to handle multiple values in the Zone diameter field (double borderline diffusion readings)
                , "Specimen ID" });
        }

        /// <summary>
        /// Each line is repeating columns, organism, seven drug fields, then the trailing columns,
        /// with each value quoted against the comma delimiter.
        /// </summary>
        public string GenerateOutput()
        {
            // Format an output string for this isolate
            StringBuilder output = new StringBuilder();

            foreach (KeyValuePair<string, List<string[]>> isolate in Isolates)
            {
                foreach (string[] drugResult in isolate.Value)
                {
                    // Repeating Columns
                    output.Append(string.Join(FileDelimiterStringVersion, RepeatingColumns.Select(c => c.Quote(FileDelimiterStringVersion, false))));
                    output.Append(FileDelimiter);

                    // Isolate and Drug Columns
                    output.Append(string.Join(FileDelimiterStringVersion, new string[] { isolate.Key }.Concat(drugResult).Select(c => c.Quote(FileDelimiterStringVersion, false))));
                    output.Append(FileDelimiter);

                    // End of the Line
                    output.AppendLine(string.Join(FileDelimiterStringVersion, TrailingColumns.Select(c => c.Quote(FileDelimiterStringVersion, false))));
                }
            }

            return output.ToString();
        }
    }
}
