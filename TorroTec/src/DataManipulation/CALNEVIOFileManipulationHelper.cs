/*
 * Splits a SQLite or dBASE data file into one output per distinct value of a chosen column, and
 * adds two helpers: one merges text files under a single header, the other loads a tab-separated
 * crosswalk. For each distinct value, SpitFileOnInstitution may map it through the crosswalk and
 * builds an output path from a template. It then hands that path to ManipulationLibrary to create
 * the output and copy the matching rows. The split runs on a BackgroundWorker through Run, or
 * synchronously through RunInThread.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SQLite;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using TorroTec.AutomationLibrary;

namespace TorroTec.DataManipulation
{
    public class Text_Concatenator
    {
        /// <summary>
        /// Overwrites outputFile with every line of each top-level file matching inputFilePattern,
        /// taken in the order Directory.EnumerateFiles yields them. The first line read becomes the
        /// header. Any later line identical to it is skipped, in any file and at any position, so
        /// each file's header row is written only once.
        /// </summary>
        public static void ConcatenateFilesMatchingPattern(string inputFolder, string inputFilePattern, string outputFile)
        {
            string headerLine = string.Empty;

            using (var sw = new StreamWriter(outputFile, false))
            {
                foreach (string s in Directory.EnumerateFiles(inputFolder, inputFilePattern))
                {
                    using (StreamReader sr = new StreamReader(s))
                    {
                        while (!sr.EndOfStream)
                        {
                            string line = sr.ReadLine();
                            // An empty line is written but not taken as the header, so the header
                            // is the first non-empty line.
                            if (string.IsNullOrEmpty(headerLine))
                            {
                                headerLine = line;
                            }
                            else if (headerLine.Equals(line))
                            {
                                continue;
                            }

                            sw.WriteLine(line);
                        }
                    }
                }
            }
        }
    }

    public class VALNENIX_CrosswalkReader
    {
        private const string SourceColumn = "SOURCE";
        private const string DestColumn = "DEST";
        private const string GroupingColumn = "GROUPING";
        private const string RestrictionCriteriaColumn = "RESTRICTION_CRITERIA";

        private static char CrosswalkFileDelimiter { get; set; } = "\t"[0];

        /// <summary>
        /// Reads a crosswalk file where Key is Source, Dest name is first element of tuple, Grouping is second, Restriction criteria is third
        /// </summary>
        public static Dictionary<string, Tuple<string, string, string>> ReadCrosswalk(string crosswalkPath)
        {
            // key source, destination in tuple item one, grouping in tuple item two, restriction criteria in tuple item three
            Dictionary<string, Tuple<string, string, string>> crosswalk = new Dictionary<string, Tuple<string, string, string>>();

            if (string.IsNullOrEmpty(crosswalkPath) || !File.Exists(crosswalkPath))
            {
                throw new Exception("Crosswalk file not found.");
            }

            var isFirst = true;
            List<string> headers = null;
            // The first line supplies the column names. Later rows are read by those names, which
            // must match exactly, including case.
            using (StreamReader sr = new StreamReader(crosswalkPath))
            {
                while (!sr.EndOfStream)
                {
                    if (isFirst)
                    {
                        isFirst = false;
                        headers = sr.ReadLine().Split(CrosswalkFileDelimiter).ToList();
                        continue;
                    }

                    var values = sr.ReadLine().Split(CrosswalkFileDelimiter).ToList();

                    // SOURCE, DEST and GROUPING must all be headers. A missing one makes IndexOf
                    // return -1, and the indexer then throws; a row with too few fields throws as
                    // well. Keys are trimmed and upper-cased, so " abc " is stored as "ABC".
                    var source = values[headers.IndexOf(SourceColumn)].Trim().ToUpperInvariant();
                    var dest = values[headers.IndexOf(DestColumn)].Trim();
                    var grouping = values[headers.IndexOf(GroupingColumn)].Trim();

                    string restrictionStatement = string.Empty;
                    // RESTRICTION_CRITERIA is optional; without that column, every entry gets an
                    // empty restriction.
                    if(headers.Contains(RestrictionCriteriaColumn))
                    {
                        restrictionStatement = values[headers.IndexOf(RestrictionCriteriaColumn)].Trim();
                    }

                    // Add throws when a normalized SOURCE repeats, for example for "abc" and "ABC
                    // ".
                    crosswalk.Add(source, new Tuple<string, string, string> (dest, grouping, restrictionStatement));
                }
            }

            return crosswalk;
        }
    }

    public class SpitFileOnInstitution
    {
        private readonly BackgroundWorker _worker = new BackgroundWorker() { WorkerReportsProgress = true, WorkerSupportsCancellation = true };

        public delegate void ProcessCompleteEventHandler(List<string> updatedFiles);
        public event ProcessCompleteEventHandler ProcessComplete;

        public delegate void RowsCopiedSuccessfullyEventHandler(string splitVal, int rowCount);
        public event RowsCopiedSuccessfullyEventHandler RowsCopiedSuccessfully;

        /// <summary>
        /// Starts empty. A successful DoWork replaces it with the distinct split-column values, not
        /// output paths; a missing input file leaves it unchanged.
        /// </summary>
        private List<string> UpdatedFiles { get; set; } = new List<string>();

        private string InputFile { get; set; }
        private string SplitColumnHeader { get; set; }
        private bool UseCrosswalk { get; set; }
        private string CrosswalkPath { get; set; }
        private string SplitOutputFileNameTemplate { get; set; }
        private DateTime RunDate { get; set; }

        private static string InstitutionReplacementKey { get; set; } = "{INSTITUT}";
        private static string GroupingReplacementKey { get; set; } = "{GROUPING}";

        public SpitFileOnInstitution(string inputFile_, string splitColumnHeader_, bool useCrosswalk_, string crosswalkPath_, string splitOutputFileNameTemplate_, DateTime runDate_)
        {
            InputFile = inputFile_.Replace("\"", string.Empty);
            SplitColumnHeader = splitColumnHeader_;
            UseCrosswalk = useCrosswalk_;
            CrosswalkPath = crosswalkPath_;
            SplitOutputFileNameTemplate = splitOutputFileNameTemplate_;
            RunDate = runDate_;

            _worker.DoWork += (s, e) => { this.DoWork(); };
            _worker.RunWorkerCompleted += ProcessCompleted;
        }

        public void Run()
        {
            // A Run call made while the worker is busy is ignored, not queued.
            if (!_worker.IsBusy)
            {
                _worker.RunWorkerAsync();
            }
        }

        /// <summary>
        /// Exceptions reach the caller, RowsCopiedSuccessfully fires on this thread, and
        /// ProcessComplete is not raised.
        /// </summary>
        public List<string> RunInThread()
        {
            this.DoWork();

            return UpdatedFiles;
        }

        private void ProcessCompleted(object s, RunWorkerCompletedEventArgs e)
        {
            // A failed run reports no updated files.
            ProcessComplete?.Invoke(e.Error != null ? new List<string>() : UpdatedFiles);
        }

        /// <summary>
        /// Replaces each character that is invalid in a file name with '_'. If only dots and
        /// whitespace remain, the dots become '_' too, so "A/B" becomes "A_B" and ".." becomes
        /// "__".
        /// </summary>
        private static string ToFileNameSegment(string value)
        {
            var invalid = Path.GetInvalidFileNameChars();
            var segment = new string(value.Select(c => invalid.Contains(c) ? '_' : c).ToArray());
            if (segment.Trim().Trim('.').Length == 0)
            {
                segment = segment.Replace('.', '_');
            }
            return segment;
        }

        /// <summary>
        /// Exceptions, including those from ReadCrosswalk, propagate; the finally block still
        /// disposes the SQLite connection.
        /// </summary>
        private void DoWork()
        {
            if (!File.Exists(InputFile))
            {
                return;
            }

            Dictionary<string, Tuple<string, string, string>> crosswalk = null;
            if (UseCrosswalk)
            {
                crosswalk = VALNENIX_CrosswalkReader.ReadCrosswalk(CrosswalkPath);
            }

            SQLiteConnection connection = null;
            try
            {
                List<System.Collections.Generic.KeyValuePair<string, dBASE_Field>> inputFileSchema;
                List<string> values;
                Encoding encoding;
                // For SQLite, the connection stays open for the whole loop and is passed to each
                // ManipulationLibrary call. For dBASE, it stays null, and the reader closes once
                // the schema and distinct values are read.
                if (String_Ext.IsSQLite(InputFile))
                {
                    connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(InputFile, false));
                    connection.Open();

                    inputFileSchema = SQLite_Database.GetTableSchema(connection, DatabaseHelper.IsolatesTableName, true);
                    values = SQLite_Database.GetDistinctValues(connection, DatabaseHelper.IsolatesTableName, SplitColumnHeader);
                }
                else
                {
                    var enc = CultureInfo.CurrentCulture.TextInfo.OEMCodePage;
                    // An OEM code page of 0 or 1 falls back to 437; each output repeats this
                    // choice.
                    if (enc <= 1)
                    {
                        enc = 437;
                    }
                    encoding = Encoding.GetEncoding(enc);
                    using (dBASE_Library.Reader libraryReader = new dBASE_Library.Reader(InputFile, encoding, null, false, false, null))
                    {
                        inputFileSchema = ManipulationLibrary.ConvertDataFieldRepresentation(libraryReader.Fields);
                        values = libraryReader.GetDistinctValues(SplitColumnHeader, true);
                    }
                }

                foreach (var value in values)
                {
                    var splitVal = value;
                    var groupingName = string.Empty;

                    // The replacement, not the empty string, is what CopyTableData and
                    // RowsCopiedSuccessfully receive for blank values.
                    if(string.IsNullOrEmpty(splitVal))
                    {
                        splitVal = ManipulationLibrary.BlankInstitutionCodeReplacement;
                    }

                    var outputSplitVal = splitVal;
                    var mappedFromCrosswalk = false;

                    // attempt to update the output name from the crosswalk
                    if (UseCrosswalk)
                    {
                        // Normalized the same way as ReadCrosswalk keys, so matching ignores case
                        // and padding.
                        var normalized = outputSplitVal.Trim().ToUpperInvariant();
                        if (crosswalk.ContainsKey(normalized))
                        {
                            outputSplitVal = crosswalk[normalized].Item1;
                            groupingName = crosswalk[normalized].Item2;
                            mappedFromCrosswalk = true;
                        }
                    }

                    // values read from the data file form a single file name segment
                    if (!mappedFromCrosswalk)
                    {
                        // Crosswalk DEST names are inserted as written and may hold separators
                        // that create subfolders. Values from the data are sanitized, so "X/Y"
                        // cannot create a folder.
                        outputSplitVal = ToFileNameSegment(outputSplitVal);
                    }


                    string fileName = SplitOutputFileNameTemplate;
                    
                    // do not sanitize a path template, otherwise any "/" or "\" is converted to "__" which is an undesired behavior
                    // only sanitize at the end
                    fileName = fileName.Replace(InstitutionReplacementKey, outputSplitVal);

                    // For example, with the template "out\{GROUPING}\{INSTITUT}.dbf" and the row
                    // ABC→(Alpha, G1), "abc" gives "out\G1\Alpha.dbf". An unmatched "x/y" gives
                    // "out\_Uncategorized, please review\x_y.dbf". Without a crosswalk, {GROUPING}
                    // is left in the name.
                    if(UseCrosswalk)
                    {
                        // the crosswalk allows for this
                        if(string.IsNullOrEmpty(groupingName))
                        {
                            groupingName = "_Uncategorized, please review";
                        }

                        fileName = fileName.Replace(GroupingReplacementKey, groupingName);
                    }

                    // ParseArguments applies RunDate to the name; GetFullPath then resolves a
                    // relative result against the current directory.
                    fileName = ProcessConfiguration.ParseArguments(fileName.Replace("\"", string.Empty), RunDate, true);
                    fileName = Path.GetFullPath(fileName);

                    if (!Directory.Exists(Path.GetDirectoryName(fileName)))
                    {
                        Directory.CreateDirectory(Path.GetDirectoryName(fileName));
                    }

                    var enc = CultureInfo.CurrentCulture.TextInfo.OEMCodePage;
                    if (enc <= 1)
                    {
                        enc = 437;
                    }

                    encoding = Encoding.GetEncoding(enc);
                    // Runs once per distinct value, using the schema read before the loop, before
                    // CopyTableData writes that value's rows to the same fileName.
                    ManipulationLibrary.MakeTableModifications(connection, InputFile, fileName, encoding, Compression.CreateArchive, Path.GetDirectoryName(fileName), 
                        Path.GetFileName(fileName), inputFileSchema);

                    int rowsCopied = ManipulationLibrary.CopyTableData(connection, InputFile, fileName, encoding, true, splitVal, SplitColumnHeader, null);

                    // Reports the raw split value rather than the mapped name; under Run, it fires
                    // on the worker thread.
                    RowsCopiedSuccessfully?.Invoke(splitVal, rowsCopied);
                }
                UpdatedFiles = values;
            }
            finally
            {
                connection?.Dispose();
            }
        }
    }
}
