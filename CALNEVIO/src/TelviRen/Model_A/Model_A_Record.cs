using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Linq;
using System.Reflection;
using AMR_Engine;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;

namespace CALNEVIO.TelviRen.Model_A
{
    /// <summary>
    /// Creates an instance of the "Model_A_Record" class.
    /// </summary>
    internal class Model_A_Record
    {
        private const string ValueColumnFormat = "VALUE_{0}";

        private const string InterpretationColumnFormat = "INT_{0}";

        /// <summary>
        /// Created once per process from the laboratory's secret word, so every record hashes
        /// identifiers the same way and repeated IDs map to the same hashed value.
        /// </summary>
        private static readonly Hashing s_modelAHasher = new(Globals.Laboratory.EncryptionSettings.SecretWord);

        /// <summary>
        /// Built on first use and then reused, so results do not change if the record's fields or
        /// drug results change later.
        /// </summary>
        private List<List<string>> _outputLineValues;

        /// <summary>
        /// Gets the drug's results.
        /// </summary>
        /// <returns>
        /// The drug's results.
        /// </returns>
        private Dictionary<string, Dictionary<Drug.TestCodes, Dictionary<string, DrugResult>>> DrugResults { get; set; } = [];

        /// <summary>
        /// Creates an instance of the "Model_A_Record" class.
        /// </summary>
        /// <param name="measurementReader">The measurement reader.</param>
        /// <param name="interpReader">The interpretation reader.</param>
        /// <param name="readerDataFields">The reader's data.</param>
        /// <param name="useClinicalBreakpoints_">Whether to use clinical breakpoints.</param>
        public Model_A_Record(IDataReader measurementReader, IDataReader interpReader, Dictionary<string, int> readerDataFields, bool useClinicalBreakpoints_)
        {
            // Only public properties declared on this class are filled from the reader; a property
            // is set only if it has a matching entry in the field map.
            PropertyInfo[] properties = GetType().GetProperties(BindingFlags.Instance | BindingFlags.Public | BindingFlags.DeclaredOnly);
            foreach (PropertyInfo propertyInfo in properties)
            {
                if (DataFields.AllFields.ContainsKey(propertyInfo.Name))
                {
                    List<ExportDataFieldMap> fieldMaps = DataFields.AllFields[propertyInfo.Name];
                    foreach (ExportDataFieldMap field in fieldMaps)
                    {
                        // The first mapped name found in the reader is used and the others are
                        // skipped, even when that column holds null.
                        if (readerDataFields.ContainsKey(field.CALNEVIO_Name))
                        {
                            object objectValue = measurementReader[field.CALNEVIO_Name];
                            if (objectValue != null && objectValue != DBNull.Value)
                            {
                                // SPECIMEN_DATE has no setter, so its raw value is stored
                                // separately as a date, and the formatting is done when the value
                                // is read.
                                if (propertyInfo.CanWrite)
                                {
                                    propertyInfo.SetValue(this, objectValue);
                                }
                                else if (string.Equals(field.CALNEVIO_Name, CommonFields.Specimen.SpecimenDate))
                                {
                                    // Save the unformatted date for calcs
                                    Internal_SPECIMEN_DATE = objectValue.NullSafeDate();
                                }
                            }
                            break;
                        }
                    }
                }
            }
            UseClinicalBreakpoints = useClinicalBreakpoints_;
            // The first entry in the lab drug list is skipped.
            foreach (Drug drug in Globals.s_labDrugs.Skip(1))
            {
                var guideline = drug.DrugGuideline;
                var testMethod = drug.TestMethod;
                var drugCode = drug.DrugCode;
                var measurement = measurementReader[drug.DrugCodeComplete].NullSafeString();
                var interp = interpReader[drug.DrugCodeComplete].NullSafeString();
                // "?" and "!" flags are removed and susceptible dose dependent is exported as
                // susceptible; the raw interpretation is kept alongside for the record.
                var exportableInterpretation = interp.Replace(AMR_Engine.Constants.InterpretationCodes.QuestionMark, string.Empty)
                                                     .Replace(AMR_Engine.Constants.InterpretationCodes.ExclamationPoint, string.Empty)
                                                     .Replace(AMR_Engine.Constants.InterpretationCodes.SusceptibleDoseDependent, AMR_Engine.Constants.InterpretationCodes.Susceptible);
                if (!string.IsNullOrWhiteSpace(measurement) || !string.IsNullOrWhiteSpace(exportableInterpretation))
                {
                    // Drugs outside the export list never get a result, so they add no columns and
                    // no rows.
                    if (Constants.DrugCodeList.Contains(drugCode))
                    {
                        string exportMeasurement;
                        // A non-numeric measurement is exported as empty, but its interpretation
                        // can still be kept.
                        if (InterpretationLibrary.NumericAntibioticResultRegex.IsMatch(measurement))
                        {
                            exportMeasurement = measurement;
                        }
                        else
                        {
                            exportMeasurement = string.Empty;
                        }
                        // Without clinical breakpoints only wild type and non-wild type are
                        // allowed; any other code, or one that is empty or unacceptable, becomes
                        // the no-interpretation code.
                        if (string.IsNullOrEmpty(exportableInterpretation) || !Constants.AcceptableInterpretations.Contains(exportableInterpretation) || (!UseClinicalBreakpoints && !(new[] { AMR_Engine.Constants.InterpretationCodes.WildType, AMR_Engine.Constants.InterpretationCodes.NonWildType }.Contains(exportableInterpretation))))
                        {
                            exportableInterpretation = Constants.NoInterpretation;
                        }
                        DrugResult drugResult = new(exportMeasurement, exportableInterpretation, interp, testMethod);
                        if (DrugResults.ContainsKey(guideline))
                        {
                            if (DrugResults[guideline].ContainsKey(testMethod))
                            {
                                // If two lab drugs share the same guideline, method and drug code,
                                // the later result replaces the earlier one.
                                DrugResults[guideline][testMethod][drugCode] = drugResult;
                            }
                            else
                            {
                                Dictionary<string, DrugResult> testMethodResults = new()
                                {
                                    { drugCode, drugResult }
                                };
                                DrugResults[guideline].Add(testMethod, testMethodResults);
                            }
                        }
                        else
                        {
                            Dictionary<string, DrugResult> testMethodResults = new()
                            {
                                { drugCode, drugResult }
                            };
                            Dictionary<Drug.TestCodes, Dictionary<string, DrugResult>> guidelineTestMethodResults = new()
                            {
                                { testMethod, testMethodResults }
                            };
                            DrugResults.Add(guideline, guidelineTestMethodResults);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns whether this is a valid export line.
        /// </summary>
        /// <returns>
        ///   Whether this is a valid export line.
        /// </returns>
        public bool IsExportable()
        {
            // A record with no exportable drug results produces no rows at all.
            return DrugResults.Count > 0;
        }

        /// <summary>
        /// Gets the header line string.
        /// </summary>
        /// <returns>
        /// The header line string.
        /// </returns>
        public static string GetHeaderLine()
        {
            // Uses the same delimiter and quote handling as the data lines so the header stays
            // aligned with them.
            return GetHeaderValues().ToLine(Conversions.ToString(Constants.Delimiter), true, "\"\"");
        }

        /// <summary>
        /// Returns a <see cref="System.String" /> that represents this instance.
        /// </summary>
        /// <returns>
        /// A <see cref="System.String" /> that represents this instance.
        /// </returns>
        public override string ToString()
        {
            var lineValues = GetOutputLineValues();
            // One record can produce several lines, one per guideline and test method pair, joined
            // with CRLF.
            return string.Join("\r\n", lineValues.Select(values => values.ToLine(Conversions.ToString(Constants.Delimiter), true, "\"\"")));
        }

        /// <summary>
        /// Creates the Model A temp table and its insert command.
        /// </summary>
        /// <param name="connection">The connection.</param>
        /// <param name="includeOriginalIdentifierFields">Whether to include the original identifier fields.</param>
        /// <returns>
        /// The SQLite insert command.
        /// </returns>
        public static SQLiteCommand SetupModelATempTable(SQLiteConnection connection, bool includeOriginalIdentifierFields)
        {
            // The table is dropped and built again on every setup, so rows from an earlier run are
            // lost.
            using (SQLiteCommand dropTableCmd = new(string.Format("DROP TABLE IF EXISTS [{0}]", Constants.ModelA_TempTableName), connection))
            {
                dropTableCmd.ExecuteNonQuery();
            }
            string[] headerValues = GetHeaderValues();
            if (includeOriginalIdentifierFields)
            {
                // The two unhashed identifier columns go last, after all drug columns;
                // SaveToModelATempTable fills them by position just past the row's values.
                List<string> tempList2 = [.. headerValues, .. new[] { DataFields.ID_SAMPLE.Export_Name, DataFields.ID_ISOLATE.Export_Name }.Select(static field => field + Constants.OriginalDataFieldsSuffix)];
                headerValues = [.. tempList2];
            }
            using (SQLiteCommand createTableCmd = new(string.Format("CREATE TABLE [{0}] ({1})", Constants.ModelA_TempTableName, string.Join(", ", headerValues.Select(static h => string.Format("[{0}] TEXT", h)))), connection))
            {
                createTableCmd.ExecuteNonQuery();
            }
            // Parameter order follows the header order, which is what lets the save step set
            // parameters by index.
            SQLiteCommand theInsertCmd = new(string.Format("INSERT INTO [{0}] ({1}) VALUES ({2})", Constants.ModelA_TempTableName, string.Join(", ", headerValues.Select(static h => string.Format("[{0}]", h))), string.Join(", ", headerValues.Select(static h => h.ToParameterName()))), connection);
            foreach (string header in headerValues)
            {
                theInsertCmd.Parameters.Add(new SQLiteParameter(header.ToParameterName(), DbType.String));
            }
            return theInsertCmd;
        }

        /// <summary>
        /// Saves the Model A record to the temp table.
        /// </summary>
        /// <param name="insertCmd">The insert command.</param>
        public void SaveToModelATempTable(SQLiteCommand insertCmd)
        {
            List<List<string>> lineValues = GetOutputLineValues();
            foreach (List<string> lineValue in lineValues)
            {
                // Each row's values fill the first parameters by position; empty strings are
                // stored as SQL NULL.
                for (int i = 0; i <= lineValue.Count - 1; i = checked(i + 1))
                {
                    if (string.IsNullOrEmpty(lineValue[i]))
                    {
                        insertCmd.Parameters[i].Value = DBNull.Value;
                    }
                    else
                    {
                        insertCmd.Parameters[i].Value = lineValue[i];
                    }
                }
                // Writes the raw sample and isolate IDs into the two extra parameters, so the
                // command must have been built with the original identifier fields included;
                // otherwise the index is out of range.
                if (string.IsNullOrEmpty(Internal_ID_SAMPLE))
                {
                    insertCmd.Parameters[lineValue.Count].Value = DBNull.Value;
                }
                else
                {
                    insertCmd.Parameters[lineValue.Count].Value = Internal_ID_SAMPLE;
                }
                if (string.IsNullOrEmpty(Internal_ID_ISOLATE))
                {
                    insertCmd.Parameters[checked(lineValue.Count + 1)].Value = DBNull.Value;
                }
                else
                {
                    insertCmd.Parameters[checked(lineValue.Count + 1)].Value = Internal_ID_ISOLATE;
                }
                // One insert is run per guideline and test method row, all with the same
                // identifier values.
                insertCmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Gets the ModelA record header's values.
        /// </summary>
        /// <returns>
        /// The header's values.
        /// </returns>
        public static string[] GetHeaderValues()
        {
            // This order must match the values built in GetOutputLineValues: 28 data fields, then
            // the guideline, version, notes, method and criteria columns, then the drug columns.
            List<string> tempList =
            [
                DataFields.YCOORD.Export_Name,
                DataFields.XCOORD.Export_Name,
                DataFields.ID_SITE.Export_Name,
                DataFields.ORIGIN.Export_Name,
                DataFields.ORIGIN_NOTES.Export_Name,
                DataFields.SPECIES.Export_Name,
                DataFields.SPECIES_NOTES.Export_Name,
                DataFields.SPECIES_SCALE.Export_Name,
                DataFields.SPECIES_SCALE_NOTES.Export_Name,
                DataFields.SPECIES_PROD.Export_Name,
                DataFields.SPECIES_PROD_NOTES.Export_Name,
                DataFields.MARKET_CAT.Export_Name,
                DataFields.MARKET_CAT_NOTES.Export_Name,
                DataFields.REASON.Export_Name,
                DataFields.REASON_NOTES.Export_Name,
                DataFields.ID_LAB.Export_Name,
                DataFields.ID_ANIMAL.Export_Name,
                DataFields.ID_SAMPLE.Export_Name,
                DataFields.ID_ISOLATE.Export_Name,
                DataFields.SPECIMEN_DATE.Export_Name,
                DataFields.SPECIMEN.Export_Name,
                DataFields.SPECIMEN_NOTES.Export_Name,
                DataFields.POOLED_SAMPLE.Export_Name,
                DataFields.MICROORG.Export_Name,
                DataFields.MICROORG_SEROTYPE.Export_Name,
                DataFields.RES_PHENOTYPE.Export_Name,
                DataFields.CLONE_STRAIN.Export_Name,
                DataFields.STRAIN_NOTES.Export_Name,
                DataFields.SpecialFields.GUIDELINE.Export_Name,
                DataFields.SpecialFields.GUIDELINE_VERSION.Export_Name,
                DataFields.GUIDELINE_NOTES.Export_Name,
                DataFields.SpecialFields.MET_AST.Export_Name,
                DataFields.SpecialFields.INT_CRITERIA.Export_Name
            ];
            // Each drug adds a value column then an interpretation column, in drug list order,
            // e.g. VALUE_X then INT_X.
            tempList.AddRange(from c in Constants.DrugCodeList
                              select new[] { ValueColumnName(c), InterpretationColumnName(c) } into columns
                              from h in columns
                              select h);
            return tempList.ToArray();
        }

        /// <summary>
        /// Gets the output line values.
        /// </summary>
        /// <returns>
        /// The output line values.
        /// </returns>
        private List<List<string>> GetOutputLineValues()
        {
            if (_outputLineValues != null)
            {
                return _outputLineValues;
            }
            _outputLineValues = [];
            // Read once and shared by every row; the hashing and mapping getters run only once per
            // record.
            IEnumerable<string> dataFieldValues = [YCOORD, XCOORD, ID_SITE, ORIGIN, ORIGIN_NOTES, SPECIES
                                                  , SPECIES_NOTES, SPECIES_SCALE, SPECIES_SCALE_NOTES, SPECIES_PROD, SPECIES_PROD_NOTES
                                                  , MARKET_CAT, MARKET_CAT_NOTES, REASON, REASON_NOTES, ID_LAB
                                                  , ID_ANIMAL, ID_SAMPLE, ID_ISOLATE, SPECIMEN_DATE, SPECIMEN
                                                  , SPECIMEN_NOTES, POOLED_SAMPLE, MICROORG, MICROORG_SEROTYPE, RES_PHENOTYPE
                                                  , CLONE_STRAIN, STRAIN_NOTES];
            foreach (string guideline in DrugResults.Keys)
            {
                foreach (Drug.TestCodes testMethod in DrugResults[guideline].Keys)
                {
                    // The version column always holds the engine's breakpoint table revision year,
                    // not anything taken from the record.
                    List<string> lineValues = [.. dataFieldValues, .. new[] { MapGuideline(guideline), AMR_Engine.Constants.BreakpointTableRevisionYear.ToInvariant(), GUIDELINE_NOTES, MapTestMethod(testMethod), INT_CRITERIA }];
                    foreach (string drugCode in Constants.DrugCodeList)
                    {
                        if (DrugResults[guideline][testMethod].ContainsKey(drugCode))
                        {
                            var iDrugResult = DrugResults[guideline][testMethod][drugCode];
                            lineValues.AddRange([iDrugResult.FormatMeasurement(), iDrugResult.GetInterpretation()]);
                        }
                        else
                        {
                            // Drugs with no result under this guideline and method still take
                            // their two columns, so every row has the same width.
                            lineValues.AddRange([string.Empty, string.Empty]);
                        }
                    }
                    _outputLineValues.Add(lineValues);
                }
            }
            return _outputLineValues;
        }

        /// <summary>
        /// Gets or sets the Y-coordinate.
        /// </summary>
        /// <returns>
        /// The current Y-coordinate.
        /// </returns>
        private string Internal_YCOORD { get; set; }

        /// <summary>
        /// Gets the Y-coordinate.
        /// </summary>
        /// <returns>
        /// The Y-coordinate.
        /// </returns>
        public string YCOORD
        {
            get
            {
                return Internal_YCOORD.NullSafeString();
            }
            set
            {
                Internal_YCOORD = value;
            }
        }

        /// <summary>
        /// Gets or sets the X-coordinate.
        /// </summary>
        /// <returns>
        /// The current X-coordinate.
        /// </returns>
        private string Internal_XCOORD { get; set; }

        /// <summary>
        /// Gets the X-coordinate.
        /// </summary>
        /// <returns>
        /// The X-coordinate.
        /// </returns>
        public string XCOORD
        {
            get
            {
                return Internal_XCOORD.NullSafeString();
            }
            set
            {
                Internal_XCOORD = value;
            }
        }

        /// <summary>
        /// Gets or sets the site identifier.
        /// </summary>
        /// <returns>
        /// The current site identifier.
        /// </returns>
        private string Internal_ID_SITE { get; set; }

        /// <summary>
        /// Gets the site identifier.
        /// </summary>
        /// <returns>
        /// The site identifier.
        /// </returns>
        public string ID_SITE
        {
            get
            {
                return Internal_ID_SITE.NullSafeString();
            }
            set
            {
                Internal_ID_SITE = value;
            }
        }

        /// <summary>
        /// Gets or sets the origin.
        /// </summary>
        /// <returns>
        /// The current origin.
        /// </returns>
        private string Internal_ORIGIN { get; set; }

        /// <summary>
        /// Gets the origin.
        /// </summary>
        /// <returns>
        /// The origin.
        /// </returns>
        public string ORIGIN
        {
            get
            {
                // The mapping is done on every read; the raw value is kept so the notes getter can
                // fall back on it.
                return DataFields.ORIGIN.MapToExportCode(Internal_ORIGIN);
            }
            set
            {
                Internal_ORIGIN = value;
            }
        }

        /// <summary>
        /// Gets or sets the origin's notes.
        /// </summary>
        /// <returns>
        /// The current origin's notes.
        /// </returns>
        private string Internal_ORIGIN_NOTES { get; set; }

        /// <summary>
        /// Gets the origin's notes.
        /// </summary>
        /// <returns>
        /// The origin's notes.
        /// </returns>
        public string ORIGIN_NOTES
        {
            get
            {
                // When the mapped code is the other code and no notes were given, the raw source
                // value is put in the notes so it is not lost.
                if (string.IsNullOrEmpty(Internal_ORIGIN_NOTES) && ORIGIN == Constants.OtherCode)
                {
                    return Internal_ORIGIN.NullSafeString();
                }
                else
                {
                    return Internal_ORIGIN_NOTES.NullSafeString();
                }
            }
            set
            {
                Internal_ORIGIN_NOTES = value;
            }
        }

        /// <summary>
        /// Gets or sets the species.
        /// </summary>
        /// <returns>
        /// The current species.
        /// </returns>
        private string Internal_SPECIES { get; set; }

        /// <summary>
        /// Gets the species.
        /// </summary>
        /// <returns>
        /// The species.
        /// </returns>
        public string SPECIES
        {
            get
            {
                return DataFields.SPECIES.MapToExportCode(Internal_SPECIES);
            }
            set
            {
                Internal_SPECIES = value;
            }
        }

        /// <summary>
        /// Gets or sets the species' notes.
        /// </summary>
        /// <returns>
        /// The current species' notes.
        /// </returns>
        private string Internal_SPECIES_NOTES { get; set; }

        /// <summary>
        /// Gets the species' notes.
        /// </summary>
        /// <returns>
        /// The species' notes.
        /// </returns>
        public string SPECIES_NOTES
        {
            get
            {
                if (string.IsNullOrEmpty(Internal_SPECIES_NOTES) && SPECIES == Constants.OtherCode)
                {
                    return Internal_SPECIES.NullSafeString();
                }
                else
                {
                    return Internal_SPECIES_NOTES.NullSafeString();
                }
            }
            set
            {
                Internal_SPECIES_NOTES = value;
            }
        }

        /// <summary>
        /// Gets or sets the species scale.
        /// </summary>
        /// <returns>
        /// The current scale.
        /// </returns>
        private string Internal_SPECIES_SCALE { get; set; }

        /// <summary>
        /// Gets the species scale.
        /// </summary>
        /// <returns>
        /// The species scale.
        /// </returns>
        public string SPECIES_SCALE
        {
            get
            {
                return DataFields.SPECIES_SCALE.MapToExportCode(Internal_SPECIES_SCALE);
            }
            set
            {
                Internal_SPECIES_SCALE = value;
            }
        }

        /// <summary>
        /// Gets or sets the species' scale notes.
        /// </summary>
        /// <returns>
        /// The current species' scale notes.
        /// </returns>
        private string Internal_SPECIES_SCALE_NOTES { get; set; }

        /// <summary>
        /// Gets the species' scale notes.
        /// </summary>
        /// <returns>
        /// The species' scale notes.
        /// </returns>
        public string SPECIES_SCALE_NOTES
        {
            get
            {
                if (string.IsNullOrEmpty(Internal_SPECIES_SCALE_NOTES) && SPECIES_SCALE == Constants.OtherCode)
                {
                    return Internal_SPECIES_SCALE.NullSafeString();
                }
                else
                {
                    return Internal_SPECIES_SCALE_NOTES.NullSafeString();
                }
            }
            set
            {
                Internal_SPECIES_SCALE_NOTES = value;
            }
        }

        /// <summary>
        /// Gets or sets the species' production.
        /// </summary>
        /// <returns>
        /// The current species' production.
        /// </returns>
        private string Internal_SPECIES_PROD { get; set; }

        /// <summary>
        /// Gets the species' production.
        /// </summary>
        /// <returns>
        /// The species' production
        /// </returns>
        public string SPECIES_PROD
        {
            get
            {
                return DataFields.SPECIES_PROD.MapToExportCode(Internal_SPECIES_PROD);
            }
            set
            {
                Internal_SPECIES_PROD = value;
            }
        }

        /// <summary>
        /// Gets or sets the species' production notes.
        /// </summary>
        /// <returns>
        /// The current species' production notes
        /// </returns>
        private string Internal_SPECIES_PROD_NOTES { get; set; }

        /// <summary>
        /// Gets the species' production notes.
        /// </summary>
        /// <returns>
        /// The species' production notes.
        /// </returns>
        public string SPECIES_PROD_NOTES
        {
            get
            {
                if (string.IsNullOrEmpty(Internal_SPECIES_PROD_NOTES) && SPECIES_PROD == Constants.OtherCode)
                {
                    return Internal_SPECIES_PROD.NullSafeString();
                }
                else
                {
                    return Internal_SPECIES_PROD_NOTES.NullSafeString();
                }
            }
            set
            {
                Internal_SPECIES_PROD_NOTES = value;
            }
        }

        /// <summary>
        /// Gets or sets the market category.
        /// </summary>
        /// <returns>
        /// The current market category.
        /// </returns>
        private string Internal_MARKET_CAT { get; set; }

        /// <summary>
        /// Gets the market category.
        /// </summary>
        /// <returns>
        /// The market category.
        /// </returns>
        public string MARKET_CAT
        {
            get
            {
                return DataFields.MARKET_CAT.MapToExportCode(Internal_MARKET_CAT);
            }
            set
            {
                Internal_MARKET_CAT = value;
            }
        }

        /// <summary>
        /// Gets or sets the market category's notes.
        /// </summary>
        /// <returns>
        /// The current market category's notes.
        /// </returns>
        private string Internal_MARKET_CAT_NOTES { get; set; }

        /// <summary>
        /// Gets the market category's notes.
        /// </summary>
        /// <returns>
        /// The market category's notes.
        /// </returns>
        public string MARKET_CAT_NOTES
        {
            get
            {
                if (string.IsNullOrEmpty(Internal_MARKET_CAT_NOTES) && MARKET_CAT == Constants.OtherCode)
                {
                    return Internal_MARKET_CAT.NullSafeString();
                }
                else
                {
                    return Internal_MARKET_CAT_NOTES.NullSafeString();
                }
            }
            set
            {
                Internal_MARKET_CAT_NOTES = value;
            }
        }

        /// <summary>
        /// Gets or sets the reason.
        /// </summary>
        /// <returns>
        /// The current reason.
        /// </returns>
        private string Internal_REASON { get; set; }

        /// <summary>
        /// Gets the reason.
        /// </summary>
        /// <returns>
        /// The reason.
        /// </returns>
        public string REASON
        {
            get
            {
                return DataFields.REASON.MapToExportCode(Internal_REASON);
            }
            set
            {
                Internal_REASON = value;
            }
        }

        /// <summary>
        /// Gets or sets the reason's notes.
        /// </summary>
        /// <returns>
        /// The current reason's notes.
        /// </returns>
        private string Internal_REASON_NOTES { get; set; }

        /// <summary>
        /// Gets the reason's notes.
        /// </summary>
        /// <returns>
        /// The reason's notes.
        /// </returns>
        public string REASON_NOTES
        {
            get
            {
                if (string.IsNullOrEmpty(Internal_REASON_NOTES) && REASON == Constants.OtherCode)
                {
                    return Internal_REASON.NullSafeString();
                }
                else
                {
                    return Internal_REASON_NOTES.NullSafeString();
                }
            }
            set
            {
                Internal_REASON_NOTES = value;
            }
        }

        /// <summary>
        /// Gets or sets the laboratory identifier.
        /// </summary>
        /// <returns>
        /// The current laboratory identifier.
        /// </returns>
        private string Internal_ID_LAB { get; set; }

        /// <summary>
        /// Gets the laboratory identifier.
        /// </summary>
        /// <returns>
        /// The laboratory identifier.
        /// </returns>
        public string ID_LAB
        {
            get
            {
                // Truncated to the field's maximum length on read; the stored value is left as it
                // was.
                return Internal_ID_LAB.NullSafeString().Truncate(DataFields.ID_LAB.MaxLength);
            }
            set
            {
                Internal_ID_LAB = value;
            }
        }

        /// <summary>
        /// Gets or sets the animal identifier.
        /// </summary>
        /// <returns>
        /// The current animal identifier.
        /// </returns>
        private string Internal_ID_ANIMAL { get; set; }

        /// <summary>
        /// Gets the animal identifier.
        /// </summary>
        /// <returns>
        /// The animal identifier.
        /// </returns>
        public string ID_ANIMAL
        {
            get
            {
                // Blank IDs export as empty rather than as a hash of whitespace.
                if (string.IsNullOrWhiteSpace(Internal_ID_ANIMAL))
                {
                    return string.Empty;
                }
                else
                {
                    // The hashed value is sized to the twenty-character field and padded with '0'.
                    return s_modelAHasher.HashString(Internal_ID_ANIMAL.NullSafeString(), Constants.TwentyCharField, '0');
                }
            }
            set
            {
                Internal_ID_ANIMAL = value;
            }
        }

        /// <summary>
        /// Gets or sets the sample identifier.
        /// </summary>
        /// <returns>
        /// The current sample identifier.
        /// </returns>
        private string Internal_ID_SAMPLE { get; set; }

        /// <summary>
        /// Gets the sample identifier.
        /// </summary>
        /// <returns>
        /// The sample identifier.
        /// </returns>
        public string ID_SAMPLE
        {
            get
            {
                if (string.IsNullOrWhiteSpace(Internal_ID_SAMPLE))
                {
                    return string.Empty;
                }
                else
                {
                    return s_modelAHasher.HashString(Internal_ID_SAMPLE.NullSafeString(), Constants.TwentyCharField, '0');
                }
            }
            set
            {
                Internal_ID_SAMPLE = value;
            }
        }

        /// <summary>
        /// Gets or sets the isolate identifier.
        /// </summary>
        /// <returns>
        /// The current isolate identifier.
        /// </returns>
        private string Internal_ID_ISOLATE { get; set; }

        /// <summary>
        /// Gets the isolate identifier.
        /// </summary>
        /// <returns>
        /// The isolate identifier.
        /// </returns>
        public string ID_ISOLATE
        {
            get
            {
                if (string.IsNullOrWhiteSpace(Internal_ID_ISOLATE))
                {
                    return string.Empty;
                }
                else
                {
                    return s_modelAHasher.HashString(Internal_ID_ISOLATE.NullSafeString(), Constants.TwentyCharField, '0');
                }
            }
            set
            {
                Internal_ID_ISOLATE = value;
            }
        }

        /// <summary>
        /// Gets or sets the specimen's date.
        /// </summary>
        /// <returns>
        /// The current specimen's date.
        /// </returns>
        private DateTime Internal_SPECIMEN_DATE { get; set; }

        /// <summary>
        /// Gets the specimen's date.
        /// </summary>
        /// <returns>
        /// The specimen's date.
        /// </returns>
        public string SPECIMEN_DATE
        {
            get
            {
                var date = Internal_SPECIMEN_DATE.NullSafeDate();
                // The min and max dates count as no date and export as empty.
                if (date != DateTime.MinValue && date != DateTime.MaxValue)
                {
                    return date.ToString(Constants.DateFormatString);
                }
                else
                {
                    return string.Empty;
                }
            }
        }

        /// <summary>
        /// Gets or sets the specimen.
        /// </summary>
        /// <returns>
        /// The current specimen.
        /// </returns>
        private string Internal_SPECIMEN { get; set; }

        /// <summary>
        /// Gets the specimen identifier.
        /// </summary>
        /// <returns>
        /// The specimen identifier.
        /// </returns>
        public string SPECIMEN
        {
            get
            {
                return DataFields.SPECIMEN.MapToExportCode(Internal_SPECIMEN);
            }
            set
            {
                Internal_SPECIMEN = value;
            }
        }

        /// <summary>
        /// Gets or sets the specimen notes.
        /// </summary>
        /// <returns>
        /// The current specimen notes.
        /// </returns>
        private string Internal_SPECIMEN_NOTES { get; set; }

        /// <summary>
        /// Gets the specimen's notes.
        /// </summary>
        /// <returns>
        /// The specimen's notes.
        /// </returns>
        public string SPECIMEN_NOTES
        {
            get
            {
                if (string.IsNullOrEmpty(Internal_SPECIMEN_NOTES) && SPECIMEN == Constants.OtherCode)
                {
                    // Looks up the specimen name by type number, skipping the first list entry; if
                    // no match is found, FirstOrDefault returns null and reading the name throws.
                    return Globals.s_specimens.Skip(1).FirstOrDefault((Specimen s) => (s.SpecimenTypeNumber ?? "") == (Internal_SPECIMEN ?? "")).SpecimenNameEnglish.NullSafeString();
                }
                else
                {
                    return Internal_SPECIMEN_NOTES.NullSafeString();
                }
            }
            set
            {
                Internal_SPECIMEN_NOTES = value;
            }
        }

        /// <summary>
        /// Gets or sets the pooled sample.
        /// </summary>
        /// <returns>
        /// The current pooled sample.
        /// </returns>
        private string Internal_POOLED_SAMPLE { get; set; }

        /// <summary>
        /// Gets the pooled sample.
        /// </summary>
        /// <returns>
        /// The pooled sample.
        /// </returns>
        public string POOLED_SAMPLE
        {
            get
            {
                return DataFields.POOLED_SAMPLE.MapToExportCode(Internal_POOLED_SAMPLE);
            }
            set
            {
                Internal_POOLED_SAMPLE = value;
            }
        }

        /// <summary>
        /// Gets or sets the microorganism.
        /// </summary>
        /// <returns>
        /// The current microorganism.
        /// </returns>
        private string Internal_MICROORG { get; set; }

        /// <summary>
        /// Gets the microorganism.
        /// </summary>
        /// <returns>
        /// The microorganism.
        /// </returns>
        public string MICROORG
        {
            get
            {
                return DataFields.MICROORG.MapToExportCode(Internal_MICROORG);
            }
            set
            {
                Internal_MICROORG = value;
            }
        }

        /// <summary>
        /// Gets or sets the microorganism's serotype.
        /// </summary>
        /// <returns>
        /// The current microorganism's serotype.
        /// </returns>
        private string Internal_MICROORG_SEROTYPE { get; set; }

        /// <summary>
        /// Gets the microorganism's serotype.
        /// </summary>
        /// <returns>
        /// The microorganism's serotype.
        /// </returns>
        public string MICROORG_SEROTYPE
        {
            get
            {
                return DataFields.MICROORG_SEROTYPE.MapToExportCode(Internal_MICROORG_SEROTYPE);
            }
            set
            {
                Internal_MICROORG_SEROTYPE = value;
            }
        }

        /// <summary>
        /// Gets or sets the resistant phenotype.
        /// </summary>
        /// <returns>
        /// The current resistant phenotype.
        /// </returns>
        private string Internal_RES_PHENOTYPE { get; set; }

        /// <summary>
        /// Gets the resistant phenotype.
        /// </summary>
        /// <returns>
        /// The resistant phenotype.
        /// </returns>
        public string RES_PHENOTYPE
        {
            get
            {
                return DataFields.RES_PHENOTYPE.MapToExportCode(Internal_RES_PHENOTYPE);
            }
            set
            {
                Internal_RES_PHENOTYPE = value;
            }
        }

        /// <summary>
        /// Gets or sets the strain's clone.
        /// </summary>
        /// <returns>
        /// The current strain's clone.
        /// </returns>
        private string Internal_CLONE_STRAIN { get; set; }

        /// <summary>
        /// Gets the strain's clone.
        /// </summary>
        /// <returns>
        /// The microorganism's clone.
        /// </returns>
        public string CLONE_STRAIN
        {
            get
            {
                return Internal_CLONE_STRAIN.NullSafeString();
            }
            set
            {
                Internal_CLONE_STRAIN = value;
            }
        }

        /// <summary>
        /// Gets or sets the strain's notes.
        /// </summary>
        /// <returns>
        /// The current strain's notes.
        /// </returns>
        private string Internal_STRAIN_NOTES { get; set; }

        /// <summary>
        /// Gets the strain's notes.
        /// </summary>
        /// <returns>
        /// The strain's notes.
        /// </returns>
        public string STRAIN_NOTES
        {
            get
            {
                // Unlike the other notes getters, this one compares the unmapped clone value to
                // the full-text other code.
                if (string.IsNullOrEmpty(Internal_STRAIN_NOTES) && CLONE_STRAIN == Constants.OtherCodeFullText)
                {
                    return Internal_CLONE_STRAIN.NullSafeString();
                }
                else
                {
                    return Internal_STRAIN_NOTES.NullSafeString();
                }
            }
            set
            {
                Internal_STRAIN_NOTES = value;
            }
        }

        /// <summary>
        /// Gets or sets the guideline's notes.
        /// </summary>
        /// <returns>
        /// The current guideline's notes.
        /// </returns>
        private string Internal_GUIDELINE_NOTES { get; set; }

        /// <summary>
        /// Gets the guideline's notes.
        /// </summary>
        /// <returns>
        /// The guideline's notes.
        /// </returns>
        public string GUIDELINE_NOTES
        {
            get
            {
                return Internal_GUIDELINE_NOTES.NullSafeString();
            }
            set
            {
                Internal_GUIDELINE_NOTES = value;
            }
        }

        /// <summary>
        /// Gets or sets whether to use clinical breakpoints.
        /// </summary>
        /// <returns>
        /// Whether to use clinical breakpoints.
        /// </returns>
        private bool UseClinicalBreakpoints { get; set; }

        /// <summary>
        /// Gets the interpretation criteria code.
        /// </summary>
        /// <returns>
        /// The interpretation criteria code.
        /// </returns>
        public string INT_CRITERIA
        {
            get
            {
                // This follows the flag that also decides which interpretations pass in the
                // constructor.
                if (UseClinicalBreakpoints)
                {
                    return Constants.ClinicalBreakpointsCode;
                }
                else
                {
                    return Constants.ECOFF_Code;
                }
            }
        }

        /// <summary>
        /// Maps the Calnevio guideline code to the Model A export code.
        /// </summary>
        /// <param name="calnevioGuidelineCode">The Calnevio guideline code.</param>
        /// <returns>The Model A export code.</returns>
        private string MapGuideline(string calnevioGuidelineCode)
        {
            // Matching ignores case; any guideline other than CLSI or EUCAST exports as the other
            // code.
            switch (calnevioGuidelineCode.ToUpperInvariant() ?? "")
            {
                case "CLSI":
                    {
                        return "CLSI";
                    }
                case "EUCAST":
                    {
                        return "EUCAST";
                    }
                default:
                    {
                        return Constants.OtherCode;
                    }
            }
        }

        /// <summary>
        /// Maps the Calnevio test method code to the Model A export code.
        /// </summary>
        /// <param name="calnevioTestMethod">The Calnevio test method.</param>
        /// <returns>The Model A export code.</returns>
        private string MapTestMethod(Drug.TestCodes calnevioTestMethod)
        {
            switch (calnevioTestMethod)
            {
                case Drug.TestCodes.DiskDiffusion:
                    {
                        return "DD";
                    }
                case Drug.TestCodes.BrothMicrodilutionTest:
                    {
                        return "BMICRO";
                    }
                case Drug.TestCodes.GradientConcentrationTest:
                    {
                        return "CGT";
                    }
                // Test methods not listed here, such as other MIC methods, export as the other
                // code.
                default:
                    {
                        return Constants.OtherCode;
                    }
            }
        }
        /// <summary>
        /// Must produce the same column names as the header, because the temp table columns are
        /// created from them.
        /// </summary>
        public static string ValueColumnName(string drugCode)
        {
            return string.Format(ValueColumnFormat, drugCode);
        }

        public static string InterpretationColumnName(string drugCode)
        {
            return string.Format(InterpretationColumnFormat, drugCode);
        }
    }
}
