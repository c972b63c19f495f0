/*
 * Turns isolate analysis results into delimited export lines, one line per antimicrobial result,
 * for the record type given as T. GenerateCommonExport creates a temporary SQLite file and calls
 * RunAnalysis. RunAnalysis switches the laboratory settings to dynamic breakpoints for the run and
 * executes two macros built from templates, one for measurements and one for interpretations. The
 * export then reads the two isolate tables row by row in step. For each row it creates a T, fills
 * the shared fields by reflection, then the subclass-specific fields, then the antimicrobial
 * results, and writes the T's ToString output. Specimen and organism names are cached in static
 * dictionaries that all records share for the life of the process.
 */
namespace CALNEVIO.AMRIS
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Data;
    using System.IO;
    using System.Reflection;
    using TorroTec;
    using AMR_Engine;
    using TorroTec.TorroTec_Resources;
    using Microsoft.VisualBasic;
    using Globals = global::CALNEVIO.Globals; // Microsoft.VisualBasic has a Globals too

    /// <summary>
    /// Subclasses supply the origin code, the header, the subclass-specific fields and the line
    /// format, and each needs a public parameterless constructor because every generic method here
    /// requires new().
    /// </summary>
    internal abstract class AMRIS_RecordBase
    {
        /// <summary>
        /// The key joins the secret word, laboratory code and country code. Because the field is
        /// static, the key is built once from whatever laboratory settings exist when the type
        /// first initialises, and it is used for every specimen and isolate ID.
        /// </summary>
        protected static readonly Hashing AMRIS_Hasher = new Hashing(Globals.Laboratory.EncryptionSettings.SecretWord + Globals.Laboratory.LaboratoryCode + Globals.Laboratory.CountryCode);
        /// <summary>
        /// Maps a raw specimen code to its exported name. Keys ignore case, and both matched and
        /// unmatched codes are stored, so each distinct code is resolved only once per process.
        /// </summary>
        private static readonly Dictionary<string, string> s_specimenLookup = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);
        /// <summary>
        /// Maps a raw organism code to its exported name. It uses the default case-sensitive
        /// comparer, so codes that differ only in case are looked up and cached separately.
        /// </summary>
        private static readonly Dictionary<string, string> s_organismLookup = new Dictionary<string, string>();
        /// <summary>
        /// ReadAntibioticResults fills this list with at most one entry per guideline, test method
        /// and antimicrobial name, and GenerateAntibioticRows expands it into output rows.
        /// </summary>
        protected List<DrugResult> AntibioticResults = new List<DrugResult>();

        public delegate void ReportSummaryProgressMessageEventHandler(string summaryProgressMessage);
        /// <summary>
        /// The event is static, so one set of handlers serves every subclass and every export.
        /// </summary>
        public static event ReportSummaryProgressMessageEventHandler? ReportSummaryProgressMessage;

        public delegate void ReportAnalysisProgressEventHandler(bool analyzingData, string fileName, long progressCount);
        /// <summary>
        /// During an export, GenerateCommonExport raises this every 1000 records and once more at
        /// the end with the final count.
        /// </summary>
        public static event ReportAnalysisProgressEventHandler? ReportAnalysisProgress;
        /// <summary>
        /// These seven blanks pad the single row of an isolate that has no antimicrobial results,
        /// so it has the same column count as the seven-value rows built in GenerateAntibioticRows.
        /// </summary>
        protected static readonly IEnumerable<string> BlankAntibioticDescriptors = new string[] {string.Empty, // test_method
                                                                                                 string.Empty, // guideline
                                                                                                 string.Empty, // breakpoint_table_revision_date
                                                                                                 string.Empty, // interpretation_criteria
                                                                                                 string.Empty, // antimicrobial_name
                                                                                                 string.Empty, // measurement
                                                                                                 string.Empty  // interpretation
                                                                                                };
                                                                                     

        /// <summary>
        /// GenerateCommonExport assigns this field directly from its laboratoryName argument for
        /// every record.
        /// </summary>
        private string? _laboratoryName;
        // 1. LABORATORY_NAME
        public string laboratory_name
        {
            get => _laboratoryName.NullSafeString();
            set { _laboratoryName = value; }
        }

        private string? _submitterName;
        // 2. SUBMITTER
        public string submitter_name
        {
            get => _submitterName.NullSafeString();
            set { _submitterName = value; }
        }

        /// <summary>
        /// This has no public setter and is set only through PopulateIsolateFields;
        /// DateTime.MinValue means no date was read.
        /// </summary>
        private DateTime _submissionDate;
        // 3. SUBMISSION_DATE
        public string submission_date
        {
            // This and date_of_collection each fall back to the other's date, so both come out
            // blank only when neither date was read.
            get
            {
                if (this._submissionDate == DateTime.MinValue)
                {
                    if (this._dateOfCollection == DateTime.MinValue)
                        return string.Empty;
                    else
                        return this._dateOfCollection.ToInvarientString(Constants.DateFormatString);
                }
                else
                {
                    return this._submissionDate.ToInvarientString(Constants.DateFormatString);
                }
            }
        }

        private string? _surveyType;
        // 4. SURVEY_TYPE
        public string survey_type
        {
            // The raw value is stored as given and mapped to an export code only when read, so
            // setting an unmapped value does not fail here.
            get => AMRIS_DataFields.survey_type.MapToExportCode(this._surveyType);
            set { this._surveyType = value; }
        }

        private string? _organisationName;
        // 5. ORGANISATION_NAME
        public string organisation_name
        {
            get => this._organisationName.NullSafeString();
            set { this._organisationName = value; }
        }

        private string? _specimenID;
        // 6. SPECIMEN_ID
        public string specimen_id
        {
            get
            {
                // Both branches hash, so a source specimen ID is never exported as it is; the
                // field's MaxLength is passed to the hasher.
                if (string.IsNullOrWhiteSpace(this._specimenID))
                {
                    // Uses a hash of the following fields if no source data is available
                    // - LABORATORY_NAME
                    // - SUBMITTER
                    // - SUBMISSION_DATE
                    // - SURVEY_TYPE
                    // - ORGANISATION_NAME
                    // - SPECIMEN_TYPE
                    // - REASON
                    // - DATE_OF_COLLECTION

                    string hashChunk = this.laboratory_name +
                    this.submitter_name +
                    this.submission_date +
                    this.survey_type +
                    this.organisation_name +
                    this.specimen_type +
                    this.reason +
                    this.date_of_collection;
                    return AMRIS_Hasher.HashString(hashChunk.NullSafeString(), AMRIS_DataFields.specimen_id.MaxLength);

                }
                else
                {
                    return AMRIS_Hasher.HashString(this._specimenID.NullSafeString(), AMRIS_DataFields.specimen_id.MaxLength);
                }
            }
            set { this._specimenID = value; }
        }

        private string? _specimenType;
        // 7. SPECIMEN_TYPE
        public string specimen_type
        {
            get
            {
                // A blank or whitespace code skips the cache and always returns the unknown
                // default.
                if (string.IsNullOrWhiteSpace(_specimenType))
                    return AMRIS_DataFields.specimen_type.UnknownOrBlankCodeDefault;

                if (!s_specimenLookup.ContainsKey(this._specimenType!))
                {
                    string text;
                    int specimenNumber = 0;
                    // Only codes that parse as integers are searched. Any other code, for example
                    // "urine", is cached with the unknown default.
                    if (NumericExtensions.TryToInvariantInt(this._specimenType, ref specimenNumber))
                    {
                        // Skip(1) leaves out the first entry of s_specimens, and the match is on
                        // exact string equality with the raw code and on Primary. For example,
                        // "0012" parses as numeric but does not equal a stored "12", so it falls
                        // through to the default.
                        Specimen specimen = (from s in Globals.s_specimens.Skip(1).ToArray()
                                             where s.SpecimenTypeNumber == this._specimenType && s.Primary
                                             select s).FirstOrDefault();

                        // An empty SpecimenTypeNumber marks that no primary specimen matched the
                        // code.
                        if (!string.IsNullOrEmpty(specimen.SpecimenTypeNumber))
                            text = specimen.SpecimenNameEnglish;
                        else
                            text = AMRIS_DataFields.specimen_type.UnknownOrBlankCodeDefault;
                    }
                    else
                    {
                        text = AMRIS_DataFields.specimen_type.UnknownOrBlankCodeDefault;
                    }
                    // The default is cached as well as real names, so a code that did not match
                    // stays unmatched for the rest of the process even if s_specimens changes
                    // later.
                    s_specimenLookup.Add(this._specimenType!, text);
                }

                return s_specimenLookup[this._specimenType!];
            }
            set { this._specimenType = value; }
        }

        private string? _reason;
        // 8. REASON
        public string reason
        {
            get => AMRIS_DataFields.reason.MapToExportCode(this._reason);
            set { this._reason = value; }
        }

        private DateTime _dateOfCollection;
        // 9. DATE_OF_COLLECTION
        public string date_of_collection
        {
            get
            {
                // This mirrors submission_date: a missing collection date is replaced by the
                // submission date.
                if (this._dateOfCollection == DateTime.MinValue)
                {
                    if (this._submissionDate == DateTime.MinValue)
                        return string.Empty;
                    else
                        return this._submissionDate.ToInvarientString(Constants.DateFormatString);
                }
                else
                {
                    return this._dateOfCollection.ToInvarientString(Constants.DateFormatString);
                }
            }
        }

        private string? _isolateID;
        // 10. ISOLATE_ID
        public string isolate_id
        {
            get
            {
                // The fallback hash includes specimen_id, which is itself hashed, and also
                // organism and culture_result, so computing it can fill the organism cache.
                if (string.IsNullOrWhiteSpace(this._isolateID))
                {
                    // Uses a hash of the following fields if no source data is available
                    // - LABORATORY_NAME
                    // - SUBMITTER
                    // - SUBMISSION_DATE
                    // - SURVEY_TYPE
                    // - ORGANISATION_NAME
                    // - SPECIMEN_ID
                    // - SPECIMEN_TYPE
                    // - REASON
                    // - DATE_OF_COLLECTION
                    // - CULTURE_RESULT
                    // - ORGANISM
                    // - RESPHENOTYPE
                    string hashChunk = this.laboratory_name +
                    this.submitter_name +
                    this.submission_date +
                    this.survey_type +
                    this.organisation_name +
                    this.specimen_id +
                    this.specimen_type +
                    this.reason +
                    this.date_of_collection +
                    this.culture_result +
                    this.organism +
                    this.resphenotype;
                    // As with specimen_id, a source value is also hashed before export, limited by
                    // the isolate_id MaxLength.
                    return AMRIS_Hasher.HashString(hashChunk.NullSafeString(), AMRIS_DataFields.isolate_id.MaxLength);
                }
                else
                {
                    return AMRIS_Hasher.HashString(this._isolateID.NullSafeString(), AMRIS_DataFields.isolate_id.MaxLength);
                }
            }
            set { this._isolateID = value; }
        }

        // 11. CULTURE_RESULT
        public string culture_result => this.organism == AMRIS_DataFields.organism.UnknownOrBlankCodeDefault ? "Negative" : "Positive";

        private string? _organismCode;
        // 12. ORGANISM
        public string organism
        {
            get
            {
                // A blank code returns the unknown default without touching the cache, and
                // culture_result depends on that default.
                if (string.IsNullOrWhiteSpace(this._organismCode))
                    return AMRIS_DataFields.organism.UnknownOrBlankCodeDefault;

                if (!AMRIS_RecordBase.s_organismLookup.ContainsKey(this._organismCode))
                {
                    // MatchOrganism receives the organism by ref and fills in Name when it returns
                    // true. A code that is not found in the table is cached with the "other"
                    // default rather than the unknown default.
                    TorroTec.Organism organism = new TorroTec.Organism { Code = this._organismCode };
                    if (CodeLookup.MatchOrganism(ref organism, Globals.s_allOrganismsTable))
                        AMRIS_RecordBase.s_organismLookup.Add(this._organismCode, organism.Name);
                    else
                        AMRIS_RecordBase.s_organismLookup.Add(this._organismCode, AMRIS_DataFields.organism.OtherCodeDefault);
                }

                return AMRIS_RecordBase.s_organismLookup[this._organismCode];
            }
            set { this._organismCode = value; }
        }

        private string? _resPhenotype;
        // 13. RESPHENOTYPE
        public string resphenotype
        {
            get => AMRIS_DataFields.resphenotype.MapToExportCode(this._resPhenotype);
            set { this._resPhenotype = value; }
        }

        /// <summary>
        /// RunAnalysis sets the prioritized breakpoint type to "Human" or "ECOFF" from the same
        /// flag that GenerateCommonExport copies here, so this label follows the breakpoints used
        /// in the analysis.
        /// </summary>
        private bool _useClinicalBreakpoints;
        // 27. INTERPRETATION_CRITERIA
        public string interpretation_criteria => _useClinicalBreakpoints ? "Clinical breakpoints human" : "Epidemiological cut-off values (ECOFF/ECVs)";

        /// <summary>
        /// This holds a single origin code. The macro excludes every other one of h, a, f, p and e,
        /// and it is read from a new T instance.
        /// </summary>
        protected abstract string OriginType { get; }

        /// <summary>
        /// PopulateIsolateFields calls this after the common fields are set and before the
        /// antimicrobial results are read; it receives the raw organism code, which may be null.
        /// </summary>
        protected abstract void PopulateExportSpecificIsolateFields(IDataReader measurementReader, IDataReader interpretationReader, Dictionary<string, int> readerDataFields, Dictionary<string, Dictionary<Drug.TestCodes, Dictionary<string, List<string>>>> antibioticLookup, string calnevioOrganismCode);

        /// <summary>
        /// This is called once, on a new T instance, to write the first line of the export file.
        /// </summary>
        protected abstract List<string> GetHeader();

        /// <summary>
        /// This must return the complete text for one isolate. GenerateCommonExport writes it with
        /// WriteLine, so a result from GenerateAntibioticRows that covers several drugs becomes
        /// several lines.
        /// </summary>
        public abstract override string ToString();

        protected AMRIS_RecordBase()
        {

        }

        internal class MacroPreparation
        {
            /// <summary>
            /// This writes two temporary macro files with GUID names and registers them for
            /// cleanup. Each is a copy of its template, except that the origin placeholder line is
            /// replaced by an origin filter for T. It returns the measurement file name first and
            /// the interpretation file name second, without their folder, so callers must prefix
            /// TemporaryFilesPath.
            /// </summary>
            public static Tuple<string, string> GenerateAMRIS_Macros<T>() where T : AMRIS_RecordBase, new()
            {
                string measurementMacroFileName = $"{Guid.NewGuid()}.mcr";
                string interpretationsMacroFileName = $"{Guid.NewGuid()}.mcr";

                FileHelper.AddTempFile(measurementMacroFileName, Globals.s_tempFiles, Globals.TemporaryFilesPath);
                FileHelper.AddTempFile(interpretationsMacroFileName, Globals.s_tempFiles, Globals.TemporaryFilesPath);

                string lineToWrite = GenerateMacroLineForExportType<T>();

                Tuple<string, string>[] macroConversionTable = {  Tuple.Create(Constants.AMRIS_MacroName_Measurements, measurementMacroFileName)
                                                                , Tuple.Create(Constants.AMRIS_MacroName_Interpretations, interpretationsMacroFileName) };

                foreach (Tuple<string, string> macroFileSet in macroConversionTable)
                {
                    // The template path and the output path are built by plain concatenation, so
                    // both folder settings must already end with a directory separator.
                    using (StreamReader reader = new StreamReader(Globals.ApplicationAMRIS_MacroTemplatePath + macroFileSet.Item1))
                    {
                        using (StreamWriter writer = new StreamWriter(Globals.TemporaryFilesPath + macroFileSet.Item2))
                        {
                            while (!reader.EndOfStream)
                            {
                                string line = reader.ReadLine()!;
                                // Only a line that exactly equals the key is replaced; a
                                // placeholder with extra spaces or text is copied unchanged.
                                if (line == Constants.AMRIS_Origin_MacroKey)
                                    writer.WriteLine(lineToWrite);
                                else
                                    writer.WriteLine(line);
                            }
                        }
                    }
                }

                return Tuple.Create(measurementMacroFileName, interpretationsMacroFileName);
            }

            /// <summary>
            /// For example, OriginType "h" gives "Isolates: ORIGIN = a, f, p, e  (Exclude)". An
            /// OriginType outside the five codes leaves all five in the exclusion list.
            /// </summary>
            private static string GenerateMacroLineForExportType<T>() where T : AMRIS_RecordBase, new() => $"Isolates: ORIGIN = {string.Join(", ", new string[] { "h", "a", "f", "p", "e" }.Except(new[] { new T().OriginType }))}  (Exclude)";

        }                


        /// <summary>
        /// This fills one record from the current row of each reader. Reflection covers only the
        /// public properties declared on this base class, not subclass properties. For each
        /// property it tries the mapped source columns in order.
        /// </summary>
        private void PopulateIsolateFields(IDataReader measurementReader, IDataReader interpretationReader, Dictionary<string, int> readerDataFields, Dictionary<string, Dictionary<Drug.TestCodes, Dictionary<string, List<string>>>> antibioticLookup)
        {
            foreach (PropertyInfo property in typeof(AMRIS_RecordBase).GetProperties(BindingFlags.Public | BindingFlags.Instance | BindingFlags.DeclaredOnly))
            {
                if (AMRIS_DataFields.AllCommonFields.ContainsKey(property.Name))
                {
                    foreach (ExportDataFieldMap exportDataField in AMRIS_DataFields.AllCommonFields[property.Name])
                    {
                        // The first mapped column that exists in the reader decides the value.
                        // Even when that column holds null or DBNull, the loop breaks and later
                        // candidate columns are not tried.
                        if (readerDataFields.ContainsKey(exportDataField.CALNEVIO_Name))
                        {
                            object value = measurementReader[readerDataFields[exportDataField.CALNEVIO_Name]];
                            if (value == null || value == DBNull.Value)
                                break;

                            if (property.CanWrite)
                            {
                                // SetValue passes the raw column value to a string setter, so the
                                // column value must be a string or SetValue throws.
                                property.SetValue(this, value);
                            }
                            else if (exportDataField.CALNEVIO_Name == CommonFields.Specimen.SubmissionDate)
                            {
                                this._submissionDate = value.NullSafeDate();
                            }
                            else if (exportDataField.CALNEVIO_Name == CommonFields.Specimen.SpecimenDate)
                            {
                                this._dateOfCollection = value.NullSafeDate();
                            }

                            break;
                        }
                    }
                }
            }


            // The subclass hook runs after the common fields, so it can use values such as the
            // organism code that were just set.
            PopulateExportSpecificIsolateFields(measurementReader,
                                                interpretationReader,
                                                readerDataFields,
                                                antibioticLookup,
                                                this._organismCode!);
            // Antimicrobial results come last and are appended to AntibioticResults.
            ReadAntibioticResults(measurementReader, interpretationReader, readerDataFields, antibioticLookup);
        }


        /// <summary>
        /// This walks the lookup built in GenerateCommonExport, which goes from guideline to test
        /// method to English drug name to drug codes. Both readers are indexed with the same
        /// ordinal, taken from the measurement table's column names, so the interpretation table
        /// must have the same column layout.
        /// </summary>
        private void ReadAntibioticResults(IDataReader measurementReader, IDataReader interpretationReader, Dictionary<string, int> readerDataFields, Dictionary<string, Dictionary<Drug.TestCodes, Dictionary<string, List<string>>>> antibioticLookup)
        {
            foreach (string guideline in antibioticLookup.Keys)
            {
                foreach (Drug.TestCodes method in antibioticLookup[guideline].Keys)
                {
                    foreach (string antimicrobialName in antibioticLookup[guideline][method].Keys)
                    {
                        foreach (string drugCode in antibioticLookup[guideline][method][antimicrobialName])
                        {
                            // This scenario is to handle when the same agent has two tests methods within the same guideline (ex AMP, AMP30, and AMP10 all within CLSI2024)
                            // Only the first code with a result is used

                            string measurement = measurementReader[readerDataFields[drugCode]].NullSafeString().Trim();
                            // The interpretation loses its "?", "!" and "*" markers before the
                            // blank test, so a value that holds only a marker counts as no result.
                            string interpretation = interpretationReader[readerDataFields[drugCode]].NullSafeString()
                                                                                                    .Replace(AMR_Engine.Constants.InterpretationCodes.QuestionMark, string.Empty)
                                                                                                    .Replace(AMR_Engine.Constants.InterpretationCodes.ExclamationPoint, string.Empty)
                                                                                                    .Replace(AMR_Engine.Constants.InterpretationCodes.Asterisk, string.Empty)
                                                                                                    .Trim();

                            // A code is kept when either its measurement or its interpretation is
                            // present. The break leaves only the drug-code loop. For example, with
                            // codes AMP, AMP30 and AMP10, where AMP is blank and AMP30 reads "18",
                            // AMP30 is used and AMP10 is never read.
                            if (!string.IsNullOrWhiteSpace(measurement) || !string.IsNullOrWhiteSpace(interpretation))
                            {
                                AntibioticResults.Add(new DrugResult(antimicrobialName,
                                                                     guideline,
                                                                     method,
                                                                     measurement, interpretation));
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Each result becomes one row made of the fixed fields followed by seven drug fields,
        /// sorted by guideline, then antibiotic name, then test method. Rows are joined by newlines
        /// with no trailing newline, and an isolate with no results still produces one row padded
        /// with blanks.
        /// </summary>
        protected virtual string GenerateAntibioticRows(IEnumerable<string> fixedFields)
        {
            var exportRows = new List<string>();
            if (this.AntibioticResults.Count == 0)
            {
                IEnumerable<string> noAntibioticFields = fixedFields.Concat(AMRIS_RecordBase.BlankAntibioticDescriptors);
                exportRows.Add(noAntibioticFields.ToLine(Constants.Delimiter.ToString()));
            }
            else
            {
                foreach (DrugResult drugResult in this.AntibioticResults.OrderBy(r => r.Guideline).ThenBy(r => r.AntibioticName).ThenBy(r => r.TestMethod))
                {
                    /* 
                       test_method
                       guideline  
                       breakpoint_table_revision_date
                       interpretation_criteria 
                       antimicrobial_name
                       measurement
                       interpretation*/
                    var changingAntibioticFields = new List<string>(7)
                    {
                        drugResult.TestMethod,
                        drugResult.Guideline,
                        AMR_Engine.Constants.BreakpointTableRevisionYear.ToInvariant(),
                        this.interpretation_criteria,
                        drugResult.AntibioticName,
                        drugResult.Measurement,
                        drugResult.Interpretation
                    };
                    string exportRow = fixedFields.Concat(changingAntibioticFields).ToLine(Constants.Delimiter.ToString());
                    exportRows.Add(exportRow);
                }
            }
            return string.Join(Environment.NewLine, exportRows);
        }

        /// <summary>
        /// This returns NoIsolatesFound whenever RunAnalysis returns false, which includes a
        /// cancelled analysis. Otherwise it writes a header and one block of rows per isolate, and
        /// it reports Success whenever the export file exists, even if it holds only the header.
        /// </summary>
        public static Constants.ReturnCodes GenerateCommonExport<T>(FileNameInfo[] inputFiles, string exportFilePath, string exportFileName, bool useClinicalBreakpoints, string laboratoryName) where T : AMRIS_RecordBase, new()
        {
            string temporaryDatabaseFile = $"{Guid.NewGuid()}.sqlite";
            // Registering the database as a temporary file puts it in the same cleanup list as the
            // macro files.
            FileHelper.AddTempFile(temporaryDatabaseFile, Globals.s_tempFiles, Globals.TemporaryFilesPath);
            AnalysisExportFiles outputFileInfo = new AnalysisExportFiles()
            {
                OutputFileFormat = DataFileFormats.SQLite,
                FirstExportFilePath = Globals.TemporaryFilesPath,
                FirstExportFileName = temporaryDatabaseFile,
                SecondExportFileName = string.Empty,
                SecondExportFilePath = string.Empty
            };




            if (RunAnalysis<T>(inputFiles, outputFileInfo, useClinicalBreakpoints))
            {
                ReportSummaryProgressMessage?.Invoke(Resources.CreatingOutputFile);
                // set antibiotic result eligibility
                float minimumAcceptableMic = 0.002f;
                float maximumAcceptableMic = 2048f;
                modAnalysisRoutines.DefineAcceptableMicValues(ref minimumAcceptableMic, ref maximumAcceptableMic);
                // The database path is a plain concatenation of the folder and file name set in
                // outputFileInfo just above.
                using (var animalConnection = new System.Data.SQLite.SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(outputFileInfo.FirstExportFilePath + outputFileInfo.FirstExportFileName, false)))
                {
                    animalConnection.Open();
                    // Table "1 - ..." holds measurements and table "2 - ..." holds
                    // interpretations. Both are ordered by ROW_IDX so that row n of one pairs with
                    // row n of the other.
                    using (var animalCommand = new System.Data.SQLite.SQLiteCommand($"SELECT * FROM [1 - {Resources.IsolateListing}] ORDER BY [ROW_IDX]", animalConnection))
                    {
                        using (System.Data.SQLite.SQLiteDataReader animalReader = animalCommand.ExecuteReader())
                        {
                            var readerDataFields = new Dictionary<string, int>();
                            // Column names map to ordinals in the measurement table, and Add
                            // throws if that table has two columns with the same name.
                            for (int i = 0; i <= animalReader.FieldCount - 1; i++)
                            {
                                string exportCode = animalReader.GetName(i);
                                readerDataFields.Add(exportCode, i);
                            }

                            var antibioticLookup = new Dictionary<string, Dictionary<Drug.TestCodes, Dictionary<string, List<string>>>>();
                            // Skip(1) leaves out the first lab drug. Only drugs with a column in
                            // the output are included. Within each guideline, method and name, the
                            // codes keep s_labDrugs order, which decides which code
                            // ReadAntibioticResults tries first.
                            foreach (Drug drug in Globals.s_labDrugs.Skip(1).ToArray())
                            {
                                if (readerDataFields.ContainsKey(drug.DrugCodeComplete))
                                {
                                    if (antibioticLookup.ContainsKey(drug.DrugGuideline))
                                    {
                                        if (antibioticLookup[drug.DrugGuideline].ContainsKey(drug.TestMethod))
                                        {
                                            if (antibioticLookup[drug.DrugGuideline][drug.TestMethod].ContainsKey(drug.DrugNameEnglish))
                                            {
                                                antibioticLookup[drug.DrugGuideline][drug.TestMethod][drug.DrugNameEnglish].Add(drug.DrugCodeComplete);
                                            }
                                            else
                                            {
                                                var drugCode = new List<string>(1) { drug.DrugCodeComplete };
                                                antibioticLookup[drug.DrugGuideline][drug.TestMethod].Add(drug.DrugNameEnglish, drugCode);
                                            }
                                        }
                                        else
                                        {
                                            var drugCode = new List<string>(1) { drug.DrugCodeComplete };
                                            var drugName = new Dictionary<string, List<string>>() { { drug.DrugNameEnglish, drugCode } };
                                            antibioticLookup[drug.DrugGuideline].Add(drug.TestMethod, drugName);
                                        }
                                    }
                                    else
                                    {
                                        var drugCode = new List<string>(1) { drug.DrugCodeComplete };
                                        var drugName = new Dictionary<string, List<string>>() { { drug.DrugNameEnglish, drugCode } };
                                        var testMethod = new Dictionary<Drug.TestCodes, Dictionary<string, List<string>>>() { { drug.TestMethod, drugName } };
                                        antibioticLookup.Add(drug.DrugGuideline, testMethod);
                                    }
                                }

                            }

                            // An existing file at this path is overwritten, and the path is a
                            // plain concatenation, so exportFilePath must end with a separator.
                            using (StreamWriter recordWriter = new StreamWriter(exportFilePath + exportFileName))
                            {
                                recordWriter.WriteLine(new T().GetHeader().ToLine(Constants.Delimiter.ToString()));
                                using (var interpretationCommand = new System.Data.SQLite.SQLiteCommand($"SELECT * FROM [2 - {Resources.IsolateListing}] ORDER BY [ROW_IDX]", animalConnection))
                                {
                                    using (System.Data.SQLite.SQLiteDataReader interpretationReader = interpretationCommand.ExecuteReader())
                                    {
                                        long progressCount = 0;
                                        // The loop stops when either reader runs out, so extra
                                        // rows in the longer table are not exported. Because of
                                        // short-circuiting, the interpretation reader is not
                                        // advanced once the measurement reader ends.
                                        while (animalReader.Read() && interpretationReader.Read())
                                        {
                                            var amrisRecord = new T();
                                            // These two values are set before
                                            // PopulateIsolateFields, so they are in place when the
                                            // subclass hook and ToString run.
                                            amrisRecord._useClinicalBreakpoints = useClinicalBreakpoints;
                                            amrisRecord._laboratoryName = laboratoryName;
                                            amrisRecord.PopulateIsolateFields(animalReader, interpretationReader, readerDataFields, antibioticLookup);
                                            string exportLine = amrisRecord.ToString() ?? string.Empty;
                                            recordWriter.WriteLine(exportLine);
                                            progressCount++;
                                            // A progress event fires every 1000 records, and the
                                            // call after the loop reports the final count even
                                            // when it is not a multiple of 1000.
                                            if (progressCount % 1000 == 0)
                                                ReportAnalysisProgress?.Invoke(true, string.Empty, progressCount);
                                        }
                                        ReportAnalysisProgress?.Invoke(true, string.Empty, progressCount);
                                    }
                                }
                            }
                        }
                    }
                }
                ReportSummaryProgressMessage?.Invoke(Resources.TheConversionHasBeenCompleted);
                // Only the existence of the file is checked, not whether it contains any records.
                if (File.Exists(exportFilePath + exportFileName))
                    return Constants.ReturnCodes.Success;
                else
                    return Constants.ReturnCodes.UnableToGenerateOutputFile;
            }
            else
            {
                return Constants.ReturnCodes.NoIsolatesFound;
            }
        }

        /// <summary>
        /// This runs the measurement macro and then the interpretation macro against the same input
        /// files and the same output file settings. It returns true only when the SQLite file
        /// exists afterwards. The laboratory breakpoint settings are changed only for the run and
        /// are restored in finally, even after a cancel or an exception.
        /// </summary>
        private static bool RunAnalysis<T>(FileNameInfo[] inputFiles, AnalysisExportFiles outputFileInfo, bool useClinicalBreakpoints) where T : AMRIS_RecordBase, new()
        {

            #region Save Original Data

            bool savedDynamicBreakpoint = Globals.Laboratory.UseDynamicBreakpoints;
            InterpretationConfiguration savedConfiguration = Globals.Laboratory.AMR_EngineConfig!;

            #endregion

            try
            {
                // All must use Dynamic Breakpoints
                Globals.Laboratory.UseDynamicBreakpoints = true;
                // A new default configuration replaces the saved one, so the laboratory's own
                // engine settings do not affect the export; only the chosen breakpoint type is
                // prioritized.
                Globals.Laboratory.AMR_EngineConfig = InterpretationConfiguration.DefaultConfiguration();
                if (useClinicalBreakpoints)
                    Globals.Laboratory.AMR_EngineConfig.PrioritizedBreakpointTypes = new List<string>(1) { "Human" };
                else
                    Globals.Laboratory.AMR_EngineConfig.PrioritizedBreakpointTypes = new List<string>(1) { "ECOFF" };

                // Returning here still runs the finally block, so the laboratory settings are
                // restored before GenerateCommonExport reports that no isolates were found.
                if (Globals.CancelAnalysis)
                    return false;

                Tuple<string, string> analysisMacros = MacroPreparation.GenerateAMRIS_Macros<T>();
                // The shared Globals analysis state is reset before each macro pair runs, and the
                // SaTScan cluster count is cleared with it.
                modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis,
                                                       ref Globals.s_analysisOptions,
                                                       ref Globals.s_analysisAlerts,
                                                       ref Globals.s_analysisExportFiles,
                                                       ref Globals.s_analysisClusterDetectionOptions);
                Globals.s_saTScanClusterCount = 0;

                // Measurements
                Criteria[] criteria = new Criteria[1];
                string macroName = "QUICK_ANALYSIS";
                string macroPath = Globals.TemporaryFilesPath;
                string macroFileName = analysisMacros.Item1;
                bool qcAnalysis = false;
                string staphPanel = string.Empty;
                bool qcOption = false;
                bool quickAnalysis = true;
                OutputModes outputMode = OutputModes.File;
                // The measurement macro comes first. The ref arguments may be changed by the call,
                // which is why every one of them is set again before the second run.
                modAnalysisRoutines.MacroAnalyses.ReadRunMacro(ref macroName,
                                                               ref macroPath,
                                                               ref macroFileName,
                                                               ref qcAnalysis,
                                                               ref staphPanel,
                                                               ref qcOption,
                                                               ref quickAnalysis,
                                                               ref inputFiles,
                                                               ref criteria,
                                                               ref outputMode,
                                                               ref outputFileInfo,
                                                               -1,
                                                               false,
                                                               -1,
                                                               20,
                                                               20,
                                                               false,
                                                               default,
                                                               default);
                // Interpretations
                macroName = "QUICK_ANALYSIS";
                macroPath = Globals.TemporaryFilesPath;
                macroFileName = analysisMacros.Item2;
                qcAnalysis = false;
                staphPanel = string.Empty;
                qcOption = false;
                quickAnalysis = true;
                outputMode = OutputModes.File;
                // The interpretation macro receives the same inputFiles, criteria and
                // outputFileInfo after the first run, and GenerateCommonExport reads both tables
                // from the file named in outputFileInfo.
                modAnalysisRoutines.MacroAnalyses.ReadRunMacro(ref macroName,
                                                               ref macroPath,
                                                               ref macroFileName,
                                                               ref qcAnalysis,
                                                               ref staphPanel,
                                                               ref qcOption,
                                                               ref quickAnalysis,
                                                               ref inputFiles,
                                                               ref criteria,
                                                               ref outputMode,
                                                               ref outputFileInfo,
                                                               -1,
                                                               false,
                                                               -1,
                                                               20,
                                                               20,
                                                               false,
                                                               default,
                                                               default);

                // Only the database file is checked here; whether both isolate tables exist is
                // discovered when GenerateCommonExport queries them.
                return File.Exists(outputFileInfo.FirstExportFilePath + outputFileInfo.FirstExportFileName);
            }
            finally
            {
                Globals.Laboratory.UseDynamicBreakpoints = savedDynamicBreakpoint;
                Globals.Laboratory.AMR_EngineConfig = savedConfiguration!;
            }
        }
    }
}
