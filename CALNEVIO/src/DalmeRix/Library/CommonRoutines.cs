/*
 * Exports isolate data to a DalmeRix text file. RunExport validates the chosen data files, sets up
 * the shared Globals analysis state for an isolate listing written to a file, sets static Sample
 * hashing and facility options, and hands control to BeginAnalysis. SaveRecordset reads the
 * isolate listing table row by row and groups rows that share a sample key into one Sample, with
 * one isolate per row. It then writes each Sample as one ASCII line. Drug lists, organism tables
 * and analysis options come from Globals, so ReadIsolateData depends on that state being set up
 * before it runs.
 */
extern alias CalnevioVB;
using System;
using System.Data.SQLite;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.VisualBasic;

using CALNEVIO.DalmeRix.Components;
using Sample = CalnevioVB::CALNEVIO.CALSAZA.Components.Sample;
using TorroTec;

namespace CALNEVIO.DalmeRix.Library
{
    internal class CommonRoutines
    {
        public static int DoNotOverrideFacilityCode { get; private set; } = -1;

        #region Definitions

        #region Constants 

        private const int SurveillanceCategory = 6;
        /// <summary>
        /// Column position meaning the column is absent. Every position check below treats only
        /// values above it as present.
        /// </summary>
        private const int DefaultFieldPosition = 0;
        /// <summary>
        /// Version identifier written into the other-data section of every sample.
        /// </summary>
        private const string VersionID = "W701";

        #region Nested classes

        private class WardTypes
        {
            /// <summary>
            /// Ward type codes, compared after upper-casing, that give hospital status 2.
            /// </summary>
            public static readonly string[] Inpatient = { "IN", "I", "INX", "ICU", "INT" };
        }

        /// <summary>
        /// Column names used as indexers on the data reader. Each one is read only when the
        /// matching CoreFieldPositions entry is above zero.
        /// </summary>
        private class FieldNames
        {
            public static string LaboratoryCode { get; private set; } = CommonFields.Hidden.Laboratory;

            public static string PatientID { get; private set; } = CommonFields.Origin.PatientID;
            public static string SpecimenDate { get; private set; } = CommonFields.Specimen.SpecimenDate;
            public static string SpecimenReceptionDate { get; private set; } = CommonFields.Specimen.DateReceived;
            public static string SpecimenCode { get; private set; } = CommonFields.Hidden.SpecimenTypeNumeric;
            public static string SpecimenID { get; private set; } = CommonFields.Specimen.SpecimenNumber;
            public static string Sex { get; private set; } = CommonFields.Origin.Sex;
            public static string DOB { get; private set; } = CommonFields.Origin.DateOfBirth;
            public static string WardType { get; private set; } = CommonFields.Location.WardType;
            public static string PatientType { get; private set; } = CommonFields.Origin.PatientType;
            public static string Ward { get; private set; } = CommonFields.Location.Ward;
            public static string Age { get; private set; } = CommonFields.Origin.Age;
            public static string Institution { get; private set; } = CommonFields.Location.Institution;
            public static string DateData { get; private set; } = CommonFields.Hidden.DateOfDataEntry;
            public static string Organism { get; private set; } = CommonFields.Microbiology.Organism;
            public static string Country { get; private set; } = CommonFields.Hidden.Country_A;
            public static string AdmissionDate { get; private set; } = CommonFields.Location.DateOfAdmission;
        }

        #endregion

        #endregion
        #endregion


