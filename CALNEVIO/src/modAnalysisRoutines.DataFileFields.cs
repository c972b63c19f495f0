/*
 * Opens an isolate data file in one of four formats and builds a one-based list of the fields it
 * holds. That list is then matched against the configured lab fields, antibiotics, criteria and
 * expert-rule criteria, and each of them gets a found-in-file flag. SetupStudy resets the shared
 * counters and tables for the selected study before isolates are read. Per isolate,
 * GetAllAntibioticResults writes each antibiotic's result and raw interpretation into the shared
 * drug arrays, and can add expert-rule interpretations. ThisPhenotypeSame compares two
 * interpretation strings, and GetCodeDescription turns summary codes into display text.
 */
using System;
using System.Data.Common;
using System.Data.SQLite;
using System.Windows.Forms.DataVisualization.Charting;
using System.Linq;
using CALNEVIO;
using TorroTec;
using TorroTec.DataManipulation;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        /// <summary>
        /// Open and verify an existing analysis data file
        /// </summary>
        /// <returns>False if invalid data file, otherwise true</returns>
        private static bool AnalysisDataFileOpen(ref DataField[] rawDataFileFields, ref int analysisAsciiDataFileHandle,
            ref string dataFilePath, ref string dataFileName, ref string theDataFileFormat)
        {
            // CheckValidDataFile both validates the file and fills theDataFileFormat by ref, so
            // the switch below runs only on a format it reported. A file that fails validation, or
            // a format with no case here, ends in the false return at the bottom.
            if (modDatabaseTools.CheckValidDataFile(dataFilePath, dataFileName, ref theDataFileFormat))
            {
                // Every array built here is one-based: element 0 stays unused and the fields start
                // at index 1, which the Skip(1) calls in FindDataFileFields rely on.
                switch (theDataFileFormat ?? "")
                {
                    // A text file has no schema to read, so its field list is built from a fixed
                    // layout of 16 common fields followed by one field per configured lab
                    // antibiotic.
                    case var @case when @case == (EncodingHelper.FileTypes.ASCII ?? ""):
                        {
                            // The handle comes from the Visual Basic file-number pool and the file
                            // is left open for sequential input. Only this branch assigns the
                            // handle, and the caller owns it and must close it.
                            analysisAsciiDataFileHandle = Microsoft.VisualBasic.FileSystem.FreeFile();
                            Microsoft.VisualBasic.FileSystem.FileOpen(analysisAsciiDataFileHandle, dataFilePath + dataFileName, Microsoft.VisualBasic.OpenMode.Input);
                            // This count must match the number of fixed assignments below, because
                            // the antibiotic fields are placed starting at usedRawFields + 1.
                            int usedRawFields = 16;

                            // Size is 16 fixed fields plus one per antibiotic plus the unused slot
                            // 0. With 3 antibiotics (UBound 3) the array has 20 elements, and the
                            // drugs sit at 17, 18 and 19.
                            rawDataFileFields = new DataField[usedRawFields + Microsoft.VisualBasic.Information.UBound(s_analysisLabDrugs) + 1];
                            rawDataFileFields[1].dbName = CommonFields.Hidden.Country_A;
                            rawDataFileFields[2].dbName = CommonFields.Hidden.Laboratory;
                            rawDataFileFields[3].dbName = CommonFields.Origin.PatientID;
                            rawDataFileFields[4].dbName = CommonFields.Origin.FirstName;
                            rawDataFileFields[5].dbName = CommonFields.Origin.LastName;
                            rawDataFileFields[6].dbName = CommonFields.Origin.Sex;
                            rawDataFileFields[7].dbName = CommonFields.Origin.Age;
                            rawDataFileFields[8].dbName = CommonFields.Location.Ward;
                            rawDataFileFields[9].dbName = CommonFields.Location.Department;
                            rawDataFileFields[10].dbName = CommonFields.Specimen.SpecimenNumber;
                            rawDataFileFields[11].dbName = CommonFields.Specimen.SpecimenDate;
                            rawDataFileFields[12].dbName = CommonFields.Specimen.SpecimenType;
                            rawDataFileFields[13].dbName = CommonFields.Microbiology.Organism;
                            rawDataFileFields[14].dbName = CommonFields.Hidden.OrganismType;
                            rawDataFileFields[15].dbName = CommonFields.Microbiology.BetaLactamase;
                            rawDataFileFields[16].dbName = CommonFields.Other.Comment;

                            // Antibiotic fields follow the fixed ones in the same order as
                            // s_analysisLabDrugs. Each is named by its complete drug code so that
                            // FindDataFileFields can match it, and each is typed as an antibiotic
                            // field.
                            for (int a = 1, loopTo = Microsoft.VisualBasic.Information.UBound(s_analysisLabDrugs); a <= loopTo; a++)
                            {
                                int fieldIndex = usedRawFields + a;
                                rawDataFileFields[fieldIndex].dbName = s_analysisLabDrugs[a].DrugCodeComplete;
                                rawDataFileFields[fieldIndex].dbType = FieldTypes.Antibiotic;
                            }

                            // Returning true here means only that the layout was set up. Nothing
                            // has been read from the open file yet.
                            return true;
                        }

                    case var case1 when case1 == (DataFileFormats.dBASE ?? ""):
                        {
                            // For dBASE files the validator fills rawDataFileFields by ref from
                            // the file header. The file counts as usable only when the status is
                            // exactly Valid.
                            return dBASE_Library.IsValid_dBASE(dataFilePath + dataFileName, ref rawDataFileFields, true) == dBASE_Library.dBASE_FileStatus.Valid;
                        }

                    case var case2 when case2 == (DataFileFormats.Access ?? ""):
                        {
                            // The connection is built for the isolates table of the chosen file.
                            // The using block closes it whether the schema read succeeds or
                            // throws.
                            var connectionString = DatabaseHelper.GetConnectionString(dataFilePath + dataFileName, false);
                            using (var connection = new System.Data.OleDb.OleDbConnection(connectionString))
                            {
                                connection.Open();

                                // Each schema row describes one column of the isolates table, and
                                // each row becomes one DataField.
                                var schemaTable = AccessManipulationLibrary.Get_AccessSchemaDataTable(connection, DatabaseHelper.IsolatesTableName);

                                // One slot more than the column count keeps the list one-based.
                                // Schema row a goes to slot a + 1, so a table with 10 columns
                                // fills slots 1 through 10.
                                rawDataFileFields = new DataField[schemaTable.Rows.Count + 1];

                                for (int a = 0, loopTo1 = schemaTable.Rows.Count - 1; a <= loopTo1; a++)
                                    rawDataFileFields[a + 1] = ManipulationLibrary.GetDataFieldFromOleDefinition(schemaTable.Rows[a]);

                                return true;
                            }
                        }

                    case var case3 when case3 == (DataFileFormats.SQLite ?? ""):
                        {                            
                            // Same steps as the Access branch, using SQLite schema rows. Both the
                            // connection and the schema table are disposed when the method returns
                            // from inside the blocks.
                            using (var connection = new System.Data.SQLite.SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(dataFilePath + dataFileName, false)))
                            {
                                connection.Open();

                                using (var schemaTable = SQLite_Database.Get_SQLiteSchemaDataTable(connection, DatabaseHelper.IsolatesTableName))
                                {
                                    rawDataFileFields = new DataField[schemaTable.Rows.Count + 1];
                                    for (int a = 0, loopTo1 = schemaTable.Rows.Count - 1; a <= loopTo1; a++)
                                        rawDataFileFields[a + 1] = SQLite_Database.GetDataFieldFromSQLiteSchemaRow(schemaTable.Rows[a]);
                                    return true;
                                }
                            }
                        }
                }
            }

            // Reached for invalid files and for any format string with no matching case. The ref
            // arrays may then hold whatever they held before the call.
            return false;
        }

        /// <summary>
        /// Determines which variables and drugs are available (in file) and which 
        /// are not.
        /// </summary>
        private static void FindDataFileFields(ref DataField[] rawDataFileFields)
        {
            // Marks each configured lab data field as found or not. The check ignores case and
            // skips slot 0 of the raw list. A field missing from the file gets false, and no
            // exception is raised.
            for (int a = 1, loopTo = Microsoft.VisualBasic.Information.UBound(m1_AnalysisLabDataFields); a <= loopTo; a++)
            {
                int fieldIndex = a;
                // The loop index is copied into fieldIndex before the lambda uses it. Any runs at
                // once, so every comparison sees the current field.
                m1_AnalysisLabDataFieldsOtherInfo[a].FieldFoundInFile = System.Linq.Enumerable.Skip(rawDataFileFields, 1).Any(f => (f.dbName.ToUpperInvariant() ?? "") == (m1_AnalysisLabDataFields[fieldIndex].dbName.ToUpperInvariant() ?? ""));
            }

            // Explore for custom drugs and record whether they were found or not.
            for (int a = 1, loopTo1 = Microsoft.VisualBasic.Information.UBound(s_analysisLabDrugs); a <= loopTo1; a++)
            {
                int fieldIndex = a;
                // s_analysisCurrentLabDrugs is indexed in step with s_analysisLabDrugs, so both
                // arrays must have the same bounds. A drug counts as present only if a file column
                // carries its complete drug code.
                Globals.s_analysisCurrentLabDrugs[a].DrugFoundInFile = System.Linq.Enumerable.Skip(rawDataFileFields, 1).Any(f => (f.dbName.ToUpperInvariant() ?? "") == (s_analysisLabDrugs[fieldIndex].DrugCodeComplete.ToUpperInvariant() ?? ""));
            }

            // Make sure criteria fields and drug criteria fields are set appropriately
            for (int a = 1, loopTo2 = Microsoft.VisualBasic.Information.UBound(Globals.s_criteria); a <= loopTo2; a++)
            {
                // A criterion with no variable field (-1) depends on two dates, so it is usable
                // only when the file has both the specimen date and the admission date columns.
                if (Globals.s_criteria[a].VariableFieldNumber == -1)
                {
                    // Both Any calls must succeed. The file names are upper-cased before they are
                    // compared with the CommonFields constants.
                    Globals.s_criteria[a].CriteriaFoundInFile = rawDataFileFields.Skip(1).Any(f => (f.dbName.ToUpperInvariant() ?? "") == (CommonFields.Specimen.SpecimenDate ?? "")) && rawDataFileFields.Skip(1).Any(f => (f.dbName.ToUpperInvariant() ?? "") == (CommonFields.Location.DateOfAdmission ?? ""));
                }
                else
                {
                    int fieldIndex = a;
                    // Other criteria are found when the lab data field named by their
                    // VariableFieldNumber appears in the file.
                    Globals.s_criteria[a].CriteriaFoundInFile = System.Linq.Enumerable.Skip(rawDataFileFields, 1).Any(f => (f.dbName.ToUpperInvariant() ?? "") == (m1_AnalysisLabDataFields[Globals.s_criteria[fieldIndex].VariableFieldNumber].dbName.ToUpperInvariant() ?? ""));
                }
            }

            // Drug criteria point at an antibiotic through AntibioticNumber, and are found when
            // that drug's complete code is a file column.
            for (int a = 1, loopTo3 = Microsoft.VisualBasic.Information.UBound(Globals.s_drugCriteria); a <= loopTo3; a++)
            {
                int fieldIndex = a;
                // AntibioticNumber is used directly as an index into s_analysisLabDrugs, so it
                // must lie within 1..UBound of that array.
                Globals.s_drugCriteria[a].CriteriaFoundInFile = rawDataFileFields.Skip(1).Any(f => (f.dbName.ToUpperInvariant() ?? "") == (s_analysisLabDrugs[Globals.s_drugCriteria[fieldIndex].AntibioticNumber].DrugCodeComplete.ToUpperInvariant() ?? ""));
            }

            // Expert preprocessing criteria (which target Lab Drug)
            for (int a = 1, loopTo4 = Microsoft.VisualBasic.Information.UBound(Globals.s_expertRulesAbxInterpretation); a <= loopTo4; a++)
            {
                // Each expert rule holds its own one-based criteria list. Every criterion is
                // flagged separately, so a rule can have some criteria present and others missing.
                for (int c = 1, loopTo5 = Microsoft.VisualBasic.Information.UBound(Globals.s_expertRulesAbxInterpretation[a].Criteria); c <= loopTo5; c++)
                {
                    int capturedRuleIndex = a;
                    int capturedCriteriaIndex = c;
                    // Both loop indices are copied into locals for the lambda, which resolves the
                    // criterion's VariableFieldNumber into a lab field name.
                    Globals.s_expertRulesAbxInterpretation[a].Criteria[c].CriteriaFoundInFile = rawDataFileFields.Skip(1).Any(f => (f.dbName.ToUpperInvariant() ?? "") == (m1_AnalysisLabDataFields[Globals.s_expertRulesAbxInterpretation[capturedRuleIndex].Criteria[capturedCriteriaIndex].VariableFieldNumber].dbName.ToUpperInvariant() ?? ""));
                }
            }
        }
        /// <summary>
        /// Resets the shared accumulators and tables for the study in Globals.Analysis.Study before
        /// records are processed. It returns false and sets Globals.CancelAnalysis only when a
        /// BacTrack setup fails. Every other path, including study types with no case here, returns
        /// true.
        /// </summary>
        private static bool SetupStudy()
        {
            int a = 0;
            // Cases that share setup are grouped: the RIS and susceptibility-summary variants, the
            // two scatterplot kinds, the two isolate-listing kinds, and the alert and BacTrack
            // studies.
            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.RIS:
                case AnalysisStudyTypes.SusceptibilitySummary:
                case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                case AnalysisStudyTypes.MultiFileRisAndDistributions:
                    {
                        // The beta-lactamase and ESBL counters are shared totals for the whole
                        // run, so they must start at zero before the first isolate.
                        s_betapos = 0f;
                        s_betaneg = 0f;
                        s_esblpos = 0f;
                        s_esblneg = 0f;
                        bool excludeFirstDrug = false;
                        // The reset range covers the lab drugs and then the additional
                        // breakpoints, numbered after them. With UBounds of 40 and 5, indices up
                        // to 45 are reset.
                        int excludeLastDrug = Microsoft.VisualBasic.Information.UBound(Globals.s_analysisCurrentLabDrugs) + Microsoft.VisualBasic.Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints);
                        // Both arguments are passed by ref, so the values held in these locals
                        // after the call are whatever InitializeRisStats left in them.
                        RisAnalysisRoutines.InitializeRisStats(ref excludeFirstDrug, ref excludeLastDrug);

                        // These two One Per Patient options need ALL antibiotic InterpPot flags to be reset to True for now at this point, because 
                        // among a set of a patient's other isolate(s), any instances of a previously "non-included" drug 
                        // could/must CHANGE that flagged status -- and the processing of which 'first found' isolate had a 'non-included' drug 
                        // occurs while one is also processing this set of a patient's isolates
                        if (Globals.s_analysisOptions.OnePerPatientOption > AnalysisOptions.OnePerPatientOptions.Hospital_Isolate)
                            RisAnalysisRoutines.InitializeRisOnePerPatientFlags(false, Microsoft.VisualBasic.Information.UBound(Globals.s_analysisCurrentLabDrugs) + Microsoft.VisualBasic.Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints));

                        // In phenotype-based duplicate mode, the list of phenotypes seen in the
                        // current episode starts fresh as a one-element array, with slot 0 unused.
                        if (Globals.s_analysisOptions.PhenotypeDefinitionUse && Globals.s_analysisOptions.AnalysisDuplicateUnit == AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype) s_currentEpisodePhenotypes = new string[1];

                        // a is passed by ref to SetupRisAndSuscSummary. It starts at 0 and is not
                        // read again in this method.
                        RisAnalysisRoutines.SetupRisAndSuscSummary(ref a);
                        break;
                    }

                case AnalysisStudyTypes.ScatterplotSameTestMethod:
                case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                    {
                        s_graphTot = 0;
                        s_regressTot = 0;
                        // The joint frequency table has one row per histogram bar of the X-axis
                        // drug's test method and one column per bar of the Y-axis drug's. Each
                        // drug's TestMethod is mapped through Globals.s_mic to pick the bar count,
                        // and the +1 keeps both dimensions one-based.
                        s_nxy = new int[Globals.s_analysisOptions.NumBarsHistogram[Globals.s_mic[(int)s_analysisLabDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod]] + 1, Globals.s_analysisOptions.NumBarsHistogram[Globals.s_mic[(int)s_analysisLabDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod]] + 1];
                        s_sumy = 0f;
                        s_sumx = 0f;
                        s_sumy2 = 0f;
                        s_sumx2 = 0f;
                        s_sumxy = 0f;
                        break;
                    }

                case AnalysisStudyTypes.ResistanceProfiles:
                    {
                        // Profile studies keep their state in the profile listing and summary
                        // tables, so no counters are reset here.
                        ResistanceProfileRoutines.SetupProfileListingAndSummaryTables();
                        break;
                    }

                case AnalysisStudyTypes.IsolateListing:
                case AnalysisStudyTypes.IsolateListingSummary:
                    {
                        // Both listing kinds share the same setup. Only the full listing can also
                        // ask for changed recordset interpretations.
                        IsolateListingRoutines.SetupIsolateListingAndSummary();
                        if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing)
                        {
                            // Both operands are evaluated. Either line-list interpretations or
                            // isolate alerts is enough to make the records carry updated
                            // interpretations.
                            if (Globals.s_analysisOptions.LineListTestInterpretations | Globals.Analysis.LineListingIsolateAlerts)
                                s_modifyAnalysisRecordsetInterpretations = true;
                        }

                        // Additional resistance, multi-drug resistance alerts
                        if (Globals.s_analysisAlerts.ShowLowFrequencyAlerts)
                        {
                            // FileExists takes this flag by ref. Its value after the call is not
                            // used here.
                            bool shouldChangeAlertSettingIfFileIsMissing = false;
                            // A missing lookup file switches low-frequency alerts off for this run
                            // instead of cancelling it. Only a failed SetupBacTrack cancels.
                            if (!modDatabaseTools.FileExists(Globals.ApplicationPath, BacTrackFileName, false, ref shouldChangeAlertSettingIfFileIsMissing))
                            {
                                Globals.s_analysisAlerts.ShowLowFrequencyAlerts = false;
                            }
                            else
                            {
                                // The flag is set before SetupBacTrack, so that setup and later
                                // processing know that BacTrack lookups serve the listing alerts.
                                s_bacTrackLookUpRisFile = true;
                                if (!modAnalysisRoutines.BacTrackRoutines.SetupBacTrack())
                                {
                                    // Setting CancelAnalysis together with the false return lets
                                    // the caller stop the analysis before any record is read.
                                    Globals.CancelAnalysis = true;
                                    return false;
                                }
                            }
                        }

                        break;
                    }

                case AnalysisStudyTypes.BacTrack:
                    {
                        // Initialize values made available in the PrintDrugFormat Pre-Processing
                        bool resetOnlyNonInclusions = false;
                        int lastDrugToReset = Microsoft.VisualBasic.Information.UBound(Globals.s_analysisCurrentLabDrugs);
                        // The BacTrack study resets statistics only over the lab drugs, not the
                        // additional breakpoints. The RIS case covers both.
                        RisAnalysisRoutines.InitializeRisStats(ref resetOnlyNonInclusions, ref lastDrugToReset);

                        // As in the other BacTrack paths, a failed setup cancels the run and
                        // returns false.
                        if (!modAnalysisRoutines.BacTrackRoutines.SetupBacTrack())
                        {
                            Globals.CancelAnalysis = true;
                            return false;
                        }
                        
                        break;
                    }

                case AnalysisStudyTypes.IsolateAlerts:
                    {
                        // Isolate alerts need both the BacTrack lookup and recordset
                        // interpretations that can be changed. The second flag is set only after
                        // setup succeeds.
                        s_bacTrackLookUpRisFile = true;
                        if (!modAnalysisRoutines.BacTrackRoutines.SetupBacTrack())
                        {
                            Globals.CancelAnalysis = true;
                            return false;
                        }
                        // Set only after SetupBacTrack succeeds, so a cancelled run leaves it as
                        // it was.
                        s_modifyAnalysisRecordsetInterpretations = true;
                        break;
                    }

                case AnalysisStudyTypes.ClusterAlerts:
                    {
                        // Higher priority User-Defined Statistical Summary data is required
                        if (m1_AnalysisSummaryRowVariable1 == -1 | m1_AnalysisSummaryRowVariable2 == -1 | m1_AnalysisSummaryRowVariable3 == -1)
                        {
                            // Any of the three summary row variables still at -1 means no full
                            // user-defined summary exists. Cluster alerts then fall back to
                            // resistance profiles.
                            m1_ClusterAlertsNeedsProfiles = true;
                        }
                        else
                        {
                            m1_ClusterAlertsNeedsProfiles = false;
                        }

                        // The flag decides which tables are prepared, and it remains in
                        // m1_ClusterAlertsNeedsProfiles for use after this method.
                        if (m1_ClusterAlertsNeedsProfiles)
                        {
                            ResistanceProfileRoutines.SetupProfileListingAndSummaryTables();
                        }
                        else
                        {
                            IsolateListingRoutines.SetupIsolateListingAndSummary();
                        }
                        
                        break;
                    }
            }
            
            // Study types without a case, and all cases that did not cancel, return true.
            return true;
        }
        /// <summary>
        /// Compares two per-antibiotic interpretation strings one character position at a time.
        /// PhenotypeSame is set to true as soon as a conflicting pair is found, and the method then
        /// returns false. It returns true only when no conflict is found. In that case it may also
        /// copy values from firstPhenotype into secondPhenotype, which is changed by ref.
        /// </summary>
        private static bool ThisPhenotypeSame(ref string firstPhenotype, ref string secondPhenotype, ref bool updateMissings, ref bool updateIntermediates)
        {
            int a;

            bool PhenotypeSame = false;

            string thisInterp;
            string currentInterp;

            // Either every position in firstPhenotype is compared, or only the positions listed in
            // ByPhenotypeAntibiotics.
            if (Globals.s_analysisOptions.PhenotypeAntibioticsAllUse == true)
            {
                // The length of firstPhenotype bounds the loop. Mid on a shorter secondPhenotype
                // gives an empty string, which is treated as a missing value further down.
                int loopTo = Microsoft.VisualBasic.Strings.Len(firstPhenotype);
                for (a = 1; a <= loopTo; a++)
                {
                    thisInterp = Microsoft.VisualBasic.Strings.Mid(firstPhenotype, a, 1);
                    currentInterp = Microsoft.VisualBasic.Strings.Mid(secondPhenotype, a, 1);
                    // A blank or "-" in the first phenotype means no result, so that position can
                    // never produce a conflict.
                    if ((thisInterp ?? "") != " " & (thisInterp ?? "") != "-")
                    {
                        // In major-difference mode only opposite results conflict: R against S and
                        // + against -. Intermediates and unknown characters are skipped.
                        if (Globals.s_analysisOptions.PhenotypeDifferencesMajorUse == true)
                        {
                            switch (thisInterp ?? "")
                            {
                                // Example: first "R" and second "S" is a conflict. First "R" and
                                // second "I" is not, because R conflicts only with S here.
                                case "R":
                                    {
                                        if ((currentInterp ?? "") == "S")
                                        {
                                            PhenotypeSame = true;
                                            break;
                                        }

                                        break;
                                    }

                                case "S":
                                    {
                                        if ((currentInterp ?? "") == "R")
                                        {
                                            PhenotypeSame = true;
                                        }

                                        break;
                                    }

                                case "+":
                                    {
                                        if ((currentInterp ?? "") == "-")
                                        {
                                            PhenotypeSame = true;
                                        }

                                        break;
                                    }

                                case "-":
                                    {
                                        if ((currentInterp ?? "") == "+")
                                        {
                                            PhenotypeSame = true;
                                        }

                                        break;
                                    }

                                // continue moves to the next position without checking the flag,
                                // which is fine because nothing in this pass set it.
                                default:
                                    {
                                        continue;
                                    }
                            }
                        }
                        else
                        {
                            switch (thisInterp ?? "")
                            {
                                case "R":
                                    {
                                        if ((currentInterp ?? "") != "R")
                                        {
                                            PhenotypeSame = true;
                                        }

                                        break;
                                    }

                                case "S":
                                    {
                                        if ((currentInterp ?? "") != "S")
                                        {
                                            PhenotypeSame = true;
                                        }

                                        break;
                                    }

                                case "I":
                                    {
                                        if ((currentInterp ?? "") != "I")
                                        {
                                            PhenotypeSame = true;
                                        }

                                        break;
                                    }

                                case "+":
                                    {
                                        if ((currentInterp ?? "") == "-")
                                        {
                                            PhenotypeSame = true;
                                        }

                                        break;
                                    }

                                case "-":
                                    {
                                        if ((currentInterp ?? "") == "+")
                                        {
                                            PhenotypeSame = true;
                                        }

                                        break;
                                    }
                            }
                        }

                        // The first conflict ends the scan, since one difference settles the
                        // result.
                        if (PhenotypeSame == true)
                        {
                            break;
                        }
                    }
                }
            }
            else
            {
                // Entries of ByPhenotypeAntibiotics are one-based character positions within the
                // phenotype strings. Slot 0 is skipped.
                int loopTo2 = Microsoft.VisualBasic.Information.UBound(Globals.s_analysisOptions.ByPhenotypeAntibiotics);
                for (a = 1; a <= loopTo2; a++)
                {
                    // Only the listed positions are read. If the first three entries are 2, 5 and
                    // 9, only those characters of each string are compared.
                    thisInterp = Microsoft.VisualBasic.Strings.Mid(firstPhenotype, Globals.s_analysisOptions.ByPhenotypeAntibiotics[a], 1);
                    currentInterp = Microsoft.VisualBasic.Strings.Mid(secondPhenotype, Globals.s_analysisOptions.ByPhenotypeAntibiotics[a], 1);
                    // The same blank or "-" skip rule applies as in the all-antibiotics loop.
                    if ((thisInterp ?? "") != " " & (thisInterp ?? "") != "-")
                    {
                        if (Globals.s_analysisOptions.PhenotypeDifferencesMajorUse == true)
                        {
                            switch (thisInterp ?? "")
                            {
                                case "R":
                                    {
                                        if ((currentInterp ?? "") == "S")
                                        {
                                            PhenotypeSame = true;
                                            break;
                                        }

                                        break;
                                    }

                                case "S":
                                case "S?":
                                    {
                                        if ((currentInterp ?? "") == "R")
                                        {
                                            PhenotypeSame = true;
                                        }

                                        break;
                                    }

                                case "+":
                                    {
                                        if ((currentInterp ?? "") == "-")
                                        {
                                            PhenotypeSame = true;
                                        }

                                        break;
                                    }

                                case "-":
                                    {
                                        if ((currentInterp ?? "") == "+")
                                        {
                                            PhenotypeSame = true;
                                        }

                                        break;
                                    }

                                default:
                                    {
                                        continue;
                                    }
                            }
                        }
                        else
                        {
                            switch (thisInterp ?? "")
                            {
                                case "R":
                                    {
                                        if ((currentInterp ?? "") != "R")
                                        {
                                            PhenotypeSame = true;
                                        }

                                        break;
                                    }

                                case "S":
                                    {
                                        if ((currentInterp ?? "") != "S")
                                        {
                                            PhenotypeSame = true;
                                        }

                                        break;
                                    }

                                case "I":
                                    {
                                        if ((currentInterp ?? "") != "I")
                                        {
                                            PhenotypeSame = true;
                                        }

                                        break;
                                    }

                                case "+":
                                    {
                                        if ((currentInterp ?? "") == "-")
                                        {
                                            PhenotypeSame = true;
                                        }

                                        break;
                                    }

                                case "-":
                                    {
                                        if ((currentInterp ?? "") == "+")
                                        {
                                            PhenotypeSame = true;
                                        }

                                        break;
                                    }
                            }
                        }

                        if (PhenotypeSame == true)
                        {
                            break;
                        }
                    }
                }
            }

            // Additionally, update any 'missing' interpretations with the newly found value, as desired.
            // Otherwise, on equality check for 'missings' is necessary too, when intermediates may want to be updated.
            if (PhenotypeSame == false)
            {
                // Values are updated only when no conflict was found and at least one update
                // option is on. The loop always runs over every position of firstPhenotype, even
                // when only selected antibiotics were compared.
                if ((updateMissings | updateIntermediates) == true)
                {
                    int loopTo3 = Microsoft.VisualBasic.Strings.Len(firstPhenotype);
                    for (a = 1; a <= loopTo3; a++)
                    {
                        thisInterp = Microsoft.VisualBasic.Strings.Mid(firstPhenotype, a, 1);
                        currentInterp = Microsoft.VisualBasic.Strings.Mid(secondPhenotype, a, 1);
                        // The switch is on the second phenotype's value: a definite value is kept,
                        // an intermediate may be replaced, and a missing value may be filled.
                        switch (currentInterp ?? "")
                        {
                            case "R":
                            case "S":
                            case "+":
                            case "-":
                                {
                                    // [Update any found interpretations] - is done using GetCleanInterp()
                                    break;
                                }

                            case "I":
                                {
                                    // Target policy basis: [We *want* to update any intermediates if the intermediates "config" is set to true
                                    // and ONLY when the current interpretation contains a breakpoint result to overwrite with, such as an "R" or "S"]
                                    // Otherwise, [Update any found interpretations] - is done using GetCleanInterp()

                                    if (updateIntermediates == true)
                                    {
                                        // Example in major mode: first "RSR" and second "RSI" do
                                        // not conflict, since R conflicts only with S. With
                                        // updateIntermediates on, position 3 of the second string
                                        // becomes "R".
                                        switch (thisInterp ?? "")
                                        {
                                            case "R":
                                            case "S":
                                                {
                                                    // MidStmtStr overwrites one character of
                                                    // secondPhenotype in place. Through ref the caller's
                                                    // string changes.
                                                    Microsoft.VisualBasic.CompilerServices.StringType.MidStmtStr(ref secondPhenotype, a, 1, thisInterp);
                                                    break;
                                                }
                                        }
                                    }
                                    break;
                                }

                            default:
                                {
                                    // Example in major mode: first "RSI" and second "R I" do not
                                    // conflict at position 2, since S conflicts only with R. With
                                    // updateMissings on, position 2 is filled and the second
                                    // string becomes "RSI".
                                    switch (currentInterp ?? "")
                                    {
                                        case " ":
                                        case "-":
                                        case "?":
                                        case "":
                                            {
                                                // [Update this missing interpretation] - is what it's about
                                                // Since [update any found interpretations] is done using GetCleanInterp()
                                                // the first comparison should do for both found and missing interpretations. 
                                                if (updateMissings == true)
                                                {
                                                    // A blank in the first phenotype is never copied, so
                                                    // a missing value is filled only with an actual
                                                    // value.
                                                    if ((thisInterp ?? "") != " ")
                                                        Microsoft.VisualBasic.CompilerServices.StringType.MidStmtStr(ref secondPhenotype, a, 1, thisInterp);
                                                }

                                                break;
                                            }
                                    }

                                    break;
                                }
                        }
                    }
                }

                // True is returned here whether or not any updates were made.
                return true;
            }

            else
            {
                // At least one conflict was found, and secondPhenotype is left unchanged.
                return false;
            }
        }
        /// <summary>
        /// Turns one summary code into display text according to the field being summarised.
        /// Organisms, specimen types and wards are looked up, and ages are shown either as given or
        /// as an age-group label. Everything else is shown as the code itself. The result is always
        /// written back through theSummaryDescription.
        /// </summary>
        private static void GetCodeDescription(string theFieldName, string theSummaryValue, ref string theSummaryDescription)
        {
            var theOrganism = new Organism();
            theOrganism.Initialize();

            switch (theFieldName ?? "")
            {
                case var @case when @case == (CommonFields.Microbiology.Organism ?? ""):
                {
                    // The incoming description seeds the organism name, and MatchOrganism then
                    // replaces it from the all-organisms table.
                    theOrganism.Code = theSummaryValue;
                    theOrganism.Name = theSummaryDescription;
                    // After the lookup, the organism's Name becomes the description.
                    TorroTec.CodeLookup.MatchOrganism(ref theOrganism, Globals.s_allOrganismsTable);
                    theSummaryDescription = theOrganism.Name;
                        break;
                    }

                case var case1 when case1 == (CommonFields.Specimen.SpecimenType ?? ""):
                    {
                        string tempFlag = "";
                        // The lookup writes the description by ref. The flag it returns is not
                        // used.
                        modDatabaseTools.MatchSpecTypeCode(theSummaryValue, ref theSummaryDescription, ref tempFlag);
                        break;
                    }

                case var case2 when case2 == (CommonFields.Location.Ward ?? ""):
                    {
                        string tempCode = "";
                        string tempCodeDesc = "";
                        string tempFlag = "";
                        // Both the code and the description are passed by ref. Only the
                        // description is used afterwards, and the extra code, code description and
                        // flag outputs are thrown away.
                        modDatabaseTools.MatchLocationCode(ref theSummaryValue, ref theSummaryDescription, ref tempCode, ref tempCodeDesc, ref tempFlag);
                        break;
                    }

                case var case3 when case3 == (CommonFields.Origin.Age ?? ""):
                    {
                        // With age grouping off, the raw age value is shown as it is.
                        if (Globals.Analysis.SummarizeAgeGroup == false)
                        {
                            theSummaryDescription = theSummaryValue;
                        }
                        else
                        {
                            // Grouped ages arrive as two-character codes. The fixed codes below
                            // get fixed labels built from the localised month and year words.
                            switch (theSummaryValue ?? "")
                            {
                                case "  ":
                                    {
                                        theSummaryDescription = "";
                                        break;
                                    }

                                // "0m" and "1m" are the month-based groups under one year. "00" is
                                // shown as under one year, and "0h" as 100 years or more.
                                case "0m":
                                    {
                                        theSummaryDescription = "<1 " + TorroTec.TorroTec_Resources.Resources.Month;
                                        break;
                                    }

                                case "1m":
                                    {
                                        theSummaryDescription = "1 " + TorroTec.TorroTec_Resources.Resources.Month + " - 1 " + TorroTec.TorroTec_Resources.Resources.Year;
                                        break;
                                    }

                                case "0h":
                                    {
                                        theSummaryDescription = ">=100 " + TorroTec.TorroTec_Resources.Resources.Years;
                                        break;
                                    }

                                case "00":
                                    {
                                        theSummaryDescription = "<1 " + TorroTec.TorroTec_Resources.Resources.Year;
                                        break;
                                    }

                                default:
                                    {
                                        // Other codes are read as decades. The first character is
                                        // joined with the number 9, which C# turns into text, to
                                        // give the top of the range. For "20" the result is "20",
                                        // then the hyphen spacer, then "29".
                                        theSummaryDescription = theSummaryValue + TorroTec.TextConstants.HyphenSpacer + Microsoft.VisualBasic.Strings.Left(theSummaryValue, 1) + 9;
                                        break;
                                    }
                            }
                        }

                        break;
                    }

                default:
                    {
                        // Fields without a lookup show the summary value unchanged.
                        theSummaryDescription = theSummaryValue;
                        break;
                    }
            }

            // Every branch ends here. The description is trimmed, passed through Truncate(50), and
            // trimmed again, so surrounding spaces never remain.
            theSummaryDescription = theSummaryDescription.Trim().Truncate(50).Trim();
        }
        /// <summary>
        /// For the current record, this finds each antibiotic's result, test method and S and R
        /// breakpoints, and turns them into a raw interpretation with GetRawInterpretation. The
        /// values are stored in s_analysisCurrentLabDrugs, or in
        /// s_analysisCurrentDrugAdditionalBreakpoints for indices past the lab drugs. When asked,
        /// it then applies the matching expert rules and stores an expert interpretation for every
        /// drug, so the raw values must be filled before the rules run.
        /// </summary>
        private static void GetAllAntibioticResults(SQLiteDataReader inputReader, bool getExpertInterpretations, Organism currentRecordOrg)
        {
            int theCurrentAntibioticSet = 0;
            int additionalBreakpointIndex = 0;
            string eucastBreakpointCode = string.Empty;
            float currentResultValue = 0f;
            float finalResultValue;
            string currentResultString = string.Empty;
            string finalResultString = string.Empty;
            int currentTestMethod = 0;
            int finalTestMethod = 0;
            float currentBreakpointS = 0f;
            float finalBreakpointS = 0f;
            float currentBreakpointR = 0f;
            float finalBreakpointR = 0f;
            string drugClass = string.Empty;
            string proxies_orgClassCodes = string.Empty;
            bool hasInterpretiveBPs = false;

            // Expert Rules for Antibiotic Interpretation 
            ExpertRule theRule;
            theRule = new ExpertRule();
            theRule.Initialize();

            // Starts empty and is passed by ref to the expert-rule lookup, which can fill it with
            // the antibiotics that a rule affects.
            bool[] implicatedAntibiotics = Array.Empty<bool>();


            // Both arrays keep slot 0 unused, so each Count - 1 is its upper bound. With 40 lab
            // drugs and 5 additional breakpoints, i runs from 1 to 45.
            int lastAbt = Enumerable.Count(Globals.s_analysisCurrentLabDrugs) - 1 + (Enumerable.Count(Globals.s_analysisCurrentDrugAdditionalBreakpoints) - 1);

            for (int i = 1, loopTo = lastAbt; i <= loopTo; i++)
            {
                int finalIndex = i;
                // Without combined test methods, and always for the additional breakpoints, each
                // index is read on its own. Both operands of | are evaluated.
                if (Globals.s_analysisOptions.CombineTestMethods == false | i > Microsoft.VisualBasic.Information.UBound(Globals.s_analysisCurrentLabDrugs))
                {
                    // First, try to find the current interpretation value
                    GetAntibioticBreakpointIndividual(Globals.s_analysisCurrentLabDrugs, finalIndex, ref theCurrentAntibioticSet, ref additionalBreakpointIndex, ref currentTestMethod, ref currentBreakpointS, ref currentBreakpointR, ref eucastBreakpointCode, ref drugClass, ref hasInterpretiveBPs);
                    // The result at theCurrentAntibioticSet
                    currentResultString = GetAntibioticResultIndividualString(inputReader, currentTestMethod, theCurrentAntibioticSet, ref currentResultValue);
                }
                else
                {
                    // When test methods are combined, a lab drug with proxy numbers takes its
                    // value from the first proxy set that has a non-zero result. A drug with no
                    // proxies gets a zero result.
                    if (!string.IsNullOrEmpty(s_analysisLabDrugs[i].ProxyDrugNumbers))
                    {
                        finalResultValue = 0f;
                        finalResultString = string.Empty;
                        finalTestMethod = 0;
                        finalBreakpointS = 0f;
                        finalBreakpointR = 0f;
                        proxies_orgClassCodes = string.Empty;
                        // This will find the breakpoint for the other antibiotic in the set matching the proxy number (only).
                        int antibioticSetCount;
                        // ProxyDrugNumbers holds five-character slots, and each slot's first four
                        // characters are a drug number. For a string of nine characters, (9 + 1) /
                        // 5 gives 2 sets, read from positions 1 and 6.
                        antibioticSetCount = (int)Math.Round((double)(s_analysisLabDrugs[i].ProxyDrugNumbers.Length + 1) / 5d);

                        // Multiple antibiotic sets exist for Proxy/Combine drugs
                        // 1) Loop through each (guideline applicable) antibiotic set
                        for (int j = 1, loopTo1 = antibioticSetCount; j <= loopTo1; j++)
                        {
                            // Val reads the four-character slot as a number, which becomes the
                            // drug index whose breakpoints and result are looked up next.
                            finalIndex = (int)Math.Round(Microsoft.VisualBasic.Conversion.Val(Microsoft.VisualBasic.Strings.Mid(s_analysisLabDrugs[i].ProxyDrugNumbers, 1 + (j - 1) * 5, 4)));
                            // 2) For each antibiotic set, find the current (Proxy/Combine) interpretation value; the first non-zero result found is kept
                            GetAntibioticBreakpointIndividual(Globals.s_analysisCurrentLabDrugs, finalIndex, ref theCurrentAntibioticSet, ref additionalBreakpointIndex, ref currentTestMethod, ref currentBreakpointS, ref currentBreakpointR, ref eucastBreakpointCode, ref drugClass, ref hasInterpretiveBPs);
                            // 3) The result at the current proxy/combine test method
                            currentResultString = GetAntibioticResultIndividualString(inputReader, currentTestMethod, theCurrentAntibioticSet, ref currentResultValue);

                            // A zero result means no result for that set. Only non-zero results
                            // record a test method or can become the chosen value.
                            if (currentResultValue != 0f)
                            {
                                // 4a) Detection of more than one test result for combined drug names - record the test methods found
                                if (Microsoft.VisualBasic.Strings.InStr(Globals.s_analysisCurrentLabDrugs[i].ProxyTestMethodsFound, ((int)s_analysisLabDrugs[theCurrentAntibioticSet].TestMethod).ToString(), Microsoft.VisualBasic.CompareMethod.Binary) == 0)
                                {
                                    // The test method code is appended as text only if it is not
                                    // already present, so ProxyTestMethodsFound lists each method
                                    // once, such as "12" for methods 1 and 2.
                                    Globals.s_analysisCurrentLabDrugs[i].ProxyTestMethodsFound +=
((int)s_analysisLabDrugs[theCurrentAntibioticSet].TestMethod).ToString();
                                }

                                // Only the first non-zero set is kept. Later sets can still add
                                // their test methods but never replace the chosen result.
                                if (finalResultValue == 0f)
                                {
                                    finalResultValue = currentResultValue;
                                    finalResultString = currentResultString;
                                    finalTestMethod = currentTestMethod;
                                    finalBreakpointS = currentBreakpointS;
                                    finalBreakpointR = currentBreakpointR;
                                    proxies_orgClassCodes = drugClass;
                                }
                            }
                        }

                        // The chosen set's values are copied into the current variables, so the
                        // shared interpretation and storage code below treats proxy and direct
                        // drugs alike. finalIndex is reset to i.
                        currentResultValue = finalResultValue;
                        currentResultString = finalResultString;
                        currentTestMethod = finalTestMethod;
                        currentBreakpointS = finalBreakpointS;
                        currentBreakpointR = finalBreakpointR;
                        drugClass = proxies_orgClassCodes;
                        finalIndex = i;
                    }
                    else
                    {
                        // With no proxies under combined methods, the value, result string, test
                        // method and breakpoints are cleared.
                        currentResultValue = 0f;
                        currentResultString = string.Empty;
                        currentTestMethod = 0;
                        currentBreakpointS = 0f;
                        currentBreakpointR = 0f;
                    }
                }

                // 5) Return the interpretation value
                string thisAntibioticValueRaw = GetRawInterpretation(ref currentResultValue, ref currentResultString, (Drug.TestCodes)currentTestMethod, ref currentBreakpointS, ref currentBreakpointR, drugClass, hasInterpretiveBPs);
                // In phenotype-based duplicate mode, an empty interpretation is stored as "-".
                // ThisPhenotypeSame skips "-" in the first phenotype and can fill it with
                // updateMissings.
                if (Globals.s_analysisOptions.PhenotypeDefinitionUse && Globals.s_analysisOptions.AnalysisDuplicateUnit == AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype && string.IsNullOrEmpty(thisAntibioticValueRaw))
                    thisAntibioticValueRaw = "-";

                // Indices up to the lab-drug upper bound are stored on the lab drug. Higher
                // indices go to the additional breakpoints.
                if (i <= Enumerable.Count(Globals.s_analysisCurrentLabDrugs) - 1)
                {
                    additionalBreakpointIndex = 0;
                    Globals.s_analysisCurrentLabDrugs[i].TestResultValue = currentResultValue;
                    Globals.s_analysisCurrentLabDrugs[i].TestResultString = currentResultString;
                    Globals.s_analysisCurrentLabDrugs[i].TestInterpretationRaw = thisAntibioticValueRaw;
                }

                else
                {
                    // finalIndex equals i on this path. With 40 lab drugs, i = 42 stores into
                    // additional breakpoint 2.
                    additionalBreakpointIndex = finalIndex - Microsoft.VisualBasic.Information.UBound(Globals.s_analysisCurrentLabDrugs);
                    Globals.s_analysisCurrentDrugAdditionalBreakpoints[additionalBreakpointIndex].TestResultValue = currentResultValue;
                    Globals.s_analysisCurrentDrugAdditionalBreakpoints[additionalBreakpointIndex].TestResultString = currentResultString;
                    Globals.s_analysisCurrentDrugAdditionalBreakpoints[additionalBreakpointIndex].TestInterpretationRaw = thisAntibioticValueRaw;
                }
            }

            // Expert interpretations are produced only when the caller asks and the analysis
            // options enable them.
            if (getExpertInterpretations)
            {
                // GetApplicableExpertRules fills this by ref with the indices of the rule groups
                // that apply to this isolate. GetExpertInterpretation then reads them for each
                // drug.
                int[] targetedRuleGroupIndices = new int[1];
                if (Globals.s_analysisOptions.UseExpertInterpretations)
                {
                    string isolateSourceName = "DATA ANALYSIS";

                    bool preferEsblResult = false;
                    int synergyScreenIsolateCode = 0;

                    // The rule lookup uses the record reader, the isolate's organism and the raw
                    // interpretations stored above. That is why it has to run after the result
                    // loop.
                    modAnalysisRoutines.ExpertRules.GetApplicableExpertRules(ref isolateSourceName, ref Globals.s_expertRulesAbxInterpretation, ref targetedRuleGroupIndices,
                        ref theRule, ref preferEsblResult, ref Globals.s_labDataFields, ref m1_AnalysisLabDataFieldsOtherInfo,
                        inputReader, null, currentRecordOrg, ref synergyScreenIsolateCode, ref Globals.s_labDrugs, 
                        ref Globals.s_analysisCurrentLabDrugs, ref s_retrieveImplicatedAntibiotics, ref implicatedAntibiotics);

                    // This is the same combined count as lastAbt, so every drug given a raw
                    // interpretation is also given an expert one.
                    var joinCount = Enumerable.Count(Globals.s_analysisCurrentLabDrugs) - 1 + (Enumerable.Count(Globals.s_analysisCurrentDrugAdditionalBreakpoints) - 1);

                    // Lab drugs and additional breakpoints are walked in one index range. An
                    // additional breakpoint is passed to GetExpertInterpretation with its own
                    // array and its local index.
                    for (int i = 1, loopTo = joinCount; i <= loopTo; i++)
                    {
                        if (i <= Enumerable.Count(Globals.s_analysisCurrentLabDrugs) - 1)
                        {
                            Globals.s_analysisCurrentLabDrugs[i].TestInterpretationExpert = modAnalysisRoutines.ExpertRules.GetExpertInterpretation(Globals.s_expertRulesAbxInterpretation, targetedRuleGroupIndices, Globals.s_labDrugs, Globals.s_analysisCurrentLabDrugs, i);
                        }
                        else
                        {
                            // With 40 lab drugs, i = 43 maps to additional breakpoint 3.
                            additionalBreakpointIndex = i - (Enumerable.Count(Globals.s_analysisCurrentLabDrugs) - 1);
                            Globals.s_analysisCurrentDrugAdditionalBreakpoints[additionalBreakpointIndex].TestInterpretationExpert = modAnalysisRoutines.ExpertRules.GetExpertInterpretation(Globals.s_expertRulesAbxInterpretation, targetedRuleGroupIndices, Globals.s_labDrugs, Globals.s_analysisCurrentDrugAdditionalBreakpoints, additionalBreakpointIndex);
                        }
                    }
                }
            }
        }
    }
}
