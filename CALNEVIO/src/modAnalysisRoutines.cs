/*
 * Runs one analysis pass over the isolate table in the session SQLite database. It picks a sort
 * order, can first copy a de-duplicated subset into a second table, then reads the sorted rows
 * once and sends each record to tallying, profile, listing or alert routines. State passes between
 * rows through local "previous" values: organism or group, patient, laboratory, row values,
 * phenotype and baseline date. A tabulation call fires whenever the organism, group or row values
 * change, and a final call after the loop handles the last group. Column headings, per-column
 * counts and the selected expert rules are prepared before the loop and kept in shared static
 * fields that the downstream routines read. Inserts run inside a transaction that is committed in
 * batches and again on exit.
 */
using AMRIE.Library;
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using TorroTec.GLASS.Library;
using static CALNEVIO.CALNEVIO_Main;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        /// <summary>
        /// Takes no arguments; the Globals and the module's m1_ and s_ fields must already be set
        /// when it is called. Results go into those shared fields, into tables of the session
        /// database and through the tabulation routines it calls. It returns early with nothing
        /// tallied when the sorted query gives no rows or the analysis is cancelled.
        /// </summary>
        public static void AnalyzeTempFile()
        {

            int i;
            string surveillanceDrugCode;
            string groupCode;

            bool newPatientOnSort;
            bool firstRecord;
            // Specimen date of the last eligible isolate in the current patient run; the
            // previous-episode interval test counts days from this date.
            DateTime thisSpecimenBaseline = DateTime.MinValue;
            DateTime thisSpecDateCurPri = DateTime.MinValue;
            // Passed by reference to the tabulation and one-per-patient routines, which may move
            // it. The first-episode interval test and the EARSNet same-date test compare against
            // it.
            DateTime firstSpecimenDate = DateTime.MinValue;
            // Once set, further isolates of specimen type "12" (this flag) or "13" (the next one)
            // are not counted in the EARSNet branch. TallyIsolateOnePerPatient receives both flags
            // by reference.
            bool firstPrimaryIsolateFound = false;
            bool firstTherapyIsolateFound = false;
            // Holds the field name of the first row variable, not an organism code. It is the
            // organism field when the row variable is -1 or -2, else what
            // GetSummaryRowSortVariable returns. The first row value of each record is read from
            // this field.
            string organismCodeCurR = string.Empty;
            // Organism code of the previous record, or its group code when a group file is used;
            // compared with each new record to detect an organism or group change.
            string curOrg = string.Empty;
            // True when each isolate must be placed in a summary column; set before the main loop
            // from the study type.
            bool summaryOutputFlag = false;
            bool processThisIsolate = false;
            string currentResistancePhenotype = string.Empty;
            string prevResPheno = string.Empty;
            string countryCodeCur;
            string thisLaboratory;
            string patientNumberCur = string.Empty;
            string labFacilityCodeCur = string.Empty;
            string prevPatientNumber = string.Empty;
            string prevLabNumber = string.Empty;
            string itemFieldValue = string.Empty;
            string itemFieldValue2 = string.Empty;
            string itemFieldValue3 = string.Empty;
            string prevSummaryValue1 = string.Empty;
            string prevSummaryValue2 = string.Empty;
            string prevSummaryValue3 = string.Empty;
            string tempStrLngP = string.Empty;
            string tempStrLngR = string.Empty;
            string categoryCode = string.Empty;
            string sortExpression;
            string summaryValue1FieldType = string.Empty;
            string sortFieldValue1 = string.Empty;
            string rowTimeInterval1 = string.Empty;
            string summaryValue2FieldType = string.Empty;
            string sortFieldName2 = string.Empty;
            string sortFieldValue2 = string.Empty;
            string rowTimeInterval2 = string.Empty;
            string summaryValue3FieldType = string.Empty;
            string sortFieldName3 = string.Empty;
            string sortFieldValue3 = string.Empty;
            string rowTimeInterval3 = string.Empty;
            bool[] drugCriteriaCheck = Array.Empty<bool>();
            int summaryColumnCount = 0;
            int summaryColumnIndexNum = 0;
            // Alert rules chosen by priority and category for the whole run, 1-based with slot 0
            // left empty.
            ExpertRule[] analysisExpertRules = Array.Empty<ExpertRule>();
            // The subset of those rules that match the current organism and whose criteria fields
            // exist. It is rebuilt on every organism change and handed to ProcessRecord and
            // TallyIsolateOnePerPatient.
            ExpertRule[] analysisExpertRules_ThisOrg = Array.Empty<ExpertRule>();
            int analysisExpertRulesCount = 0;
            DataFieldOtherInfo[] analysisLabDataFieldsOtherInfo = Array.Empty<DataFieldOtherInfo>();
            // True only when an organism group file is named and exists on disk. It switches the
            // query to a LEFT JOIN on OrgGroups and makes the group code, not the organism code,
            // the unit whose change triggers tabulation and drug setup.
            bool summaryRowLimits = (!string.IsNullOrWhiteSpace(Globals.s_analysisOptions.OrganismGroupFile)) && System.IO.File.Exists(Globals.s_analysisOptions.OrganismGroupFile);

            // A new VB Collection on every call, mapping a column heading (the key) to its column
            // number (the item) for the summary columns built below. Its keys are compared without
            // regard to case.
            s_columnCollection = new Microsoft.VisualBasic.Collection();

            string dataRecordsetName = "STUDYDAT";
            // The table name is worked out from "STUDYDAT" and the file and organism iteration
            // counters, all passed by reference. Rows are read from the returned table or from its
            // de-duplicated copy.
            string outputRecordsetName = AdjustOutputRecordsetName(ref dataRecordsetName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
            int outputLabDataFieldCount = 0, outputProfileDrugs = 0;
            string outputProfileDrugCodes = "";
            // Both equal DateTime.MinValue; they only receive what DefineOutputDataFields writes
            // back.
            DateTime outputProfileDrugTestDate = DateTime.Parse("0001-01-01");
            DateTime outputProfileDrugStartDate = DateTime.Parse("0001-01-01");
            // Defines the output fields for the chosen table and fills the shared field, heading
            // and profile-drug arrays passed by reference.
            modReports.DefineOutputDataFields(ref outputRecordsetName, ref m1_AnalysisLabDataFields, ref m_MainTempFileFields, ref analysisLabDataFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref outputLabDataFieldCount, ref m1_ProfileDrugsTotalCurrent, ref outputProfileDrugs, ref outputProfileDrugCodes, ref outputProfileDrugTestDate, ref outputProfileDrugStartDate, true);

            // Marks each analysis field as present when its 1-based index is no higher than the
            // upper bound of m_MainTempFileFields. For example, with an upper bound of 30, indexes
            // 1 to 30 become true and higher ones false.
            int upper = Microsoft.VisualBasic.Information.UBound((System.Array)m1_AnalysisLabDataFieldsOtherInfo, 1);
            for (i = 1; i <= upper; i++)
                m1_AnalysisLabDataFieldsOtherInfo[i].FieldFoundInFile = i <= Microsoft.VisualBasic.Information.UBound((System.Array)m_MainTempFileFields, 1);

            // Same rule for drugs: only the first s_numAnalysisAntibiotics current drugs are
            // flagged as found in the file.
            int m = Microsoft.VisualBasic.Information.UBound((System.Array)Globals.s_analysisCurrentLabDrugs, 1);
            for (i = 1; i <= m; i++)
                Globals.s_analysisCurrentLabDrugs[i].DrugFoundInFile = i <= s_numAnalysisAntibiotics;

            // Every selection criterion is flagged as present, so none is dropped for a missing
            // field.
            int até1 = Microsoft.VisualBasic.Information.UBound((System.Array)Globals.s_criteria, 1);
            for (i = 1; i <= até1; i++)
                Globals.s_criteria[i].CriteriaFoundInFile = true;

            s_dataFileFormat = DataFileFormats.dBASE;
            // Country code captured once on entry. The CHL sort branch and the de-duplication pass
            // use this value, while the main loop reads the country from each record.
            string countryCode_onEntry = Globals.Laboratory.CountryCode;
            bool summary = false;
            // Decides whether records are grouped by summary row variables. RIS is grouped only
            // when a first row variable is set. IsolateListing and the space-time or temporal
            // cluster methods are grouped only on the second part of the analysis. Listing
            // summaries, susceptibility summaries and the CUSUM and moving-average cluster methods
            // are always grouped; all other studies stay ungrouped.
            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.RIS:
                    if (m1_AnalysisSummaryRowVariable1 > 0)
                        summary = true;
                    break;
                case AnalysisStudyTypes.IsolateListing:
                    if (m1_AnalyzingPartTwo)
                        summary = true;
                    break;
                case AnalysisStudyTypes.IsolateListingSummary:
                    summary = true;
                    break;
                case AnalysisStudyTypes.SusceptibilitySummary:
                    summary = true;
                    break;
                case AnalysisStudyTypes.ClusterAlerts:
                    switch (m1_AnalysisClusterAlgorithm)
                    {
                        case ClusterAnalysisMethod.SpaceTimePermutation:
                        case ClusterAnalysisMethod.SpaceTimePoisson:
                        case ClusterAnalysisMethod.TemporalPoisson:
                        case ClusterAnalysisMethod.SpaceTimeUniform:
                        case ClusterAnalysisMethod.TemporalUniform:
                        case ClusterAnalysisMethod.TemporalMultinomial:
                        case ClusterAnalysisMethod.SpaceTimeMultinomial:
                            if (m1_AnalyzingPartTwo)
                                summary = true;
                            break;
                        case ClusterAnalysisMethod.CusumMild:
                        case ClusterAnalysisMethod.CusumMedium:
                        case ClusterAnalysisMethod.CusumUltra:
                        case ClusterAnalysisMethod.MovingAverage:
                        case ClusterAnalysisMethod.ExponentialWeightedMovingAverage:
                            summary = true;

                            break;
                    }

                    break;
            }

            int selectForInt;
            if (summary)
            {
                selectForInt = m1_AnalysisSummaryRowVariable1;

                // Both -1 and -2 make the organism field itself the first row variable, with a
                // text type and the organism field as its sort term.
                if (selectForInt == -1 || selectForInt == -2)
                {
                    organismCodeCurR = CommonFields.Microbiology.Organism;
                    summaryValue1FieldType = FieldTypes.Text;
                    sortFieldValue1 = organismCodeCurR;
                }
                else
                {
                    // Otherwise the helper returns the field to read. Through the ref arguments it
                    // also gives that field's type and the term to use in ORDER BY.
                    organismCodeCurR = GetSummaryRowSortVariable(m1_AnalysisSummaryRowVariable1, m1_AnalysisSummaryRowTimeInterval1, ref summaryValue1FieldType, ref sortFieldValue1);
                }

                // Second and third row variables are optional. When absent, their field names stay
                // empty, which later turns off reading those values for each record.
                rowTimeInterval1 = m1_AnalysisSummaryRowTimeInterval1;
                if (m1_AnalysisSummaryRowVariable2 > 0)
                {
                    i = m1_AnalysisSummaryRowVariable2;
                    rowTimeInterval2 = m1_AnalysisSummaryRowTimeInterval2;
                    sortFieldName2 = GetSummaryRowSortVariable(m1_AnalysisSummaryRowVariable2, m1_AnalysisSummaryRowTimeInterval2, ref summaryValue2FieldType, ref sortFieldValue2);
                }

                if (m1_AnalysisSummaryRowVariable3 > 0)
                {
                    i = m1_AnalysisSummaryRowVariable3;
                    rowTimeInterval3 = m1_AnalysisSummaryRowTimeInterval3;
                    sortFieldName3 = GetSummaryRowSortVariable(m1_AnalysisSummaryRowVariable3, m1_AnalysisSummaryRowTimeInterval3, ref summaryValue3FieldType, ref sortFieldValue3);
                }
            }

            string[] sortFields;
            // The base sort keeps each organism's records together, then each patient's, so a
            // duplicate test only needs to compare a record with the one before it. For entry
            // country "CHL", specimen date sorts before laboratory; otherwise laboratory sorts
            // first.
            switch (countryCode_onEntry ?? "")
            {
                case "CHL":
                    sortFields = new[] { TorroTec.CommonFields.Microbiology.Organism, TorroTec.CommonFields.Origin.PatientID, TorroTec.CommonFields.Specimen.SpecimenDate, TorroTec.CommonFields.Hidden.Laboratory, CommonFields.Specimen.SpecimenNumber };
                    break;
                default:
                    // Nosocomial listings add admission date after specimen date. With a group
                    // file, the first key is the group code, or the organism code for organisms
                    // without a group, using the table aliases of the joined query built below.
                    if(Globals.Analysis.Study == AnalysisStudyTypes.NosocomialListing)
                    {
                        if (summaryRowLimits)
                        {
                            sortFields = new[] { "COALESCE(groups.[DynamicGroupCode], s.[ORGANISM])", TorroTec.CommonFields.Origin.PatientID, TorroTec.CommonFields.Hidden.Laboratory, TorroTec.CommonFields.Specimen.SpecimenDate, TorroTec.CommonFields.Location.DateOfAdmission, TorroTec.CommonFields.Specimen.SpecimenNumber };
                        }
                        else
                        {
                            sortFields = new[] { TorroTec.CommonFields.Microbiology.Organism, TorroTec.CommonFields.Origin.PatientID, TorroTec.CommonFields.Hidden.Laboratory, TorroTec.CommonFields.Specimen.SpecimenDate, TorroTec.CommonFields.Location.DateOfAdmission, TorroTec.CommonFields.Specimen.SpecimenNumber };
                        }
                    }
                    else if (summaryRowLimits)
                    {
                        sortFields = new[] { "COALESCE(groups.[DynamicGroupCode], s.[ORGANISM])", TorroTec.CommonFields.Origin.PatientID, TorroTec.CommonFields.Hidden.Laboratory, TorroTec.CommonFields.Specimen.SpecimenDate, TorroTec.CommonFields.Specimen.SpecimenNumber };
                    }
                    else
                    {
                        sortFields = new[] { TorroTec.CommonFields.Microbiology.Organism, TorroTec.CommonFields.Origin.PatientID, TorroTec.CommonFields.Hidden.Laboratory, TorroTec.CommonFields.Specimen.SpecimenDate, TorroTec.CommonFields.Specimen.SpecimenNumber };
                    }
                    break;
            }

            // MakeSortExpression turns the field list into the ORDER BY text; summary runs may
            // rebuild it below.
            sortExpression = MakeSortExpression(sortFields);

            // Every read and write of this pass goes through this one connection to the session
            // database file, which is closed when the using block ends.
            using (SQLiteConnection conn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(string.Concat(Globals.TemporaryFilesPath, Globals.TempFileCalnevioSessionSQLite), false)))
            {
                conn.Open();

                string sqlOutputTable;
                string outputRecordsetNameNoDupes = string.Empty;
                if (summary)
                {
                    // The sort is rebuilt only when grouping goes beyond organism alone: the first
                    // row field is not the organism field, or a second or third row field exists.
                    if (organismCodeCurR != CommonFields.Microbiology.Organism || !string.IsNullOrEmpty(sortFieldName2) || !string.IsNullOrEmpty(sortFieldName3))
                    {
                        switch (Globals.Analysis.Study)
                        {
                            case AnalysisStudyTypes.RIS:
                            case AnalysisStudyTypes.SusceptibilitySummary:
                                // Three orders for susceptibility studies. Without organism
                                // grouping, organism leads and the row values follow. With
                                // grouping for RIS, or for SusceptibilitySummary when the user did
                                // not group organisms, the row values lead and organism follows.
                                // Otherwise the first row value is left out and the second and
                                // third lead.
                                if (!s_groupOrganisms && !s_groupOrganismCodeIteration)
                                {
                                    sortFields = new[] { TorroTec.CommonFields.Microbiology.Organism, sortFieldValue1, sortFieldValue2, sortFieldValue3, TorroTec.CommonFields.Origin.PatientID, TorroTec.CommonFields.Hidden.Laboratory, CommonFields.Specimen.SpecimenDate, TorroTec.CommonFields.Specimen.SpecimenNumber };
                                }
                                else if(Globals.Analysis.Study == AnalysisStudyTypes.RIS || (Globals.Analysis.Study == AnalysisStudyTypes.SusceptibilitySummary && !Globals.Analysis.GroupOrganismsUser))
                                {
                                    sortFields = new[] { sortFieldValue1, sortFieldValue2, sortFieldValue3, TorroTec.CommonFields.Microbiology.Organism, TorroTec.CommonFields.Origin.PatientID, TorroTec.CommonFields.Hidden.Laboratory, CommonFields.Specimen.SpecimenDate, TorroTec.CommonFields.Specimen.SpecimenNumber };
                                }
                                else
                                {
                                    sortFields = new[] { sortFieldValue2, sortFieldValue3, TorroTec.CommonFields.Microbiology.Organism, TorroTec.CommonFields.Origin.PatientID, TorroTec.CommonFields.Hidden.Laboratory, CommonFields.Specimen.SpecimenDate, TorroTec.CommonFields.Specimen.SpecimenNumber };
                                }
                                // For GLASS exports with no third row variable and a location-type
                                // field, the third row variable's term in the chosen array is replaced by a
                                // rank. Lowercased ward types out, com, eme, nur and o rank 1 and
                                // all others, null included, rank 2, so each set sorts together.
                                if (Globals.s_glassExportRunning && string.IsNullOrEmpty(sortFieldName3) && s_labFieldsFieldNumber.LocationType > 0)
                                {
                                    sortFields[Array.IndexOf(sortFields, sortFieldValue3)] = $"(CASE LOWER(COALESCE([{CommonFields.Location.WardType}], '')) WHEN 'out' THEN 1 WHEN 'com' THEN 1 WHEN 'eme' THEN 1 WHEN 'nur' THEN 1 WHEN 'o' THEN 1 ELSE 2 END)";
                                }
                                sortExpression = MakeSortExpression(sortFields);
                                break;
                            case AnalysisStudyTypes.IsolateListing:
                            case AnalysisStudyTypes.IsolateListingSummary:
                            case AnalysisStudyTypes.ClusterAlerts:
                                // For listing and cluster studies with an episode-based
                                // one-per-patient option, a de-duplicated copy is built first.
                                // Rows are read in the base order and only the first record of
                                // each organism run within each patient is copied to a new table,
                                // which then becomes the source for the main pass.
                                switch (Globals.s_analysisOptions.OnePerPatientOption)
                                {
                                    case AnalysisOptions.OnePerPatientOptions.FirstIsolateDuringEpisode:
                                    case AnalysisOptions.OnePerPatientOptions.MoreSevereOrganismDuringEpisode:
                                    case AnalysisOptions.OnePerPatientOptions.FirstIsolate:
                                    case AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults:
                                        string outputRecordsetNameB4 = "STUDYDATNoDupes";
                                        outputRecordsetNameNoDupes = AdjustOutputRecordsetName(ref outputRecordsetNameB4, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                                        SQLite_Database.CreateSQLiteTableDef(string.Concat(Globals.TemporaryFilesPath, Globals.TempFileCalnevioSessionSQLite), outputRecordsetNameNoDupes, m_MainTempFileFields);

                                        var m_TempFileFieldsNoIdHash = RemoveRowIndexField(m_MainTempFileFields);
                                        // The base order chosen above is used here with the
                                        // organism code first and then patient, which keeps each
                                        // patient's records for one organism next to each other.
                                        string noDupesSortExpression = MakeSortExpression(new[] { TorroTec.CommonFields.Microbiology.Organism }.Concat(sortFields.Skip(1)).ToArray());
                                        using (SQLiteCommand select = new SQLiteCommand($"SELECT * FROM [{outputRecordsetName}] ORDER BY {noDupesSortExpression} COLLATE NOCASE", conn))
                                        {
                                            using (SQLiteDataReader selectReader = select.ExecuteReader())
                                            {
                                                if (selectReader.HasRows)
                                                {
                                                    // CreateInsertCommand fills this with the parameter
                                                    // positions; the same command and map are then
                                                    // reused for every insert.
                                                    Dictionary<string, int> parameters = null;
                                                    using (SQLiteTransaction transaction = conn.BeginTransaction())
                                                    {
                                                        using (SQLiteCommand insertCommand = SQLite_Database.CreateInsertCommand(conn, outputRecordsetNameNoDupes, m_TempFileFieldsNoIdHash, ref parameters))
                                                        {
                                                            // Starts as "Init" so the first record differs from
                                                            // the previous organism and is always copied.
                                                            string prevOrg = "Init";
                                                            while (selectReader.Read())
                                                            {
                                                                string thisOrg = GetDataFieldText(s_labFieldsFieldNumber.Organism, selectReader);
                                                                // These two codes are folded into "sal" and "sta"
                                                                // for the comparison only. The row written keeps the
                                                                // organism code stored in the source table.
                                                                if (thisOrg == "sa-")
                                                                    thisOrg = "sal";
                                                                else if (thisOrg == "s--")
                                                                    thisOrg = "sta";

                                                                patientNumberCur = GetDataFieldText(s_labFieldsFieldNumber.PatientNumber, selectReader);
                                                                // Lab identity is the country code and the
                                                                // laboratory code joined together. CheckIfNewPatient
                                                                // compares it, with the patient number, against the
                                                                // previous record's values.
                                                                labFacilityCodeCur = string.Concat(GetDataFieldText(s_labFieldsFieldNumber.Country, selectReader), GetDataFieldText(s_labFieldsFieldNumber.Laboratory, selectReader));
                                                                newPatientOnSort = CheckIfNewPatient(countryCode_onEntry, labFacilityCodeCur, patientNumberCur, prevLabNumber, prevPatientNumber);
                                                                // A record is copied when it starts a new patient or
                                                                // a new folded organism, and later records of the
                                                                // same patient and organism are dropped. Example:
                                                                // sorted rows organism A patient 1, A patient 1, B
                                                                // patient 1, B patient 2 copy the first, third and
                                                                // fourth.
                                                                if (newPatientOnSort || thisOrg != prevOrg)
                                                                {

                                                                    // Column 0 of the reader is skipped because the
                                                                    // insert command was built from the field list with
                                                                    // the row-index field removed. Each remaining value
                                                                    // is bound by its column name.
                                                                    for (int y = 1, loopTo1 = selectReader.FieldCount - 1; y <= loopTo1; y++)
                                                                        AddParameterByName(insertCommand, string.Format("@{0}", selectReader.GetName(y)), parameters, selectReader[y]);

                                                                    insertCommand.ExecuteNonQuery();
                                                                }

                                                                // The previous values move forward on every record,
                                                                // copied or not.
                                                                prevOrg = thisOrg;
                                                                prevPatientNumber = patientNumberCur;
                                                                prevLabNumber = labFacilityCodeCur;
                                                            }

                                                            // All inserts are committed in one transaction. If
                                                            // the source table has no rows, the new table stays
                                                            // empty and the main query below returns at once.
                                                            transaction.Commit();
                                                        }
                                                    }
                                                }
                                            }
                                        }

                                        break;
                                }

                                // This order runs for all three study types, de-duplicated or not.
                                // It leaves out organism and sorts by the row values, then
                                // patient, laboratory, date and specimen number.
                                sortFields = new[] { sortFieldValue1, sortFieldValue2, sortFieldValue3, TorroTec.CommonFields.Origin.PatientID, TorroTec.CommonFields.Hidden.Laboratory, CommonFields.Specimen.SpecimenDate, TorroTec.CommonFields.Specimen.SpecimenNumber };
                                sortExpression = MakeSortExpression(sortFields);
                                break;
                        }
                    }
                }

                // Reads the de-duplicated table when one was built, else the original output
                // table.
                if(string.IsNullOrEmpty(outputRecordsetNameNoDupes))
                {
                    sqlOutputTable = outputRecordsetName;
                }
                else
                {
                    sqlOutputTable = outputRecordsetNameNoDupes;
                }

                string select_sql;
                // With a group file, a LEFT JOIN attaches each record's group code. Organisms
                // missing from OrgGroups keep their own code through COALESCE, so every row has a
                // DynamicGroupCode column to read.
                if (summaryRowLimits)
                {
                    select_sql = $"SELECT s.*, COALESCE(groups.[DynamicGroupCode], s.[ORGANISM]) AS [DynamicGroupCode] FROM [{sqlOutputTable}] s LEFT JOIN [OrgGroups] groups ON s.[ORGANISM] = groups.[OrgCode]";
                    select_sql += $" ORDER BY {sortExpression}";
                }
                else
                {
                    select_sql = $"SELECT * FROM [{sqlOutputTable}] ORDER BY {sortExpression}";
                }
                // COLLATE NOCASE is appended after the whole ORDER BY text, so in SQLite it
                // applies to the last sort term.
                select_sql += " COLLATE NOCASE";

                // Creates the nosocomial output table with the temp file's fields before
                // NosocomialListing.FilterRecordset runs.
                if (Globals.Analysis.Study == AnalysisStudyTypes.NosocomialListing)  //create "outputRecordsetNameNosocomialListing"
                {
                    SQLite_Database.CreateSQLiteTableDef(string.Concat(Globals.TemporaryFilesPath, Globals.TempFileCalnevioSessionSQLite), NosocomialListing.OutputRecordsetName, m_MainTempFileFields);
                }


                using (SQLiteCommand selectCommand = new SQLiteCommand(select_sql, conn))
                {
                    using (SQLiteDataReader selectReader = selectCommand.ExecuteReader())
                    {
                        // With no rows, the method leaves before any headings, counters or totals
                        // are set.
                        if(!selectReader.HasRows) { return; }
                        List<string> outputFieldNames = new List<string>();
                        for (int y = 0, loopTo3 = selectReader.FieldCount - 1; y <= loopTo3; y++)
                            outputFieldNames.Add(selectReader.GetName(y));

                        // Column setup for the study types that split counts across summary
                        // columns. The column field is taken from s_labDataFields by index, and
                        // its type is Date_ when the database type is DATE, else Text.
                        if ((Globals.Analysis.Study == AnalysisStudyTypes.ResistanceProfiles || Globals.Analysis.Study == AnalysisStudyTypes.IsolateListingSummary || Globals.Analysis.Study == AnalysisStudyTypes.BacTrack || Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts) && m1_AnalysisSummaryColumnVariable > 0)
                        {
                            categoryCode = String_Ext.NullSafeUpperInvariant(Globals.s_labDataFields[m1_AnalysisSummaryColumnVariable].dbName);
                            if (Globals.s_labDataFields[m1_AnalysisSummaryColumnVariable].dbType == "DATE")
                            {
                                s_summaryColumnFieldType = FieldTypes.Date_;
                            }
                            else
                            {
                                s_summaryColumnFieldType = FieldTypes.Text;
                            }

                            // Date columns: the span of dates in the data, counted in the chosen
                            // interval, gives the number of columns.
                            if ((s_summaryColumnFieldType ?? "") == (FieldTypes.Date_ ?? ""))  // summary data is in categories over time
                            {
                                string query;
                                string studyDatName = "STUDYDAT";
                                // For specimen date, values before 1980-01-01 are left out so
                                // stray early dates do not widen the column range.
                                if ((categoryCode ?? "") == (CommonFields.Specimen.SpecimenDate ?? ""))


                                    query = $"SELECT MIN([SPEC_DATE]) AS [MIN_DATE], MAX([SPEC_DATE]) AS [MAX_DATE] FROM [{AdjustOutputRecordsetName(ref studyDatName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber)}] WHERE [SPEC_DATE] >= @nineteenEighty";
                                else
                                {
                                    query = $"SELECT MIN([{categoryCode}]) AS [MIN_DATE], MAX([{categoryCode}]) AS [MAX_DATE] FROM [{AdjustOutputRecordsetName(ref studyDatName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber)}]";
                                }

                                // Both keep their default value when the query returns no row to
                                // read.
                                DateTime minDate = default;
                                DateTime maxDate = default;
                                using (SQLiteCommand check = new SQLiteCommand(query, conn))
                                {
                                    if ((categoryCode ?? "") == (TorroTec.CommonFields.Specimen.SpecimenDate ?? ""))
                                        check.Parameters.AddWithValue("@nineteenEighty", Convert.ToDateTime("1980-01-01"));
                                    using (SQLiteDataReader checkReader = check.ExecuteReader())
                                    {
                                        if (checkReader.Read())
                                        {
                                            minDate = DatabaseHelper.NullSafeSQLiteDate(checkReader["MIN_DATE"]);
                                            maxDate = DatabaseHelper.NullSafeSQLiteDate(checkReader["MAX_DATE"]);
                                        }
                                    }
                                }


                                if (minDate != DateTime.MinValue)
                                {
                                    // The first column starts at a rounded-down date: the first of
                                    // the month for day and week intervals, the first of January
                                    // for month and quarter intervals, and the earliest date
                                    // itself for years. Any other interval leaves s_lowestDate
                                    // unchanged.
                                    switch (m1_AnalysisSummaryColumnTimeInterval ?? "")
                                    {
                                        case "d": // Day Of Episode
                                        case "w": // Week
                                            s_lowestDate = new DateTime(minDate.Year, minDate.Month, 1);
                                            break;
                                        case "m": // Month Of Year
                                        case "q": // Quarter
                                            s_lowestDate = new DateTime(minDate.Year, 1, 1);
                                            break;
                                        case "yyyy": // Year
                                            s_lowestDate = minDate;
                                            break;
                                    }

                                    if (maxDate != DateTime.MinValue)
                                    {
                                        s_highestDate = maxDate;
                                        // The column count is the interval difference plus one.
                                        // Example: monthly interval, lowest date on the first of a
                                        // January and highest date in March of the next year gives
                                        // DateDiff 14 and so 15 columns. A negative count becomes
                                        // 12 and more than 200 becomes 200.
                                        summaryColumnCount = (int)(Microsoft.VisualBasic.DateAndTime.DateDiff(m1_AnalysisSummaryColumnTimeInterval, s_lowestDate, s_highestDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) + 1L);
                                        if (summaryColumnCount < 0)
                                            summaryColumnCount = 12;

                                        if (summaryColumnCount > 200)
                                            summaryColumnCount = 200;
                                    }
                                }

                                // A final clamp to 12 to 200 columns. It also applies when no
                                // dates were found (0 becomes 12) and when the range is short (one
                                // yearly column becomes 12).
                                summaryColumnCount = Math.Min(200, Math.Max(12, summaryColumnCount));
                            }
                            // We keep a collection of column headings for display.
                            else if ((categoryCode ?? "") == (CommonFields.Origin.Age ?? ""))  // summary data is in age groups
                            {
                                // Age columns. Collection.Add takes the item first and the key
                                // second, so each age-group label is a key mapped to its column
                                // number as text: "0" for unknown through "11" for the oldest
                                // group. The count is 12.
                                s_columnCollection.Add(0.ToString(), TorroTec.TorroTec_Resources.Resources.Unknown);
                                s_columnCollection.Add(1.ToString(), AgeGroups.LessThanOne);
                                s_columnCollection.Add(2.ToString(), AgeGroups._01_04);
                                s_columnCollection.Add(3.ToString(), AgeGroups._05_14);
                                s_columnCollection.Add(4.ToString(), AgeGroups._15_24);
                                s_columnCollection.Add(5.ToString(), AgeGroups._25_34);
                                s_columnCollection.Add(6.ToString(), AgeGroups._35_44);
                                s_columnCollection.Add(7.ToString(), AgeGroups._45_54);
                                s_columnCollection.Add(8.ToString(), AgeGroups._55_64);
                                s_columnCollection.Add(9.ToString(), AgeGroups._65_74);
                                s_columnCollection.Add(10.ToString(), AgeGroups._75_84);
                                s_columnCollection.Add(11.ToString(), AgeGroups.EightyFiveAndOlder);
                                summaryColumnCount = s_columnCollection.Count;
                            }
                            else
                            {
                                // Otherwise, we capture all the unique values for the field.
                                summaryColumnCount = 0;
                                string distinctRecordsetName = "STUDYDAT";
                                // Text columns: each distinct non-blank value, lowercased and
                                // sorted, becomes one column numbered from 1. Its heading goes
                                // into m1_SummaryColumnHeadings and its number into
                                // s_columnCollection, keyed by the value. At most 200 columns are
                                // made; later values get none.
                                using (SQLiteCommand check = new SQLiteCommand($"SELECT DISTINCT lower([{categoryCode}]) AS [ColumnValues] FROM [{AdjustOutputRecordsetName(ref distinctRecordsetName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber)}] WHERE [{categoryCode}] IS NOT NULL AND TRIM([{categoryCode}]) <> '' ORDER BY lower([{categoryCode}]) ASC", conn))
                                {
                                    using (SQLiteDataReader checkReader = check.ExecuteReader())
                                    {
                                        while (checkReader.Read())
                                        {
                                            string thisValue = DatabaseHelper.NullSafeString(checkReader["ColumnValues"]);
                                            if (!s_columnCollection.Contains(thisValue))
                                            {
                                                summaryColumnCount += 1;
                                                m1_SummaryColumnHeadings[summaryColumnCount] = thisValue;
                                                s_columnCollection.Add(summaryColumnCount.ToString(), thisValue);
                                                if (summaryColumnCount == 200)
                                                    break;
                                            }
                                        }
                                    }
                                }



                                // Heading slots after the last column that are still empty are
                                // filled with a tab character.
                                int até2 = Microsoft.VisualBasic.Information.UBound((System.Array)m1_SummaryColumnHeadings, 1);
                                for (i = summaryColumnCount + 1; i <= até2; i++)
                                {
                                    if (string.IsNullOrEmpty(m1_SummaryColumnHeadings[i]))
                                        m1_SummaryColumnHeadings[i] = "\t";
                                }
                            }
                        }

                        // Resets the per-record state before the main pass, since the
                        // de-duplication loop reused some of these locals. curOrg starts at "Init"
                        // so the first record counts as a new organism.
                        itemFieldValue = string.Empty;
                        itemFieldValue2 = string.Empty;
                        itemFieldValue3 = string.Empty;
                        patientNumberCur = string.Empty;
                        thisSpecDateCurPri = DateTime.MinValue;
                        tempStrLngP = string.Empty;
                        curOrg = "Init";
                        prevPatientNumber = string.Empty;
                        thisSpecimenBaseline = DateTime.MinValue;
                        prevResPheno = string.Empty;
                        prevLabNumber = string.Empty;
                        labFacilityCodeCur = string.Empty;
                        prevSummaryValue1 = string.Empty;
                        prevSummaryValue2 = string.Empty;
                        prevSummaryValue3 = string.Empty;
                        summaryOutputFlag = false;

                        // Only these study types with a real column variable, or IsolateListing on
                        // its second part, place each isolate in a column.
                        switch (Globals.Analysis.Study)
                        {
                            case AnalysisStudyTypes.ResistanceProfiles:
                            case AnalysisStudyTypes.IsolateListingSummary:
                            case AnalysisStudyTypes.BacTrack:
                            case AnalysisStudyTypes.ClusterAlerts:
                                if (m1_AnalysisSummaryColumnVariable != NoneOptionValue && m1_AnalysisSummaryColumnVariable > 0)
                                    summaryOutputFlag = true;
                                break;
                            case AnalysisStudyTypes.IsolateListing:
                                if (m1_AnalyzingPartTwo)
                                    summaryOutputFlag = true;
                                break;
                        }

                        // Counters and per-column arrays are reset. The arrays have 201 slots,
                        // indexes 0 to 200: 0 takes isolates without a column, and 200 also takes
                        // text values that have no column of their own.
                        s_iterationCountOrgSelection = 0L;
                        s_thisOrganismRecordCount = 0L;
                        s_thisOrganismPatientCount = 0L;
                        Globals.s_numIsolatesByColumn = new int[201];
                        Globals.s_numPatientsByColumn = new int[201];
                        s_patientColumnFlag = new bool[201];

                        s_analysisNeedsExpertAlerts = false;
                        s_retrieveImplicatedAntibiotics = false;

                        // Expert alert rules are needed for quick-analysis special reports, or for
                        // isolate listings or isolate alerts with microbiological alerts shown.
                        // Implicated antibiotics are retrieved only in those last two cases.
                        if (s_quickAnalysisSpecialReports || ((Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing && Globals.Analysis.LineListingIsolateAlerts && Globals.s_analysisAlerts.ShowMicrobiologicalAlerts) || (Globals.Analysis.Study == AnalysisStudyTypes.IsolateAlerts && Globals.s_analysisAlerts.ShowMicrobiologicalAlerts)))
                        {
                            s_analysisNeedsExpertAlerts = true;
                            s_retrieveImplicatedAntibiotics = ((Globals.Analysis.Study == AnalysisStudyTypes.IsolateAlerts && Globals.s_analysisAlerts.ShowMicrobiologicalAlerts) || Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing && Globals.Analysis.LineListingIsolateAlerts);
                            // Sized to hold every combined rule at the same 1-based positions;
                            // after filtering it is shrunk to count + 1, with slot 0 left empty.
                            analysisExpertRules = new ExpertRule[Microsoft.VisualBasic.Information.UBound((System.Array)Globals.s_expertRulesAlertCombined, 1) + 1];
                            analysisExpertRulesCount = 0;
                            var until9 = Microsoft.VisualBasic.Information.UBound((System.Array)Globals.s_expertRulesAlertCombined, 1);
                            for (i = 1; i <= until9; i++)
                            {
                                ref ExpertRule lExpertRule = ref Globals.s_expertRulesAlertCombined[i];

                                // A rule is kept when its priority is one of the selected
                                // priorities and it has at least one of the selected alert
                                // categories. Example: with only High priority and infection
                                // control selected, a high-priority infection-control rule is kept
                                // and a medium-priority one is dropped.
                                bool ruleHasPriority =
                                    (Globals.s_analysisAlerts.HighPriority && lExpertRule.RulePriority.Value == ExpertRule.RulePriorities.High.Value) ||
                                    (Globals.s_analysisAlerts.MediumPriority && lExpertRule.RulePriority.Value == ExpertRule.RulePriorities.Medium.Value) ||
                                    (Globals.s_analysisAlerts.LowPriority && lExpertRule.RulePriority.Value == ExpertRule.RulePriorities.Low.Value);

                                if (ruleHasPriority &&
                                    (
                                        (Globals.s_analysisAlerts.QualityControl && lExpertRule.QualityControlAlert) ||
                                        (Globals.s_analysisAlerts.ImportantSpecies && lExpertRule.ImportantSpecies) ||
                                        (Globals.s_analysisAlerts.ImportantResistance && lExpertRule.ImportantAbxResistance) ||
                                        (Globals.s_analysisAlerts.SaveIsolate && lExpertRule.SaveIsolate) ||
                                        (Globals.s_analysisAlerts.SendToReferenceLaboratory && lExpertRule.SendToReferenceLaboratory) ||
                                        (Globals.s_analysisAlerts.InfectionControl && lExpertRule.InfectionControlAlert) ||
                                        (Globals.s_analysisAlerts.TherapyComment && lExpertRule.TherapyComment) ||
                                        (Globals.s_analysisAlerts.OtherAlert && lExpertRule.OtherAlert)
                                    ))
                                {
                                    analysisExpertRulesCount += 1;
                                    analysisExpertRules[analysisExpertRulesCount] = Globals.s_expertRulesAlertCombined[i];
                                }
                            }
                            Array.Resize<ExpertRule>(ref analysisExpertRules, analysisExpertRulesCount + 1);
                        }

                        // Nosocomial listings pass the reader to NosocomialListing.FilterRecordset
                        // and none of the loop below runs for them. The limit is the
                        // previous-episode interval when episode intervals are used, else
                        // uint.MaxValue.
                        if (Globals.Analysis.Study == CALNEVIO.AnalysisStudyTypes.NosocomialListing)
                        {
                            if (Globals.s_analysisOptions.EpisodeIntervalUse)
                            {
                                NosocomialListing.FilterRecordset(conn, sqlOutputTable, selectReader, summaryRowLimits, (uint)Globals.s_analysisOptions.EpisodeIntervalPrevious);
                            }
                            else
                            {
                                NosocomialListing.FilterRecordset(conn, sqlOutputTable, selectReader, summaryRowLimits, uint.MaxValue);
                            }

                        }
                        else
                        {
                            // Stays true only while the first row is handled; it is passed to
                            // every tabulation call.
                            firstRecord = true;
                            // Worked out once for the run and reused on every record and organism
                            // change.
                            bool AnalysisRequiresAntibioticInterpretations = CALNEVIO_Main.AnalysisRequiresAntibioticInterpretations();

                            // Not in a using block because the loop replaces it; the finally block
                            // commits and disposes whichever transaction is current.
                            SQLiteTransaction transaction = conn.BeginTransaction();
                            try
                            {
                                // Reused for every row; Initialize clears it before the code is
                                // set and matched.
                                Organism thisOrganism = default;
                                while (selectReader.Read())
                                {

                                    //we'll need to do a lookup on every organism to obtain the organism type.  Cheaper this way vs. during a sort
                                    thisOrganism.Initialize();
                                    thisOrganism.Code = (GetDataFieldText(s_labFieldsFieldNumber.Organism, selectReader));
                                    // Matching fills the organism's other properties from the
                                    // organism table. Its type value and text are then resolved
                                    // and copied back into the struct.
                                    CodeLookup.MatchOrganism(ref thisOrganism, Globals.s_allOrganismsTable);
                                    int orgTypeValue = thisOrganism.TypeValue;
                                    string orgTypeString = thisOrganism.TypeString;
                                    CodeLookup.GetOrganismType(ref orgTypeValue, ref orgTypeString);
                                    thisOrganism.TypeValue = orgTypeValue;
                                    thisOrganism.TypeString = orgTypeString;

                                    // Group code from the join; for an organism without a group it
                                    // equals the organism code.
                                    if (summaryRowLimits)
                                    {
                                        thisOrganism.DynamicGroupCode = DatabaseHelper.NullSafeString(selectReader["DynamicGroupCode"]);
                                    }

                                    patientNumberCur = GetDataFieldText(s_labFieldsFieldNumber.PatientNumber, selectReader);

                                    if (summary)
                                    {
                                        // Reads this record's values for up to three row
                                        // variables. An empty second or third field name leaves
                                        // that value as it was, which starts empty.
                                        itemFieldValue = GetAnalysisSummaryValue(selectReader, organismCodeCurR, summaryValue1FieldType, rowTimeInterval1);
                                        if (!string.IsNullOrEmpty(sortFieldName2))
                                            itemFieldValue2 = GetAnalysisSummaryValue(selectReader, sortFieldName2, summaryValue2FieldType, rowTimeInterval2);
                                        if (!string.IsNullOrEmpty(sortFieldName3))
                                            itemFieldValue3 = GetAnalysisSummaryValue(selectReader, sortFieldName3, summaryValue3FieldType, rowTimeInterval3);
                                        else if (Globals.s_glassExportRunning && s_labFieldsFieldNumber.LocationType > 0)
                                        {
                                            // For GLASS exports without a third row variable, a
                                            // record whose lowercased location type is in
                                            // s_outpatientLocationTypes gets the community code as
                                            // its third value; all others get an empty value.
                                            string origin = DatabaseHelper.NullSafeString(selectReader[s_labFieldsFieldNumber.LocationType]).ToLowerInvariant();

                                            if (s_outpatientLocationTypes.Contains(origin))
                                            {
                                                itemFieldValue3 = StratifierCodes.Origin.Community;
                                            }
                                            else
                                            {
                                                itemFieldValue3 = string.Empty;
                                            }
                                        }

                                        // The previous group is tabulated before this record is
                                        // counted. For RIS, or SusceptibilitySummary without
                                        // organism grouping, and no group file, a change of
                                        // organism triggers it; with a group file, a change of
                                        // group code does. Otherwise any change in the three row
                                        // values triggers it, compared after SmartLowerCase.
                                        switch (Globals.Analysis.Study)
                                        {

                                            case AnalysisStudyTypes.RIS:
                                            case AnalysisStudyTypes.SusceptibilitySummary:
                                                if ((Globals.Analysis.Study == AnalysisStudyTypes.RIS || ((Globals.Analysis.Study == AnalysisStudyTypes.SusceptibilitySummary) && !s_groupOrganisms)) && !summaryRowLimits && thisOrganism.Code != curOrg)
                                                {
                                                    // curOrg and the prev values still hold the previous
                                                    // group at this point, since they are updated only
                                                    // after the record is handled.
                                                    TabulatePreviousOrganismOrSummaryValue(conn, summary, thisSpecDateCurPri, ref thisSpecimenBaseline, itemFieldValue, itemFieldValue2, itemFieldValue3, firstRecord, ref firstSpecimenDate, curOrg, ref prevLabNumber, ref prevPatientNumber, ref prevResPheno, prevSummaryValue1, prevSummaryValue2, prevSummaryValue3, organismCodeCurR, sortFieldName2, sortFieldName3);
                                                }
                                                else if (summaryRowLimits && thisOrganism.DynamicGroupCode != curOrg)
                                                {
                                                    TabulatePreviousOrganismOrSummaryValue(conn, summary, thisSpecDateCurPri, ref thisSpecimenBaseline, itemFieldValue, itemFieldValue2, itemFieldValue3, firstRecord, ref firstSpecimenDate, curOrg, ref prevLabNumber, ref prevPatientNumber, ref prevResPheno, prevSummaryValue1, prevSummaryValue2, prevSummaryValue3, organismCodeCurR, sortFieldName2, sortFieldName3);

                                                }
                                                else if ((modDatabaseTools.SmartLowerCase(itemFieldValue) ?? "") != (modDatabaseTools.SmartLowerCase(prevSummaryValue1) ?? "") || (modDatabaseTools.SmartLowerCase(itemFieldValue2) ?? "") != (modDatabaseTools.SmartLowerCase(prevSummaryValue2) ?? "") || (modDatabaseTools.SmartLowerCase(itemFieldValue3) ?? "") != (modDatabaseTools.SmartLowerCase(prevSummaryValue3) ?? ""))
                                                {
                                                    TabulatePreviousOrganismOrSummaryValue(conn, summary, thisSpecDateCurPri, ref thisSpecimenBaseline, itemFieldValue, itemFieldValue2, itemFieldValue3, firstRecord, ref firstSpecimenDate, curOrg, ref prevLabNumber, ref prevPatientNumber, ref prevResPheno, prevSummaryValue1, prevSummaryValue2, prevSummaryValue3, organismCodeCurR, sortFieldName2, sortFieldName3);
                                                }

                                                break;

                                            case AnalysisStudyTypes.IsolateListing:
                                            case AnalysisStudyTypes.IsolateListingSummary:
                                            case AnalysisStudyTypes.ClusterAlerts:
                                                // Listing and cluster studies tabulate on a change
                                                // of row values only; organism is not part of their
                                                // sort.
                                                if ((modDatabaseTools.SmartLowerCase(itemFieldValue) ?? "") != (modDatabaseTools.SmartLowerCase(prevSummaryValue1) ?? "") || (modDatabaseTools.SmartLowerCase(itemFieldValue2) ?? "") != (modDatabaseTools.SmartLowerCase(prevSummaryValue2) ?? "") || (modDatabaseTools.SmartLowerCase(itemFieldValue3) ?? "") != (modDatabaseTools.SmartLowerCase(prevSummaryValue3) ?? ""))
                                                {
                                                    TabulatePreviousOrganismOrSummaryValue(conn, summary, thisSpecDateCurPri, ref thisSpecimenBaseline, itemFieldValue, itemFieldValue2, itemFieldValue3, firstRecord, ref firstSpecimenDate, curOrg, ref prevLabNumber, ref prevPatientNumber, ref prevResPheno, prevSummaryValue1, prevSummaryValue2, prevSummaryValue3, organismCodeCurR, sortFieldName2, sortFieldName3);

                                                }

                                                break;

                                        }
                                    }
                                    else
                                    {
                                        // Without row variables, the trigger is a change of
                                        // organism, or of group code when a group file is used.
                                        if (!summaryRowLimits && thisOrganism.Code != curOrg || summaryRowLimits && thisOrganism.DynamicGroupCode != curOrg)
                                        {
                                            TabulatePreviousOrganismOrSummaryValue(conn, summary, thisSpecDateCurPri, ref thisSpecimenBaseline, itemFieldValue, itemFieldValue2, itemFieldValue3, firstRecord, ref firstSpecimenDate, curOrg, ref prevLabNumber, ref prevPatientNumber, ref prevResPheno, prevSummaryValue1, prevSummaryValue2, prevSummaryValue3, organismCodeCurR, sortFieldName2, sortFieldName3);
                                        }

                                        // Date and column index are cleared for each record here,
                                        // so a skipped record or one without a date does not reuse
                                        // the previous record's values.
                                        thisSpecDateCurPri = DateTime.MinValue;
                                        summaryColumnIndexNum = 0;
                                    }

                                    // On each organism or group change, drug breakpoints,
                                    // per-study state and the organism's alert rules are set up
                                    // again before the record is handled.
                                    if (!summaryRowLimits && thisOrganism.Code != curOrg || summaryRowLimits && thisOrganism.DynamicGroupCode != curOrg)
                                    {
                                        if (AnalysisRequiresAntibioticInterpretations)
                                        {
                                            // ResetCurrentDrugs returns the exceptions that
                                            // ExceptionLoop then applies, so the two calls must
                                            // stay in this order.
                                            var m_AnalysisCurrentLabDrugsExceptions = modDatabaseTools.ResetCurrentDrugs(thisOrganism, s_analysisLabDrugs, ref Globals.s_analysisCurrentLabDrugs, Globals.s_analysisOptions.UseDynamicBreakpoints, Globals.s_analysisOptions.AMR_EngineConfig);
                                            modDatabaseTools.ExceptionLoop(thisOrganism, s_analysisLabDrugs, ref Globals.s_analysisCurrentLabDrugs, Globals.s_configFileSpeciesSpecificBreakpoints, ref Globals.s_analysisCurrentDrugAdditionalBreakpoints, Globals.s_analysisOptions.UseDynamicBreakpoints, Globals.s_analysisOptions.AMR_EngineConfig, m_AnalysisCurrentLabDrugsExceptions);
                                        }

                                        switch (Globals.Analysis.Study)
                                        {
                                            case AnalysisStudyTypes.RIS:
                                            case AnalysisStudyTypes.SusceptibilitySummary:
                                            case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                                            case AnalysisStudyTypes.MultiFileRisAndDistributions:
                                                bool cleanOnePerPat = true;
                                                // RIS statistics are sized from the sum of the upper
                                                // bounds of the current drugs and the additional
                                                // breakpoints.
                                                int risdrugslimitUbound = Microsoft.VisualBasic.Information.UBound((System.Array)Globals.s_analysisCurrentLabDrugs, 1) + Microsoft.VisualBasic.Information.UBound((System.Array)Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1);
                                                modAnalysisRoutines.RisAnalysisRoutines.InitializeRisStats(ref cleanOnePerPat, ref risdrugslimitUbound);
                                                // Per-patient flags are set up only for options
                                                // other than all isolates, first isolate during
                                                // episode, and more severe organism during episode.
                                                switch (Globals.s_analysisOptions.OnePerPatientOption)
                                                {
                                                    case AnalysisOptions.OnePerPatientOptions.AllIsolates:
                                                    case AnalysisOptions.OnePerPatientOptions.FirstIsolateDuringEpisode:
                                                    case AnalysisOptions.OnePerPatientOptions.MoreSevereOrganismDuringEpisode:
                                                    case AnalysisOptions.OnePerPatientOptions.FirstIsolate:
                                                    case AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults:
                                                        break;
                                                    default:
                                                        modAnalysisRoutines.RisAnalysisRoutines.InitializeRisOnePerPatientFlags(true, Microsoft.VisualBasic.Information.UBound((System.Array)Globals.s_analysisCurrentLabDrugs, 1) + Microsoft.VisualBasic.Information.UBound((System.Array)Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1));
                                                        break;
                                                }
                                                break;
                                            case AnalysisStudyTypes.IsolateListing:
                                                // On the first part of a listing with low-frequency
                                                // alerts, this organism's stored results are loaded
                                                // only when s_bacTrackLookUpRisFile is set.
                                                if (!m1_AnalyzingPartTwo && Globals.Analysis.LineListingIsolateAlerts && Globals.s_analysisAlerts.ShowLowFrequencyAlerts)
                                                {
                                                    if (s_bacTrackLookUpRisFile)
                                                        modAnalysisRoutines.BacTrackRoutines.DictRisLookup(thisOrganism.Code, Globals.s_analysisCurrentLabDrugs);
                                                }
                                                break;

                                            case AnalysisStudyTypes.BacTrack:
                                            case AnalysisStudyTypes.IsolateAlerts:
                                                surveillanceDrugCode = "";
                                                // Picks the profile panel for this organism, passing
                                                // a drug code that starts empty, then sets up the
                                                // profile drug totals.
                                                modDatabaseTools.GetPanel(ref Globals.s_currentProfileNumber, ref thisOrganism, ref surveillanceDrugCode);
                                                modAnalysisRoutines.ResistanceProfileRoutines.Setup(ref m1_ProfileDrugsTotalCurrent, ref m1_ProfileDrugsPrimaryCurrent);
                                                if ((Globals.Analysis.Study == AnalysisStudyTypes.IsolateAlerts && Globals.s_analysisAlerts.ShowLowFrequencyAlerts) || s_quickAnalysisSpecialReports)
                                                {
                                                    if (s_bacTrackLookUpRisFile)
                                                        modAnalysisRoutines.BacTrackRoutines.DictRisLookup(thisOrganism.Code, Globals.s_analysisCurrentLabDrugs);
                                                }

                                                break;
                                            case AnalysisStudyTypes.ClusterAlerts:
                                                if (m1_ClusterAlertsNeedsProfiles)
                                                {
                                                    // For cluster alerts that need profiles, a panel is
                                                    // looked up only while the current profile number is
                                                    // 20 or less; the profile setup runs either way.
                                                    if (Globals.s_currentProfileNumber <= 20)
                                                    {
                                                        groupCode = "";
                                                        modDatabaseTools.GetPanel(ref Globals.s_currentProfileNumber, ref thisOrganism, ref groupCode);
                                                    }

                                                    modAnalysisRoutines.ResistanceProfileRoutines.Setup(ref m1_ProfileDrugsTotalCurrent, ref m1_ProfileDrugsPrimaryCurrent);
                                                }

                                                break;
                                        }

                                        if (s_analysisNeedsExpertAlerts)
                                        {
                                            // Per-organism rule filter. For each selected rule,
                                            // criteria from index 1 whose field name matches a
                                            // reader column are marked as found. The rule is kept
                                            // when its organism matches and every criterion after
                                            // the first is marked found, unless its criteria array
                                            // has exactly one entry.
                                            analysisExpertRules_ThisOrg = new ExpertRule[Microsoft.VisualBasic.Information.UBound((System.Array)analysisExpertRules, 1) + 1];
                                            analysisExpertRulesCount = 0;
                                            var lastRule = Microsoft.VisualBasic.Information.UBound((System.Array)analysisExpertRules, 1);
                                            for (i = 1; i <= lastRule; i++)
                                            {
                                                ref ExpertRule thisER = ref analysisExpertRules[i];
                                                int criterionIndex;
                                                bool expertRuleOrg = ExpertRules.CheckExpertRuleOrganism(analysisExpertRules[i], thisOrganism);

                                                // Each criterion is compared with every reader
                                                // column name, so the work grows with criteria times
                                                // columns on every organism change.
                                                for (criterionIndex = 1; criterionIndex <= analysisExpertRules[i].Criteria.Count() - 1; criterionIndex++)
                                                {
                                                    int fieldIndex;
                                                    int lastFieldIndex = (selectReader.FieldCount - 1);
                                                    for (fieldIndex = 0; fieldIndex <= lastFieldIndex; fieldIndex++)
                                                    {
                                                        if ((Globals.s_labDataFields[analysisExpertRules[i].Criteria[criterionIndex].VariableFieldNumber].dbName ?? "") == (selectReader.GetName(fieldIndex) ?? ""))
                                                        {
                                                            analysisExpertRules[i].Criteria[criterionIndex].CriteriaFoundInFile = true;
                                                            break;
                                                        }
                                                    }
                                                }

                                                if (expertRuleOrg)
                                                {
                                                    // A rule whose criteria array has only one entry is
                                                    // kept on the organism match alone.
                                                    if (analysisExpertRules[i].Criteria.Count() != 1)
                                                    {
                                                        //since we check for the organism above, we can skip the first criteria, which should always be for the specificied organism
                                                        if (!thisER.Criteria.Skip(1).All(c => c.CriteriaFoundInFile)) continue;
                                                    }

                                                    analysisExpertRulesCount++;
                                                    analysisExpertRules_ThisOrg[analysisExpertRulesCount] = analysisExpertRules[i];
                                                }
                                            }

                                            // Trimmed to count + 1 entries, with slot 0 left empty
                                            // as in the full rule list.
                                            Array.Resize<ExpertRule>(ref analysisExpertRules_ThisOrg, analysisExpertRulesCount + 1);
                                        }
                                    }

                                    // Every record starts as eligible; the drug criteria and the
                                    // result check below can turn it off.
                                    processThisIsolate = true;
                                    // Drug criteria are checked here only when there are any and
                                    // either organisms are grouped or criteria are joined with OR.
                                    // CheckAntibioticCriteria receives processThisIsolate by
                                    // reference and may clear it.
                                    if (Microsoft.VisualBasic.Information.UBound((System.Array)Globals.s_drugCriteria, 1) != 0)
                                    {
                                        if (s_groupOrganisms || Globals.Analysis.OrCriteria)
                                        {
                                            groupCode = "DATA ANALYSIS";
                                            CheckAntibioticCriteria(ref groupCode, ref s_analysisLabDrugs, ref Globals.s_analysisCurrentLabDrugs, ref Globals.s_drugCriteria, ref Globals.Analysis.OrCriteria, ref processThisIsolate, false, ref drugCriteriaCheck, selectReader, null);
                                        }
                                    }

                                    // For these two options, an isolate counts only when it has
                                    // some result. That means any non-empty lab drug column, or
                                    // failing that a non-blank beta-lactamase or ESBL value when
                                    // those fields exist.
                                    switch (Globals.s_analysisOptions.OnePerPatientOption)
                                    {
                                        case AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults:
                                        case AnalysisOptions.OnePerPatientOptions.EARSNetRules:
                                            if (processThisIsolate)
                                            {
                                                bool drugHasResult = false;
                                                int drugIndex;
                                                int lastDrugIndex = Globals.s_labDrugs.Count() - 1;
                                                // Drug columns are read by their complete drug code,
                                                // from index 1 to the last entry.
                                                for (drugIndex = 1; drugIndex <= lastDrugIndex; drugIndex++)
                                                {
                                                    string columnName = Globals.s_labDrugs[drugIndex].DrugCodeComplete;
                                                    string drugResult = DatabaseHelper.NullSafeString(selectReader[columnName]);
                                                    if (!string.IsNullOrEmpty(drugResult))
                                                    {
                                                        drugHasResult = true;
                                                        break;
                                                    }
                                                }

                                                if (!drugHasResult)
                                                {
                                                    if (s_labFieldsFieldNumber.BetaLactamase > 0)
                                                    {
                                                        string thisBetaLac = DatabaseHelper.NullSafeString(selectReader[CommonFields.Microbiology.BetaLactamase]).Trim();
                                                        if (!string.IsNullOrEmpty(thisBetaLac))
                                                            drugHasResult = true;
                                                    }

                                                    if (!drugHasResult && s_labFieldsFieldNumber.ESBL > 0)
                                                    {
                                                        string thisESBL = DatabaseHelper.NullSafeString(selectReader[CommonFields.Microbiology.ESBL]).Trim();
                                                        if (!string.IsNullOrEmpty(thisESBL))
                                                            drugHasResult = true;
                                                    }
                                                }

                                                if (!drugHasResult)
                                                    processThisIsolate = false;
                                            }

                                            break;
                                    }

                                    // Only eligible records are placed in columns, counted and
                                    // passed on. Skipped records still move curOrg forward but
                                    // leave the previous-patient values unchanged.
                                    if (processThisIsolate)
                                    {
                                        countryCodeCur = GetDataFieldText(s_labFieldsFieldNumber.Country, selectReader);
                                        thisLaboratory = GetDataFieldText(s_labFieldsFieldNumber.Laboratory, selectReader);
                                        labFacilityCodeCur = string.Concat(countryCodeCur, thisLaboratory);

                                        // tempStrLngP keeps the specimen type text for the EARSNet
                                        // switch and for the species-type number passed on. The
                                        // specimen date is read only when that field exists.
                                        tempStrLngP = GetDataFieldText(s_labFieldsFieldNumber.SpecimenTypeNumber, selectReader);
                                        if (s_labFieldsFieldNumber.SpecimenDate > 0)
                                            thisSpecDateCurPri = DatabaseHelper.NullSafeDate(selectReader[m1_AnalysisLabDataFields[s_labFieldsFieldNumber.SpecimenDate].dbName]);
                                        // The resistance phenotype is built only when duplicates
                                        // are judged by time interval or phenotype and phenotypes
                                        // are in use; GetAllAntibioticResults runs before
                                        // MakeResistancePhenotype. Otherwise the phenotype keeps
                                        // its last value.
                                        if (Globals.s_analysisOptions.AnalysisDuplicateUnit == AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype && Globals.s_analysisOptions.PhenotypeDefinitionUse)
                                        {
                                            GetAllAntibioticResults(selectReader, Globals.s_analysisOptions.UseExpertInterpretations, thisOrganism);

                                            currentResistancePhenotype = MakeResistancePhenotype(selectReader);
                                        }

                                        if (summaryOutputFlag)
                                        {
                                            // Date columns: the column number is the interval
                                            // difference from s_lowestDate plus one, and unknown
                                            // intervals count years. Example: monthly, lowest date
                                            // on the first of January and specimen in March of the
                                            // same year gives 2 + 1 = 3. Below 0 becomes 0, above
                                            // the column count becomes the last column, and a
                                            // missing date goes to 0.
                                            if ((s_summaryColumnFieldType ?? "") == (FieldTypes.Date_ ?? "")) // if R is pres, define columns for date intervals (for certain fields)
                                            {
                                                DateTime dateR = DatabaseHelper.NullSafeDate(selectReader[m1_AnalysisSummaryColumnVariable]);
                                                if (s_lowestDate != DateTime.MinValue && dateR != DateTime.MinValue)
                                                {
                                                    switch (m1_AnalysisSummaryColumnTimeInterval ?? "")
                                                    {
                                                        case "d":  // Day Of Episode
                                                        case "w": // Week
                                                        case "q":  // Quarter
                                                        case "m": // Month Of Year
                                                        case "yyyy":  // Year
                                                            summaryColumnIndexNum = (int)(Microsoft.VisualBasic.DateAndTime.DateDiff(m1_AnalysisSummaryColumnTimeInterval, s_lowestDate, dateR, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) + 1L);
                                                            break;
                                                        default:
                                                            summaryColumnIndexNum = (int)(Microsoft.VisualBasic.DateAndTime.DateDiff(Microsoft.VisualBasic.DateInterval.Year, s_lowestDate, dateR, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) + 1L);
                                                            break;
                                                    }

                                                    if (summaryColumnIndexNum < 0)
                                                        summaryColumnIndexNum = 0;

                                                    if (summaryColumnIndexNum > summaryColumnCount)
                                                        summaryColumnIndexNum = summaryColumnCount;
                                                }
                                                else
                                                {
                                                    summaryColumnIndexNum = 0;
                                                }
                                            }
                                            else
                                            {
                                                // Age columns look up the age-group label and text
                                                // columns look up the value itself. A non-empty
                                                // value for which GetTextColumnIndex returns 0 goes
                                                // to column 200; an empty one stays at 0.
                                                if ((categoryCode ?? "") == (CommonFields.Origin.Age ?? ""))
                                                {
                                                    tempStrLngR = CalculateAgeGroup(DatabaseHelper.NullSafeString(selectReader[m1_AnalysisSummaryColumnVariable]));
                                                    summaryColumnIndexNum = GetTextColumnIndex(s_columnCollection, tempStrLngR);
                                                }
                                                else
                                                {
                                                    tempStrLngR = DatabaseHelper.NullSafeString(selectReader[m1_AnalysisSummaryColumnVariable]);
                                                    summaryColumnIndexNum = GetTextColumnIndex(s_columnCollection, tempStrLngR);
                                                    if (summaryColumnIndexNum == 0 && !string.IsNullOrEmpty(tempStrLngR))
                                                    {
                                                        summaryColumnIndexNum = 200;
                                                    }
                                                }
                                            }
                                        }

                                        // Compares this record's lab and patient with the last
                                        // eligible ones. Here the country read from the record is
                                        // passed, where the de-duplication pass passed the entry
                                        // country.
                                        newPatientOnSort = CheckIfNewPatient(countryCodeCur, labFacilityCodeCur, patientNumberCur, prevLabNumber, prevPatientNumber);
                                        // All isolates: every eligible record is processed.
                                        // Resistance profile and BacTrack runs do not add to the
                                        // record counters here.
                                        if (Globals.s_analysisOptions.OnePerPatientOption == AnalysisOptions.OnePerPatientOptions.AllIsolates)
                                        {
                                            if (Globals.Analysis.Study != AnalysisStudyTypes.ResistanceProfiles && Globals.Analysis.Study != AnalysisStudyTypes.BacTrack)
                                            {
                                                s_thisOrganismRecordCount += 1L;
                                                s_iterationCountOrgSelection += 1L;
                                            }
                                            modAnalysisRoutines.ProcessRecord(conn, selectReader, ref analysisExpertRules_ThisOrg, thisOrganism, AnalysisRequiresAntibioticInterpretations, newPatientOnSort);
                                        }
                                        else // 1-per-patient analysis options
                                        {
                                            // One per patient: the first record of a patient, or
                                            // of a new set of row values, goes through
                                            // TallyIsolateOnePerPatient. Later records of the same
                                            // patient and row values count only if the duplicate
                                            // rules below treat them as a new isolate.
                                            if (newPatientOnSort || (modDatabaseTools.SmartLowerCase(itemFieldValue) ?? "") != (modDatabaseTools.SmartLowerCase(prevSummaryValue1) ?? "") || (modDatabaseTools.SmartLowerCase(itemFieldValue2) ?? "") != (modDatabaseTools.SmartLowerCase(prevSummaryValue2) ?? "") || (modDatabaseTools.SmartLowerCase(itemFieldValue3) ?? "") != (modDatabaseTools.SmartLowerCase(prevSummaryValue3) ?? "")) // this is a new organismCode or new sort variable row
                                            {
                                                int speciesType;
                                                // A specimen type that is not a number gives species
                                                // type 0.
                                                int.TryParse(tempStrLngP, out speciesType);
                                                TallyIsolateOnePerPatient(conn, selectReader, thisOrganism, summaryColumnIndexNum, analysisExpertRules_ThisOrg, speciesType, thisSpecDateCurPri, ref firstSpecimenDate, ref firstPrimaryIsolateFound, ref firstTherapyIsolateFound, AnalysisRequiresAntibioticInterpretations, newPatientOnSort);
                                            }
                                            else if (Globals.s_analysisOptions.AnalysisDuplicateUnit == AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype)
                                            {
                                                if (Globals.s_analysisOptions.OnePerPatientOption != AnalysisOptions.OnePerPatientOptions.EARSNetRules)
                                                {
                                                    // Outside EARSNet, a later isolate is new when the
                                                    // episode interval has passed or its phenotype
                                                    // differs from the previous one.
                                                    bool newIsolateDuringEpisode = false;
                                                    bool newIsolateBasedOnPhenotype = false;
                                                    // New isolate during episode.
                                                    if (Globals.s_analysisOptions.EpisodeIntervalUse)
                                                    {
                                                        // Previous-episode mode counts days from the last
                                                        // eligible isolate; first-episode mode counts from
                                                        // the reference date kept by the tally routine.
                                                        // Example: interval 30, last isolate on day 0 and
                                                        // this one on day 30 gives 30 >= 30, a new isolate,
                                                        // but day 29 does not. A missing date on either side
                                                        // never starts one.
                                                        if (Globals.s_analysisOptions.EpisodeIntervalPreviousUse)
                                                        {
                                                            if (thisSpecDateCurPri != DateTime.MinValue && thisSpecimenBaseline != DateTime.MinValue && Microsoft.VisualBasic.DateAndTime.DateDiff(Microsoft.VisualBasic.DateInterval.Day, thisSpecimenBaseline, thisSpecDateCurPri, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) >= Globals.s_analysisOptions.EpisodeIntervalPrevious)
                                                                newIsolateDuringEpisode = true;
                                                        }
                                                        else
                                                        {
                                                            if (thisSpecDateCurPri != DateTime.MinValue && firstSpecimenDate != DateTime.MinValue && Microsoft.VisualBasic.DateAndTime.DateDiff(Microsoft.VisualBasic.DateInterval.Day, firstSpecimenDate, thisSpecDateCurPri, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) >= Globals.s_analysisOptions.EpisodeIntervalFirst)
                                                                newIsolateDuringEpisode = true;
                                                        }
                                                    }

                                                    // New isolate based on phenotype
                                                    if (Globals.s_analysisOptions.PhenotypeDefinitionUse)
                                                    {
                                                        bool updateMissings = false, updateIntermediates = false;
                                                        // ThisPhenotypeSame compares the previous and
                                                        // current phenotypes, with both update flags passed in
                                                        // as false.
                                                        newIsolateBasedOnPhenotype = !ThisPhenotypeSame(ref prevResPheno, ref currentResistancePhenotype, ref updateMissings, ref updateIntermediates);
                                                    }

                                                    if (newIsolateDuringEpisode || newIsolateBasedOnPhenotype)
                                                    {
                                                        int speciesType;
                                                        int.TryParse(tempStrLngP, out speciesType);
                                                        TallyIsolateOnePerPatient(conn, selectReader, thisOrganism, summaryColumnIndexNum, analysisExpertRules_ThisOrg, speciesType, thisSpecDateCurPri, ref firstSpecimenDate, ref firstPrimaryIsolateFound, ref firstTherapyIsolateFound, AnalysisRequiresAntibioticInterpretations, newPatientOnSort);
                                                    }
                                                }
                                                else // EARSNet
                                                {
                                                    // EARSNet: only isolates taken on the reference date
                                                    // are considered. Of those, the first of specimen
                                                    // type "12" and the first of type "13" are counted
                                                    // and processed; other types are not.
                                                    if (thisSpecDateCurPri != DateTime.MinValue && thisSpecDateCurPri == firstSpecimenDate)
                                                    {
                                                        bool newIsolateBasedOnType = false;

                                                        switch (tempStrLngP ?? "") // S_TYPE
                                                        {
                                                            case "12":  // aerobic blood culture
                                                                if (!firstPrimaryIsolateFound)
                                                                {
                                                                    newIsolateBasedOnType = true;
                                                                    firstPrimaryIsolateFound = true;
                                                                }

                                                                break;
                                                            case "13":  // anerobic blood culture
                                                                if (!firstTherapyIsolateFound)
                                                                {
                                                                    newIsolateBasedOnType = true;
                                                                    firstTherapyIsolateFound = true;
                                                                }

                                                                break;
                                                        }

                                                        if (newIsolateBasedOnType)
                                                        {
                                                            s_thisOrganismRecordCount += 1L;
                                                            s_iterationCountOrgSelection += 1L;
                                                            modAnalysisRoutines.ProcessRecord(conn, selectReader, ref analysisExpertRules_ThisOrg, thisOrganism, AnalysisRequiresAntibioticInterpretations, newPatientOnSort);
                                                        }
                                                    }
                                                }
                                            }

                                            // For options other than the three episode-based ones,
                                            // every eligible record is also counted and processed
                                            // here, after any tally above, unless the analysis was
                                            // cancelled.
                                            if (!Globals.CancelAnalysis)
                                            {
                                                switch (Globals.s_analysisOptions.OnePerPatientOption)
                                                {
                                                    case AnalysisOptions.OnePerPatientOptions.FirstIsolateDuringEpisode:
                                                    case AnalysisOptions.OnePerPatientOptions.MoreSevereOrganismDuringEpisode:
                                                    case AnalysisOptions.OnePerPatientOptions.FirstIsolate:
                                                    case AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults:
                                                    case AnalysisOptions.OnePerPatientOptions.EARSNetRules:
                                                        break;
                                                    default:
                                                        s_thisOrganismRecordCount += 1L;
                                                        modAnalysisRoutines.ProcessRecord(conn, selectReader, ref analysisExpertRules_ThisOrg, thisOrganism, AnalysisRequiresAntibioticInterpretations, newPatientOnSort);
                                                        break;
                                                }
                                            }
                                        }

                                        // Patient counts rise once per new patient or new row
                                        // values, but not for resistance profiles, and also per
                                        // file when files are analysed separately. The per-column
                                        // patient flags are reset for the new patient, sized to
                                        // the 201 column slots.
                                        if (newPatientOnSort || (modDatabaseTools.SmartLowerCase(itemFieldValue) ?? "") != (modDatabaseTools.SmartLowerCase(prevSummaryValue1) ?? "") || (modDatabaseTools.SmartLowerCase(itemFieldValue2) ?? "") != (modDatabaseTools.SmartLowerCase(prevSummaryValue2) ?? "") || (modDatabaseTools.SmartLowerCase(itemFieldValue3) ?? "") != (modDatabaseTools.SmartLowerCase(prevSummaryValue3) ?? ""))
                                        {
                                            if (Globals.Analysis.Study != AnalysisStudyTypes.ResistanceProfiles)
                                                s_thisOrganismPatientCount += 1L;
                                            if (s_analyzeFilesSeparately)
                                                s_thisFileCountPatientSelection[m1_AnalysisFileNumber] = s_thisFileCountPatientSelection[m1_AnalysisFileNumber] + 1L;
                                            s_patientColumnFlag = new bool[201];
                                        }

                                        // All isolates: each record adds to its column's isolate
                                        // count, and the column's patient count rises only the
                                        // first time this patient lands in that column.
                                        if (Globals.s_analysisOptions.OnePerPatientOption == AnalysisOptions.OnePerPatientOptions.AllIsolates || Globals.s_analysisOptions.OnePerPatientOption == AnalysisOptions.OnePerPatientOptions.NotSet)
                                        {
                                            Globals.s_numIsolatesByColumn[summaryColumnIndexNum] = Globals.s_numIsolatesByColumn[summaryColumnIndexNum] + 1;
                                            if (!s_patientColumnFlag[summaryColumnIndexNum])
                                            {
                                                Globals.s_numPatientsByColumn[summaryColumnIndexNum] = Globals.s_numPatientsByColumn[summaryColumnIndexNum] + 1;
                                                s_patientColumnFlag[summaryColumnIndexNum] = true;
                                            }
                                        }

                                        // Progress is printed every 100 records up to 1000, then
                                        // every 1000, so 100, 200 up to 900, then 1000, 2000 and
                                        // so on.
                                        if (s_iterationCountOrgSelection > 0L)
                                        {
                                            if (s_iterationCountOrgSelection < 1000L && s_iterationCountOrgSelection % 100L == 0L || s_iterationCountOrgSelection >= 1000L && s_iterationCountOrgSelection % 1000L == 0L)
                                                PrintAnalysisRunningTotals(true, s_iterationCountOrgSelection, "");
                                        }

                                        // These become the previous values for the next record;
                                        // they change only for eligible records.
                                        prevSummaryValue1 = itemFieldValue;
                                        prevSummaryValue2 = itemFieldValue2;
                                        prevSummaryValue3 = itemFieldValue3;
                                        prevLabNumber = labFacilityCodeCur;
                                        prevPatientNumber = patientNumberCur;
                                        thisSpecimenBaseline = thisSpecDateCurPri;
                                        prevResPheno = currentResistancePhenotype;
                                    }

                                    // curOrg moves to this record's organism or group code even
                                    // when the record was skipped.
                                    curOrg = (summaryRowLimits) ? thisOrganism.DynamicGroupCode : thisOrganism.Code;

                                    // After every x number of iterations, commit and begin a new transaction
                                    if (s_iterationCountOrgSelection > 0L && s_iterationCountOrgSelection % (long)SQLite_Database.MaximumInsertTransactionRows == 0L || s_thisOrganismRecordCount > 0L && s_thisOrganismRecordCount % (long)SQLite_Database.MaximumInsertTransactionRows == 0L)
                                    {
                                        // Each batch holds at most MaximumInsertTransactionRows
                                        // counted records. The new transaction is the one the
                                        // finally block later commits.
                                        transaction.Commit();
                                        transaction.Dispose();
                                        transaction = conn.BeginTransaction();
                                    }

                                    // Cancel stops reading at once. The method then returns
                                    // without the final tabulation, and the finally block still
                                    // commits.
                                    if (Globals.CancelAnalysis)
                                        break;

                                    firstRecord = false;
                                }

                                if (Globals.CancelAnalysis)
                                    return;

                                // Tabulation otherwise fires only on a change, so the last
                                // organism or group is finished here. RIS studies run the
                                // episode-phenotype summary for options other than the four
                                // listed, and RisOut only for RIS and SusceptibilitySummary.
                                // Profiles, listings, BacTrack and cluster alerts get their own
                                // totals.
                                switch (Globals.Analysis.Study)
                                {
                                    case AnalysisStudyTypes.RIS:
                                    case AnalysisStudyTypes.SusceptibilitySummary:
                                    case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                                    case AnalysisStudyTypes.MultiFileRisAndDistributions:
                                        switch (Globals.s_analysisOptions.OnePerPatientOption)
                                        {
                                            case AnalysisOptions.OnePerPatientOptions.AllIsolates:
                                            case AnalysisOptions.OnePerPatientOptions.FirstIsolateDuringEpisode:
                                            case AnalysisOptions.OnePerPatientOptions.MoreSevereOrganismDuringEpisode:
                                            case AnalysisOptions.OnePerPatientOptions.FirstIsolate:
                                            case AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults:
                                            case AnalysisOptions.OnePerPatientOptions.EARSNetRules:
                                                break;
                                            default:
                                                modAnalysisRoutines.RisAnalysisRoutines.RisInSummarizeEpisodePhenotype();
                                                break;
                                        }

                                        if (Globals.Analysis.Study == AnalysisStudyTypes.SusceptibilitySummary || Globals.Analysis.Study == AnalysisStudyTypes.RIS)
                                            modAnalysisRoutines.RisAnalysisRoutines.RisOut(conn, curOrg, ref prevSummaryValue1, ref prevSummaryValue2, ref prevSummaryValue3);

                                        break;
                                    case AnalysisStudyTypes.ResistanceProfiles:
                                        modAnalysisRoutines.ResistanceProfileRoutines.ResistanceProfileOrgTotals(conn, curOrg);
                                        break;
                                    case AnalysisStudyTypes.IsolateListing:
                                    case AnalysisStudyTypes.IsolateListingSummary:
                                        if (summary)
                                            modAnalysisRoutines.IsolateListingRoutines.VariableSumInfo(conn, prevSummaryValue1, prevSummaryValue2, prevSummaryValue3);
                                        break;
                                    case AnalysisStudyTypes.BacTrack:
                                        modAnalysisRoutines.BacTrackRoutines.SaveBactrackDictionaryInfo(curOrg);
                                        break;
                                    case AnalysisStudyTypes.IsolateAlerts:
                                        modAnalysisRoutines.ExpertRules.ExpertRuleSummary(conn);
                                        break;
                                    case AnalysisStudyTypes.ClusterAlerts:
                                        if (!m1_ClusterAlertsNeedsProfiles)
                                        {
                                            if (summary)
                                            {
                                                modAnalysisRoutines.IsolateListingRoutines.VariableSumInfo(conn, prevSummaryValue1, prevSummaryValue2, prevSummaryValue3);
                                            }
                                        }

                                        break;
                                }
                                // Final totals are printed only when the loop ran to the end
                                // without a cancel.
                                PrintAnalysisFinalTotals(true, s_iterationCountOrgSelection);
                            }
                            finally
                            {
                                // Runs on every exit from the block, including the cancel return
                                // and any exception, and commits whatever the current transaction
                                // holds.
                                transaction.Commit();
                                transaction.Dispose();
                            }
                        }
                    }
                }
            }

        }
    }
}