        /// <summary>
        /// The arrays here use a one-based layout: they are sized UBound+1 and filled from index 1,
        /// so index 0 stays empty. Every argument is copied into Globals or static Sample settings
        /// before BeginAnalysis starts, because that call takes its inputs from there.
        /// </summary>
        public static void RunExport(FileNameInfo[] dataFiles, string outputFilePath,
                              string outputFileName, DateTime DalmeRixMonth,
                              bool hashPatientID, bool hashSpecimenNumber, int facilityCodeOverride)
        {
            // CheckValidDataFile fills each entry by ref with the format option for the file at
            // the same index.
            string[] fileFormatOptions = new string[Information.UBound(dataFiles, 1) + 1];

            //Validate selected files
            for (int i = 1, loopTo = Information.UBound(dataFiles, 1); i <= loopTo; i++)
            {
                FileNameInfo info = dataFiles[i];
                modDatabaseTools.CheckValidDataFile(info.FilePath, info.FileName, ref fileFormatOptions[i]);
            }

            // Initialization runs first. The assignments below then write into the freshly
            // initialized globals through ref locals.
            modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);
            // This is a ref local, so each assignment below writes straight into Globals.Analysis.
            ref Analysis analysis = ref Globals.Analysis;
            analysis.Study = AnalysisStudyTypes.IsolateListing;
            analysis.LineListingAndSummary = false;
            analysis.OutputMode = OutputModes.File;
            analysis.ListingSummaryColumnVariable = 1;
            analysis.ProfileSummaryColumnVariable = 1;

            // Process organism - hardcode to 'ALL'
            Globals.s_analysisOrganisms = new Organism[2];  // index 0 not used for some reason
            Globals.s_analysisOrganisms[1].Code = "ALL";

            // Copies the selected files into the global file list, again starting at index 1.
            Globals.s_analysisFiles = new FileNameInfo[Information.UBound(dataFiles, 1) + 1];
            for (int i = 1, loopTo1 = Information.UBound(Globals.s_analysisFiles, 1); i <= loopTo1; i++)
            {
                Globals.s_analysisFiles[i] = dataFiles[i];
            }

            // Analysis Export Options
            ref AnalysisExportFiles checkExportFiles = ref Globals.s_analysisExportFiles;
            checkExportFiles.OutputFileFormat = DataFileFormats.DalmeRix;
            checkExportFiles.NumExportFiles = 1;
            checkExportFiles.FirstExportFilePath = outputFilePath;
            checkExportFiles.FirstExportFileName = outputFileName;

            // These are static on Sample, so they hold for the whole process until set again, not
            // just for this export.
            Sample.HashPatientID = hashPatientID;
            Sample.HashSpecimenNumber = hashSpecimenNumber;
            Sample.FacilityCodeOverride = facilityCodeOverride;

            // Run it
            int selectedAnalysisFile = 0;
            // The flags are passed by ref for BeginAnalysis to update. Their values after the call
            // are not read here.
            bool selectedTestOptions = false, analyzedData = false, tablesPopulated = false;
            bool suppressedOrgs = false, distributeTables = false, displayReport = false;

            modAnalysisRoutines.BeginAnalysis(ref selectedAnalysisFile, ref selectedTestOptions, ref analyzedData,
                                    ref tablesPopulated, ref suppressedOrgs, ref distributeTables,
                                    ref displayReport, DalmeRixMonth);
        }

        /// <summary>
        /// Creates the organism lookup table first, because the query joins on it, and then reads
        /// and writes. The output file is created or overwritten even when no rows match. The
        /// return value reports whether at least one sample was found.
        /// </summary>
        public static bool SaveRecordset(SQLiteConnection connection, CoreFieldPositions coreFieldPositions, string outputPath, string outputFile,
            DateTime DalmeRix_Month)
        {
            Organisms.CreateDalmeRixOrganismTable(connection);
            List<Sample> sampleRecords = ReadSamplesFromDatabase(connection, coreFieldPositions, DalmeRix_Month);
            WriteSamplesToFile(outputPath, outputFile, sampleRecords); 
            return sampleRecords.Count > 0;
        }

