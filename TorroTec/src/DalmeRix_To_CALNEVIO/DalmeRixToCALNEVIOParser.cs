using System;
using System.IO;

namespace TorroTec.DalmeRix_To_CALNEVIO
{
    /// <summary>
    /// Streams one input line at a time so that very large files are never held in memory whole.
    /// </summary>
    public class DalmeRixToCALNEVIOParser
    {
        public static void ParseFile(string inputFile, string outputFile)
        {
            using (StreamReader ixrovioReader = new StreamReader(inputFile))
            {
                using (StreamWriter calnevioWriter = new StreamWriter(outputFile))
                {
                    // Setup variables
                    long lineNumber = 0;
                    string[] columnData = Array.Empty<string>();
                    int columnCount = 0;

                    while (!ixrovioReader.EndOfStream)
                    {
                        // Get the line number for the current line and setup variables
                        lineNumber++;

                        // If this is the first line
                        if (lineNumber == 1)
                        {
                            // The first physical line is always taken as the header, and a column
                            // count other than 917 throws before any data is written.
                            string[] headerData = Array.Empty<string>();

                            // Replace the input header line with our own output header
                            // We do this so that multi-line headers are automatically converted to single-line, and we aren't
                            // going to rely on the header to identify the file format
                            Misc.ParseDelimitedLine(ixrovioReader.ReadLine(), DalmeRix_Record.FileDelimiterStringVersion, true, ref columnCount, ref headerData, int.MaxValue, false);

                            // Create and write the header line
                            calnevioWriter.WriteLine(DalmeRix_Record.FormatHeaderLine(columnCount));
                        }
                        else
                        {
                            // Do everything in one step, to avoid potential memory problems with extremely large IXROVIO-Net files
                            columnData = Array.Empty<string>();
                            // The column count is passed by ref and reset by each parse, so the
                            // check below applies to the current line only.
                            Misc.ParseDelimitedLine(ixrovioReader.ReadLine(), DalmeRix_Record.FileDelimiterStringVersion, true, ref columnCount, ref columnData, int.MaxValue, false);

                            // If the file is correctly formatted
                            if (columnCount == DalmeRix_Record.TotalColumns)
                            {
                                // Lines with any other column count are silently skipped, with
                                // nothing written for them.
                                DalmeRix_Record record = new DalmeRix_Record(columnData);

                                // Write each output line to the file
                                calnevioWriter.Write(record.GenerateOutput());
                            }
                        }
                    }
                }
            }
        }
    }
}
