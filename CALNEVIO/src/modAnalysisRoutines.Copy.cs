/*
 * Runs one analysis pass over the study table in the session SQLite file. It builds an ORDER BY
 * expression from the laboratory country, the study type, the summary-row options and whether an
 * organism-group file is in use, and it can first copy the rows into a first-isolate table. It
 * then streams the sorted rows, watching for changes in organism (or dynamic group), patient and
 * summary-row values. On each change it flushes the previous group through
 * TabulatePreviousOrganismOrSummaryValue and resets per-organism breakpoints and expert rules,
 * then filters the record and hands it to ProcessRecord or TallyIsolateOnePerPatient. Counters,
 * column headings, s_lowestDate and the per-column arrays live in module fields and Globals that
 * those routines read, so the order of resets and calls matters. Inserts share one transaction
 * that is committed in batches and again in a finally block.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using TorroTec;
using TorroTec.GLASS.Library;

namespace CALNEVIO
{
    static partial class modAnalysisRoutines
    {
        /// <summary>
        /// Takes no arguments and returns nothing. Its inputs are module fields (m1_…, s_…) and
        /// Globals, and its results go into SQLite tables or back into those fields. It expects
        /// DefineOutputDataFields and s_labFieldsFieldNumber to describe the current STUDYDAT
        /// table. It returns early when the sorted query yields no rows, after handing a nosocomial
        /// listing to NosocomialListing, or when the analysis is cancelled. In those cases the
        /// study-specific totals after the main loop are not written.
        /// </summary>
        public static void AnalyzeTempFile()
        {
            string sequenceInformation = string.Empty;
            int dataFieldIndex;
            int i;
            string countryCode = string.Empty;
            string laboratory = string.Empty;
            string patientNumber = string.Empty;
            string lab = string.Empty;
            string summaryRowValue1 = string.Empty;
            string summaryRowValue2 = string.Empty;
            string summaryRowValue3 = string.Empty;
            string previousPatientNumber = string.Empty;
            string previousLaboratory = string.Empty;
            string previousSummaryRowValue1 = string.Empty;
            string previousSummaryRowValue2 = string.Empty;
            string previousSummaryRowValue3 = string.Empty;
            bool isNewPatient;
            DateTime previousTestDate = DateTime.MinValue;
            DateTime testDate = DateTime.MinValue;
            // Start date of the current one-per-patient episode. It is passed by ref to
            // TallyIsolateOnePerPatient and TabulatePreviousOrganismOrSummaryValue. It is read by
            // the first-isolate interval test and by the same-date branch below, so it has to
            // survive across loop iterations rather than being reset per record.
            DateTime newPhenotypeStartDateOnePerPatient = DateTime.MinValue;
            // The two flags below gate the same-date branch of the EARS-Net path. Each
            // specimen-type value there may add a record only once, until the flag is cleared. The
            // flags are passed by ref into TallyIsolateOnePerPatient along with the episode start
            // date.
            bool newPhenotypeFlag = false;
            bool newPhenotypeNoChangeFlag = false;
            string mil = string.Empty;
            DateTime Dt;
            string summaryColumnString = string.Empty;
            bool proceedWithIsolateAnalysis;
            bool allowSpeciesPair;
            bool alwaysTrueForInfectionEpisodes;
            bool havePhenoTypeResults;
            bool intervalCriteriaMet;
            bool phenotypeChanged = false;
            bool summaryTableHasTestDate;
            string summaryColumnName = string.Empty;
            string summaryRowTimeInterval1 = string.Empty;
            string summaryRowString1 = string.Empty;
            string summaryRowName1 = string.Empty;
            string summaryRowString1Previous = string.Empty;
            string summaryRowTimeInterval2 = string.Empty;
            string summaryRowString2 = string.Empty;
            string summaryRowName2 = string.Empty;
            string summaryRowString2Previous = string.Empty;
            string summaryRowTimeInterval3 = string.Empty;
            string summaryRowString3 = string.Empty;
            string summaryRowName3 = string.Empty;
            string summaryRowString3Previous = string.Empty;
            string previousPhenotype = string.Empty;
            string thePhenotype = string.Empty;
            // Filled or read by CheckAntibioticCriteria through its ref parameter. It starts empty
            // and is kept across records because the same array is passed on every call.
            bool[] mustHaveThis = Array.Empty<bool>();
            int summaryColumnCount = 0;
            bool summaryColumnFieldAdded;
            int summaryColumnStringNumeric = 0;
            string[] sortFields;
            // icoCriteriaUse holds the expert rules chosen once per run by alert priority and
            // category. analysisCriteriaUse is the subset that matches the current organism and
            // whose criteria fields exist in the reader; it is rebuilt on each organism change. In
            // both arrays index 0 is a placeholder, and real rules start at 1.
            ExpertRule[] icoCriteriaUse = Array.Empty<ExpertRule>();
            ExpertRule[] analysisCriteriaUse = Array.Empty<ExpertRule>();
            int ruleCount;
            bool orgCriteriaMet;
            DataFieldOtherInfo[] outputFieldsOtherInfo = Array.Empty<DataFieldOtherInfo>();
            // True only when the options name an organism-group file that exists on disk. In that
            // case every query LEFT JOINs the OrgGroups table on ORGANISM = OrgCode. Grouping,
            // sorting and change detection then use COALESCE(DynamicGroupCode, ORGANISM), so an
            // organism with no group row falls back to its own code.
            bool nosoOrgGroupFileIsValid = (!string.IsNullOrWhiteSpace(Globals.s_analysisOptions.OrganismGroupFile) && File.Exists(Globals.s_analysisOptions.OrganismGroupFile));
            // Reset on every call. It is later filled either with the twelve age groups or with
            // the distinct values of a text summary column, keyed by column number as text, and
            // GetTextColumnIndex looks values up in it.
            s_columnCollection = new Collection();
            string outputRecordsetName = "STUDYDAT";
            // AdjustOutputRecordsetName turns the base name STUDYDAT into the table for the
            // current file and organism iteration. The same call with the same iteration numbers
            // is repeated below wherever STUDYDAT is queried, so all queries hit one table.
            string icoOrgRecSetName = AdjustOutputRecordsetName(ref outputRecordsetName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
            int summaryColumnFieldNumber = 0;
            int summaryColumnProfileDrugField = 0;
            string summaryColumnName2 = "";
            // Both dates start at the earliest DateTime value and are only passed by ref to
            // DefineOutputDataFields along with the other output-definition arrays.
            DateTime pro1stDate = DateTime.Parse("0001-01-01");
            DateTime pro2ndDate = DateTime.Parse("0001-01-01");

            // Fills the output field arrays passed by ref, including m_MainTempFileFields and
            // m1_SummaryColumnHeadings. Later steps rely on these: the first-isolate and
            // nosocomial tables are created from m_MainTempFileFields, and the text summary
            // columns write their headings into m1_SummaryColumnHeadings. It must therefore run
            // before any table is created or queried here.
            modReports.DefineOutputDataFields(ref icoOrgRecSetName, ref m1_AnalysisLabDataFields, ref m_MainTempFileFields, ref outputFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref summaryColumnFieldNumber, ref m1_ProfileDrugsTotalCurrent, ref summaryColumnProfileDrugField, ref summaryColumnName2, ref pro1stDate, ref pro2ndDate, true);
            // set flag that column was found in file, for filtering criteria
            for (i = 1; i <= Information.UBound(m1_AnalysisLabDataFieldsOtherInfo, 1); i++)
            {
                // A lab field counts as present when its index is within the upper bound of
                // m_MainTempFileFields. For example, 40 configured fields against a temp-file
                // array bounded at 35 leaves fields 36–40 flagged missing. Index 0 is never
                // touched by this loop.
                if (i <= Information.UBound(m_MainTempFileFields, 1))
                {
                    m1_AnalysisLabDataFieldsOtherInfo[i].FieldFoundInFile = true;
                }
                else
                {
                    m1_AnalysisLabDataFieldsOtherInfo[i].FieldFoundInFile = false;
                }
            }

            for (i = 1; i <= Information.UBound(Globals.s_analysisCurrentLabDrugs, 1); i++)
            {
                // Drugs numbered up to s_numAnalysisAntibiotics are flagged present and any higher
                // index is flagged absent. This follows the same index-bound rule as the lab
                // fields above.
                if (i <= s_numAnalysisAntibiotics)
                {
                    Globals.s_analysisCurrentLabDrugs[i].DrugFoundInFile = true;
                }
                else
                {
                    Globals.s_analysisCurrentLabDrugs[i].DrugFoundInFile = false;
                }
            }

            // set flag that column was found in file, for filtering criteria
            for (i = 1; i <= Information.UBound(Globals.s_criteria, 1); i++)
            {
                // All filter criteria are marked present unconditionally. The expert-rule criteria
                // are checked against the actual reader columns later, per organism.
                Globals.s_criteria[i].CriteriaFoundInFile = true;
            }
            // The data source for the rest of the pass is treated as dBASE format.
            s_dataFileFormat = DataFileFormats.dBASE;

            // Starts as the laboratory's configured country and decides the CHL sort order below.
            // Inside the main loop it is overwritten with each record's own country field before
            // CheckIfNewPatient is called.
            countryCode = Globals.Laboratory.CountryCode;
            // Decides whether rows are grouped by summary-row variables in addition to organism.
            // When false, only organism or group changes trigger tabulation, and the summary-row
            // strings stay empty.
            summaryTableHasTestDate = false;

            // sort order is determined by summary options selected by user
            switch (Globals.Analysis.Study)
            {
                // RIS studies use summary rows only when the user picked a first row variable. A
                // value of zero or less leaves plain organism grouping.
                case AnalysisStudyTypes.RIS:
                    {
                        if (m1_AnalysisSummaryRowVariable1 > 0)
                        {
                            summaryTableHasTestDate = true;
                        }

                        break;
                    }

                // These two study types always group by summary rows.
                case AnalysisStudyTypes.SusceptibilitySummary:
                case AnalysisStudyTypes.IsolateListingSummary:
                    {
                        summaryTableHasTestDate = true;
                        break;
                    }

                // An isolate listing uses summary rows only in its second pass, when
                // m1_AnalyzingPartTwo is set.
                case AnalysisStudyTypes.IsolateListing:
                    {
                        if (m1_AnalyzingPartTwo)
                        {
                            summaryTableHasTestDate = true;
                        }

                        break;
                    }

                case AnalysisStudyTypes.ClusterAlerts:
                    {
                        // Scan-statistic methods need summary rows only in part two. The cusum and
                        // moving-average methods always need them, and any other method leaves the
                        // flag false.
                        switch (m1_AnalysisClusterAlgorithm)
                        {
                            case ClusterAnalysisMethod.SpaceTimePermutation:
                            case ClusterAnalysisMethod.SpaceTimePoisson:
                            case ClusterAnalysisMethod.TemporalPoisson:
                            case ClusterAnalysisMethod.SpaceTimeUniform:
                            case ClusterAnalysisMethod.TemporalUniform:
                            case ClusterAnalysisMethod.TemporalMultinomial:
                            case ClusterAnalysisMethod.SpaceTimeMultinomial:
                                {
                                    if (m1_AnalyzingPartTwo)
                                    {
                                        summaryTableHasTestDate = true;
                                    }

                                    break;
                                }
                            case ClusterAnalysisMethod.CusumMild:
                            case ClusterAnalysisMethod.CusumMedium:
                            case ClusterAnalysisMethod.CusumUltra:
                            case ClusterAnalysisMethod.MovingAverage:
                            case ClusterAnalysisMethod.ExponentialWeightedMovingAverage:
                                {
                                    summaryTableHasTestDate = true;
                                    break;
                                }
                        }

                        break;
                    }
                // Multi-file studies never use summary rows in this pass.
                case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                case AnalysisStudyTypes.MultiFileRisAndDistributions:
                    {
                        break;
                    }
            }

            // add fields selected for SQL
            if (summaryTableHasTestDate)
            {
                // The sentinel row-1 values -2 and -1 both mean grouping by organism, so the
                // organism column becomes row 1 as a text field. Its "previous" sort key is the
                // same column name.
                if (m1_AnalysisSummaryRowVariable1 == -2 || m1_AnalysisSummaryRowVariable1 == -1)
                {
                    summaryRowString1 = CommonFields.Microbiology.Organism;
                    summaryRowName1 = FieldTypes.Text;
                    summaryRowString1Previous = summaryRowString1;
                }
                else
                {
                    // GetSummaryRowSortVariable returns the field used to read the row value and
                    // writes a type name and a sort key through the ref arguments. The sort key
                    // (…Previous) is what goes into ORDER BY below. The returned string is what
                    // GetAnalysisSummaryValue reads per record.
                    summaryRowString1 = GetSummaryRowSortVariable(m1_AnalysisSummaryRowVariable1, m1_AnalysisSummaryRowTimeInterval1, ref summaryRowName1, ref summaryRowString1Previous);
                }

                summaryRowTimeInterval1 = m1_AnalysisSummaryRowTimeInterval1;
                // Rows 2 and 3 are set up only for positive variable numbers. Their switches have
                // only a default branch, so every positive value goes through
                // GetSummaryRowSortVariable the same way as row 1.
                if (m1_AnalysisSummaryRowVariable2 > 0)
                {
                    switch (m1_AnalysisSummaryRowVariable2)
                    {
                        default:
                            {
                                summaryRowTimeInterval2 = m1_AnalysisSummaryRowTimeInterval2;
                                summaryRowString2 = GetSummaryRowSortVariable(m1_AnalysisSummaryRowVariable2, m1_AnalysisSummaryRowTimeInterval2, ref summaryRowName2, ref summaryRowString2Previous);
                                break;
                            }
                    }
                }

                if (m1_AnalysisSummaryRowVariable3 > 0)
                {
                    switch (m1_AnalysisSummaryRowVariable3)
                    {
                        default:
                            {
                                summaryRowTimeInterval3 = m1_AnalysisSummaryRowTimeInterval3;
                                summaryRowString3 = GetSummaryRowSortVariable(m1_AnalysisSummaryRowVariable3, m1_AnalysisSummaryRowTimeInterval3, ref summaryRowName3, ref summaryRowString3Previous);
                                break;
                            }
                    }
                }
            }

            // adding sort variables for nosocomial analysis
            if ((countryCode ?? "") == "CHL")
            {
                sequenceInformation = MakeSortExpression(CommonFields.Microbiology.Organism, CommonFields.Origin.PatientID, CommonFields.Specimen.SpecimenDate, CommonFields.Hidden.Laboratory, CommonFields.Specimen.SpecimenNumber);
            }
            else if (Globals.Analysis.Study == AnalysisStudyTypes.NosocomialListing)
            {
                // nosocomial listing and individual infection episodes
                if (nosoOrgGroupFileIsValid)
                {
                    // Nosocomial listings also sort by admission date after specimen date. With a
                    // valid group file, the first key is the dynamic group, falling back to the
                    // raw organism code.
                    sequenceInformation = MakeSortExpression("COALESCE(groups.[DynamicGroupCode], s.[ORGANISM])", CommonFields.Origin.PatientID, CommonFields.Hidden.Laboratory, CommonFields.Specimen.SpecimenDate, CommonFields.Location.DateOfAdmission, CommonFields.Specimen.SpecimenNumber);
                }
                else
                {
                    sequenceInformation = MakeSortExpression(CommonFields.Microbiology.Organism, CommonFields.Origin.PatientID, CommonFields.Hidden.Laboratory, CommonFields.Specimen.SpecimenDate, CommonFields.Location.DateOfAdmission, CommonFields.Specimen.SpecimenNumber);
                }
            }

            // if nosoOrgGroupFileIsValid then by org group
            else if (nosoOrgGroupFileIsValid)
            {
                // Default order without a group file: organism, patient, laboratory, specimen
                // date, specimen number. Patients are then contiguous within each organism, and
                // their isolates are in date order. The first-isolate copy and the change
                // detection in the main loop depend on this.
                sequenceInformation = MakeSortExpression("COALESCE(groups.[DynamicGroupCode], s.[ORGANISM])", CommonFields.Origin.PatientID, CommonFields.Hidden.Laboratory, CommonFields.Specimen.SpecimenDate, CommonFields.Specimen.SpecimenNumber);
            }
            else
            {
                sequenceInformation = MakeSortExpression(CommonFields.Microbiology.Organism, CommonFields.Origin.PatientID, CommonFields.Hidden.Laboratory, CommonFields.Specimen.SpecimenDate, CommonFields.Specimen.SpecimenNumber);
            }

            // One connection to the session database is used for every read, insert and
            // transaction in this method. It is also passed to the routines called from the loop,
            // which write with it while the main reader is still open.
            using (var dbConnection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, false)))
            {
                dbConnection.Open();
                // Stays empty unless the first-isolate copy below runs. Its value later picks
                // which table the main query reads.
                string icoUseOneYearTemp = string.Empty;

                if (summaryTableHasTestDate)
                {
                    // Summary-row sorting replaces the default order only when the grouping
                    // differs from plain organism: row 1 is not the organism column, or row 2 or
                    // row 3 is set.
                    if (summaryRowString1 != CommonFields.Microbiology.Organism || !string.IsNullOrEmpty(summaryRowString2) || !string.IsNullOrEmpty(summaryRowString3))
                    {
                        switch (Globals.Analysis.Study)
                        {
                            case AnalysisStudyTypes.RIS:
                            case AnalysisStudyTypes.SusceptibilitySummary:
                                {
                                    // Without organism grouping, the organism stays the outermost
                                    // sort key so each organism's summary groups are contiguous.
                                    // Otherwise the summary rows come first and the organism sits
                                    // inside them.
                                    if (!s_groupOrganisms && !s_groupOrganismCodeIteration)
                                    {
                                        sortFields = new string[] { CommonFields.Microbiology.Organism, summaryRowString1Previous, summaryRowString2Previous, summaryRowString3Previous, CommonFields.Origin.PatientID, CommonFields.Hidden.Laboratory, CommonFields.Specimen.SpecimenDate, CommonFields.Specimen.SpecimenNumber };
                                    }
                                    else if (Globals.Analysis.Study == AnalysisStudyTypes.RIS || Globals.Analysis.Study == AnalysisStudyTypes.SusceptibilitySummary && !Globals.Analysis.GroupOrganismsUser)
                                    {
                                        sortFields = new string[] { summaryRowString1Previous, summaryRowString2Previous, summaryRowString3Previous, CommonFields.Microbiology.Organism, CommonFields.Origin.PatientID, CommonFields.Hidden.Laboratory, CommonFields.Specimen.SpecimenDate, CommonFields.Specimen.SpecimenNumber };
                                    }
                                    else
                                    {
                                        sortFields = new string[] { summaryRowString2Previous, summaryRowString3Previous, CommonFields.Microbiology.Organism, CommonFields.Origin.PatientID, CommonFields.Hidden.Laboratory, CommonFields.Specimen.SpecimenDate, CommonFields.Specimen.SpecimenNumber };
                                    }

                                    // For a GLASS export with no row-3 variable and a
                                    // location-type field present, the row-3 slot is replaced by a
                                    // CASE rank. Listed ward types sort as 1 and all others as 2.
                                    // This matches the community/other split assigned to
                                    // summaryRowValue3 in the main loop.
                                    if (Globals.s_glassExportRunning && string.IsNullOrEmpty(summaryRowString3) && s_labFieldsFieldNumber.LocationType > 0)
                                    {
                                        sortFields[Array.IndexOf(sortFields, summaryRowString3Previous)] = $"(CASE LOWER(COALESCE([{CommonFields.Location.WardType}], '')) WHEN 'out' THEN 1 WHEN 'com' THEN 1 WHEN 'eme' THEN 1 WHEN 'nur' THEN 1 WHEN 'o' THEN 1 ELSE 2 END)";
                                    }

                                    sequenceInformation = MakeSortExpression(sortFields);
                                    break;
                                }

                            case AnalysisStudyTypes.IsolateListing:
                            case AnalysisStudyTypes.IsolateListingSummary:
                            case AnalysisStudyTypes.ClusterAlerts:
                                {
                                    // need first isolate within a time interval
                                    switch (Globals.s_analysisOptions.OnePerPatientOption)
                                    {
                                        case AnalysisOptions.OnePerPatientOptions.FirstIsolate:
                                        case AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults:
                                            {
                                                // The STUDYDATNoDupes table name is adjusted for the
                                                // current iterations like STUDYDAT. Its structure
                                                // comes from m_MainTempFileFields, so it has the
                                                // same columns as the source table.
                                                var strTempTableName = "STUDYDATNoDupes";
                                                icoUseOneYearTemp = AdjustOutputRecordsetName(ref strTempTableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                                                TorroTec.SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, icoUseOneYearTemp, m_MainTempFileFields);
                                                // The insert command is built from the field list
                                                // without the row-index field. The copy loop starts
                                                // at reader column 1 for the same reason: column 0
                                                // is the row index, and copying it would not match
                                                // the command's parameters.
                                                TorroTec.DataField[] fieldsWithoutRowIndex = RemoveRowIndexField(m_MainTempFileFields);
                                                // Rows are read in the default order built above,
                                                // with the group-file join when one is valid. Each
                                                // patient's isolates of one organism therefore
                                                // arrive consecutively, earliest date first.
                                                using (var dbCommand = new SQLiteCommand(nosoOrgGroupFileIsValid ? $"SELECT s.* FROM [{icoOrgRecSetName}] s LEFT JOIN [OrgGroups] groups ON s.[ORGANISM] = groups.[OrgCode] ORDER BY {sequenceInformation} COLLATE NOCASE" : $"SELECT * FROM [{icoOrgRecSetName}] ORDER BY {sequenceInformation} COLLATE NOCASE", dbConnection))
                                                {
                                                    using (var recordSet2 = dbCommand.ExecuteReader())
                                                    {
                                                        if (recordSet2.HasRows)
                                                        {
                                                            // Filled by CreateInsertCommand with the command's
                                                            // parameter positions. AddParameterByName uses it to
                                                            // set each value by column name.
                                                            Dictionary<string, int> cmdParamIndices = null;
                                                            using (var sqlTrans = dbConnection.BeginTransaction())
                                                            {
                                                                using (var sqlWriteCommand = SQLite_Database.CreateInsertCommand(dbConnection, icoUseOneYearTemp, fieldsWithoutRowIndex, ref cmdParamIndices))
                                                                {
                                                                    // The "Init" sentinel differs from real organism
                                                                    // codes, so the first row always starts a new
                                                                    // species and is copied.
                                                                    var speciesString = "Init";

                                                                    while (recordSet2.Read())
                                                                    {
                                                                        string organismCodeSanitized = GetDataFieldText(s_labFieldsFieldNumber.Organism, recordSet2);
                                                                        // The codes "sa-" and "s--" are folded into "sal"
                                                                        // and "sta" before comparing. Consecutive rows
                                                                        // carrying either spelling then count as the same
                                                                        // species and are not copied twice.
                                                                        if (organismCodeSanitized == "sa-")
                                                                        {
                                                                            organismCodeSanitized = "sal";
                                                                        }
                                                                        else if (organismCodeSanitized == "s--")
                                                                        {
                                                                            organismCodeSanitized = "sta";
                                                                        }
                                                                        patientNumber = GetDataFieldText(s_labFieldsFieldNumber.PatientNumber, recordSet2);
                                                                        // The laboratory key is country plus laboratory
                                                                        // code. The same patient number at two laboratories
                                                                        // is therefore compared as a different patient by
                                                                        // CheckIfNewPatient.
                                                                        lab = GetDataFieldText(s_labFieldsFieldNumber.Country, recordSet2) + GetDataFieldText(s_labFieldsFieldNumber.Laboratory, recordSet2);
                                                                        isNewPatient = CheckIfNewPatient(countryCode, lab, patientNumber, previousLaboratory, previousPatientNumber);
                                                                        // Only the first row of each patient-and-species run
                                                                        // is copied. For example, three isolates of one
                                                                        // species from one patient keep the earliest one. A
                                                                        // second species or the next patient copies a new
                                                                        // row.
                                                                        if (isNewPatient || (organismCodeSanitized ?? "") != (speciesString ?? ""))
                                                                        {
                                                                            for (int columnIndex = 1, loopTo = recordSet2.FieldCount - 1; columnIndex <= loopTo; columnIndex++)
                                                                                AddParameterByName(sqlWriteCommand, $"@{recordSet2.GetName(columnIndex)}", cmdParamIndices, recordSet2[columnIndex]);
                                                                            sqlWriteCommand.ExecuteNonQuery();
                                                                        }

                                                                        // The previous values are updated on every row,
                                                                        // copied or not, so each comparison is always
                                                                        // against the row immediately before.
                                                                        speciesString = organismCodeSanitized;
                                                                        previousPatientNumber = patientNumber;
                                                                        previousLaboratory = lab;
                                                                    }

                                                                    // All copied rows are inserted in one transaction
                                                                    // and committed once, after the reader is exhausted.
                                                                    sqlTrans.Commit();
                                                                }
                                                            }
                                                        }
                                                    }
                                                }

                                                break;
                                            }
                                    }

                                    // After the copy, the main read sorts by the three summary
                                    // sort keys, then patient, laboratory, date and specimen
                                    // number. The organism is not a key here. Empty keys for
                                    // unused rows 2 and 3 are handled by MakeSortExpression.
                                    sortFields = new string[] { summaryRowString1Previous, summaryRowString2Previous, summaryRowString3Previous, CommonFields.Origin.PatientID, CommonFields.Hidden.Laboratory, CommonFields.Specimen.SpecimenDate, CommonFields.Specimen.SpecimenNumber };
                                    sequenceInformation = MakeSortExpression(sortFields);
                                    break;
                                }
                        }
                    }
                }

                string sourceOfOrganismData;
                // When the first-isolate table was built, the main read uses it instead of the
                // full study table. Duplicates are then already removed.
                if (string.IsNullOrEmpty(icoUseOneYearTemp))
                {
                    sourceOfOrganismData = icoOrgRecSetName;
                }
                else
                {
                    sourceOfOrganismData = icoUseOneYearTemp;
                }

                string organismFieldSql;
                if (nosoOrgGroupFileIsValid)
                {
                    // With a group file, the query adds a DynamicGroupCode column holding the
                    // group or, if none, the raw organism code. The loop reads that column on
                    // every record to detect group changes.
                    organismFieldSql = $"SELECT s.*, COALESCE(groups.[DynamicGroupCode], s.[ORGANISM]) AS [DynamicGroupCode] FROM [{sourceOfOrganismData}] s LEFT JOIN [OrgGroups] groups ON s.[ORGANISM] = groups.[OrgCode]";
                    organismFieldSql += $" ORDER BY {sequenceInformation}";
                }
                else
                {
                    organismFieldSql = $"SELECT * FROM [{sourceOfOrganismData}] ORDER BY {sequenceInformation}";
                }

                // COLLATE NOCASE is appended after the whole ORDER BY expression.
                organismFieldSql = organismFieldSql + " COLLATE NOCASE";
                if (Globals.Analysis.Study == AnalysisStudyTypes.NosocomialListing)
                {
                    // The nosocomial output table is created before the reader opens.
                    // NosocomialListing.FilterRecordset writes into it on the same connection.
                    TorroTec.SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, NosocomialListing.OutputRecordsetName, m_MainTempFileFields);
                }
                using (var dbCommand = new SQLiteCommand(organismFieldSql, dbConnection))
                {
                    using (var recordSet2 = dbCommand.ExecuteReader())
                    {
                        // With no rows, the method returns before any summary setup, counter reset
                        // or totals. The module counters keep whatever values they held before the
                        // call.
                        if (!recordSet2.HasRows)
                        {
                            return;
                        }

                        List<string> dataFieldNames = new List<string>();
                        for (int fieldIndex = 0, loopTo1 = recordSet2.FieldCount - 1; fieldIndex <= loopTo1; fieldIndex++)
                            dataFieldNames.Add(recordSet2.GetName(fieldIndex));

                        // need summary table variable names for summary column headers and totals for cells
                        switch (Globals.Analysis.Study)
                        {
                            case AnalysisStudyTypes.ResistanceProfiles:
                            case AnalysisStudyTypes.IsolateListing:
                            case AnalysisStudyTypes.IsolateListingSummary:
                            case AnalysisStudyTypes.BacTrack:
                            case AnalysisStudyTypes.ClusterAlerts:
                                {
                                    // Summary columns exist only when a positive column variable
                                    // was chosen. The variable's database name and type decide
                                    // whether columns are date intervals, age groups or distinct
                                    // text values.
                                    if (m1_AnalysisSummaryColumnVariable > 0)
                                    {
                                        summaryColumnName = Globals.s_labDataFields[m1_AnalysisSummaryColumnVariable].dbName.NullSafeUpperInvariant();
                                        if (Globals.s_labDataFields[m1_AnalysisSummaryColumnVariable].dbType == "DATE")
                                        {
                                            s_summaryColumnFieldType = FieldTypes.Date_;
                                        }
                                        else
                                        {
                                            s_summaryColumnFieldType = FieldTypes.Text;
                                        }

                                        // Date columns are numbered by interval from a
                                        // standardized first date. That first date must be found
                                        // before any record is placed in a column.
                                        if ((s_summaryColumnFieldType ?? "") == (FieldTypes.Date_ ?? ""))
                                        {
                                            // Get first date in order to standardize intervals
                                            string dateRangeSql;
                                            if ((summaryColumnName ?? "") == (CommonFields.Specimen.SpecimenDate ?? ""))
                                            {
                                                string recSetName2 = "STUDYDAT";
                                                // For specimen dates, values before the
                                                // @nineteenEighty cutoff bound below are excluded
                                                // from MIN and MAX. A stray very old date then
                                                // cannot stretch the column range.
                                                dateRangeSql = $"SELECT MIN([SPEC_DATE]) AS [MIN_DATE], MAX([SPEC_DATE]) AS [MAX_DATE] FROM [{AdjustOutputRecordsetName(ref recSetName2, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber)}] WHERE [SPEC_DATE] >= @nineteenEighty";
                                            }
                                            else
                                            {
                                                string recSetName3 = "STUDYDAT";
                                                dateRangeSql = $"SELECT MIN([{summaryColumnName}]) AS [MIN_DATE], MAX([{summaryColumnName}]) AS [MAX_DATE] FROM [{AdjustOutputRecordsetName(ref recSetName3, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber)}]";
                                            }

                                            DateTime lowestSummaryTestDate = default(DateTime);
                                            DateTime highestSummaryTestDate = default(DateTime);
                                            using (var dateCommand = new SQLiteCommand(dateRangeSql, dbConnection))
                                            {
                                                if ((summaryColumnName ?? "") == (CommonFields.Specimen.SpecimenDate ?? ""))
                                                {
                                                    // The parameter is added only for the specimen-date
                                                    // query, because only that SQL text contains it.
                                                    dateCommand.Parameters.AddWithValue("@nineteenEighty", new DateTime(1980, 1, 1));
                                                }

                                                using (var dateReader = dateCommand.ExecuteReader())
                                                {
                                                    if (dateReader.Read())
                                                    {
                                                        lowestSummaryTestDate = dateReader["MIN_DATE"].NullSafeSQLiteDate();
                                                        highestSummaryTestDate = dateReader["MAX_DATE"].NullSafeSQLiteDate();
                                                    }
                                                }
                                            }

                                            // When the table has no usable dates, s_lowestDate
                                            // keeps its earlier value, summaryColumnCount stays 0,
                                            // and the clamp below raises it to 12.
                                            if (lowestSummaryTestDate != DateTime.MinValue)
                                            {
                                                // The first column's date is snapped back to a
                                                // calendar boundary so intervals line up. For "d"
                                                // and "w" a lowest date mid-March becomes the first
                                                // of March. For "m" and "q" it becomes the first of
                                                // January of that year. For "yyyy" it is used as is.
                                                // Any other interval string leaves s_lowestDate
                                                // unchanged.
                                                switch (m1_AnalysisSummaryColumnTimeInterval ?? "")
                                                {
                                                    case "d":
                                                    case "w":
                                                        {
                                                            s_lowestDate = new DateTime(lowestSummaryTestDate.Year, lowestSummaryTestDate.Month, 1);
                                                            break;
                                                        }
                                                    case "m":
                                                    case "q":
                                                        {
                                                            s_lowestDate = new DateTime(lowestSummaryTestDate.Year, 1, 1);
                                                            break;
                                                        }

                                                    case "yyyy":
                                                        {
                                                            s_lowestDate = lowestSummaryTestDate;
                                                            break;
                                                        }
                                                }

                                                if (highestSummaryTestDate != DateTime.MinValue)
                                                {
                                                    s_highestDate = highestSummaryTestDate;
                                                    // The column count is the number of whole intervals
                                                    // between the snapped first date and the last date,
                                                    // plus one. For example, with "m", a start at the
                                                    // first of January and a last date in June of the
                                                    // next year, DateDiff gives 17 months, so there are
                                                    // 18 columns.
                                                    summaryColumnCount = (int)(DateAndTime.DateDiff(m1_AnalysisSummaryColumnTimeInterval, s_lowestDate, s_highestDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1L);
                                                    if (summaryColumnCount < 0) // Specimen date is too far in the past
                                                    {
                                                        summaryColumnCount = 12;
                                                    }

                                                    if (summaryColumnCount > 200) // Specimen date is too far in the future
                                                    {
                                                        summaryColumnCount = 200;
                                                    }
                                                }
                                            }

                                            // The count is forced into the range 12 to 200. The
                                            // per-column arrays hold indexes 0–200, and short
                                            // ranges still get at least 12 columns. For example,
                                            // with "yyyy" and all dates in one year, the count is
                                            // 1 and is raised to 12.
                                            summaryColumnCount = Math.Min(200, Math.Max(12, summaryColumnCount));
                                        }
                                        else if ((summaryColumnName ?? "") == (CommonFields.Origin.Age ?? ""))
                                        {
                                            // Age uses a fixed set of twelve columns. Key "0"
                                            // holds Unknown and keys "1" to "11" hold the age
                                            // bands, so summaryColumnCount becomes 12.
                                            s_columnCollection.Add("0", TorroTec.TorroTec_Resources.Resources.Unknown);
                                            s_columnCollection.Add("1", AgeGroups.LessThanOne);
                                            s_columnCollection.Add("2", AgeGroups._01_04);
                                            s_columnCollection.Add("3", AgeGroups._05_14);
                                            s_columnCollection.Add("4", AgeGroups._15_24);
                                            s_columnCollection.Add("5", AgeGroups._25_34);
                                            s_columnCollection.Add("6", AgeGroups._35_44);
                                            s_columnCollection.Add("7", AgeGroups._45_54);
                                            s_columnCollection.Add("8", AgeGroups._55_64);
                                            s_columnCollection.Add("9", AgeGroups._65_74);
                                            s_columnCollection.Add("10", AgeGroups._75_84);
                                            s_columnCollection.Add("11", AgeGroups.EightyFiveAndOlder);
                                            summaryColumnCount = s_columnCollection.Count;
                                        }
                                        else
                                        {
                                            summaryColumnCount = 0;
                                            string recSetName4 = "STUDYDAT";
                                            // Text columns are the distinct lower-cased, non-blank
                                            // values of the field in ascending order. Each new
                                            // value gets the next column number, both as its
                                            // heading and as its key in s_columnCollection.
                                            // Reading stops at 200 values.
                                            using (var recordSet3 = new SQLiteCommand($"SELECT DISTINCT lower([{summaryColumnName}]) AS [ColumnValues] FROM [{AdjustOutputRecordsetName(ref recSetName4, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber)}] WHERE [{summaryColumnName}] IS NOT NULL AND TRIM([{summaryColumnName}]) <> '' ORDER BY lower([{summaryColumnName}]) ASC", dbConnection))
                                            {
                                                using (var recordSet = recordSet3.ExecuteReader())
                                                {
                                                    while (recordSet.Read())
                                                    {
                                                        string summaryColumnValueText = recordSet["ColumnValues"].NullSafeString();
                                                        if (!s_columnCollection.Contains(summaryColumnValueText))
                                                        {
                                                            summaryColumnCount += 1;

                                                            // Headings are stored from index 1, so index 0 stays
                                                            // free for records whose value is blank or not
                                                            // found.
                                                            m1_SummaryColumnHeadings[summaryColumnCount] = summaryColumnValueText;
                                                            s_columnCollection.Add((summaryColumnCount.ToString()), summaryColumnValueText);
                                                            if (summaryColumnCount == 200)
                                                                break;
                                                        }
                                                    }
                                                }
                                            }

                                            // Heading slots past the last used column are filled
                                            // with a tab when empty, so later report code finds a
                                            // non-empty heading in every slot.
                                            for (i = summaryColumnCount + 1; i <= Information.UBound(m1_SummaryColumnHeadings, 1); i++)
                                            {
                                                if (string.IsNullOrEmpty(m1_SummaryColumnHeadings[i]))
                                                    m1_SummaryColumnHeadings[i] = "\t";
                                            }
                                        }
                                    }

                                    break;
                                }
                        }

                        // Resets all "previous" tracking state before the main read. Together with
                        // the "Init" organism sentinel, this makes the first record count as a
                        // change of organism, patient and summary rows.
                        summaryRowValue1 = string.Empty;
                        summaryRowValue2 = string.Empty;
                        summaryRowValue3 = string.Empty;
                        patientNumber = string.Empty;
                        testDate = DateTime.MinValue;
                        mil = string.Empty;
                        string pfGroupOrgCode = "Init";
                        previousPatientNumber = string.Empty;
                        previousTestDate = DateTime.MinValue;
                        previousPhenotype = string.Empty;
                        previousLaboratory = string.Empty;
                        lab = string.Empty;
                        previousSummaryRowValue1 = string.Empty;
                        previousSummaryRowValue2 = string.Empty;
                        previousSummaryRowValue3 = string.Empty;
                        summaryColumnFieldAdded = false;
                        // summaryColumnFieldAdded decides whether each record gets a column
                        // number. It is set only when a real column variable was chosen, or, for
                        // an isolate listing, only in part two.
                        switch (Globals.Analysis.Study)
                        {
                            case AnalysisStudyTypes.ResistanceProfiles:
                            case AnalysisStudyTypes.IsolateListingSummary:
                            case AnalysisStudyTypes.BacTrack:
                            case AnalysisStudyTypes.ClusterAlerts:
                                {
                                    if (m1_AnalysisSummaryColumnVariable != NoneOptionValue && m1_AnalysisSummaryColumnVariable > 0)
                                    {
                                        summaryColumnFieldAdded = true;
                                    }

                                    break;
                                }

                            case AnalysisStudyTypes.IsolateListing:
                                {
                                    if (m1_AnalyzingPartTwo)
                                    {
                                        summaryColumnFieldAdded = true;
                                    }

                                    break;
                                }

                            case AnalysisStudyTypes.IsolateAlerts:
                                {
                                    break;
                                }

                            case AnalysisStudyTypes.CompareDictionaries:
                                {
                                    break;
                                }
                        }

                        // Per-pass counters and per-column arrays are reset here. The arrays have
                        // 201 entries, so column numbers 0–200 index them directly: 0 for unknown
                        // or out-of-range values and 200 for the last column.
                        s_iterationCountOrgSelection = 0L;
                        s_thisOrganismRecordCount = 0L;
                        s_thisOrganismPatientCount = 0L;
                        Globals.s_numIsolatesByColumn = new int[201];
                        Globals.s_numPatientsByColumn = new int[201];
                        s_patientColumnFlag = new bool[201];
                        s_analysisNeedsExpertAlerts = false;
                        s_retrieveImplicatedAntibiotics = false;
                        // Expert alerts are evaluated for quick special reports, for isolate
                        // listings with line-listing alerts and microbiological alerts enabled,
                        // and for isolate-alert studies with microbiological alerts enabled.
                        // Implicated antibiotics are retrieved only in the latter two cases.
                        if (s_quickAnalysisSpecialReports || Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing && Globals.Analysis.LineListingIsolateAlerts && Globals.s_analysisAlerts.ShowMicrobiologicalAlerts ||
                            Globals.Analysis.Study == AnalysisStudyTypes.IsolateAlerts && Globals.s_analysisAlerts.ShowMicrobiologicalAlerts)
                        {
                            s_analysisNeedsExpertAlerts = true;
                            s_retrieveImplicatedAntibiotics = Globals.Analysis.Study == AnalysisStudyTypes.IsolateAlerts && Globals.s_analysisAlerts.ShowMicrobiologicalAlerts || Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing && Globals.Analysis.LineListingIsolateAlerts;
                            // The alert array is sized to the full rule list, then filled from
                            // index 1 with the rules that match. A rule is kept when its priority
                            // is one the user enabled and at least one of its alert categories is
                            // enabled.
                            icoCriteriaUse = new ExpertRule[Information.UBound(Globals.s_expertRulesAlertCombined, 1) + 1];
                            ruleCount = 0;
                            // start at 1 because 0 is place holder
                            var loopTo4 = Information.UBound(Globals.s_expertRulesAlertCombined, 1);
                            for (i = 1; i <= loopTo4; i++)
                            {
                                ref var withBlock1 = ref Globals.s_expertRulesAlertCombined[i];
                                if (Globals.s_analysisAlerts.HighPriority && withBlock1.RulePriority.Value == ExpertRule.RulePriorities.High.Value || Globals.s_analysisAlerts.MediumPriority && withBlock1.RulePriority.Value == ExpertRule.RulePriorities.Medium.Value || Globals.s_analysisAlerts.LowPriority && withBlock1.RulePriority.Value == ExpertRule.RulePriorities.Low.Value)
                                {
                                    if (Globals.s_analysisAlerts.QualityControl && withBlock1.QualityControlAlert || Globals.s_analysisAlerts.ImportantSpecies && withBlock1.ImportantSpecies || Globals.s_analysisAlerts.ImportantResistance && withBlock1.ImportantAbxResistance || Globals.s_analysisAlerts.SaveIsolate && withBlock1.SaveIsolate || Globals.s_analysisAlerts.SendToReferenceLaboratory && withBlock1.SendToReferenceLaboratory || Globals.s_analysisAlerts.InfectionControl && withBlock1.InfectionControlAlert || Globals.s_analysisAlerts.TherapyComment && withBlock1.TherapyComment || Globals.s_analysisAlerts.OtherAlert && withBlock1.OtherAlert)
                                    {
                                        ruleCount += 1;
                                        icoCriteriaUse[ruleCount] = Globals.s_expertRulesAlertCombined[i];
                                    }
                                }
                            }

                            // The array is trimmed to the rules kept plus the placeholder at 0.
                            // With no rules kept, it has a single empty slot, and the per-organism
                            // loop below does nothing.
                            Array.Resize(ref icoCriteriaUse, ruleCount + 1);
                        }

                        // A nosocomial listing does all its record work in
                        // NosocomialListing.FilterRecordset on the open reader and returns. The
                        // episode interval is passed when enabled; otherwise uint.MaxValue is
                        // passed.
                        if (Globals.Analysis.Study == AnalysisStudyTypes.NosocomialListing)
                        {
                            if (Globals.s_analysisOptions.EpisodeIntervalUse)
                            {
                                NosocomialListing.FilterRecordset(dbConnection, sourceOfOrganismData, recordSet2, nosoOrgGroupFileIsValid, (uint)Globals.s_analysisOptions.EpisodeIntervalPrevious);
                                return;
                            }

                            NosocomialListing.FilterRecordset(dbConnection, sourceOfOrganismData, recordSet2, nosoOrgGroupFileIsValid, uint.MaxValue);
                            return;
                        }

                        // True only while the first record is processed; it is cleared at the
                        // bottom of the loop. It is passed to
                        // TabulatePreviousOrganismOrSummaryValue, so that call can tell the first
                        // break apart from later ones.
                        alwaysTrueForInfectionEpisodes = true;
                        bool hasMicrobiologicalRules = CALNEVIO_Main.AnalysisRequiresAntibioticInterpretations();
                        // One transaction covers all inserts made by the routines called in the
                        // loop. It is committed and reopened in batches, then committed in the
                        // finally block even on early return or cancellation.
                        SQLiteTransaction sharedSqlTrans = dbConnection.BeginTransaction();
                        try
                        {
                            // A single Organism object is reused. Initialize clears it before each
                            // record, so no fields carry over from the previous organism.
                            var org = new Organism();
                            while (recordSet2.Read())
                            {
                                // Survey of organism and antibiogram code data
                                org.Initialize();
                                // The organism code is matched against the full organism table,
                                // and its type number and name are looked up and written back.
                                // Breakpoints, panels and expert rules below use the completed
                                // object.
                                org.Code = GetDataFieldText(s_labFieldsFieldNumber.Organism, recordSet2);
                                CodeLookup.MatchOrganism(ref org, Globals.s_allOrganismsTable);
                                int orgid = org.TypeValue;
                                var orgname = org.TypeString;
                                CodeLookup.GetOrganismType(ref orgid, ref orgname);
                                org.TypeValue = orgid;
                                org.TypeString = orgname;
                                if (nosoOrgGroupFileIsValid)
                                {
                                    // The group code comes from the column added by the group-file
                                    // query. Change detection uses it instead of the raw code
                                    // whenever the group file is valid.
                                    org.DynamicGroupCode = recordSet2["DynamicGroupCode"].NullSafeString();
                                }
                                patientNumber = GetDataFieldText(s_labFieldsFieldNumber.PatientNumber, recordSet2);
                                // The up to three summary-row values are read for every record,
                                // including records later rejected by the criteria. This keeps
                                // group breaks in step with the sort order.
                                if (summaryTableHasTestDate)
                                {
                                    // column sort variables
                                    summaryRowValue1 = GetAnalysisSummaryValue(recordSet2, summaryRowString1, summaryRowName1, summaryRowTimeInterval1);
                                    if (!string.IsNullOrEmpty(summaryRowString2))
                                    {
                                        summaryRowValue2 = GetAnalysisSummaryValue(recordSet2, summaryRowString2, summaryRowName2, summaryRowTimeInterval2);
                                    }

                                    // panel sort variable
                                    if (!string.IsNullOrEmpty(summaryRowString3))
                                    {
                                        summaryRowValue3 = GetAnalysisSummaryValue(recordSet2, summaryRowString3, summaryRowName3, summaryRowTimeInterval3);
                                    }
                                    else if (Globals.s_glassExportRunning && s_labFieldsFieldNumber.LocationType > 0)
                                    {
                                        // For a GLASS export without a row-3 variable, row 3
                                        // becomes the community code when the record's lower-cased
                                        // location type is in s_outpatientLocationTypes, and empty
                                        // otherwise. This mirrors the CASE rank used in the sort.
                                        var locationType = recordSet2[s_labFieldsFieldNumber.LocationType].NullSafeString().ToLowerInvariant();
                                        if (s_outpatientLocationTypes.Contains(locationType))
                                        {
                                            summaryRowValue3 = TorroTec.GLASS.Library.StratifierCodes.Origin.Community;
                                        }
                                        else
                                        {
                                            summaryRowValue3 = string.Empty;
                                        }
                                    }

                                    switch (Globals.Analysis.Study)
                                    {
                                        case AnalysisStudyTypes.RIS:
                                        case AnalysisStudyTypes.SusceptibilitySummary:
                                            {
                                                // As in the sort branch, && binds tighter than ||.
                                                // An organism change counts for RIS, or for
                                                // ungrouped susceptibility summaries, and only
                                                // without a group file. A valid group file compares
                                                // dynamic group codes instead.
                                                bool organismChanged = (Globals.Analysis.Study == AnalysisStudyTypes.RIS || Globals.Analysis.Study == AnalysisStudyTypes.SusceptibilitySummary && !s_groupOrganisms) && !nosoOrgGroupFileIsValid && (org.Code ?? "") != (pfGroupOrgCode ?? "");
                                                bool organismGroupChanged = nosoOrgGroupFileIsValid && (org.DynamicGroupCode ?? "") != (pfGroupOrgCode ?? "");
                                                // Summary values are compared after SmartLowerCase
                                                // on both sides, so values that differ only in case
                                                // do not start a new group.
                                                if (organismChanged || organismGroupChanged || (modDatabaseTools.SmartLowerCase(summaryRowValue1) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryRowValue1) ?? "") || (modDatabaseTools.SmartLowerCase(summaryRowValue2) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryRowValue2) ?? "") || (modDatabaseTools.SmartLowerCase(summaryRowValue3) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryRowValue3) ?? ""))
                                                {
                                                    // A break flushes the group that just ended before
                                                    // the current record is counted. The current values
                                                    // are passed alongside the previous values and sort
                                                    // fields, so the routine can report the old group
                                                    // and reset its own state.
                                                    TabulatePreviousOrganismOrSummaryValue(dbConnection, summaryTableHasTestDate, testDate, ref previousTestDate, summaryRowValue1, summaryRowValue2, summaryRowValue3, alwaysTrueForInfectionEpisodes, ref newPhenotypeStartDateOnePerPatient, pfGroupOrgCode, ref previousLaboratory, ref previousPatientNumber, ref previousPhenotype,
                                                        previousSummaryRowValue1, previousSummaryRowValue2, previousSummaryRowValue3,
                                                        summaryRowString1, summaryRowString2, summaryRowString3);
                                                }

                                                break;
                                            }

                                        case AnalysisStudyTypes.IsolateListing:
                                        case AnalysisStudyTypes.IsolateListingSummary:
                                        case AnalysisStudyTypes.ClusterAlerts:
                                            {
                                                // Listings and cluster alerts break only on
                                                // summary-row changes, not on organism changes. The
                                                // organism is not part of their sort order.
                                                if ((modDatabaseTools.SmartLowerCase(summaryRowValue1) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryRowValue1) ?? "") || (modDatabaseTools.SmartLowerCase(summaryRowValue2) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryRowValue2) ?? "") || (modDatabaseTools.SmartLowerCase(summaryRowValue3) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryRowValue3) ?? ""))
                                                {
                                                    TabulatePreviousOrganismOrSummaryValue(dbConnection, summaryTableHasTestDate, testDate, ref previousTestDate, summaryRowValue1, summaryRowValue2, summaryRowValue3, alwaysTrueForInfectionEpisodes, ref newPhenotypeStartDateOnePerPatient, pfGroupOrgCode, ref previousLaboratory, ref previousPatientNumber, ref previousPhenotype,
                                                        previousSummaryRowValue1, previousSummaryRowValue2, previousSummaryRowValue3,
                                                        summaryRowString1, summaryRowString2, summaryRowString3);
                                                }

                                                break;
                                            }

                                        default:
                                            {
                                                break;
                                            }
                                    }
                                }
                                else
                                {
                                    // Without summary rows, only a change of organism (or of
                                    // dynamic group, with a valid group file) flushes the previous
                                    // group.
                                    if (!nosoOrgGroupFileIsValid && (org.Code ?? "") != (pfGroupOrgCode ?? "") || nosoOrgGroupFileIsValid && (org.DynamicGroupCode ?? "") != (pfGroupOrgCode ?? ""))
                                    {
                                        TabulatePreviousOrganismOrSummaryValue(dbConnection, summaryTableHasTestDate, testDate, ref previousTestDate, summaryRowValue1, summaryRowValue2, summaryRowValue3, alwaysTrueForInfectionEpisodes, ref newPhenotypeStartDateOnePerPatient, pfGroupOrgCode, ref previousLaboratory, ref previousPatientNumber, ref previousPhenotype,
                                            previousSummaryRowValue1, previousSummaryRowValue2, previousSummaryRowValue3,
                                            summaryRowString1, summaryRowString2, summaryRowString3);
                                    }

                                    // Without summary rows, test date and column number are reset
                                    // for every record. A record without a specimen date or
                                    // summary column then gets the earliest date and column 0, not
                                    // values left from the previous record.
                                    testDate = DateTime.MinValue;
                                    summaryColumnStringNumeric = 0;
                                }

                                // Work below runs once per organism or group change. It sets up
                                // breakpoints, statistics, profiles and the expert-rule subset
                                // before the first record of that organism is filtered or
                                // processed.
                                if (!nosoOrgGroupFileIsValid && (org.Code ?? "") != (pfGroupOrgCode ?? "") || nosoOrgGroupFileIsValid && (org.DynamicGroupCode ?? "") != (pfGroupOrgCode ?? ""))
                                {
                                    if (hasMicrobiologicalRules)
                                    {
                                        // Breakpoints are reset and species-specific exceptions
                                        // applied only when the analysis needs interpretations.
                                        // Otherwise the current drug array keeps its previous
                                        // state.
                                        var breakpoints = modDatabaseTools.ResetCurrentDrugs(org, s_analysisLabDrugs, ref Globals.s_analysisCurrentLabDrugs, Globals.s_analysisOptions.UseDynamicBreakpoints, Globals.s_analysisOptions.AMR_EngineConfig);
                                        modDatabaseTools.ExceptionLoop(org, s_analysisLabDrugs, ref Globals.s_analysisCurrentLabDrugs, Globals.s_configFileSpeciesSpecificBreakpoints, ref Globals.s_analysisCurrentDrugAdditionalBreakpoints, Globals.s_analysisOptions.UseDynamicBreakpoints, Globals.s_analysisOptions.AMR_EngineConfig, breakpoints);
                                    }

                                    switch (Globals.Analysis.Study)
                                    {
                                        case AnalysisStudyTypes.RIS:
                                        case AnalysisStudyTypes.SusceptibilitySummary:
                                        case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                                        case AnalysisStudyTypes.MultiFileRisAndDistributions:
                                            {
                                                bool initializeStats = true;
                                                // The statistics are sized for the lab drugs plus
                                                // the additional breakpoints. Each entry is counted
                                                // by its array's upper bound.
                                                int statsDrugCount = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1);
                                                RisAnalysisRoutines.InitializeRisStats(ref initializeStats, ref statsDrugCount);
                                                var onePerPatientOption = Globals.s_analysisOptions.OnePerPatientOption;
                                                // Episode flags are initialized only for
                                                // one-per-patient modes handled inside this routine.
                                                // The FirstIsolate modes are handled by the copied
                                                // table, and no-one-per-patient needs none.
                                                if (onePerPatientOption != AnalysisOptions.OnePerPatientOptions.NoOnePerPatient && onePerPatientOption != AnalysisOptions.OnePerPatientOptions.FirstIsolate && onePerPatientOption != AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults)
                                                {
                                                    RisAnalysisRoutines.InitializeRisOnePerPatientFlags(true, Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1));
                                                }

                                                break;
                                            }

                                        case AnalysisStudyTypes.IsolateListing:
                                            {
                                                // For the first part of an isolate listing with
                                                // low-frequency alerts and a lookup file, the
                                                // organism's reference results are loaded by
                                                // DictRisLookup before any of its records are
                                                // processed.
                                                if (!m1_AnalyzingPartTwo && Globals.Analysis.LineListingIsolateAlerts && Globals.s_analysisAlerts.ShowLowFrequencyAlerts && s_bacTrackLookUpRisFile)
                                                {
                                                    BacTrackRoutines.DictRisLookup(org.Code, Globals.s_analysisCurrentLabDrugs);
                                                }

                                                break;
                                            }

                                        case AnalysisStudyTypes.BacTrack:
                                        case AnalysisStudyTypes.IsolateAlerts:
                                            {
                                                string biotype = "";
                                                // BacTrack and isolate-alert studies load the
                                                // organism's panel into
                                                // Globals.s_currentProfileNumber. The profile drug
                                                // counters are set up from it.
                                                modDatabaseTools.GetPanel(ref Globals.s_currentProfileNumber, ref org, ref biotype);
                                                ResistanceProfileRoutines.Setup(ref m1_ProfileDrugsTotalCurrent, ref m1_ProfileDrugsPrimaryCurrent);
                                                if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateAlerts && Globals.s_analysisAlerts.ShowLowFrequencyAlerts || s_quickAnalysisSpecialReports)
                                                {
                                                    if (s_bacTrackLookUpRisFile)
                                                    {
                                                        BacTrackRoutines.DictRisLookup(org.Code, Globals.s_analysisCurrentLabDrugs);
                                                    }
                                                }

                                                break;
                                            }

                                        case AnalysisStudyTypes.ClusterAlerts:
                                            {
                                                if (m1_ClusterAlertsNeedsProfiles)
                                                {
                                                    // Cluster alerts load the panel only while the
                                                    // current profile number is at most 20. Profile
                                                    // setup runs whenever profiles are needed.
                                                    if (Globals.s_currentProfileNumber <= 20)
                                                    {
                                                        string biotype2 = "";
                                                        modDatabaseTools.GetPanel(ref Globals.s_currentProfileNumber, ref org, ref biotype2);
                                                    }

                                                    ResistanceProfileRoutines.Setup(ref m1_ProfileDrugsTotalCurrent, ref m1_ProfileDrugsPrimaryCurrent);
                                                }

                                                break;
                                            }
                                    }

                                    if (s_analysisNeedsExpertAlerts)
                                    {
                                        // expert analysis
                                        analysisCriteriaUse = new ExpertRule[Information.UBound(icoCriteriaUse, 1) + 1];
                                        ruleCount = 0;
                                        var loopTo5 = Information.UBound(icoCriteriaUse, 1);
                                        for (i = 1; i <= loopTo5; i++)
                                        {
                                            orgCriteriaMet = ExpertRules.CheckExpertRuleOrganism(icoCriteriaUse[i], org);

                                            // Look for criteria variable in record set returned
                                            for (int j = 1, loopTo6 = icoCriteriaUse[i].Criteria.Count() - 1; j <= loopTo6; j++)
                                            {
                                                var loopTo7 = recordSet2.FieldCount - 1;
                                                for (dataFieldIndex = 0; dataFieldIndex <= loopTo7; dataFieldIndex++)
                                                {
                                                    if ((Globals.s_labDataFields[icoCriteriaUse[i].Criteria[j].VariableFieldNumber].dbName ?? "") == (recordSet2.GetName(dataFieldIndex) ?? ""))
                                                    {
                                                        icoCriteriaUse[i].Criteria[j].CriteriaFoundInFile = true;
                                                        break;
                                                    }
                                                }
                                            }

                                            // A rule whose organism part matches is kept when it
                                            // has no criteria beyond its first entry, or when
                                            // every later criterion's field is present in the
                                            // reader. Otherwise it is skipped, so a rule is never
                                            // evaluated against a missing field.
                                            if (orgCriteriaMet)
                                            {
                                                // Only do more evaluation on criteria if there are more criteria
                                                if (icoCriteriaUse[i].Criteria.Count() != 1)
                                                {
                                                    // if all fields that we need are present then we can continue
                                                    if (!icoCriteriaUse[i].Criteria.Skip(1).All(c => c.CriteriaFoundInFile))
                                                        continue;
                                                }

                                                // save rule for testing
                                                ruleCount++;
                                                analysisCriteriaUse[ruleCount] = icoCriteriaUse[i];
                                            }
                                        }

                                        // Trimmed like the alert list, so ProcessRecord and
                                        // TallyIsolateOnePerPatient see only the placeholder plus
                                        // the kept rules.
                                        Array.Resize(ref analysisCriteriaUse, ruleCount + 1);
                                    }
                                }

                                // Apply criteria to current record
                                proceedWithIsolateAnalysis = true;
                                // Antibiotic criteria are applied here only when criteria exist
                                // beyond index 0 and organisms are grouped or OR criteria are on.
                                // CheckAntibioticCriteria can clear proceedWithIsolateAnalysis
                                // through its ref parameter.
                                if (Information.UBound(Globals.s_drugCriteria, 1) != 0)
                                {
                                    if (s_groupOrganisms || Globals.Analysis.OrCriteria)
                                    {
                                        string frmName = "DATA ANALYSIS";
                                        CheckAntibioticCriteria(ref frmName, ref s_analysisLabDrugs, ref Globals.s_analysisCurrentLabDrugs, ref Globals.s_drugCriteria, ref Globals.Analysis.OrCriteria, ref proceedWithIsolateAnalysis, false, ref mustHaveThis, recordSet2);
                                    }
                                }

                                switch (Globals.s_analysisOptions.OnePerPatientOption)
                                {
                                    case AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults:
                                    case AnalysisOptions.OnePerPatientOptions.EARSNetRules:
                                        {
                                            // These two modes reject an isolate that has no result
                                            // at all. The isolate is kept if any lab drug column
                                            // is non-empty; otherwise, if the beta-lactamase or
                                            // ESBL field exists and has a non-blank value.
                                            if (proceedWithIsolateAnalysis)
                                            {
                                                havePhenoTypeResults = false;
                                                for (int drugIndex = 1, loopTo8 = Globals.s_labDrugs.Count() - 1; drugIndex <= loopTo8; drugIndex++)
                                                {
                                                    var drugColumn = Globals.s_labDrugs[drugIndex].DrugCodeComplete;
                                                    if (!string.IsNullOrEmpty(recordSet2[drugColumn].NullSafeString()))
                                                    {
                                                        havePhenoTypeResults = true;
                                                        break;
                                                    }
                                                }

                                                if (!havePhenoTypeResults)
                                                {
                                                    // check beta lactamase and esbl
                                                    if (s_labFieldsFieldNumber.BetaLactamase > 0 && !string.IsNullOrEmpty(Conversions.ToString(recordSet2[CommonFields.Microbiology.BetaLactamase].NullSafeString().Trim())))
                                                    {
                                                        havePhenoTypeResults = true;
                                                    }

                                                    if (!havePhenoTypeResults && s_labFieldsFieldNumber.ESBL > 0 && !string.IsNullOrEmpty(recordSet2[CommonFields.Microbiology.ESBL].NullSafeString().Trim()))
                                                    {
                                                        havePhenoTypeResults = true;
                                                    }
                                                }

                                                if (!havePhenoTypeResults)
                                                {
                                                    proceedWithIsolateAnalysis = false;
                                                }
                                            }

                                            break;
                                        }
                                }

                                // Get test date for onePerPatient section and test species change
                                if (proceedWithIsolateAnalysis)
                                {
                                    // From here the record has passed all filters. Country,
                                    // laboratory and specimen type come from the record, and
                                    // countryCode now holds the record's country.
                                    countryCode = GetDataFieldText(s_labFieldsFieldNumber.Country, recordSet2);
                                    laboratory = GetDataFieldText(s_labFieldsFieldNumber.Laboratory, recordSet2);
                                    lab = countryCode + laboratory;
                                    mil = GetDataFieldText(s_labFieldsFieldNumber.SpecimenTypeNumber, recordSet2);
                                    if (s_labFieldsFieldNumber.SpecimenDate > 0)
                                    {
                                        // The specimen date comes from its lab field when that
                                        // field is configured. Otherwise testDate is not changed
                                        // here.
                                        testDate = recordSet2[m1_AnalysisLabDataFields[s_labFieldsFieldNumber.SpecimenDate].dbName].NullSafeDate();
                                    }

                                    // A phenotype is built only when duplicates are judged by time
                                    // interval or phenotype and phenotype definitions are on.
                                    // Otherwise thePhenotype keeps its earlier value.
                                    if (Globals.s_analysisOptions.AnalysisDuplicateUnit == AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype && Globals.s_analysisOptions.PhenotypeDefinitionUse)
                                    {
                                        GetAllAntibioticResults(recordSet2, Globals.s_analysisOptions.UseExpertInterpretations, org);
                                        thePhenotype = MakeResistancePhenotype(recordSet2);
                                    }

                                    if (summaryColumnFieldAdded)
                                    {
                                        // Numerical or column name implied depending on sort type (e.g., year) and user selection (e.g., summarize by age group)
                                        if ((s_summaryColumnFieldType ?? "") == (FieldTypes.Date_ ?? ""))
                                        {
                                            // Used for specimen date and other date fields
                                            Dt = recordSet2[m1_AnalysisSummaryColumnVariable].NullSafeDate();
                                            // Date columns number intervals from s_lowestDate. A
                                            // missing column date, or no standardized first date,
                                            // places the record in column 0.
                                            if (s_lowestDate != DateTime.MinValue && Dt != DateTime.MinValue)
                                            {
                                                switch (m1_AnalysisSummaryColumnTimeInterval ?? "")
                                                {
                                                    case "d":
                                                    case "w":
                                                    case "q":
                                                    case "m":
                                                    case "yyyy":
                                                        {
                                                            // The column is the interval count from s_lowestDate
                                                            // plus one. For example, with "m", a first date on
                                                            // the first of January and a record in March of that
                                                            // year, DateDiff gives 2, so the record goes to
                                                            // column 3.
                                                            summaryColumnStringNumeric = (int)(DateAndTime.DateDiff(m1_AnalysisSummaryColumnTimeInterval, s_lowestDate, Dt, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1L);
                                                            break;
                                                        }

                                                    default:
                                                        {
                                                            summaryColumnStringNumeric = (int)(DateAndTime.DateDiff(DateInterval.Year, s_lowestDate, Dt, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1L);
                                                            break;
                                                        }
                                                }

                                                // Dates before s_lowestDate drop to column 0 and
                                                // dates past the range go to the last column. The
                                                // index therefore stays within the 201-entry column
                                                // arrays.
                                                if (summaryColumnStringNumeric < 0)
                                                {
                                                    summaryColumnStringNumeric = 0;
                                                }

                                                if (summaryColumnStringNumeric > summaryColumnCount)
                                                {
                                                    summaryColumnStringNumeric = summaryColumnCount;
                                                }
                                            }
                                            else
                                            {
                                                summaryColumnStringNumeric = 0;
                                            }
                                        }
                                        else if ((summaryColumnName ?? "") == (CommonFields.Origin.Age ?? ""))
                                        {
                                            // Ages are mapped to an age-group label and then to
                                            // its key in the fixed age collection. Column 0 holds
                                            // the Unknown group.
                                            summaryColumnString = CalculateAgeGroup(recordSet2[m1_AnalysisSummaryColumnVariable].NullSafeString());
                                            summaryColumnStringNumeric = GetTextColumnIndex(s_columnCollection, summaryColumnString);
                                        }
                                        else
                                        {
                                            // Used for vars like patient gender, country, and lab
                                            string columnValue = recordSet2[m1_AnalysisSummaryColumnVariable].NullSafeString();
                                            // A text value found among the distinct headings gets
                                            // its column number. A non-empty value not found, such
                                            // as one beyond the first 200, goes to column 200.
                                            // Blank values go to column 0.
                                            summaryColumnStringNumeric = GetTextColumnIndex(s_columnCollection, columnValue);
                                            if (summaryColumnStringNumeric == 0 && !string.IsNullOrEmpty(columnValue))
                                            {
                                                // This is a new column value
                                                summaryColumnStringNumeric = 200;
                                            }
                                        }
                                    }

                                    // CheckIfNewPatient is given the current and previous
                                    // laboratory and patient number. Its result drives patient
                                    // counts and one-per-patient tallies below.
                                    isNewPatient = CheckIfNewPatient(countryCode, lab, patientNumber, previousLaboratory, previousPatientNumber);
                                    // Without one-per-patient rules, every passing record is
                                    // processed. For ResistanceProfiles and BacTrack the record
                                    // and iteration counters are not advanced here.
                                    if (Globals.s_analysisOptions.OnePerPatientOption == AnalysisOptions.OnePerPatientOptions.NoOnePerPatient)
                                    {
                                        if (Globals.Analysis.Study != AnalysisStudyTypes.ResistanceProfiles && Globals.Analysis.Study != AnalysisStudyTypes.BacTrack)
                                        {
                                            s_thisOrganismRecordCount += 1L;
                                            s_iterationCountOrgSelection += 1L;
                                        }

                                        ProcessRecord(dbConnection, recordSet2, ref analysisCriteriaUse, org, hasMicrobiologicalRules, isNewPatient);
                                    }
                                    else
                                    {
                                        // In one-per-patient modes, a new patient or a new summary
                                        // group always starts a new tally. The specimen type
                                        // parses to 0 when it is not numeric.
                                        if (isNewPatient || (modDatabaseTools.SmartLowerCase(summaryRowValue1) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryRowValue1) ?? "") || (modDatabaseTools.SmartLowerCase(summaryRowValue2) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryRowValue2) ?? "") || (modDatabaseTools.SmartLowerCase(summaryRowValue3) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryRowValue3) ?? ""))
                                        {
                                            int.TryParse(mil, out int specimenTypeNumber);
                                            TallyIsolateOnePerPatient(dbConnection, recordSet2, org, summaryColumnStringNumeric, analysisCriteriaUse, specimenTypeNumber, testDate, ref newPhenotypeStartDateOnePerPatient, ref newPhenotypeFlag, ref newPhenotypeNoChangeFlag, hasMicrobiologicalRules, isNewPatient);
                                        }
                                        else if (Globals.s_analysisOptions.AnalysisDuplicateUnit == AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype)
                                        {
                                            // For the same patient within the same group, a repeat
                                            // isolate starts a new episode when the interval test
                                            // or the phenotype test says so. The EARS-Net mode
                                            // uses the same-date rule in the else branch instead.
                                            if (Globals.s_analysisOptions.OnePerPatientOption != AnalysisOptions.OnePerPatientOptions.EARSNetRules)
                                            {
                                                intervalCriteriaMet = false;
                                                if (Globals.s_analysisOptions.EpisodeIntervalUse)
                                                {
                                                    if (Globals.s_analysisOptions.EpisodeIntervalPreviousUse)
                                                    {
                                                        // With the previous-isolate interval, both dates
                                                        // must be known and the day gap at least
                                                        // EpisodeIntervalPrevious. For example, with a
                                                        // 30-day interval, isolates on day 10 and day 45
                                                        // differ by 35, so the later one counts. Without it,
                                                        // the gap from the episode start is compared with
                                                        // EpisodeIntervalFirst.
                                                        if (testDate != DateTime.MinValue && previousTestDate != DateTime.MinValue && DateAndTime.DateDiff(DateInterval.Day, previousTestDate, testDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) >= Globals.s_analysisOptions.EpisodeIntervalPrevious)
                                                        {
                                                            intervalCriteriaMet = true;
                                                        }
                                                    }
                                                    else if (testDate != DateTime.MinValue && newPhenotypeStartDateOnePerPatient != DateTime.MinValue && DateAndTime.DateDiff(DateInterval.Day, newPhenotypeStartDateOnePerPatient, testDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) >= Globals.s_analysisOptions.EpisodeIntervalFirst)
                                                    {
                                                        intervalCriteriaMet = true;
                                                    }
                                                }

                                                if (Globals.s_analysisOptions.PhenotypeDefinitionUse)
                                                {
                                                    bool bDontUseFirstAntibioticInPhenotype = false;
                                                    bool bIsPartofDuplicate = false;
                                                    // ThisPhenotypeSame compares the previous and
                                                    // current phenotype through ref arguments. When
                                                    // phenotype definitions are off, phenotypeChanged is
                                                    // never set and stays false, so only the interval
                                                    // test can trigger a tally.
                                                    phenotypeChanged = !ThisPhenotypeSame(ref previousPhenotype, ref thePhenotype, ref bDontUseFirstAntibioticInPhenotype, ref bIsPartofDuplicate);
                                                }

                                                if (intervalCriteriaMet | phenotypeChanged)
                                                {
                                                    int.TryParse(mil, out int specimenTypeNumber);
                                                    TallyIsolateOnePerPatient(dbConnection, recordSet2, org, summaryColumnStringNumeric, analysisCriteriaUse, specimenTypeNumber, testDate, ref newPhenotypeStartDateOnePerPatient, ref newPhenotypeFlag, ref newPhenotypeNoChangeFlag, hasMicrobiologicalRules, isNewPatient);
                                                }
                                            }
                                            else if (testDate != DateTime.MinValue && testDate == newPhenotypeStartDateOnePerPatient)
                                            {
                                                // For the EARS-Net mode with a record on the
                                                // episode's start date, specimen-type values "12"
                                                // and "13" may each add one more record. Their flags
                                                // are set here so a second record of the same type
                                                // on that date is not counted.
                                                allowSpeciesPair = false;
                                                switch (mil ?? "")
                                                {
                                                    case "12":
                                                        {
                                                            if (!newPhenotypeFlag)
                                                            {
                                                                allowSpeciesPair = true;
                                                                newPhenotypeFlag = true;
                                                            }

                                                            break;
                                                        }

                                                    case "13":
                                                        {
                                                            if (!newPhenotypeNoChangeFlag)
                                                            {
                                                                allowSpeciesPair = true;
                                                                newPhenotypeNoChangeFlag = true;
                                                            }

                                                            break;
                                                        }
                                                }

                                                if (allowSpeciesPair)
                                                {
                                                    s_thisOrganismRecordCount += 1L;
                                                    s_iterationCountOrgSelection += 1L;
                                                    ProcessRecord(dbConnection, recordSet2, ref analysisCriteriaUse, org, hasMicrobiologicalRules, isNewPatient);
                                                }
                                            }
                                        }

                                        // Modes other than the FirstIsolate and EARS-Net options
                                        // also pass every record to ProcessRecord, including those
                                        // already tallied above. These records advance only the
                                        // record count, not the iteration count.
                                        if (!Globals.CancelAnalysis)
                                        {
                                            var onePerPatientOption = Globals.s_analysisOptions.OnePerPatientOption;
                                            if (onePerPatientOption != AnalysisOptions.OnePerPatientOptions.FirstIsolate && onePerPatientOption != AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults && onePerPatientOption != AnalysisOptions.OnePerPatientOptions.EARSNetRules)
                                            {
                                                s_thisOrganismRecordCount += 1L;
                                                ProcessRecord(dbConnection, recordSet2, ref analysisCriteriaUse, org, hasMicrobiologicalRules, isNewPatient);
                                            }
                                        }
                                    }

                                    // The patient count advances on a new patient or summary
                                    // group, except for ResistanceProfiles. The per-column patient
                                    // flags are cleared so the new patient can be counted once in
                                    // each column.
                                    if (isNewPatient || (modDatabaseTools.SmartLowerCase(summaryRowValue1) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryRowValue1) ?? "") || (modDatabaseTools.SmartLowerCase(summaryRowValue2) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryRowValue2) ?? "") || (modDatabaseTools.SmartLowerCase(summaryRowValue3) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryRowValue3) ?? ""))
                                    {
                                        if (Globals.Analysis.Study != AnalysisStudyTypes.ResistanceProfiles)
                                        {
                                            s_thisOrganismPatientCount += 1L;
                                        }

                                        if (s_analyzeFilesSeparately)
                                        {
                                            s_thisFileCountPatientSelection[m1_AnalysisFileNumber] = s_thisFileCountPatientSelection[m1_AnalysisFileNumber] + 1L;
                                        }

                                        s_patientColumnFlag = new bool[201];
                                    }

                                    // Column totals are kept here only without one-per-patient
                                    // rules. Every isolate adds to its column, and the patient
                                    // total rises only the first time this patient appears in that
                                    // column.
                                    if (Globals.s_analysisOptions.OnePerPatientOption == AnalysisOptions.OnePerPatientOptions.NoOnePerPatient)
                                    {
                                        Globals.s_numIsolatesByColumn[summaryColumnStringNumeric] = Globals.s_numIsolatesByColumn[summaryColumnStringNumeric] + 1;
                                        if (!s_patientColumnFlag[summaryColumnStringNumeric])
                                        {
                                            Globals.s_numPatientsByColumn[summaryColumnStringNumeric] = Globals.s_numPatientsByColumn[summaryColumnStringNumeric] + 1;
                                            s_patientColumnFlag[summaryColumnStringNumeric] = true;
                                        }
                                    }

                                    if (s_iterationCountOrgSelection > 0L)
                                    {
                                        // Progress is shown every 100 iterations below 1000, then
                                        // every 1000. For example, 300 and 2000 print, but 1500
                                        // does not.
                                        if (s_iterationCountOrgSelection < 1000L && s_iterationCountOrgSelection % 100L == 0L || s_iterationCountOrgSelection >= 1000L && s_iterationCountOrgSelection % 1000L == 0L)
                                        {
                                            PrintAnalysisRunningTotals(true, s_iterationCountOrgSelection);  // progress bar
                                        }
                                    }

                                    // The previous values are advanced only for records that
                                    // passed the filters. A rejected record never becomes the
                                    // basis for the next patient, date or phenotype comparison.
                                    previousSummaryRowValue1 = summaryRowValue1;
                                    previousSummaryRowValue2 = summaryRowValue2;
                                    previousSummaryRowValue3 = summaryRowValue3;
                                    previousLaboratory = lab;
                                    previousPatientNumber = patientNumber;
                                    previousTestDate = testDate;
                                    previousPhenotype = thePhenotype;
                                }

                                // The organism key for change detection is updated on every
                                // record, passed or not. It uses the dynamic group when a group
                                // file is valid.
                                if (nosoOrgGroupFileIsValid)
                                {
                                    pfGroupOrgCode = org.DynamicGroupCode;
                                }
                                else
                                {
                                    pfGroupOrgCode = org.Code;
                                }

                                // The shared transaction is committed and reopened when either
                                // counter reaches a multiple of MaximumInsertTransactionRows. This
                                // limits how many inserts are pending at once.
                                if (s_iterationCountOrgSelection > 0L && s_iterationCountOrgSelection % SQLite_Database.MaximumInsertTransactionRows == 0L || s_thisOrganismRecordCount > 0L && s_thisOrganismRecordCount % SQLite_Database.MaximumInsertTransactionRows == 0L)
                                {
                                    sharedSqlTrans.Commit();
                                    sharedSqlTrans.Dispose();
                                    sharedSqlTrans = dbConnection.BeginTransaction();
                                }

                                // Cancellation stops the read after the current record's
                                // bookkeeping. The return below then skips the final study totals.
                                if (Globals.CancelAnalysis)
                                {
                                    break;
                                }

                                // Cleared after the first record, so only the first pass through
                                // the loop sees it as true.
                                alwaysTrueForInfectionEpisodes = false;
                                // bottom of the loop
                            }

                            if (Globals.CancelAnalysis)
                            {
                                return;
                            }

                            // After the last record, the final group has not been flushed by a
                            // change. These calls write its results using the last previous values
                            // and organism key.
                            switch (Globals.Analysis.Study)
                            {
                                case AnalysisStudyTypes.RIS:
                                case AnalysisStudyTypes.SusceptibilitySummary:
                                case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                                case AnalysisStudyTypes.MultiFileRisAndDistributions:
                                    {
                                        var onePerPatientOption = Globals.s_analysisOptions.OnePerPatientOption;
                                        // Episode phenotypes are summarized only for
                                        // one-per-patient modes handled within the loop. The
                                        // FirstIsolate modes, EARS-Net and no-one-per-patient skip
                                        // it.
                                        if (onePerPatientOption != AnalysisOptions.OnePerPatientOptions.NoOnePerPatient && onePerPatientOption != AnalysisOptions.OnePerPatientOptions.FirstIsolate && onePerPatientOption != AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults && onePerPatientOption != AnalysisOptions.OnePerPatientOptions.EARSNetRules)
                                        {
                                            RisAnalysisRoutines.RisInSummarizeEpisodePhenotype();
                                        }

                                        if (Globals.Analysis.Study == AnalysisStudyTypes.SusceptibilitySummary || Globals.Analysis.Study == AnalysisStudyTypes.RIS)
                                        {
                                            // RIS output for the last organism and summary group
                                            // is written here only for single-file RIS and
                                            // susceptibility summaries. The multi-file types stop
                                            // after statistics.
                                            RisAnalysisRoutines.RisOut(dbConnection, pfGroupOrgCode, ref previousSummaryRowValue1, ref previousSummaryRowValue2, ref previousSummaryRowValue3);
                                        }

                                        break;
                                    }
                                case AnalysisStudyTypes.ResistanceProfiles:
                                    {
                                        // Resistance profiles write the totals of the last
                                        // organism or group.
                                        ResistanceProfileRoutines.ResistanceProfileOrgTotals(dbConnection, pfGroupOrgCode);
                                        break;
                                    }
                                case AnalysisStudyTypes.IsolateListing:
                                case AnalysisStudyTypes.IsolateListingSummary:
                                    {
                                        if (summaryTableHasTestDate)
                                        {
                                            // Listings with summary rows write the summary of the
                                            // last group. Without summary rows there is no group
                                            // to close.
                                            IsolateListingRoutines.VariableSumInfo(dbConnection, previousSummaryRowValue1, previousSummaryRowValue2, previousSummaryRowValue3);
                                        }

                                        break;
                                    }
                                case AnalysisStudyTypes.BacTrack:
                                    {
                                        // BacTrack stores the dictionary information collected for
                                        // the last organism or group.
                                        BacTrackRoutines.SaveBactrackDictionaryInfo(pfGroupOrgCode);
                                        break;
                                    }

                                case AnalysisStudyTypes.ClusterAlerts:
                                    {
                                        // Cluster alerts write a closing summary only when
                                        // profiles are not needed and summary rows are in use.
                                        if (!m1_ClusterAlertsNeedsProfiles)
                                        {
                                            if (summaryTableHasTestDate)
                                            {
                                                IsolateListingRoutines.VariableSumInfo(dbConnection, previousSummaryRowValue1, previousSummaryRowValue2, previousSummaryRowValue3);
                                            }
                                        }

                                        break;
                                    }
                            }

                            // Prints the final running totals after the study-specific output for
                            // the last group.
                            PrintAnalysisFinalTotals(true, s_iterationCountOrgSelection);
                        }
                        finally
                        {
                            // Runs on normal completion, on cancellation and on any exception from
                            // the loop. Inserts made since the last batch commit are committed
                            // either way, and the transaction is released.
                            sharedSqlTrans.Commit();
                            sharedSqlTrans.Dispose();
                        }
                    }
                }
            }
        }
    }
}