        /// <summary>
        /// Groups rows into samples by key. The first row for a key builds a new Sample, and later
        /// rows with that key only add an isolate. previousOrganismCode carries across rows so the
        /// current drug list is reset only when the organism changes. A DalmeRix_Month of
        /// DateTime.MinValue means no month filter.
        /// </summary>
        private static List<Sample> ReadSamplesFromDatabase(SQLiteConnection connection, CoreFieldPositions coreFieldPositions, DateTime DalmeRix_Month)
        {
            Dictionary<string, Sample> sampleRecords = new Dictionary<string, Sample>();
            // The same MinValue test in AddDalmeRixParameters decides whether the date parameters
            // exist, so the WHERE clause and its parameters always appear together.
            string sql = GenerateSQL((DalmeRix_Month != DateTime.MinValue));
            using (SQLiteCommand cmd = new SQLiteCommand(sql, connection))
            {
                AddDalmeRixParameters(cmd, DalmeRix_Month);
                using (SQLiteDataReader reader = cmd.ExecuteReader())
                {
                    string previousOrganismCode = string.Empty;
                    while (reader.Read())
                    {
                        Sample sampleRecord = FindExistingSample(sampleRecords, reader, coreFieldPositions);
                        if (sampleRecord == null)
                        {
                            ProcessNewSample(sampleRecords, reader, coreFieldPositions, ref previousOrganismCode);
                        }
                        else
                        {
                            AppendIsolateData(sampleRecord, reader, coreFieldPositions, ref previousOrganismCode);
                        }
                    }
                }
            }
            return sampleRecords.Values.ToList();
        }

        /// <summary>
        /// outputPath and outputFile are joined with no separator, so outputPath must end with one.
        /// The file is overwritten, not appended. It is written as ASCII, so any non-ASCII
        /// character becomes '?'. Each sample's ToString becomes one line.
        /// </summary>
        private static void WriteSamplesToFile(string outputPath, string outputFile, List<Sample> sampleRecords)
        {
            using (StreamWriter outputWriter = new StreamWriter(Path.GetFullPath(string.Format("{0}{1}", outputPath, outputFile)), false, Encoding.ASCII))
            {
                foreach (Sample sample in sampleRecords)
                {
                    outputWriter.WriteLine(sample.ToString());
                }
            }
        }

        public CommonRoutines()
        {
        }

        /// <summary>
        /// Builds the key fields from the current row with the same fallbacks that
        /// ReadBasicPatientData and ReadSpecimenData use, so rows of one sample meet under one key.
        /// The fallbacks are facility 1001 without both laboratory and country columns, an empty
        /// patient or specimen ID, DateTime.MinValue for a missing or blank date, and a specimen
        /// type of 0, a mapped code or 999.
        /// </summary>
        private static Sample FindExistingSample(Dictionary<string, Sample> sampleRecords, SQLiteDataReader reader, CoreFieldPositions coreFieldPositions)
        {
            // Collect necessary fields for relating isolates as rows from the same sample
            long facilityCode = 1001;
            // Both columns are needed to map a facility. Otherwise the default 1001 stays, as in
            // ReadBasicPatientData.
            if (coreFieldPositions.Laboratory > 0 && coreFieldPositions.Country > 0)
            {
                string calnevioCountry = reader[CommonRoutines.FieldNames.Country].NullSafeString();
                string calnevioLaboratoryCode = reader[CommonRoutines.FieldNames.LaboratoryCode].NullSafeString();
                facilityCode = FacilityCodes.MapFacilityCode(calnevioCountry, calnevioLaboratoryCode);
            }

            string patientID = string.Empty;
            if (coreFieldPositions.PatientNumber > 0)
            {
                patientID = reader[CommonRoutines.FieldNames.PatientID].NullSafeString();
            }

            DateTime specimenDate = DateTime.MinValue;
            if (coreFieldPositions.SpecimenDate > 0)
            {
                DateTime tempSpecimenDate = reader[CommonRoutines.FieldNames.SpecimenDate].NullSafeSQLiteDate();
                if (tempSpecimenDate != DateTime.MinValue)
                {
                    specimenDate = tempSpecimenDate;
                }
            }

            // Without a specimen type column the sample's source stays unset (0).
            long specimenType = 0;
            if (coreFieldPositions.SpecimenTypeNumber > 0)
            {
                // The value starts at -1, so a specimen code that fails to parse ends up as 999,
                // just like a code that maps to -1. Example: "abc" fails int.TryParse, stays -1
                // and becomes 999.
                specimenType = -1;
                int numericSpecimenCode;
                if (int.TryParse(reader[CommonRoutines.FieldNames.SpecimenCode].NullSafeString(), out numericSpecimenCode))
                {
                    specimenType = SpecimenCodes.MapSpecimenCode(numericSpecimenCode);
                }
                if (specimenType == -1)
                {
                    specimenType = 999;
                }
            }

            string specimenID = string.Empty;
            if (coreFieldPositions.SpecimenNumber > 0)
            {
                specimenID = reader[CommonRoutines.FieldNames.SpecimenID].NullSafeString();
            }
            // Returns null when no sample has this key yet, which tells the caller to start a new
            // sample.
            string sampleKey = Sample.GetKey(facilityCode, patientID, specimenDate, specimenType, specimenID);
            if (sampleRecords.ContainsKey(sampleKey))
            {
                return sampleRecords[sampleKey];
            }
            else
            {
                return null;
            }
        }


