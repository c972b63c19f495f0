/*
 * Prepares the data file and per-study state for an analysis, then turns each record's antibiotic
 * results into interpretations. The arrays it uses, both module-wide and in Globals, are filled
 * from index 1, with slot 0 left unused. AnalysisDataFileOpen reads the field list of an ASCII,
 * dBASE, Access or SQLite file into rawDataFileFields. FindDataFileFields matches that list,
 * ignoring case, against the lab fields, drugs, criteria and expert-rule criteria, and sets their
 * found-in-file flags. SetupStudy resets the totals and tables for the chosen study type.
 * GetAllAntibioticResults, ThisPhenotypeSame and GetCodeDescription then interpret a record's
 * results, compare and merge phenotype strings, and turn a summary code into display text.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Data.SQLite;
using System.Linq;

using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

using TorroTec;
using TorroTec.DataManipulation;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        /// <summary>
        /// Returns true once rawDataFileFields holds the file's field definitions, starting at
        /// index 1. It returns false when the file fails CheckValidDataFile or its format matches
        /// none of the four cases. dataFilePath and dataFileName are joined with no separator, so
        /// the path needs its own trailing separator. Exceptions from opening a connection are not
        /// caught here and reach the caller.
        /// </summary>
        private static bool AnalysisDataFileOpen(ref DataField[] rawDataFileFields, ref int analysisAsciiDataFileHandle,
            ref string dataFilePath, ref string dataFileName, ref string theDataFileFormat)
        {
            // CheckValidDataFile receives theDataFileFormat by ref; the switch below branches on
            // the value it holds after that call.
            if (modDatabaseTools.CheckValidDataFile(dataFilePath, dataFileName, ref theDataFileFormat))
            {
                // A null format becomes "" here, and each case constant gets the same
                // null-to-empty treatment, so the string comparisons below never see null.
                switch (theDataFileFormat ?? "")
                {
                    case var @case when @case == (EncodingHelper.FileTypes.ASCII ?? ""):
                        {
                            // The ASCII file is opened for input and left open when the method
                            // returns. Its handle goes back to the caller through
                            // analysisAsciiDataFileHandle.
                            analysisAsciiDataFileHandle = FileSystem.FreeFile();
                            FileSystem.FileOpen(analysisAsciiDataFileHandle, dataFilePath + dataFileName, OpenMode.Input, OpenAccess.Default);
                            int fieldOffset = 16; // files hard-coded for 16 fields
                            // ASCII files carry no header, so the field list is built from a fixed
                            // layout: 16 fixed fields at slots 1 to 16, then one slot per lab
                            // drug. For example, if s_analysisLabDrugs has an upper bound of 30,
                            // the array length is 16 + 30 + 1 = 47, and drugs fill slots 17 to 46.
                            rawDataFileFields = new DataField[fieldOffset + Information.UBound(s_analysisLabDrugs, 1) + 1];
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
                            // Drug number n lands at slot 16 + n. Its name is the drug's complete
                            // code and its type is Antibiotic, which is what FindDataFileFields
                            // compares against DrugCodeComplete.
                            int antibioticFieldMax = Information.UBound(s_analysisLabDrugs, 1);
                            for (int fieldIndex = 1, drugCode; fieldIndex <= antibioticFieldMax; fieldIndex++)
                            {
                                drugCode = fieldOffset + fieldIndex;
                                rawDataFileFields[drugCode].dbName = s_analysisLabDrugs[fieldIndex].DrugCodeComplete;
                                rawDataFileFields[drugCode].dbType = FieldTypes.Antibiotic;
                            }
                            return true;
                        }

                    case var case1 when case1 == (DataFileFormats.dBASE ?? ""):
                        {
                            // rawDataFileFields is passed by ref to the dBASE library, which is
                            // the only place it can be set on this path. The result is true only
                            // for the dBASE_FileOK status.
                            return TorroTec.dBASE_Library.IsValid_dBASE(dataFilePath + dataFileName, ref rawDataFileFields, true) == TorroTec.dBASE_Library.dBASE_FileStatus.dBASE_FileOK;
                        }

                    case var case2 when case2 == (DataFileFormats.Access ?? ""):
                        {
                            // The using block disposes the connection even though the method
                            // returns from inside it.
                            using (var connection = new OleDbConnection(DatabaseHelper.GetConnectionString(dataFilePath + dataFileName, false)))
                            {
                                connection.Open();
                                var tableSchema = AccessManipulationLibrary.Get_AccessSchemaDataTable(connection, DatabaseHelper.IsolatesTableName);
                                // One extra slot keeps the list 1-based: schema row r goes to slot
                                // r + 1. A table with no columns gives a length-1 array and still
                                // returns true.
                                rawDataFileFields = new DataField[tableSchema.Rows.Count + 1];
                                for (int row = 0; row < tableSchema.Rows.Count; row++)
                                    rawDataFileFields[row + 1] = ManipulationLibrary.GetDataFieldFromOleDefinition(tableSchema.Rows[row]);

                                return true;
                            }
                        }

                    case var case3 when case3 == (DataFileFormats.SQLite ?? ""):
                        {
                            // Same layout as the Access case, built from the SQLite schema of the
                            // isolates table. Both the connection and the schema table are
                            // disposed on return.
                            using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(dataFilePath + dataFileName, false)))
                            {
                                connection.Open();
                                using (var tableSchema = TorroTec.SQLite_Database.Get_SQLiteSchemaDataTable(connection, DatabaseHelper.IsolatesTableName))
                                {
                                    rawDataFileFields = new DataField[tableSchema.Rows.Count + 1];
                                    for (int row = 0, loopTo = tableSchema.Rows.Count - 1; row <= loopTo; row++)
                                        rawDataFileFields[row + 1] = TorroTec.SQLite_Database.GetDataFieldFromSQLiteSchemaRow(tableSchema.Rows[row]);

                                    return true;
                                }
                            }
                        }
                }
            }

            // Reached when the file is invalid or its format string matches no case.
            // rawDataFileFields and the ASCII handle are then left as the caller passed them.
            return false;
        }

        /// <summary>
        /// Sets the found-in-file flags on five groups of global settings by searching
        /// rawDataFileFields for a matching name. Each search compares upper-invariant names and
        /// uses Skip(1) to pass over the unused slot 0. The flags are recomputed from scratch on
        /// every call, so a flag left true from a previous file becomes false if the new file lacks
        /// the field.
        /// </summary>
        private static void FindDataFileFields(ref DataField[] rawDataFileFields)
        {
            // Check if '*Lab' data field exists in raw data file.
            for (int fieldIndex = 1, loopTo = Information.UBound(m1_AnalysisLabDataFields, 1); fieldIndex <= loopTo; fieldIndex++)
                m1_AnalysisLabDataFieldsOtherInfo[fieldIndex].FieldFoundInFile =
                    rawDataFileFields.Skip(1).Any(f => f.dbName.ToUpperInvariant() == m1_AnalysisLabDataFields[fieldIndex].dbName.ToUpperInvariant());

            // Check if antibiotic and additional breakpoint data field exists in raw data file.
            for (int fieldIndex = 1, loopTo1 = Information.UBound(s_analysisLabDrugs, 1); fieldIndex <= loopTo1; fieldIndex++)
                Globals.s_analysisCurrentLabDrugs[fieldIndex].DrugFoundInFile =
                    rawDataFileFields.Skip(1).Any(f => f.dbName.ToUpperInvariant() == s_analysisLabDrugs[fieldIndex].DrugCodeComplete.ToUpperInvariant());

            // Check if a criteria data field exists in raw data file
            for (int fieldIndex = 1, loopTo2 = Information.UBound(Globals.s_criteria, 1); fieldIndex <= loopTo2; fieldIndex++)
            {
                // A criterion whose VariableFieldNumber is -1 is not tied to a single lab field.
                // It is marked found only when the file has both the specimen date and the
                // admission date fields. Here the file names are uppercased but the two constants
                // are compared as written.
                if (Globals.s_criteria[fieldIndex].VariableFieldNumber == -1)
                {
                    Globals.s_criteria[fieldIndex].CriteriaFoundInFile = rawDataFileFields.Skip(1).Any(f => f.dbName.ToUpperInvariant() == CommonFields.Specimen.SpecimenDate)
                                                                      && rawDataFileFields.Skip(1).Any(f => f.dbName.ToUpperInvariant() == CommonFields.Location.DateOfAdmission);
                }
                else
                {
                    // Otherwise VariableFieldNumber is a 1-based index into
                    // m1_AnalysisLabDataFields, and that field's name is the one searched for.
                    Globals.s_criteria[fieldIndex].CriteriaFoundInFile = rawDataFileFields.Skip(1).Any(f => f.dbName.ToUpperInvariant() == m1_AnalysisLabDataFields[Globals.s_criteria[fieldIndex].VariableFieldNumber].dbName.ToUpperInvariant());
                }
            }

            // Check if a drug criteria data field exists in raw data file
            for (int criteriaIndex = 1, loopTo3 = Information.UBound(Globals.s_drugCriteria, 1); criteriaIndex <= loopTo3; criteriaIndex++)
                Globals.s_drugCriteria[criteriaIndex].CriteriaFoundInFile =
                    rawDataFileFields.Skip(1).Any(f => f.dbName.ToUpperInvariant() == s_analysisLabDrugs[Globals.s_drugCriteria[criteriaIndex].AntibioticNumber].DrugCodeComplete.ToUpperInvariant());

            // Check if a criteria data field exists in raw data file
            for (int ruleIndex = 1, loopTo4 = Information.UBound(Globals.s_expertRulesAbxInterpretation, 1); ruleIndex <= loopTo4; ruleIndex++)
            {
                // Each rule has its own Criteria array, and each criterion's VariableFieldNumber
                // picks the lab field to look for, as in the criteria loop above.
                for (int criteriaIndex = 1, loopTo5 = Information.UBound(Globals.s_expertRulesAbxInterpretation[ruleIndex].Criteria, 1); criteriaIndex <= loopTo5; criteriaIndex++)
                {
                    // The lambda reads these per-iteration copies of the loop counters. Any runs
                    // it before the next iteration starts.
                    int capturedRuleIndex = ruleIndex;
                    int capturedCriteriaIndex = criteriaIndex;
                    Globals.s_expertRulesAbxInterpretation[ruleIndex].Criteria[criteriaIndex].CriteriaFoundInFile =
                        rawDataFileFields.Skip(1).Any(f => f.dbName.ToUpperInvariant() == m1_AnalysisLabDataFields[Globals.s_expertRulesAbxInterpretation[capturedRuleIndex].Criteria[capturedCriteriaIndex].VariableFieldNumber].dbName.ToUpperInvariant());
                }
            }
        }

        /// <summary>
        /// Clears the accumulators and builds the tables needed by Globals.Analysis.Study before
        /// records are read. It returns false only when a BacTrack setup fails, and in that case
        /// Globals.CancelAnalysis is also set. Study types without a case get no setup and return
        /// true.
        /// </summary>
        private static bool SetupStudy()
        {
            int loopControlVariable = 0;
            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.RIS:
                case AnalysisStudyTypes.SusceptibilitySummary:
                case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                case AnalysisStudyTypes.MultiFileRisAndDistributions:
                    {
                        // These four totals start from zero for every RIS or summary run.
                        s_betapos = 0f;
                        s_betaneg = 0f;
                        s_esblpos = 0f;
                        s_esblneg = 0f;
                        bool onePerRecord = false;
                        // The stats cover lab drugs plus additional breakpoints, numbered as in
                        // GetAllAntibioticResults. For example, upper bounds of 40 and 5 give 45
                        // codes.
                        int antibioticCodeMax = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1);
                        RisAnalysisRoutines.InitializeRisStats(ref onePerRecord, ref antibioticCodeMax);

                        // The option is compared by its underlying integer value, so every option
                        // whose value is above 2 turns on the one-per-patient flags.
                        if ((int)Globals.s_analysisOptions.OnePerPatientOption > 2)
                        {
                            RisAnalysisRoutines.InitializeRisOnePerPatientFlags(false, Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1));
                        }

                        // The & operator on bools evaluates both sides, and == binds tighter than
                        // &. The test therefore reads PhenotypeDefinitionUse and
                        // (AnalysisDuplicateUnit equals ByTimeIntervalOrPhenotype).
                        if (Globals.s_analysisOptions.PhenotypeDefinitionUse & Globals.s_analysisOptions.AnalysisDuplicateUnit == AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype)
                        {
                            // A length-1 array holds only the unused slot 0, so the episode
                            // phenotype list starts empty.
                            s_currentEpisodePhenotypes = new string[1];
                        }

                        // loopControlVariable is still 0 when passed by ref here.
                        RisAnalysisRoutines.SetupRisAndSuscSummary(ref loopControlVariable);
                        break;
                    }

                case AnalysisStudyTypes.ScatterplotSameTestMethod:
                case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                    {
                        s_graphTot = 0;
                        s_regressTot = 0;
                        // The count grid has one row per histogram bar of the X antibiotic's test
                        // method and one column per bar of the Y antibiotic's. The bar count is
                        // looked up through Globals.s_mic by test method. For example, 10 and 12
                        // bars give an 11 by 13 grid with indexes 0 to 10 and 0 to 12.
                        s_nxy = new int[Globals.s_analysisOptions.NumBarsHistogram[Globals.s_mic[(int)s_analysisLabDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod]] + 1,
                                        Globals.s_analysisOptions.NumBarsHistogram[Globals.s_mic[(int)s_analysisLabDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod]] + 1];
                        // These running sums and the two totals above restart at zero so that a
                        // new scatterplot does not add to the previous run's values.
                        s_sumy = 0f;
                        s_sumx = 0f;
                        s_sumy2 = 0f;
                        s_sumx2 = 0f;
                        s_sumxy = 0f;
                        break;
                    }

                case AnalysisStudyTypes.ResistanceProfiles:
                    {
                        ResistanceProfileRoutines.SetupProfileListingAndSummaryTables();
                        break;
                    }

                case AnalysisStudyTypes.IsolateListing:
                case AnalysisStudyTypes.IsolateListingSummary:
                    {
                        IsolateListingRoutines.SetupIsolateListingAndSummary();

                        // The line-listing flag is set only for the plain listing, not for the
                        // summary. The | operator evaluates both options before combining them.
                        if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing)
                        {
                            if (Globals.s_analysisOptions.LineListTestInterpretations | Globals.Analysis.LineListingIsolateAlerts)
                            {
                                s_modifyAnalysisRecordsetInterpretations = true;
                            }
                        }

                        // If user wants to check for low-frequency alerts 
                        // then open BacTrack file, reset criteria and set variables.
                        if (Globals.s_analysisAlerts.ShowLowFrequencyAlerts)
                        {
                            // First check if BacTrack file exists.
                            bool fileExists = false;
                            // The return value of FileExists, not the fileExists ref flag, decides
                            // the branch. If it reports failure, low-frequency alerts are switched
                            // off and the study carries on without them.
                            if (!modDatabaseTools.FileExists(Globals.ApplicationPath, BacTrackFileName, false, ref fileExists))
                            {
                                // If the file is missing then disallow checking low-frequency alerts.
                                Globals.s_analysisAlerts.ShowLowFrequencyAlerts = false;
                            }
                            else
                            {
                                // This flag is set before SetupBacTrack runs, and it stays set
                                // even if that setup fails.
                                s_bacTrackLookUpRisFile = true;
                                if (!BacTrackRoutines.SetupBacTrack())
                                {
                                    // A failed BacTrack setup cancels the whole analysis and makes
                                    // SetupStudy return false, which is default(bool).
                                    Globals.CancelAnalysis = true;
                                    return default;
                                }
                            }
                        }

                        break;
                    }
                case AnalysisStudyTypes.BacTrack:
                    {
                        bool onePerRecord = false;
                        // Unlike the RIS case, only the lab drugs are counted here; additional
                        // breakpoints are left out.
                        int antibioticCodeMax = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1);
                        RisAnalysisRoutines.InitializeRisStats(ref onePerRecord, ref antibioticCodeMax);
                        if (!BacTrackRoutines.SetupBacTrack())
                        {
                            Globals.CancelAnalysis = true;
                            return default;
                        }

                        break;
                    }

                case AnalysisStudyTypes.IsolateAlerts:
                    {
                        s_bacTrackLookUpRisFile = true;
                        if (!BacTrackRoutines.SetupBacTrack())
                        {
                            Globals.CancelAnalysis = true;
                            return default;
                        }

                        // Interpretations are marked for modification only after BacTrack setup
                        // has succeeded.
                        s_modifyAnalysisRecordsetInterpretations = true;
                        break;
                    }

                case AnalysisStudyTypes.ClusterAlerts:
                    {
                        // Profile tables are needed when any of the three summary row variables is
                        // -1; otherwise the isolate listing tables are built. The | operator
                        // evaluates all three comparisons.
                        if (m1_AnalysisSummaryRowVariable1 == -1 | m1_AnalysisSummaryRowVariable2 == -1 | m1_AnalysisSummaryRowVariable3 == -1)
                        {
                            m1_ClusterAlertsNeedsProfiles = true;
                        }
                        else
                        {
                            m1_ClusterAlertsNeedsProfiles = false;
                        }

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

            // Also reached for study types that have no case above.
            return true;
        }

        /// <summary>
        /// Compares two phenotype strings, one result character per antibiotic position. The local
        /// phenotypesAreTheSame is set when a conflicting position is found, and the scan stops at
        /// the first one. The method returns true only when no conflict is found, and only then may
        /// it copy results from firstPhenotype into secondPhenotype. Example in major-differences
        /// mode: first "RS" and second "I?" have no conflict, so true is returned, and with both
        /// update flags set the second becomes "RS".
        /// </summary>
        private static bool ThisPhenotypeSame(ref string firstPhenotype, ref string secondPhenotype,
            ref bool updateMissings, ref bool updateIntermediates)
        {
            // Phenotype comparison always uses the antibiotic tests at the option of the user: all tests or a defined set.
            int loopControlVariable;
            bool phenotypesAreTheSame = false;
            string firstTestResult, secondTestResult;
            int phenotypeLength;
            // In this mode every position up to the length of firstPhenotype is compared.
            if (Globals.s_analysisOptions.PhenotypeAntibioticsAllUse)
            {
                phenotypeLength = Strings.Len(firstPhenotype);
                {
                    var loopTo = phenotypeLength;
                    for (loopControlVariable = 1; loopControlVariable <= loopTo; loopControlVariable++)
                    {
                        // Strings.Mid returns "" for a position past the end of the string, so a
                        // second phenotype shorter than the first reads as empty at those
                        // positions.
                        firstTestResult = Strings.Mid(firstPhenotype, loopControlVariable, 1);
                        secondTestResult = Strings.Mid(secondPhenotype, loopControlVariable, 1);
                        // Positions where the first phenotype is blank or "-" are never compared.
                        // The & operator evaluates both tests.
                        if (firstTestResult != " " & firstTestResult != "-")
                        {
                            // In major-differences mode, only opposite results conflict: R against
                            // S, S against R, and "+" against "-". An I, a blank or a missing
                            // result in either string is not a conflict.
                            if (Globals.s_analysisOptions.PhenotypeDifferencesMajorUse)
                            {
                                switch (firstTestResult ?? "")
                                {
                                    case "R":
                                        {
                                            if (secondTestResult == "S")
                                            {
                                                phenotypesAreTheSame = true;
                                            }

                                            break;
                                        }

                                    case "S":
                                        {
                                            if (secondTestResult == "R")
                                            {
                                                phenotypesAreTheSame = true;
                                            }

                                            break;
                                        }

                                    case "+":
                                        {
                                            if (secondTestResult == "-")
                                            {
                                                phenotypesAreTheSame = true;
                                            }

                                            break;
                                        }

                                    case "-":
                                        {
                                            if (secondTestResult == "+")
                                            {
                                                phenotypesAreTheSame = true;
                                            }

                                            break;
                                        }
                                }
                            }
                            else
                            {
                                // We also count a reported result as different from a missing
                                switch (firstTestResult ?? "")
                                {
                                    case "R":
                                        {
                                            if (secondTestResult != "R")
                                            {
                                                phenotypesAreTheSame = true;
                                            }

                                            break;
                                        }

                                    case "S":
                                        {
                                            if (secondTestResult != "S")
                                            {
                                                phenotypesAreTheSame = true;
                                            }

                                            break;
                                        }

                                    case "I":
                                        {
                                            if (secondTestResult != "I")
                                            {
                                                phenotypesAreTheSame = true;
                                            }

                                            break;
                                        }

                                    case "+":
                                        {
                                            if (secondTestResult == "-")
                                            {
                                                phenotypesAreTheSame = true;
                                            }

                                            break;
                                        }

                                    case "-":
                                        {
                                            if (secondTestResult == "+")
                                            {
                                                phenotypesAreTheSame = true;
                                            }

                                            break;
                                        }
                                }
                            }

                            // Once one conflict is found the remaining positions are skipped,
                            // because the answer cannot change.
                            if (phenotypesAreTheSame)
                            {
                                break;
                            }
                        }
                    }
                }
            }
            else
            {
                // In this mode only the positions listed in ByPhenotypeAntibiotics, from index 1
                // to its upper bound, are compared. Each entry is a 1-based character position.
                int codeMax = Information.UBound(Globals.s_analysisOptions.ByPhenotypeAntibiotics, 1);
                {
                    var loopTo1 = codeMax;
                    for (loopControlVariable = 1; loopControlVariable <= loopTo1; loopControlVariable++)
                    {
                        // The same Mid rule applies: a listed position beyond either string's
                        // length yields "".
                        firstTestResult = Strings.Mid(firstPhenotype, Globals.s_analysisOptions.ByPhenotypeAntibiotics[loopControlVariable], 1);
                        secondTestResult = Strings.Mid(secondPhenotype, Globals.s_analysisOptions.ByPhenotypeAntibiotics[loopControlVariable], 1);
                        if (firstTestResult != " " & firstTestResult != "-")
                        {
                            if (Globals.s_analysisOptions.PhenotypeDifferencesMajorUse)
                            {
                                switch (firstTestResult ?? "")
                                {
                                    case "R":
                                        {
                                            if (secondTestResult == "S")
                                            {
                                                phenotypesAreTheSame = true;
                                            }

                                            break;
                                        }

                                    case "S":
                                    case "S?":
                                        {
                                            if (secondTestResult == "R")
                                            {
                                                phenotypesAreTheSame = true;
                                            }

                                            break;
                                        }

                                    case "+":
                                        {
                                            if (secondTestResult == "-")
                                            {
                                                phenotypesAreTheSame = true;
                                            }

                                            break;
                                        }

                                    case "-":
                                        {
                                            if (secondTestResult == "+")
                                            {
                                                phenotypesAreTheSame = true;
                                            }

                                            break;
                                        }
                                }
                            }
                            else
                            {
                                // We also count a reported result as different from an intermediate or missing
                                switch (firstTestResult ?? "")
                                {
                                    case "R":
                                        {
                                            if (secondTestResult != "R")
                                            {
                                                phenotypesAreTheSame = true;
                                            }

                                            break;
                                        }

                                    case "S":
                                        {
                                            if (secondTestResult != "S")
                                            {
                                                phenotypesAreTheSame = true;
                                            }

                                            break;
                                        }

                                    case "I":
                                        {
                                            if (secondTestResult != "I")
                                            {
                                                phenotypesAreTheSame = true;
                                            }

                                            break;
                                        }

                                    case "+":
                                        {
                                            if (secondTestResult == "-")
                                            {
                                                phenotypesAreTheSame = true;
                                            }

                                            break;
                                        }

                                    case "-":
                                        {
                                            if (secondTestResult == "+")
                                            {
                                                phenotypesAreTheSame = true;
                                            }

                                            break;
                                        }
                                }
                            }

                            if (phenotypesAreTheSame)
                            {
                                break;
                            }
                        }
                    }
                }
            }

            // The update step runs only when no conflict was found. It walks every position of
            // firstPhenotype, whichever comparison mode was used.
            if (!phenotypesAreTheSame)
            {
                if (updateMissings | updateIntermediates)
                {
                    // Check to see if Second phenotype can be updated using info from First phenotype.
                    phenotypeLength = Strings.Len(firstPhenotype);
                    {
                        var loopTo2 = phenotypeLength;
                        for (loopControlVariable = 1; loopControlVariable <= loopTo2; loopControlVariable++)
                        {
                            firstTestResult = Strings.Mid(firstPhenotype, loopControlVariable, 1);
                            secondTestResult = Strings.Mid(secondPhenotype, loopControlVariable, 1);
                            // An R, S, "+" or "-" already in the second phenotype is kept as is.
                            switch (secondTestResult ?? "")
                            {
                                case "R":
                                    {
                                        break;
                                    }

                                case "S":
                                    {
                                        break;
                                    }

                                case "+":
                                    {
                                        break;
                                    }

                                case "-":
                                    {
                                        break;
                                    }

                                case "I":
                                    {
                                        // An "I" in the second is replaced only when
                                        // updateIntermediates is set and the first has R or S at
                                        // that position. StringType.MidStmtStr writes that one
                                        // character in place in secondPhenotype, which the caller
                                        // sees through ref.
                                        if (updateIntermediates)
                                        {
                                            if (firstTestResult == "R" | firstTestResult == "S")
                                            {
                                                StringType.MidStmtStr(ref secondPhenotype, loopControlVariable, 1, firstTestResult);
                                            }
                                        }

                                        break;
                                    }

                                default:
                                    {
                                        switch (secondTestResult ?? "")
                                        {
                                            // A blank, "?" or "" in the second counts as missing.
                                            // When updateMissings is set it takes any non-blank
                                            // first character, including I, "+" or "-".
                                            case " ":
                                            case "?":
                                            case "":
                                                {
                                                    if (updateMissings)
                                                    {
                                                        if (firstTestResult != " ")
                                                        {
                                                            StringType.MidStmtStr(ref secondPhenotype, loopControlVariable, 1, firstTestResult);
                                                        }
                                                    }

                                                    break;
                                                }
                                        }

                                        break;
                                    }
                            }
                        }
                    }
                }

                // True: no conflict was found, and secondPhenotype may now hold merged results.
                return true;
            }
            else
            {
                // False: a conflict was found, and secondPhenotype is returned unchanged.
                return false;
            }
        }

        /// <summary>
        /// Replaces theSummaryDescription with display text for a summary value of the given field.
        /// Organism, specimen type and ward codes are looked up, age group codes are spelled out,
        /// and any other field shows the value itself.
        /// </summary>
        private static void GetCodeDescription(string theFieldName, string theSummaryValue, ref string theSummaryDescription)
        {
            // Given CALNEVIO field and value, get the definition.

            var theOrganism = new Organism();
            theOrganism.Initialize();
            switch (theFieldName ?? "")
            {
                case var case1 when case1 == (CommonFields.Microbiology.Organism ?? ""):
                    {
                        // The incoming description is used as the organism's starting name. The
                        // name after MatchOrganism runs against Globals.s_allOrganismsTable
                        // becomes the description.
                        theOrganism.Code = theSummaryValue;
                        theOrganism.Name = theSummaryDescription;
                        CodeLookup.MatchOrganism(ref theOrganism, Globals.s_allOrganismsTable);
                        theSummaryDescription = theOrganism.Name;
                        break;
                    }

                case var case1 when case1 == (CommonFields.Specimen.SpecimenType ?? ""):
                    {
                        string notUsedAtAll = "";
                        // The specimen type lookup writes the description by ref; its third output
                        // is discarded.
                        modDatabaseTools.MatchSpecTypeCode(theSummaryValue, ref theSummaryDescription, ref notUsedAtAll);
                        break;
                    }

                case var case1 when case1 == (CommonFields.Location.Ward ?? ""):
                    {
                        string notUsedAtAll = "";
                        string notUsedAtAll2 = "";
                        string notUsedAtAll3 = "";
                        // The location lookup also takes the code by ref, and its last three
                        // outputs are discarded. The local copy of theSummaryValue is what gets
                        // passed.
                        modDatabaseTools.MatchLocationCode(ref theSummaryValue, ref theSummaryDescription, ref notUsedAtAll, ref notUsedAtAll2, ref notUsedAtAll3);
                        break;
                    }

                case var case1 when case1 == (CommonFields.Origin.Age ?? ""):
                    {
                        // With age grouping on, the value is a two-character group code; with it
                        // off, the raw age is shown as is.
                        if (Globals.Analysis.SummarizeAgeGroup)
                        {
                            switch (theSummaryValue ?? "")
                            {
                                case "  ":
                                    {
                                        theSummaryDescription = string.Empty;
                                        break;
                                    }

                                case "0m":
                                    {
                                        theSummaryDescription = "<1 " + Resources.Month;
                                        break;
                                    }

                                case "1m":
                                    {
                                        theSummaryDescription = "1 " + Resources.Month + " - 1 " + Resources.Year;
                                        break;
                                    }

                                case "0h":
                                    {
                                        theSummaryDescription = ">=100 " + Resources.Years;
                                        break;
                                    }

                                case "00":
                                    {
                                        theSummaryDescription = "<1 " + Resources.Year;
                                        break;
                                    }

                                default:
                                    {
                                        // Any other code is read as the lower end of a ten-year
                                        // band. For example, "20" becomes "20", then
                                        // TextConstants.HyphenSpacer, then "29", with the last
                                        // part built from the first character plus "9".
                                        theSummaryDescription = theSummaryValue + TextConstants.HyphenSpacer + Strings.Left(theSummaryValue, 1) + "9";
                                        break;
                                    }
                            }
                        }
                        else
                        {
                            theSummaryDescription = theSummaryValue;
                        }

                        break;
                    }

                default:
                    {
                        theSummaryDescription = theSummaryValue;
                        break;
                    }
            }

            // Every case ends here. The text is trimmed, passed through Truncate(50), and trimmed
            // again so no trailing space is left at the cut.
            theSummaryDescription = theSummaryDescription.Trim().Truncate(50).Trim();
        }

        /// <summary>
        /// For the record under inputReader, reads each antibiotic result and stores its value,
        /// text and raw interpretation in Globals.s_analysisCurrentLabDrugs or
        /// Globals.s_analysisCurrentDrugAdditionalBreakpoints. It can then add expert
        /// interpretations. Nothing here calls Read on the reader, so it must already be on the
        /// record to analyze.
        /// </summary>
        private static void GetAllAntibioticResults(SQLiteDataReader inputReader, bool getExpertInterpretations, Organism currentRecordOrg)
        {
            // For current data file record, analyze result of each antibiotic field.

            int loopControlVariable;
            int newTestMethod = 0;
            int additionalBreakpointIndex = 0;
            string finalTestResultString = string.Empty;
            float finalTestResultValue = 0f;
            float currentTestResultValue = 0f;
            string currentTestResultString = string.Empty;
            string currentTestAdditionalInfo = string.Empty;
            int newBreakpointCode = 0;
            int newFirstEndPointCode = 0;
            float newBreakpointValue = 0f;
            float newSecondEndPointValue = 0f;
            float firstReportedEndpointValue = 0f;
            float secondReportedEndpointValue = 0f;
            string failedQc = string.Empty;
            string implicatedOrganisms = string.Empty;
            bool useProxy = false;
            var currCriteriaValues = new ExpertRule();
            currCriteriaValues.Initialize();
            bool[] miniProfileAlertTable = Array.Empty<bool>();
            int currTestCode;
            // Both arrays leave slot 0 unused, so Count() - 1 is each array's number of entries.
            // For example, lengths 41 and 6 give codes 1 to 45, and codes 41 to 45 are additional
            // breakpoints 1 to 5.
            int additionalBreakpointCodeMax = (Globals.s_analysisCurrentLabDrugs.Count() - 1) + (Globals.s_analysisCurrentDrugAdditionalBreakpoints.Count() - 1);
            for (loopControlVariable = 1; loopControlVariable <= additionalBreakpointCodeMax; loopControlVariable++)
            {
                currTestCode = loopControlVariable;
                // Each code is read on its own unless CombineTestMethods is on. Additional
                // breakpoint codes are always read on their own. The | operator evaluates both
                // tests.
                if (!Globals.s_analysisOptions.CombineTestMethods | loopControlVariable > Information.UBound(Globals.s_analysisCurrentLabDrugs, 1))
                {
                    GetAntibioticBreakpointIndividual(Globals.s_analysisCurrentLabDrugs, currTestCode, ref newTestMethod, ref additionalBreakpointIndex, ref newBreakpointCode, ref newBreakpointValue, ref newSecondEndPointValue, ref implicatedOrganisms, ref failedQc, ref useProxy);
                    currentTestResultString = GetAntibioticResultIndividualString(inputReader, newBreakpointCode, newTestMethod, ref currentTestResultValue);
                }
                // Have to take care of Combine Test Methods option, which is used when Test Method (antibiotic column) = "Combine Drugs" in Expert Rule.
                // This option treats the available breakpoints and the reported results as if reported by one test, even though they are reported
                // by different methods.
                else if (!string.IsNullOrEmpty(s_analysisLabDrugs[loopControlVariable].ProxyDrugNumbers))
                {
                    // Use any non-blank breakpoint 'proxy' per field order.
                    var howMany = (int)Math.Round((s_analysisLabDrugs[loopControlVariable].ProxyDrugNumbers.Length + 1) / 5d); // drug code plus one space.
                    // ProxyDrugNumbers holds four-character drug codes, each followed by one
                    // space, so the proxy count is the rounded (length + 1) / 5. For example,
                    // "0012 0034" has length 9, and (9 + 1) / 5 gives 2 proxies.
                    finalTestResultValue = 0f; // This means no result yet.
                    finalTestResultString = string.Empty;
                    newFirstEndPointCode = 0;
                    firstReportedEndpointValue = 0f;
                    secondReportedEndpointValue = 0f;
                    currentTestAdditionalInfo = string.Empty;
                    // The loop's final values start out as zero or empty, and a zero value means
                    // no proxy has reported yet.
                    for (int proxyIndex = 1; proxyIndex <= howMany; proxyIndex++)
                    {
                        // Proxy p's code starts at character 1 + (p - 1) * 5. In the example
                        // above, p = 2 reads "0034" from position 6, and Val turns it into 34.
                        currTestCode = (int)Math.Round(Conversion.Val(Strings.Mid(s_analysisLabDrugs[loopControlVariable].ProxyDrugNumbers, 1 + ((proxyIndex - 1) * 5), 4)));
                        GetAntibioticBreakpointIndividual(Globals.s_analysisCurrentLabDrugs, currTestCode, ref newTestMethod, ref additionalBreakpointIndex, ref newBreakpointCode, ref newBreakpointValue, ref newSecondEndPointValue, ref implicatedOrganisms, ref failedQc, ref useProxy);
                        // But check for an result from the proxy test methods found in original antibiotic table
                        currentTestResultString = GetAntibioticResultIndividualString(inputReader, newBreakpointCode, newTestMethod, ref currentTestResultValue);

                        // Used by GetRawInterpretation
                        if (currentTestResultValue != 0f)
                        {
                            // Each reporting proxy appends its test method number to
                            // ProxyTestMethodsFound, unless that text is already in the string.
                            // The write goes through a ref local, so the array element itself is
                            // changed.
                            if (Strings.InStr(Globals.s_analysisCurrentLabDrugs[loopControlVariable].ProxyTestMethodsFound, ((int)s_analysisLabDrugs[newTestMethod].TestMethod).ToString(), CompareMethod.Binary) == 0)
                            {
                                ref var argProxyTestMethodsFound = ref Globals.s_analysisCurrentLabDrugs[loopControlVariable];
                                argProxyTestMethodsFound.ProxyTestMethodsFound = Globals.s_analysisCurrentLabDrugs[loopControlVariable].ProxyTestMethodsFound + ((int)s_analysisLabDrugs[newTestMethod].TestMethod).ToString();
                            }

                            // The first proxy, in field order, with a nonzero result is used;
                            // later proxies only add their test methods above.
                            if (finalTestResultValue == 0f)
                            {
                                finalTestResultValue = currentTestResultValue;
                                finalTestResultString = currentTestResultString;
                                newFirstEndPointCode = newBreakpointCode;
                                firstReportedEndpointValue = newBreakpointValue;
                                secondReportedEndpointValue = newSecondEndPointValue;
                                currentTestAdditionalInfo = failedQc;
                            }
                        }
                    }
                    // The chosen proxy's result, breakpoints and QC text replace the loop's
                    // last-read values. If no proxy reported, all of these become the zero and
                    // empty defaults set before the proxy loop.
                    currentTestResultValue = finalTestResultValue;
                    currentTestResultString = finalTestResultString;
                    newBreakpointCode = newFirstEndPointCode;
                    newBreakpointValue = firstReportedEndpointValue;
                    newSecondEndPointValue = secondReportedEndpointValue;
                    failedQc = currentTestAdditionalInfo;
                    // newTestMethod, useProxy and implicatedOrganisms are not restored, so they
                    // keep the last proxy's values. currTestCode returns to the combined drug's
                    // own code.
                    currTestCode = loopControlVariable;
                }
                else
                {
                    // No proxy breakpoint. Skip analyzing this antibiotic column.
                    currentTestResultValue = 0f;
                    // With combining on and no proxies, the result is empty. The breakpoint
                    // variables keep whatever they held from the previous antibiotic.
                    currentTestResultString = string.Empty;
                }

                // Save final result using user-defined test methods.
                // --------------------------------------------------
                string theRawInterpretation = GetRawInterpretation(ref currentTestResultValue, ref currentTestResultString, (Drug.TestCodes)newBreakpointCode, 
                                                                    ref newBreakpointValue, ref newSecondEndPointValue, failedQc, useProxy);
                // In phenotype-based duplicate handling, an empty interpretation is stored as "-".
                // ThisPhenotypeSame skips the positions where the first phenotype holds "-".
                if (Globals.s_analysisOptions.PhenotypeDefinitionUse && Globals.s_analysisOptions.AnalysisDuplicateUnit == AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype)
                {
                    // Developer concluded that in this type of analysis, any antibiotics not tested are cosidered blanks when from a Phenotype.
                    if (string.IsNullOrEmpty(theRawInterpretation))
                        theRawInterpretation = "-";
                }
                // Codes up to the lab drug count are written into their own lab drug slot; higher
                // codes go to the additional breakpoint table.
                if (loopControlVariable <= Globals.s_analysisCurrentLabDrugs.Count() - 1)
                {
                    additionalBreakpointIndex = 0;
                    ref var argS_analysisCurrentLabDrugs = ref Globals.s_analysisCurrentLabDrugs[loopControlVariable];
                    argS_analysisCurrentLabDrugs.TestResultValue = currentTestResultValue;
                    argS_analysisCurrentLabDrugs.TestResultString = currentTestResultString;
                    argS_analysisCurrentLabDrugs.TestInterpretationRaw = theRawInterpretation;
                }
                else
                {
                    // The breakpoint slot is the code minus the lab drugs' upper bound. For
                    // example, code 43 with an upper bound of 40 writes slot 3.
                    additionalBreakpointIndex = currTestCode - Information.UBound(Globals.s_analysisCurrentLabDrugs, 1);
                    ref var argS_analysisAntibioticAdditionalBreakpoints = ref Globals.s_analysisCurrentDrugAdditionalBreakpoints[additionalBreakpointIndex];
                    argS_analysisAntibioticAdditionalBreakpoints.TestResultValue = currentTestResultValue;
                    argS_analysisAntibioticAdditionalBreakpoints.TestResultString = currentTestResultString;
                    argS_analysisAntibioticAdditionalBreakpoints.TestInterpretationRaw = theRawInterpretation;
                }
            }

            // Get expert interpretation for each antibiotic test using user-defined test methods.
            // -----------------------------------------------------------------------------------
            if (getExpertInterpretations)
            {
                // Starts with only slot 0; GetApplicableExpertRules receives it by ref, so the
                // rule list for this record comes from that call.
                var applicableRules = new int[1];

                if (Globals.s_analysisOptions.UseExpertInterpretations)
                {
                    string analysisStudy = "DATA ANALYSIS";
                    bool rawDataCsvFile = false;
                    int numberSpecOnlyRawFileRecords = 0;

                    // This step runs after the loop above has stored every raw result, so the
                    // arrays passed here hold this record's values. applicableRules and
                    // currCriteriaValues are passed by ref.
                    ExpertRules.GetApplicableExpertRules(ref analysisStudy, ref Globals.s_expertRulesAbxInterpretation, ref applicableRules, ref currCriteriaValues, ref rawDataCsvFile, ref Globals.s_labDataFields,
                                                        ref m1_AnalysisLabDataFieldsOtherInfo, inputReader, null, currentRecordOrg, ref numberSpecOnlyRawFileRecords, ref Globals.s_labDrugs,
                                                        ref Globals.s_analysisCurrentLabDrugs, ref s_retrieveImplicatedAntibiotics, ref miniProfileAlertTable);

                    // The same combined numbering as the first loop, so each code gets its expert
                    // interpretation in the same array and slot that got its raw one.
                    int expertCodeMax = Globals.s_analysisCurrentLabDrugs.Count() - 1 + (Globals.s_analysisCurrentDrugAdditionalBreakpoints.Count() - 1);
                    {
                        var loopTo7 = expertCodeMax;
                        for (loopControlVariable = 1; loopControlVariable <= loopTo7; loopControlVariable++)
                        {
                            if (loopControlVariable <= Information.UBound(Globals.s_analysisCurrentLabDrugs, 1))
                            {
                                Globals.s_analysisCurrentLabDrugs[loopControlVariable].TestInterpretationExpert = 
                                    ExpertRules.GetExpertInterpretation(Globals.s_expertRulesAbxInterpretation, applicableRules, Globals.s_labDrugs, Globals.s_analysisCurrentLabDrugs, loopControlVariable);
                            }
                            else
                            {
                                // For additional breakpoints, GetExpertInterpretation gets the
                                // breakpoint array and that array's own slot number instead of the
                                // lab drug array.
                                additionalBreakpointIndex = loopControlVariable - Information.UBound(Globals.s_analysisCurrentLabDrugs, 1);
                                Globals.s_analysisCurrentDrugAdditionalBreakpoints[additionalBreakpointIndex].TestInterpretationExpert = 
                                    ExpertRules.GetExpertInterpretation(Globals.s_expertRulesAbxInterpretation, applicableRules, Globals.s_labDrugs, Globals.s_analysisCurrentDrugAdditionalBreakpoints, additionalBreakpointIndex);
                            }
                        }
                    }
                }
            }
        }
    }
}
