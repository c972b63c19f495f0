/*
 * Builds the one header record of a delivery and writes it as a two-line delimited file: a row of
 * column names, then a single row of values. The constructor keeps the lab id and name, cut to
 * their field lengths, together with the flags, delivery number and dates. Computed properties
 * turn those raw values into text only when Save reads them. Save gets its writer from
 * Library.OutputFileStreamGenerator with the "DMD-{0}.info" pattern and the planned delivery date,
 * then joins each list with the shared field delimiter and quote escape sequence. Nothing is
 * written until Save is called.
 */
using System.Collections.Generic;
using System.IO;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using System;

namespace CALNEVIO.GARRARIX
{
    /// <summary>
    /// Header record for one delivery: lab identity, format version, content letter, delivery
    /// number and reporting period, written as a single data row under a header row.
    /// </summary>
    class DeliveryManagementData
    {
        #region "Fields"

        /// <summary>
        /// Handed to OutputFileStreamGenerator together with the planned delivery date passed to
        /// Save; this class never formats it itself.
        /// </summary>
        private const string FileNamePattern = "DMD-{0}.info";
        /// <summary>
        /// Set once in the constructor, already truncated, and only read again by Save when it
        /// builds the data row.
        /// </summary>
        private string laboratory_identifier { get; set; }
        private string laboratory_name { get; set; }
        /// <summary>
        /// Has no backing field or setter; each read derives the text again from _humanExport.
        /// </summary>
        private string format_version {
            // Human exports report "1.2", animal exports "Vet 1.1".
            get { if (_humanExport) { return FormatVersions.Human; }
                else { return FormatVersions.Animal; } }
        }

        private string content
        {
            // "B" means bacteremia data is included as well; otherwise "A".
            get { if (_includeBacteremia) { return Contents.AdditionallyIncludesBacteremia; }
                else { return Contents.AST_AndCDiff; } }
        }

        /// <summary>
        /// Numbers and dates go through OutputValueTypes so they share one text format across
        /// files.
        /// </summary>
        private string consecutive_delivery_number { get { return OutputValueTypes.IntegerValue(_deliveryNumber); } }
        private string creation_date { get { return OutputValueTypes.DateValue(_creationDate); } }
        private string start_date { get { return OutputValueTypes.DateValue(_startDate); } }
        private string end_date { get { return OutputValueTypes.DateValue(_endDate); } }
        /// <summary>
        /// The raw constructor inputs are kept unformatted and readonly, so the values Save writes
        /// cannot change after construction.
        /// </summary>
        private readonly bool _humanExport;
        private readonly bool _includeBacteremia;
        private readonly int _deliveryNumber;
        private readonly DateTime _creationDate;
        private readonly DateTime _startDate;
        private readonly DateTime _endDate;

        /// <summary>
        /// Only read by format_version; holding the strings here keeps the version text out of the
        /// property logic.
        /// </summary>
        private class FormatVersions { public static readonly string Human = "1.2", Animal = "Vet 1.1"; }
        private class Contents { public static readonly string AST_AndCDiff = "A", AdditionallyIncludesBacteremia = "B"; }

        /// <summary>
        /// Unlike the lookup classes' maps, these leave the source-column argument empty, because
        /// the values come from the constructor and not from a reader column.
        /// </summary>
        public class DataFields
        {
            #region "Fields"

            public static ExportDataFieldMap laboratory_identifier { get; private set; } = new ExportDataFieldMap(string.Empty, "LAB-id", 10, "", "", "", "");
            public static ExportDataFieldMap laboratory_name { get; private set; } = new ExportDataFieldMap(string.Empty, "LAB-name", 255, "", "", "", "");
            /// <summary>
            /// Only Export_Name of these six maps is used in this class; their length values are
            /// not applied anywhere here.
            /// </summary>
            public static ExportDataFieldMap format_version { get; private set; } = new ExportDataFieldMap(string.Empty, "version", 1, "", "", "", "");
            public static ExportDataFieldMap content { get; private set; } = new ExportDataFieldMap(string.Empty, "content", 1, "", "", "", "");
            public static ExportDataFieldMap consecutive_delivery_number { get; private set; } = new ExportDataFieldMap(string.Empty, "delno", 1, "", "", "", "");
            public static ExportDataFieldMap creation_date { get; private set; } = new ExportDataFieldMap(string.Empty, "credate", 1, "", "", "", "");
            public static ExportDataFieldMap start_date { get; private set; } = new ExportDataFieldMap(string.Empty, "startdate", 1, "", "", "", "");
            public static ExportDataFieldMap end_date { get; private set; } = new ExportDataFieldMap(string.Empty, "enddate", 1, "", "", "", "");

            #endregion "Fields"
        }

        #endregion "Fields"


        #region "Methods"

        /// <summary>
        /// The dates are stored as given; nothing here compares the start date with the end date.
        /// </summary>
        public DeliveryManagementData(string labId_, string labName_, bool humanExport_, bool includeBacteremia_, int deliveryNumber_, DateTime creationDate_, DateTime startDate_, DateTime endDate_)
        {
            // Lab identifier is cut to 10 characters and the name to 255; the other fields are not
            // truncated here.
            laboratory_identifier = labId_.Truncate(DataFields.laboratory_identifier.MaxLength);
            laboratory_name = labName_.Truncate(DataFields.laboratory_name.MaxLength);
            _humanExport = humanExport_;
            _includeBacteremia = includeBacteremia_;
            _deliveryNumber = deliveryNumber_;
            _creationDate = creationDate_;
            _startDate = startDate_;
            _endDate = endDate_;
        }

        /// <summary>
        /// The two arguments only reach OutputFileStreamGenerator, which chooses the file; the
        /// using block disposes the writer even when a WriteLine throws.
        /// </summary>
        public void Save(string outputFilePath, DateTime plannedDeliveryDate)
        {
            using (StreamWriter sw = Library.OutputFileStreamGenerator(outputFilePath, FileNamePattern, plannedDeliveryDate))
            {
                // Header names and data values are listed in the same order; changing one list
                // without the other misaligns the columns.
                string headerLine = new List<string> { DataFields.laboratory_identifier.Export_Name, DataFields.laboratory_name.Export_Name, DataFields.format_version.Export_Name,
                    DataFields.content.Export_Name, DataFields.consecutive_delivery_number.Export_Name, DataFields.creation_date.Export_Name,
                    DataFields.start_date.Export_Name, DataFields.end_date.Export_Name
                }.ToLine(Conversions.ToString(Constants.FieldDelimiter), false, Constants.QuoteEscapeSequence);
                sw.WriteLine(headerLine);

                // Reading the properties here is what formats the values: a human export with
                // bacteremia puts "1.2" in the third column and "B" in the fourth.
                string dataLine = new List<string> { laboratory_identifier, laboratory_name, format_version, content, consecutive_delivery_number,
                    creation_date, start_date, end_date}.ToLine(Conversions.ToString(Constants.FieldDelimiter), false, Constants.QuoteEscapeSequence);
                sw.WriteLine(dataLine);
            }
        }

        #endregion "Methods"
    }
}