        #region Data Processing

        /// <summary>
        /// Fills the patient section from one row. Each column is read only when its position is
        /// above zero, and a date that reads as DateTime.MinValue is left unset.
        /// </summary>
        private static void ReadBasicPatientData(Sample.BasicPatientDataSection basicPatientData, SQLiteDataReader reader, CoreFieldPositions coreFieldPositions)
        {
            // The surveillance category is a fixed constant, set whatever columns the file has.
            basicPatientData.SetSurveillanceCategory(SurveillanceCategory);

            if (coreFieldPositions.Laboratory > 0 && coreFieldPositions.Country > 0)
            {
                string calnevioCountry = reader[CommonRoutines.FieldNames.Country].NullSafeString();
                string calnevioLaboratoryCode = reader[CommonRoutines.FieldNames.LaboratoryCode].NullSafeString();
                basicPatientData.SetFacilityCode(FacilityCodes.MapFacilityCode(calnevioCountry, calnevioLaboratoryCode));
            }
            else
            {
                basicPatientData.SetFacilityCode(1001);
            }

            if (coreFieldPositions.PatientNumber > 0)
            {
                basicPatientData.PatientID = reader[CommonRoutines.FieldNames.PatientID].NullSafeString();
            }

            if (coreFieldPositions.DateOfAdmission > 0)
            {
                DateTime admissionDate = reader[CommonRoutines.FieldNames.AdmissionDate].NullSafeSQLiteDate();
                if (admissionDate != DateTime.MinValue)
                {
                    basicPatientData.SetAdmissionDate(admissionDate);
                }
            }

            if (coreFieldPositions.Sex > 0)
            {
                basicPatientData.Sex = reader[CommonRoutines.FieldNames.Sex].NullSafeString();
            }

            if (coreFieldPositions.DateOfBirth > 0)
            {
                DateTime dob = reader[CommonRoutines.FieldNames.DOB].NullSafeSQLiteDate();
                if (dob != DateTime.MinValue)
                {
                    basicPatientData.SetDateOfBirth(dob);
                }
            }

            if (coreFieldPositions.LocationType > 0)
            {
                // The ward type is upper-cased before it is matched against the inpatient list, so
                // "icu" gives status 2. Any other value, blank included, gives status 1.
                string wardType = reader[CommonRoutines.FieldNames.WardType].NullSafeString().NullSafeUpperInvariant();
                int hospitalStatus = 1;
                if (WardTypes.Inpatient.Contains(wardType))
                {
                    hospitalStatus = 2;
                }
                basicPatientData.SetHospitalStatus(hospitalStatus);
            }

            if (coreFieldPositions.PatientType > 0)
            {
                // The department is set only when mapping gives something other than -1.
                // MapDepartment itself falls back to its 'unk' entry for unknown codes.
                long department = Departments.MapDepartment(reader[CommonRoutines.FieldNames.PatientType].NullSafeString());
                if (department != Departments.DefaultDalmeRixCode)
                {
                    basicPatientData.SetDepartment(department);
                }
            }

            if (coreFieldPositions.Location > 0)
            {
                string ward = reader[CommonRoutines.FieldNames.Ward].NullSafeString();
                basicPatientData.Ward = ward;
            }

            if (coreFieldPositions.Age > 0)
            {
                string age = reader[CommonRoutines.FieldNames.Age].NullSafeString();
                // A blank age or institution leaves the section's value untouched.
                if (!string.IsNullOrWhiteSpace(age))
                {
                    basicPatientData.Age = age;
                }
            }

            if (coreFieldPositions.Institution > 0)
            {
                string institution = reader[CommonRoutines.FieldNames.Institution].NullSafeString();
                if (!string.IsNullOrWhiteSpace(institution))
                {
                    basicPatientData.Institution = institution;
                }
            }
        }

        /// <summary>
        /// Fills the specimen section from one row. A specimen code that is missing from the row or
        /// does not map is stored as source 999.
        /// </summary>
        private static void ReadSpecimenData(Sample.SpecimenDataSection specimenData, SQLiteDataReader reader, CoreFieldPositions coreFieldPositions)
        {
            if (coreFieldPositions.SpecimenTypeNumber > 0)
            {
                string specimenCode = reader[CommonRoutines.FieldNames.SpecimenCode].NullSafeString();
                long specimenSource = -1;
                int numericSpecimenCode;
                if (int.TryParse(specimenCode, out numericSpecimenCode))
                {
                    specimenSource = SpecimenCodes.MapSpecimenCode(numericSpecimenCode);
                }

                if (specimenSource != -1)
                {
                    specimenData.SetSpecimenSource(specimenSource);
                }
                else
                {
                    specimenData.SetSpecimenSource(999);
                }
            }

            if (coreFieldPositions.SpecimenDate > 0)
            {
                DateTime specimenCollectionDate = reader[CommonRoutines.FieldNames.SpecimenDate].NullSafeSQLiteDate();
                if (specimenCollectionDate != DateTime.MinValue)
                {
                    specimenData.SetSpecimenCollectionDate(specimenCollectionDate);
                    // When the reception date column is absent, the collection date is also stored
                    // as the reception date. When the column exists, only a non-blank reception
                    // date below sets it.
                    if (coreFieldPositions.SpecimenReceptionDate == DefaultFieldPosition)
                    {
                        specimenData.SetSpecimenReceptionDate(specimenCollectionDate);
                    }
                }
            }

            if (coreFieldPositions.SpecimenReceptionDate > 0)
            {
                DateTime specimenReceptionDate = reader[CommonRoutines.FieldNames.SpecimenReceptionDate].NullSafeSQLiteDate();
                if (specimenReceptionDate != DateTime.MinValue)
                {
                    specimenData.SetSpecimenReceptionDate(specimenReceptionDate);
                }
            }

            if (coreFieldPositions.Organism > 0)
            {
                // Blank organisms and those in the negative set give false, and every other
                // organism gives true.
                bool culturePositive = BacterialCultureResult.DetermineCultureResult(reader[CommonRoutines.FieldNames.Organism].NullSafeString());
                specimenData.SetBacterialCultureResult(culturePositive);
            }
        }

        /// <summary>
        /// Sets the isolated bacterium and then adds one test result for each lab drug that passes
        /// four checks: it is found in the file, it maps to a DalmeRix antibiotic, it has a
        /// non-empty result in this row, and the isolate still has space. The current drug list in
        /// Globals is shared across rows and is reset only when the organism code differs from
        /// previousOrganismCode.
        /// </summary>
        private static void ReadIsolateData(Sample.BacterialTestDataSection.Isolate isolate, SQLiteDataReader reader, CoreFieldPositions coreFieldPositions, ref string previousOrganismCode)
        {
            string organismCode = string.Empty;
            bool validIsolateInfo;
            if (coreFieldPositions.Organism > 0)
            {
                organismCode = reader[CommonRoutines.FieldNames.Organism].NullSafeString();
                long organism = Organisms.MapOrganismCode(organismCode);
                if (organism != Organisms.DefaultDalmeRixCode)
                {
                    isolate.SetIsolatedBacterium(organism);
                }
                else
                {
                    // An organism code with no DalmeRix mapping is stored as 9999.
                    isolate.SetIsolatedBacterium(9999);
                }
            }

            // Without an organism code, the drug reset and the result loop below are skipped, and
            // the isolate carries no test results.
            validIsolateInfo = !string.IsNullOrWhiteSpace(organismCode);
            if (validIsolateInfo)
            {
                if ((organismCode ?? "") != (previousOrganismCode ?? ""))
                {
                    Organism organism = new Organism();
                    organism.Code = organismCode;
                    // previousOrganismCode is updated only on a successful match, so a code that
                    // fails to match is tried again on the next row.
                    bool success = CodeLookup.MatchOrganism(ref organism, Globals.s_allOrganismsTable);
                    if (success)
                    {
                        previousOrganismCode = organismCode;
                        modDatabaseTools.ResetCurrentDrugs(organism, Globals.s_labDrugs, ref Globals.s_analysisCurrentLabDrugs, Globals.s_analysisOptions.UseDynamicBreakpoints, Globals.s_analysisOptions.AMR_EngineConfig);
                    }
                }
            }

            // drugNumber is incremented before use, so entries 1 through Count-1 are visited and
            // index 0 is skipped, matching the one-based arrays set up in RunExport. Example: a
            // Count of 4 visits entries 1, 2 and 3.
            int drugNumber = 0;
            int totalLabDrugs = Globals.s_analysisCurrentLabDrugs.Count();
            while (validIsolateInfo)
            {
                drugNumber++;
                if (drugNumber >= totalLabDrugs)
                {
                    break;
                }

                CurrentDrug currentDrug = Globals.s_analysisCurrentLabDrugs[drugNumber];
                if (currentDrug.DrugFoundInFile)
                {
                    Drug currentLabDrug = Globals.s_labDrugs[currentDrug.DrugNumber];
                    // Drugs with no DalmeRix antibiotic code are skipped without using result
                    // space.
                    if (Antibiotics.MapAntibioticCode(currentLabDrug.DrugCode) != Antibiotics.DefaultDalmeRixCode)
                    {
                        // Once the isolate reports no space, the loop ends and the remaining drugs
                        // for this row are dropped.
                        if (!isolate.TestResultSpaceAvailable)
                        {
                            break;
                        }

                        // The column name is the drug's complete code, and a blank cell adds no
                        // result.
                        string testResult = reader[currentLabDrug.DrugCodeComplete].NullSafeString();
                        if (!string.IsNullOrEmpty(testResult))
                        {

                            Sample.BacterialTestDataSection.Isolate.TestResult testResultObject = new Sample.BacterialTestDataSection.Isolate.TestResult();
                            TestMethods.TestMethodCode numericTestMethod = TestMethods.MapTestMethod(currentLabDrug.TestMethod);
                            testResultObject.SetAntimicrobialAgent(Antibiotics.MapAntibioticCode(currentLabDrug.DrugCode));
                            testResultObject.SetSusceptibilityTestMethod((int)numericTestMethod);

                            // A disk diffusion result keeps its interpretation. The zone diameter
                            // is stored only when the parsed value prints as a whole number of at
                            // least 6. Example: 22 is stored, 22.5 fails int.TryParse, and 5 is
                            // below the limit.
                            if (numericTestMethod == TestMethods.TestMethodCode.DiskDiffusion)
                            {
                                float sampleResult = modAnalysisRoutines.GetDrugResultValue(ref testResult, currentLabDrug.TestMethod);
                                string sampleInterpretation = modAnalysisRoutines.GetRawInterpretation(ref sampleResult, ref testResult, currentLabDrug.TestMethod, ref currentDrug.LowBreakPoint, ref currentDrug.HighBreakPoint, currentDrug.BreakpointType, !string.IsNullOrEmpty(currentDrug.SDD_Range));
                                testResultObject.InterpretationRis = sampleInterpretation;
                                int diameter;
                                if (int.TryParse(sampleResult.ToString(), out diameter))
                                {
                                    if (diameter >= 6)
                                    {
                                        testResultObject.SetZoneDiameter(diameter);
                                    }
                                }
                            }
                            else if (numericTestMethod == TestMethods.TestMethodCode.MIC || numericTestMethod == TestMethods.TestMethodCode.Etest)
                            {
                                float sampleResult = modAnalysisRoutines.GetDrugResultValue(ref testResult, currentLabDrug.TestMethod);
                                string sampleInterpretation = modAnalysisRoutines.GetRawInterpretation(ref sampleResult, ref testResult, currentLabDrug.TestMethod, ref currentDrug.LowBreakPoint, ref currentDrug.HighBreakPoint, currentDrug.BreakpointType, !string.IsNullOrEmpty(currentDrug.SDD_Range));
                                testResultObject.InterpretationRis = sampleInterpretation;
                                // The MIC value and sign are stored only when the number left
                                // after removing the sign is positive. Example: "<=0.5" gives sign
                                // "<=" and value 0.5, while "abc" gives 0 and nothing is stored.
                                if (ExtractMicEtestValue(testResult) > 0)
                                {
                                    testResultObject.MicSign = ExtractMicEtestSign(testResult);
                                    testResultObject.SetMicValue(ExtractMicEtestValue(testResult));
                                }
                            }
                            isolate.TestResults.Add(testResultObject);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Copies the specimen number and country as they are read, and sets the version identifier
        /// on every sample.
        /// </summary>
        private static void ReadOtherData(Sample.OtherDataSection otherData, SQLiteDataReader reader, CoreFieldPositions coreFieldPositions)
        {
            if (coreFieldPositions.SpecimenNumber > 0)
            {
                string specimenID = reader[CommonRoutines.FieldNames.SpecimenID].NullSafeString();
                otherData.SpecimenID = specimenID;
            }

            if (coreFieldPositions.Country > 0)
            {
                string countryCode = reader[CommonRoutines.FieldNames.Country].NullSafeString();
                otherData.CountryCode = countryCode;
            }

            otherData.VersionID = VersionID;
        }

        #endregion        

        /// <summary>
        /// The LEFT JOIN needs DalmeRix_ORGS to exist, which SaveRecordset ensures by creating it
        /// first. The date filter is half-open: it runs from the start of the month up to, but not
        /// including, the start of the next.
        /// </summary>
        private static string GenerateSQL(bool useDateRestriction)
        {
            string sql = string.Format("SELECT iso.* FROM [IsolateListing_File_1_Org_1] iso LEFT JOIN DalmeRix_ORGS jorgs ON iso.ORGANISM = jorgs.CALNEVIO_Code");
            if (useDateRestriction)
            {
                sql = string.Format("{0}{1}", sql, " WHERE iso.SPEC_DATE >= @specDateStart AND iso.SPEC_DATE < @specDateEnd");
            }
            return sql;
        }

        private static void AddDalmeRixParameters(SQLiteCommand cmd, DateTime DalmeRix_Month)
        {
            if (DalmeRix_Month != DateTime.MinValue)
            {
                // Any day of DalmeRix_Month maps to the first of its month. AddMonths carries
                // December over into January of the next year.
                DateTime minDate = new DateTime(DalmeRix_Month.Year, DalmeRix_Month.Month, 1);
                DateTime nextMonthMinDate = minDate.AddMonths(1);
                cmd.Parameters.AddWithValue("@specDateStart", minDate);
                cmd.Parameters.AddWithValue("@specDateEnd", nextMonthMinDate);
            }

            cmd.Parameters.AddWithValue("@emptyString", string.Empty);
        }

        /// <summary>
        /// Builds a full sample from its first row: patient data, specimen data, one isolate if
        /// there is space, and other data. The key is taken from the filled sample, so it must come
        /// after the sections are read. Dictionary.Add throws on a duplicate key, so this runs only
        /// after FindExistingSample has found no sample for the row.
        /// </summary>
        private static void ProcessNewSample(Dictionary<string, Sample> sampleRecords, SQLiteDataReader reader, CoreFieldPositions coreFieldPositions, ref string previousOrganismCode)
        {
            Sample sampleRecord = new Sample();
            ReadBasicPatientData(sampleRecord.BasicPatientData, reader, coreFieldPositions);
            ReadSpecimenData(sampleRecord.SpecimenData, reader, coreFieldPositions);
            if (sampleRecord.BacterialTestData.IsolateSpaceAvailable)
            {
                Sample.BacterialTestDataSection.Isolate isolate = new Sample.BacterialTestDataSection.Isolate();
                ReadIsolateData(isolate, reader, coreFieldPositions, ref previousOrganismCode);
                sampleRecord.BacterialTestData.Isolates.Add(isolate);
            }
            ReadOtherData(sampleRecord.OtherData, reader, coreFieldPositions);
            string sampleKey = sampleRecord.GetKey();
            sampleRecords.Add(sampleKey, sampleRecord);
        }

        /// <summary>
        /// Later rows for an existing sample add only an isolate. Patient and specimen data from
        /// the first row are kept, and the row's isolate is dropped when the sample has no isolate
        /// space.
        /// </summary>
        private static void AppendIsolateData(Sample thisSample, SQLiteDataReader reader, CoreFieldPositions coreFieldPositions, ref string previousOrganismCode)
        {
            if (thisSample.BacterialTestData.IsolateSpaceAvailable)
            {
                Sample.BacterialTestDataSection.Isolate isolate = new Sample.BacterialTestDataSection.Isolate();
                ReadIsolateData(isolate, reader, coreFieldPositions, ref previousOrganismCode);
                thisSample.BacterialTestData.Isolates.Add(isolate);
            }
        }

        // If we have validated the string at this point coming from prior interpretation cleaning, we know it can only be 
        // a completely numeric value, or a sign value
        private static string ExtractMicEtestSign(string testResultString)
        {
            if (string.IsNullOrEmpty(testResultString))
            {
                return string.Empty;
            }

            // The two-character signs are tested first, since "<=" also starts with "<" and would
            // otherwise give "<".
            if (testResultString.StartsWith("<="))
            {
                return "<=";
            }
            else if (testResultString.StartsWith(">="))
            {
                return ">=";
            }
            else if (testResultString.StartsWith("<"))
            {
                return "<";
            }
            else if (testResultString.StartsWith(">"))
            {
                return ">";
            }
            else
            {
                // A value with no leading sign gives an empty sign.
                return "";
            }
        }

        // If we have validated the string at this point coming from prior interpretation cleaning, we know it can only be 
        // a completely numeric value, or a sign value
        private static Decimal ExtractMicEtestValue(string testResultString)
        {
            if (!string.IsNullOrEmpty(testResultString))
            {
                string sign = ExtractMicEtestSign(testResultString);
                string strippedValue = testResultString;
                if (!string.IsNullOrEmpty(sign))
                {
                    // Removes every occurrence of the sign and then parses the rest. A string that
                    // does not parse as a decimal gives 0, which the caller treats as no value.
                    strippedValue = testResultString.Replace(sign, string.Empty);
                }
                decimal decimalValue;
                if (decimal.TryParse(strippedValue, out decimalValue))
                {
                    return decimalValue;
                }
            }
            return default(decimal);
        }
    }
}
