/*
 * Reads the results of one finished analysis into the output form, then either shows them on
 * screen or passes them to the file exporter. After copying the arguments into form fields, it
 * works out whether the study has a time-interval summary. For every study except scatterplots it
 * also builds the 1-based field list through DefineOutputDataFields. A pass over outputCommand,
 * shaped for each study, then fills in-memory arrays: scatterplot counts, per-drug RIS statistics,
 * susceptibility-summary rows, or line-list summary rows with cluster dates. The graph selection
 * lists and legends read these arrays, and the query is run several times, each time through a new
 * reader. In file mode the method ends with SaveRecordsetToFile; otherwise it sets table and graph
 * visibility, the legends, the criteria list and the window title.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.TorroTec_Resources;
using static TorroTec.CommonFields;
using static TorroTec.TorroTec_Resources.Resources;
using Microbiology = TorroTec.CommonFields.Microbiology;
using ResistanceProfiles = TorroTec.CommonFields.ResistanceProfiles;
using Information = Microsoft.VisualBasic.Information;
using Screen = System.Windows.Forms.Screen;

namespace CALNEVIO
{
    internal partial class AnalysisOutput : FormTemplate
    {
        /// <summary>
        /// Fills the output window from the query in outputCommand, or writes the results to the
        /// export file when the output mode is File. Returns true after a screen or print display
        /// and the value from SaveRecordsetToFile in file mode. Several ref arguments are read
        /// only, but TheProfileDrugsPrimaryCurrent and TheProfileDrugsTotalCurrent can be replaced
        /// here for cluster analyses, and CurrentResultsTable and the date arguments are passed on
        /// by reference to DefineOutputDataFields.
        /// </summary>
        public bool LoadOutputForm(
            SQLiteConnection outputConnection,
            SQLiteCommand outputCommand,
            Dictionary<string, string> longestStrings_,
            ref int printSection,
            ref string CurrentResultsTable,
            ref string locCurrentAnalysisOrganism,
            ref int NumIsolates,
            ref string ExportFilePath,
            ref string ExportFileName,
            ref string TheOutputFileFormat,
            bool outputToCALNEVIOStructure,
            ref int[,] NXY,
            ref string[] TheSummaryColumnHeadings,
            ref string TheSummaryColumnFieldType,
            ref string TheTimeInterval,
            ref DateTime TheLowestDate,
            ref DateTime TheHighestDate,
            ref int[] TheProfileDrugsTotalCurrent,
            ref int[] TheProfileDrugsPrimaryCurrent,
            ref bool IfDisplayMessageBoxes,
            DateTime DalmeRix_Month = default(DateTime),
            string ClusterAnalysis = "",
            string earsNetCAESARDataSource = "",
            bool earsNetCAESAR_HashSpecimenNumber = false,
            bool EnforceCodeLists = false,
            DateTime whoCandidaReportingPeriodStartDate = default(DateTime),
            DateTime whoCandidaReportingPeriodEndDate = default(DateTime)
            )
        {
            // These locals are declared once and reused across sections with different meanings.
            // i, j, k and L serve in turn as row, drug, statistic and bar counters, and
            // statsIndexSelected is first a column offset, then a list counter, and finally a
            // window side length. A section that needs a starting value sets it itself before use.
            DataField[] tmpDataFields = System.Array.Empty<DataField>();
            string theField = string.Empty;
            string locDisplayText = string.Empty;
            int currentAntibiotic;
            string strDependingOn = string.Empty;
            string text = string.Empty;
            string tmpStr = string.Empty;
            double risBreakpointDrugNumber;
            int i, j, L, k;
            int loopTo1, loopTo2, loopTo3;
            int numLineListSummaryEntries = 0;
            bool locGroupHasData;
            // statsIndexSelected starts at 0. For the profile, listing and cluster studies nothing
            // changes it before the selection list below, which counts listed time columns up from
            // this 0.
            int statsIndexSelected = 0;
            int fieldCount = 0;
            int unknownLength;
            int strPos, l;
            bool noSusceptibilities = false;
            bool pCtResColumn;
            bool pCtSusColumn;
            bool pCtNSColumn;
            string columnScreenStatus = string.Empty;
            string columnPrintStatus = string.Empty;
            string columnExportStatus = string.Empty;
            int totalAdditionalFields;
            string clusterRows = string.Empty;
            string[] clusterDateGroups = System.Array.Empty<string>();
            string[] clusterDates = System.Array.Empty<string>();
            int graphType;
            string rowDescription = string.Empty;
            string colDescription = string.Empty;
            // Stays false except in file mode, where it receives the export result. The screen
            // path returns true before the final return is reached.
            bool fileSaved = false;

            _longestStrings = longestStrings_;
            RowVariableGroupBox.Text = "ROWS";
            ColumnVariableGroupBox.Text = "Columns";

            // Form fields take copies of the arguments here, before DefineOutputDataFields runs.
            // If that call changes CurrentResultsTable or TheLowestDate through their references,
            // _currentResultsTable and _lowestDate keep the values from entry. The export further
            // down receives TheLowestDate as it stands after the call.
            _currentResultsTable = CurrentResultsTable;
            _analysisOrganismText = locCurrentAnalysisOrganism;
            _printPart = printSection;
            _numIsolates = NumIsolates;
            // The selection index arrays start with one element so that slot 0 is not used. The
            // graph selection code below grows them by one element for each entry it lists.
            _statsIndexSelected = new int[1];
            _graphTypeSelected = new int[1];
            // Both display flags are cleared here and are set again only in the screen branch at
            // the end. In file mode they stay false.
            _showTable = false;
            _showGraph = false;
            _sortFieldNames = new string[1];
            _sortFieldAscending = new bool[1];
            _m1DisplayMessageBoxes = IfDisplayMessageBoxes;
            _summaryColumnFieldType = TheSummaryColumnFieldType;
            _lowestDate = TheLowestDate;

            // The summary reader, the graph list and the legend code below all run only when this
            // flag is set, so it must agree with how the results table was built. For profiles and
            // line listings, printSection 2 is the summary part of a listing-plus-summary run.
            bool determineStudyTimeInterval = false;
            // Studies without a case here leave the flag false and keep whatever interval
            // _m1AnalysisSummaryColumnTimeInterval already held. The fallback just below may then
            // replace that interval.
            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.ResistanceProfiles:      // profiles
                    _m1AnalysisSummaryColumnTimeInterval = Globals.Analysis.ProfileSummaryColumnTimeInterval;
                    // With the Summary option the whole run is a summary. With ListingAndSummary
                    // only print section 2 is, and a listing-only option leaves the flag false.
                    if (Globals.Analysis.ProfileListingAndSummaryOption == ResistanceProfileAnalysisOptions.Summary)
                    {
                        determineStudyTimeInterval = true;
                    }
                    else if (Globals.Analysis.ProfileListingAndSummaryOption == ResistanceProfileAnalysisOptions.ListingAndSummary && printSection == 2)
                    {
                        determineStudyTimeInterval = true;
                    }

                    break;
                case AnalysisStudyTypes.IsolateListing:         // line listing
                    _m1AnalysisSummaryColumnTimeInterval = Globals.Analysis.ListingSummaryColumnTimeInterval;
                    // This case does not look at LineListingAndSummary. Print section 2 alone
                    // turns the summary on for the listing study.
                    if (printSection == 2)
                    {
                        determineStudyTimeInterval = true;
                    }

                    break;
                case AnalysisStudyTypes.IsolateListingSummary:         // line listing
                    // The summary-only listing study always has time columns, whatever
                    // printSection holds.
                    determineStudyTimeInterval = true;
                    _m1AnalysisSummaryColumnTimeInterval = Globals.Analysis.ListingSummaryColumnTimeInterval;
                    break;
                case AnalysisStudyTypes.ClusterAlerts:         // cluster
                    // The cluster "Isolates" view is a plain listing with no time columns. Every
                    // other cluster view uses the cluster alert time interval.
                    if ((ClusterAnalysis ?? "") != "Isolates")
                    {
                        determineStudyTimeInterval = true;
                        _m1AnalysisSummaryColumnTimeInterval = Globals.Analysis.ClusterAlertsColumnTimeInterval;
                    }
                    else
                    {
                        determineStudyTimeInterval = false;
                    }

                    break;
            }

            // if it wasn't initialized in the analysis options
            if (string.IsNullOrEmpty(_m1AnalysisSummaryColumnTimeInterval))
            {
                // "yyyy" is the Visual Basic DateDiff code for years, so an unset interval gives
                // one summary column per calendar year.
                _m1AnalysisSummaryColumnTimeInterval = "yyyy";
            }


            // The number of summary columns is the count of whole intervals from the lowest date
            // to the highest, inclusive. For example, with "m" and dates from January to March of
            // the same year, DateDiff gives 2 and the result is 3 columns.
            if (determineStudyTimeInterval && Information.IsDate(_lowestDate) && Information.IsDate(TheHighestDate))
            {
                // DateDiff counts interval boundaries crossed, not whole elapsed spans. With
                // "yyyy", 31 December to 1 January of the next year gives 1, and so 2 columns.
                // FirstDayOfWeek.Sunday matters only for week intervals.
                _numSummaryColumns = DateAndTime.DateDiff(_m1AnalysisSummaryColumnTimeInterval, _lowestDate, TheHighestDate, FirstDayOfWeek.Sunday) + 1;
                // assume a year if not found
                if (_numSummaryColumns < 0)
                {
                    // The 1 is added before this test. A DateDiff of -1 therefore gives 0, which
                    // is kept, and only a DateDiff of -2 or less falls back to 12.
                    _numSummaryColumns = 12L;
                }

                // This caps the number of columns passed to the export at 200, however wide the
                // date range is.
                if (_numSummaryColumns > 200)
                {
                    _numSummaryColumns = 200L;
                }
            }


            // Scatterplots have no database field list, so _databaseFields stays unset for them.
            // All later code that reads _databaseFields is kept out of the scatterplot branches.
            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.ScatterplotSameTestMethod:
                case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                    break;
                default:
                    {
                        _databaseFields = new DataField[1];        // extra field:  1 for 1 based
                        _databaseFieldsOtherInfo = new DataFieldOtherInfo[1];
                        // A copy is taken so that the derived age-group and hospital-day fields
                        // written below change only this copy and not Globals.s_labDataFields.
                        tmpDataFields = Globals.s_labDataFields.ToArray();

                        // Add extra fields for calculated year ages
                        if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing && Globals.Analysis.LineListingAndSummary || Globals.Analysis.Study == AnalysisStudyTypes.IsolateListingSummary)
                        {
                            // The enclosing test reads as (IsolateListing with
                            // LineListingAndSummary) or IsolateListingSummary, because && binds
                            // tighter than ||. Here, any of the three row variables naming the age
                            // field adds the derived column. The ?? "" makes a null name compare
                            // equal to an empty one.
                            if ((Globals.s_labDataFields[Globals.Analysis.ListingSummaryRowVariable1].dbName ?? "") == (CommonFields.Origin.Age ?? "") || (Globals.s_labDataFields[Globals.Analysis.ListingSummaryRowVariable2].dbName ?? "") == (CommonFields.Origin.Age ?? "") || (Globals.s_labDataFields[Globals.Analysis.ListingSummaryRowVariable3].dbName ?? "") == (CommonFields.Origin.Age ?? ""))
                            {
                                // The derived field overwrites the last slot of the copied array.
                                // If both Age and DateOfAdmission are row variables, the
                                // hospital-day block below overwrites this same slot, so only one
                                // derived field survives.
                                int lastField = Information.UBound(tmpDataFields, 1);
                                // UBound returns the highest index, which is Length - 1. For
                                // example, with a copied list of 40 entries the age group replaces
                                // entry 39, whatever field that entry held.
                                tmpDataFields[lastField].dbName = CommonFields.Origin.AgeGroup;
                                tmpDataFields[lastField].Description = Resources.AgeCategory;
                                tmpDataFields[lastField].dbType = FieldTypes.Text;
                                // The column must be wide enough to hold the "Unknown" text, with
                                // a minimum of 10. For example, a 7-character word gives 10, or 14
                                // on a two-byte system.
                                unknownLength = Strings.Len(Unknown);

                                // MAY MULTIPLY BY 2 to account for UNICODE
                                if (Globals.s_twoByteSystem)
                                {
                                    unknownLength *= 2;
                                }

                                // IIf evaluates both branches and returns an object. Both branches
                                // are ints, so the cast unboxes without error and gives the larger
                                // of 10 and unknownLength.
                                tmpDataFields[lastField].dbLength = (int)Interaction.IIf(unknownLength < 10, 10, unknownLength);
                                tmpDataFields[lastField].IsolateListing = true;
                            }

                            if ((Globals.s_labDataFields[Globals.Analysis.ListingSummaryRowVariable1].dbName ?? "") == (CommonFields.Location.DateOfAdmission ?? "") || (Globals.s_labDataFields[Globals.Analysis.ListingSummaryRowVariable2].dbName ?? "") == (CommonFields.Location.DateOfAdmission ?? "") || (Globals.s_labDataFields[Globals.Analysis.ListingSummaryRowVariable3].dbName ?? "") == (CommonFields.Location.DateOfAdmission ?? ""))
                            {
                                int lastField = Information.UBound(tmpDataFields, 1);
                                // The hospital-day column follows the same rule as the age group:
                                // a text field whose width comes from the length of the Unknown
                                // text, with a minimum of 10.
                                tmpDataFields[lastField].dbName = CommonFields.Specimen.HospitalDay;
                                tmpDataFields[lastField].Description = Resources.HospitalDay;
                                tmpDataFields[lastField].dbType = FieldTypes.Text;
                                unknownLength = Strings.Len(Unknown);

                                // MAY MULTIPLY BY 2 to account for UNICODE
                                if (Globals.s_twoByteSystem)
                                {
                                    unknownLength *= 2;
                                }

                                tmpDataFields[lastField].dbLength = (int)Interaction.IIf(unknownLength < 10, 10, unknownLength);
                                tmpDataFields[lastField].IsolateListing = true;
                            }
                        }


                        // Add Types (and not the totals) if a cluster analysis is underway and if doing profiles
                        if (Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts && Globals.s_profileDrugsUsedInDatabaseTotal != null)
                        {
                            // Both ref arguments are replaced by new arrays copied from the global
                            // lists. The caller's variables then refer to these copies, and the
                            // total list is what DefineOutputDataFields receives just below.
                            TheProfileDrugsPrimaryCurrent = Globals.s_profileDrugsUsedInDatabasePrimary.ToArray();
                            TheProfileDrugsTotalCurrent = Globals.s_profileDrugsUsedInDatabaseTotal.ToArray();
                        }

                        int strPosition = 0;
                        // This builds the 1-based _databaseFields and _databaseFieldsOtherInfo
                        // arrays and sets fieldCount. The summary reader later uses fieldCount to
                        // find where the time columns start.
                        modReports.DefineOutputDataFields(ref CurrentResultsTable, ref tmpDataFields, ref _databaseFields, ref _databaseFieldsOtherInfo, ref TheSummaryColumnHeadings, ref strPosition, ref TheProfileDrugsTotalCurrent, ref fieldCount, ref TheTimeInterval, ref TheLowestDate, ref TheHighestDate, false);

                        break;
                    }
            }

            // Each study reads the query in its own shape. Studies with no case here, such as the
            // multi-file studies and the alert listings, read nothing at this point and reach the
            // screen or file only through the grid and export steps below.
            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.ScatterplotSameTestMethod:
                case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                    {
                        // The scatterplot query returns a single summary row. If it returns no
                        // row, the totals and regression values keep their earlier values.
                        using var rdrScattplot = outputCommand.ExecuteReader();
                        if (rdrScattplot.Read())
                        {
                            // Convert.ToInt32 on a double rounds to the nearest integer, with ties
                            // going to the even number. A GRAPH_TOT of 2.5 would give 2, and 3.5
                            // would give 4.
                            _graphTot = Convert.ToInt32(rdrScattplot["GRAPH_TOT"].NullSafeDouble());
                            _regressTot = Convert.ToInt32(rdrScattplot["REG_TOT"].NullSafeDouble());
                            // The regression values are narrowed to float. The legend later
                            // formats them with at most two decimals.
                            _regressionLineYIntercept = Convert.ToSingle(rdrScattplot["REG_BETA0"].NullSafeDouble());
                            _regressionLineSlope = Convert.ToSingle(rdrScattplot["REG_BETA1"].NullSafeDouble());
                            _regressionR = Convert.ToSingle(rdrScattplot["REG_R"].NullSafeDouble());
                        }
                    }

                    // The counts grid is sized per axis by the histogram bar count for that drug's
                    // test method, plus one because the grid is 1-based. Index 0 is unused.
                    _scatterplotPointCounts = new int[Globals.s_analysisOptions.NumBarsHistogram[Globals.s_mic[(int)Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod]] + 1, Globals.s_analysisOptions.NumBarsHistogram[Globals.s_mic[(int)Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod]] + 1];


                    // The loop bounds repeat the grid sizes, so every cell from 1 up to the bar
                    // counts is copied, and row 0 and column 0 stay 0.
                    for (int xBar = 1, xBarCount = Globals.s_analysisOptions.NumBarsHistogram[Globals.s_mic[(int)Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod]]; xBar <= xBarCount; xBar++)
                    {
                        for (int yBar = 1, yBarCount = Globals.s_analysisOptions.NumBarsHistogram[Globals.s_mic[(int)Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod]]; yBar <= yBarCount; yBar++)
                        {
                            // NXY must be at least as large as this grid, or this line throws
                            // IndexOutOfRangeException.
                            _scatterplotPointCounts[xBar, yBar] = NXY[xBar, yBar];
                        }
                    }

                    break;

                case AnalysisStudyTypes.RIS:

                    // These two allocations are replaced straight away by the 1-element arrays
                    // below, so only the later sizes are used.
                    _risStats = new Type_RisStats[Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1) + 1];
                    _drugQuantResults = new float[Globals.s_analysisOptions.NumBarsHistogram[0] + Globals.s_analysisOptions.NumBarsHistogram[1] + 1, Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1) + 1];

                    _risStats = new Type_RisStats[1];
                    // Rows cover zone bars followed by MIC bars, and columns are drugs. Each new
                    // reader row adds one column, starting from the unused column 0.
                    _drugQuantResults = new float[Globals.s_analysisOptions.NumBarsHistogram[0] + Globals.s_analysisOptions.NumBarsHistogram[1] + 1, 1];       // zone and mic
                    // Both flags start false. They are filled by reference in the
                    // LookForDiskMicData call further down.
                    _methodHasQuant = new bool[2];

                    // L counts the drug rows read. After the loop it equals the upper bound of
                    // _risStats and the last column index of _drugQuantResults, whose column 0
                    // holds no drug.
                    L = 0;

                    using (var rdrRisAntibiotics = outputCommand.ExecuteReader())
                    {

                        while (rdrRisAntibiotics.Read())
                        {
                            L++;
                            // Both arrays grow by one per row so that index L, starting at 1,
                            // always addresses the current drug.
                            Array.Resize(ref _risStats, L + 1);

                            // The current array is kept so that its values survive the
                            // reallocation. The row count stays the same, and only the column
                            // count grows, from L to L + 1.
                            float[,] oldDrugQuantResults = _drugQuantResults;
                            _drugQuantResults = new float[Globals.s_analysisOptions.NumBarsHistogram[0] + Globals.s_analysisOptions.NumBarsHistogram[1] + 1, L + 1];

                            // Array.Resize cannot resize a 2D array, so each old row is copied
                            // into the wider array. Row k begins at k times the column count in
                            // the flat row-major layout. For example, with the old width at 3 and
                            // the new width at 4, row 2 is copied from offset 6 to offset 8.
                            if (oldDrugQuantResults is { })
                                for (k = 0; k <= oldDrugQuantResults.Length / oldDrugQuantResults.GetLength(1) - 1; k++)
                                {
                                    // Dividing Length by the old width gives the row count, so k
                                    // visits every row. Math.Min picks the old width, so the new
                                    // column L stays 0 until this row's bars are stored below.
                                    // Array.Copy treats both multidimensional arrays as flat
                                    // sequences, which is what makes the row offsets valid.
                                    Array.Copy(
                                        oldDrugQuantResults, k * oldDrugQuantResults.GetLength(1),
                                        _drugQuantResults, k * _drugQuantResults.GetLength(1),
                                        Math.Min(oldDrugQuantResults.GetLength(1), _drugQuantResults.GetLength(1))
                                        );
                                }

                            // i is the lab drug number. It indexes s_analysisCurrentLabDrugs in
                            // the histogram loop below.
                            i = Convert.ToInt32(rdrRisAntibiotics["DRUG_NUM"].NullSafeLong());
                            _risStats[L].DrugNum = i.ToString();
                            // DRUG_NUM1 is formatted to text before Val is applied. A DBNull
                            // therefore becomes an empty string, for which Val returns 0, stored
                            // as "0". Val also reads only a leading number, so "12abc" gives 12.
                            risBreakpointDrugNumber = Conversion.Val(string.Format("{0}", rdrRisAntibiotics["DRUG_NUM1"]));
                            _risStats[L].BreakpointDrugNumber = risBreakpointDrugNumber.ToString();
                            _risStats[L].DrugCode = rdrRisAntibiotics["DRUG_CODE"].NullSafeString();
                            _risStats[L].DrugName = rdrRisAntibiotics["DRUG_NAME"].NullSafeString();
                            _risStats[L].Code1 = rdrRisAntibiotics["CODE1"].NullSafeString();
                            _risStats[L].Code2 = rdrRisAntibiotics["CODE2"].NullSafeString();
                            // CODE3 and DESCRIPT3 are held only in locals. They reach _risStats
                            // only through the combined code and description strings built below.
                            string code3 = rdrRisAntibiotics["CODE3"].NullSafeString();
                            _risStats[L].Description1 = rdrRisAntibiotics["DESCRIPT1"].NullSafeString();
                            _risStats[L].Description2 = rdrRisAntibiotics["DESCRIPT2"].NullSafeString();
                            string description3 = rdrRisAntibiotics["DESCRIPT3"].NullSafeString();
                            // Convert.ToInt32 throws OverflowException if a count read as a long
                            // lies outside the int range.
                            _risStats[L].NumTested = Convert.ToInt32(rdrRisAntibiotics[CommonFields.RIS.NumberTested].NullSafeLong());
                            _risStats[L].NumQuantTested = Convert.ToInt32(rdrRisAntibiotics["NUM_QUANT"].NullSafeLong());

                            // Any suffix starting at the first underscore is removed from the drug
                            // code before the display codes are combined.
                            strPos = Strings.InStr(_risStats[L].DrugCode, "_");
                            // InStr is 1-based and returns 0 when there is no underscore. For
                            // example, "ABC_X" gives 4, and Left with 3 characters keeps "ABC".
                            if (strPos == 0)
                            {
                                tmpStr = _risStats[L].DrugCode;
                            }
                            else
                            {
                                tmpStr = Strings.Left(_risStats[L].DrugCode, strPos - 1);
                            }

                            // Empty parts are skipped. For example, a drug code with Code1 of "A"
                            // and an empty Code2 gives "<code><HyphenSpacer>A".
                            _risStats[L].CodesCombined = tmpStr + Interaction.IIf(!string.IsNullOrEmpty(_risStats[L].Code1), TextConstants.HyphenSpacer + _risStats[L].Code1, string.Empty).ToString().NullSafeString() + Interaction.IIf(!string.IsNullOrEmpty(_risStats[L].Code2), TextConstants.HyphenSpacer + _risStats[L].Code2, string.Empty).ToString().NullSafeString() + (string.IsNullOrEmpty(code3) ? string.Empty : TextConstants.HyphenSpacer + code3);

                            // The description string starts from the drug name, not from the
                            // trimmed code. It adds each non-empty description after the hyphen
                            // spacer, in the same way as the code string.
                            _risStats[L].DescriptionsCombined = _risStats[L].DrugName + Interaction.IIf(!string.IsNullOrEmpty(_risStats[L].Description1), TextConstants.HyphenSpacer + _risStats[L].Description1, string.Empty).ToString().NullSafeString() + Interaction.IIf(!string.IsNullOrEmpty(_risStats[L].Description2), TextConstants.HyphenSpacer + _risStats[L].Description2, string.Empty).ToString().NullSafeString() + (string.IsNullOrEmpty(description3) ? string.Empty : TextConstants.HyphenSpacer + description3);

                            // With RISCounts off, the fields hold percentages from the PERC
                            // columns; with it on, they hold counts from the NUM columns. The
                            // confidence limits are set only in the percentage branch.
                            if (!Globals.s_analysisOptions.RISCounts)
                            {
                                // Each category adds the base column to its X counterpart, so
                                // every total includes both sets of results.
                                _risStats[L].RR = Convert.ToSingle(rdrRisAntibiotics["PERC_RES"].NullSafeDouble() + rdrRisAntibiotics["PERC_RESX"].NullSafeDouble());
                                _risStats[L].II = Convert.ToSingle(rdrRisAntibiotics["PERC_INT"].NullSafeDouble() + rdrRisAntibiotics["PERC_INTX"].NullSafeDouble());
                                _risStats[L].SSDD = Convert.ToSingle(rdrRisAntibiotics["PERC_SDD"].NullSafeDouble() + rdrRisAntibiotics["PERC_SDDX"].NullSafeDouble());
                                _risStats[L].SS = Convert.ToSingle(rdrRisAntibiotics["PERC_SUSC"].NullSafeDouble() + rdrRisAntibiotics["PERC_SUSCX"].NullSafeDouble());
                                _risStats[L].Unk = Convert.ToSingle(rdrRisAntibiotics["PERC_UNK"].NullSafeDouble());
                                _risStats[L].NonSusc = Convert.ToSingle(rdrRisAntibiotics["PERC_NS"].NullSafeDouble() + rdrRisAntibiotics["PERC_NSX"].NullSafeDouble());
                                // The confidence interval is stored as "lower-upper" and split at
                                // the first hyphen. If there is no hyphen, both limits are 0. A
                                // negative lower bound would be split at the wrong place.
                                string temp = string.Format("{0}", rdrRisAntibiotics["RES_CI"]);
                                strPos = Strings.InStr(temp, "-");
                                if (strPos > 0)
                                {
                                    // For example, "12.5-20.1" has its hyphen at position 5, so
                                    // Left takes "12.5" and Mid from position 6 takes "20.1".
                                    _risStats[L].ResLowerCI = NumericExtensions.ToInvariantSingle(Strings.Left(temp, strPos - 1));
                                    _risStats[L].ResUpperCI = NumericExtensions.ToInvariantSingle(Strings.Mid(temp, strPos + 1));
                                }
                                else
                                {
                                    _risStats[L].ResLowerCI = 0f;
                                    _risStats[L].ResUpperCI = 0f;
                                }

                                // The susceptible interval uses the same stored format and the
                                // same split as the resistant interval just above.
                                temp = string.Format("{0}", rdrRisAntibiotics["SUSC_CI"]);
                                strPos = Strings.InStr(temp, "-");
                                if (strPos > 0)
                                {
                                    _risStats[L].SuscLowerCI = NumericExtensions.ToInvariantSingle(Strings.Left(temp, strPos - 1));
                                    _risStats[L].SuscUpperCI = NumericExtensions.ToInvariantSingle(Strings.Mid(temp, strPos + 1));
                                }
                                else
                                {
                                    _risStats[L].SuscLowerCI = 0f;
                                    _risStats[L].SuscUpperCI = 0f;
                                }
                            }
                            else
                            {
                                // In counts mode, intermediate and unknown are read only from
                                // their base columns, with no X counterpart.
                                _risStats[L].RR = Convert.ToSingle(rdrRisAntibiotics[CommonFields.ResistanceProfiles.NumberResistant].NullSafeLong() + rdrRisAntibiotics["NUM_RESX"].NullSafeLong());
                                _risStats[L].II = Convert.ToSingle(rdrRisAntibiotics["NUM_INT"].NullSafeLong());
                                _risStats[L].SSDD = Convert.ToSingle(rdrRisAntibiotics["NUM_SDD"].NullSafeLong() + rdrRisAntibiotics["NUM_SDDX"].NullSafeLong());
                                _risStats[L].SS = Convert.ToSingle(rdrRisAntibiotics["NUM_SUSC"].NullSafeLong() + rdrRisAntibiotics["NUM_SUSCX"].NullSafeLong());
                                _risStats[L].Unk = Convert.ToSingle(rdrRisAntibiotics["NUM_UNK"].NullSafeLong());
                                _risStats[L].NonSusc = Convert.ToSingle(rdrRisAntibiotics["NUM_NS"].NullSafeLong() + rdrRisAntibiotics["NUM_NSX"].NullSafeLong());
                            }

                            // The loop runs over the histogram bars for this drug's test method,
                            // either zone or MIC. j is also the row in _drugQuantResults, so zone
                            // and MIC results share rows starting at 1.
                            for (j = 1, loopTo1 = Globals.s_analysisOptions.NumBarsHistogram[(int)Globals.s_labDrugs[Globals.s_analysisCurrentLabDrugs[i].DrugNumber].TestMethod]; j <= loopTo1; j++)
                            {
                                // Disk drugs read ZONE columns. Every other test method goes to
                                // the else branch and reads MIC columns named from the list of
                                // usual MIC values.
                                if (Globals.s_labDrugs[Globals.s_analysisCurrentLabDrugs[i].DrugNumber].TestMethod == Drug.TestCodes.Disk)
                                {
                                    // Zone bars are named ZONE_6, ZONE_7 and so on. The last bar
                                    // is an open-ended "ZONE_>" bucket. For example, with 30 bars
                                    // the last one is "ZONE_>34".
                                    if (j != Globals.s_analysisOptions.NumBarsHistogram[0])
                                    {
                                        theField = "ZONE_" + (5 + j).ToString();
                                    }
                                    else
                                    {
                                        theField = "ZONE_>" + (Globals.s_analysisOptions.NumBarsHistogram[0] + 4).ToString();
                                    }
                                }
                                else
                                {
                                    // s_micUsualValues is indexed by the bar number j. Trim
                                    // removes surrounding spaces from the value before it becomes
                                    // part of the column name.
                                    theField = "MIC_" + Globals.s_micUsualValues[j].Trim();
                                }

                                // The name must pass through the same validation used when the
                                // table was created, or the column lookup fails.
                                theField = modDatabaseTools.ValidateDBaseFieldName(theField);
                                // A DBNull bar is stored as 0. Rows this loop does not reach, such
                                // as MIC rows beyond a disk drug's bar count, also stay 0 because
                                // column L was just created.
                                if (!(rdrRisAntibiotics[theField] is DBNull))
                                {
                                    _drugQuantResults[j, L] = Convert.ToSingle(rdrRisAntibiotics[theField].NullSafeDouble());
                                }
                                else
                                {
                                    _drugQuantResults[j, L] = 0f;
                                }
                            }
                        }
                    }

                    break;

                case AnalysisStudyTypes.SusceptibilitySummary:

                    using (var rdrRisSummary = outputCommand.ExecuteReader())
                    {
                        // The first 12 columns of the summary query are fixed row fields. The
                        // remaining columns are grouped by statistic, with one extra group for the
                        // tested counts.
                        statsIndexSelected = 12;
                        // Element 0 is not used. Each reader row adds one element, so result row i
                        // is _risSummaryStats[i].
                        _risSummaryStats = new Type_RisSummary[1];
                        // For example, with 2 selected statistics and 30 trailing columns, the
                        // result is 30 / 3 = 10 drugs per group.
                        totalAdditionalFields = (rdrRisSummary.FieldCount - statsIndexSelected) / (Globals.Analysis.RisSummaryColumnVariables.Count + 1);
                        // The integer division drops any remainder, so the trailing columns must
                        // divide evenly by the group count for the offsets below to line up with
                        // the groups.
                        i = 0;
                        while (rdrRisSummary.Read())
                        {
                            i++;
                            Array.Resize(ref _risSummaryStats, i + 1);

                            _risSummaryStats[i].Organism = rdrRisSummary[Microbiology.Organism].NullSafeString();
                            _risSummaryStats[i].Code1 = rdrRisSummary["CODE1"].NullSafeString();
                            _risSummaryStats[i].Code2 = rdrRisSummary["CODE2"].NullSafeString();
                            _risSummaryStats[i].Description1 = rdrRisSummary["DESCRIPT1"].NullSafeString();
                            _risSummaryStats[i].Description2 = rdrRisSummary["DESCRIPT2"].NullSafeString();
                            // Organism codes are combined here, not drug codes. The organism text
                            // comes first, followed by Code1 and Code2 when present. For example,
                            // organism "X" with Code1 "A" and no Code2 gives X, the hyphen spacer,
                            // then A.
                            _risSummaryStats[i].CodesCombined = _risSummaryStats[i].Organism + Interaction.IIf(!string.IsNullOrEmpty(_risSummaryStats[i].Code1), TextConstants.HyphenSpacer + _risSummaryStats[i].Code1, string.Empty).ToString().NullSafeString() + Interaction.IIf(!string.IsNullOrEmpty(_risSummaryStats[i].Code2), TextConstants.HyphenSpacer + _risSummaryStats[i].Code2, string.Empty).ToString().NullSafeString();

                            _risSummaryStats[i].DescriptionsCombined = _risSummaryStats[i].Organism + Interaction.IIf(!string.IsNullOrEmpty(_risSummaryStats[i].Description1), TextConstants.HyphenSpacer + _risSummaryStats[i].Description1, string.Empty).ToString().NullSafeString() + Interaction.IIf(!string.IsNullOrEmpty(_risSummaryStats[i].Description2), TextConstants.HyphenSpacer + _risSummaryStats[i].Description2, string.Empty).ToString().NullSafeString();
                            if (!string.IsNullOrEmpty(_risSummaryStats[i].Description1))
                            {
                                // Organism gets Description1 appended only after the combined
                                // strings are built, so those strings use the organism without it.
                                _risSummaryStats[i].Organism = _risSummaryStats[i].Organism + TextConstants.HyphenSpacer + _risSummaryStats[i].Description1;
                            }

                            // When any one-per-patient option is active, the total is read from
                            // the NUM_PATIEN column instead of the tested-count column.
                            if (Globals.s_analysisOptions.OnePerPatientOption == AnalysisOptions.OnePerPatientOptions.None)
                            {
                                _risSummaryStats[i].NumTestedTotal = Convert.ToInt32(rdrRisSummary[CommonFields.RIS.NumberTested].NullSafeLong());
                            }
                            else
                            {
                                _risSummaryStats[i].NumTestedTotal = Convert.ToInt32(rdrRisSummary["NUM_PATIEN"].NullSafeLong());
                            }

                            // The per-drug arrays are 1-based and sized to the drug count found
                            // from the column layout.
                            Array.Resize(ref _risSummaryStats[i].DrugTested, totalAdditionalFields + 1);
                            Array.Resize(ref _risSummaryStats[i].Susceptible, totalAdditionalFields + 1);
                            Array.Resize(ref _risSummaryStats[i].Resistant, totalAdditionalFields + 1);
                            Array.Resize(ref _risSummaryStats[i].NonSusceptible, totalAdditionalFields + 1);
                            Array.Resize(ref _risSummaryStats[i].NonResistant, totalAdditionalFields + 1);
                            Array.Resize(ref _risSummaryStats[i].Intermediate, totalAdditionalFields + 1);
                            Array.Resize(ref _risSummaryStats[i].SusceptibleDoseDependent, totalAdditionalFields + 1);
                            Array.Resize(ref _risSummaryStats[i].WildType, totalAdditionalFields + 1);
                            Array.Resize(ref _risSummaryStats[i].NonWildType, totalAdditionalFields + 1);
                            Array.Resize(ref _risSummaryStats[i].NumTestedByDrug, totalAdditionalFields + 1);

                            // col walks the drugs from 1. Each drug's values sit at the same
                            // offset inside every statistic group.
                            for (int col = 1, colCount = totalAdditionalFields; col <= colCount; col++)
                            {
                                // The drug codes come from the column names and are stored only on
                                // row 1. Later code reads the drug list from _risSummaryStats[1].
                                if (i == 1)
                                {
                                    // Names are read from the first trailing group, so drug col is
                                    // column 12 + col - 1. Substring(1) drops only the first
                                    // character of the name.
                                    string sfield = rdrRisSummary.GetName(statsIndexSelected + col - 1);
                                    _risSummaryStats[1].DrugTested[col] = sfield.Substring(1);       // ["P_CODE"] for example, to "CODE"
                                }

                                for (j = 0, loopTo2 = Globals.Analysis.RisSummaryColumnVariables.Count - 1; j <= loopTo2; j++)
                                {
                                    // The column for statistic j and drug col. For example, with
                                    // 10 drugs, the column for statistic 1 and drug 3 is 12 + 10 +
                                    // 2 = 24.
                                    int currentColumn = statsIndexSelected + j * totalAdditionalFields + col - 1;

                                    // Each statistic writes only its own array. Arrays for
                                    // statistics that were not selected keep the zeros they
                                    // received from the resize.
                                    switch (Globals.Analysis.RisSummaryColumnVariables[j])
                                    {
                                        case SusceptibilitySummaryTypes.Susceptible:
                                            _risSummaryStats[i].Susceptible[col] = Convert.ToSingle(rdrRisSummary[currentColumn].NullSafeDouble());
                                            break;
                                        case SusceptibilitySummaryTypes.Resistant:
                                            _risSummaryStats[i].Resistant[col] = Convert.ToSingle(rdrRisSummary[currentColumn].NullSafeDouble());
                                            break;
                                        case SusceptibilitySummaryTypes.NonSusceptible:
                                            _risSummaryStats[i].NonSusceptible[col] = Convert.ToSingle(rdrRisSummary[currentColumn].NullSafeDouble());
                                            break;
                                        case SusceptibilitySummaryTypes.NonResistant:
                                            _risSummaryStats[i].NonResistant[col] = Convert.ToSingle(rdrRisSummary[currentColumn].NullSafeDouble());
                                            break;
                                        case SusceptibilitySummaryTypes.Intermediate:
                                            _risSummaryStats[i].Intermediate[col] = Convert.ToSingle(rdrRisSummary[currentColumn].NullSafeDouble());
                                            break;
                                        case SusceptibilitySummaryTypes.SusceptibleDoseDependent:
                                            _risSummaryStats[i].SusceptibleDoseDependent[col] = Convert.ToSingle(rdrRisSummary[currentColumn].NullSafeDouble());
                                            break;
                                        case SusceptibilitySummaryTypes.WildType:
                                            _risSummaryStats[i].WildType[col] = Convert.ToSingle(rdrRisSummary[currentColumn].NullSafeDouble());
                                            break;
                                        case SusceptibilitySummaryTypes.NonWildType:
                                            _risSummaryStats[i].NonWildType[col] = Convert.ToSingle(rdrRisSummary[currentColumn].NullSafeDouble());
                                            break;
                                    }
                                }

                                // One more for how many tested
                                {
                                    // The tested counts are the last group, after all the selected
                                    // statistics.
                                    int currentColumn = statsIndexSelected + Globals.Analysis.RisSummaryColumnVariables.Count * totalAdditionalFields + col - 1;
                                    // With 2 statistics and 10 drugs, the tested count for drug 3
                                    // is in column 12 + 2 * 10 + 2 = 34.
                                    _risSummaryStats[i].NumTestedByDrug[col] = Convert.ToInt32(rdrRisSummary[currentColumn].NullSafeLong());
                                }
                            }
                        }
                    }

                    break;

                case AnalysisStudyTypes.ResistanceProfiles:
                case AnalysisStudyTypes.IsolateListing:
                case AnalysisStudyTypes.IsolateListingSummary:
                case AnalysisStudyTypes.ClusterAlerts:

                    // Without the flag no summary rows are read, _lineListSummary keeps its
                    // earlier value, and the listing reaches the screen only through the grid
                    // below.
                    if (determineStudyTimeInterval)
                    {
                        using var rdrResisSummary = outputCommand.ExecuteReader();
                        // Element 0 is not used, so a result with no rows leaves an upper bound of
                        // 0. The heading code and the list code below check for that.
                        _lineListSummary = new Type_LineListSummary[1];
                        // The result table has fieldCount data fields and two row-variable
                        // columns, and all remaining columns are time columns COLUMN0 and onward.
                        // The loop below reads columns 0 through this value inclusive.
                        numLineListSummaryEntries = rdrResisSummary.FieldCount - fieldCount - 2;          // remove the 2 row variables
                        i = 0;

                        // by default, not included
                        _retrieveClusterInfo = false;
                        // _retrieveClusterInfo decides whether each row's ClustDates column is
                        // parsed below. It is a form field, so its value also remains after this
                        // method returns.
                        switch (Globals.Analysis.Study)
                        {
                            case AnalysisStudyTypes.ResistanceProfiles:
                                if (Globals.Analysis.ProfileSummaryClusterDetection)
                                {
                                    _retrieveClusterInfo = true;
                                }
                                break;
                            case AnalysisStudyTypes.IsolateListing:
                            case AnalysisStudyTypes.IsolateListingSummary:
                                if (Globals.Analysis.LineListingSummaryClusterDetection)
                                {
                                    _retrieveClusterInfo = true;
                                }
                                break;
                            case AnalysisStudyTypes.ClusterAlerts:
                                _retrieveClusterInfo = true;
                                break;
                        }

                        while (rdrResisSummary.Read())
                        {
                            i++;
                            Array.Resize(ref _lineListSummary, i + 1);
                            // _clusterDates is kept in step with _lineListSummary so that row i of
                            // each refers to the same summary row.
                            Array.Resize(ref _clusterDates, i + 1);

                            switch (Globals.Analysis.Study)
                            {
                                case AnalysisStudyTypes.ResistanceProfiles:
                                    _lineListSummary[i].RowCode1 = rdrResisSummary[ResistanceProfiles.Profile].NullSafeString();
                                    // The long profile text is used when it is present. Otherwise
                                    // the short profile code is used.
                                    if (!string.IsNullOrWhiteSpace(rdrResisSummary[ResistanceProfiles.ProfileLong].NullSafeString()))
                                    {
                                        _lineListSummary[i].RowDescription1 = rdrResisSummary[ResistanceProfiles.ProfileLong].NullSafeString().Trim();
                                    }
                                    else
                                    {
                                        _lineListSummary[i].RowDescription1 = rdrResisSummary[ResistanceProfiles.Profile].NullSafeString().Trim();
                                    }

                                    // For profiles the two grouping codes go into slots 2 and 3,
                                    // which leaves slot 1 for the profile itself.
                                    _lineListSummary[i].RowCode2 = rdrResisSummary["CODE1"].NullSafeString();
                                    _lineListSummary[i].RowDescription2 = rdrResisSummary["DESCRIPT1"].NullSafeString();
                                    _lineListSummary[i].RowCode3 = rdrResisSummary["CODE2"].NullSafeString();
                                    _lineListSummary[i].RowDescription3 = rdrResisSummary["DESCRIPT2"].NullSafeString();
                                    // NUMISOLATE must hold an integer. An empty or non-numeric
                                    // value makes this conversion throw.
                                    _lineListSummary[i].NumTestedTotal = Conversions.ToInteger(string.Format("{0}", rdrResisSummary["NUMISOLATE"]));
                                    break;
                                case AnalysisStudyTypes.IsolateListing:
                                case AnalysisStudyTypes.IsolateListingSummary:
                                    _lineListSummary[i].RowCode1 = rdrResisSummary["CODE1"].NullSafeString();
                                    _lineListSummary[i].RowDescription1 = rdrResisSummary["DESCRIPT1"].NullSafeString();
                                    _lineListSummary[i].RowCode2 = rdrResisSummary["CODE2"].NullSafeString();
                                    _lineListSummary[i].RowDescription2 = rdrResisSummary["DESCRIPT2"].NullSafeString();
                                    _lineListSummary[i].RowCode3 = rdrResisSummary["CODE3"].NullSafeString();
                                    _lineListSummary[i].RowDescription3 = rdrResisSummary["DESCRIPT3"].NullSafeString();
                                    // Listing rows fill all three code and description slots in
                                    // order. Like profile rows, they convert NUMISOLATE from its
                                    // text form.
                                    _lineListSummary[i].NumTestedTotal = Conversions.ToInteger(string.Format("{0}", rdrResisSummary["NUMISOLATE"]));
                                    break;
                                case AnalysisStudyTypes.ClusterAlerts:
                                    // Cluster rows set only the first code and description. The
                                    // other slots and NumTestedTotal are not assigned in this row,
                                    // so they keep their defaults, and the combining code below
                                    // skips the empty slots through IsNullOrEmpty.
                                    _lineListSummary[i].RowCode1 = rdrResisSummary["CLUSTCODE"].NullSafeString();
                                    _lineListSummary[i].RowDescription1 = rdrResisSummary["CLUSTDESC"].NullSafeString();
                                    break;
                            }


                            if (Globals.Analysis.Study == AnalysisStudyTypes.ResistanceProfiles)
                            {
                                // Profiles put the grouping codes first, then ": ", then the
                                // profile code. For example, CODE1 "A" and CODE2 "B" with profile
                                // "X" give "A<HyphenSpacer>B: X".
                                _lineListSummary[i].RowCodesCombined = Interaction.IIf(!string.IsNullOrEmpty(_lineListSummary[i].RowCode2), _lineListSummary[i].RowCode2, string.Empty).ToString().NullSafeString() +
                                                             Interaction.IIf(!string.IsNullOrEmpty(_lineListSummary[i].RowCode3), TextConstants.HyphenSpacer + _lineListSummary[i].RowCode3, string.Empty).ToString().NullSafeString();
                                // ": " is added only when a grouping code exists, so a profile "X"
                                // with no grouping codes gives just "X".
                                _lineListSummary[i].RowCodesCombined = _lineListSummary[i].RowCodesCombined + Interaction.IIf(!string.IsNullOrEmpty(_lineListSummary[i].RowCode2) || !string.IsNullOrEmpty(_lineListSummary[i].RowCode3), ": ", string.Empty).ToString();
                                _lineListSummary[i].RowCodesCombined = _lineListSummary[i].RowCodesCombined + _lineListSummary[i].RowCode1.Trim();
                                // Unlike the code string, ": " is always inserted here. A row with
                                // no descriptions therefore gives the Organisms text, then ": ",
                                // then the profile description.
                                _lineListSummary[i].RowDescriptionsCombined = rdrResisSummary["Organisms"].NullSafeString() +
                                                                    Interaction.IIf(!string.IsNullOrEmpty(_lineListSummary[i].RowDescription2), TextConstants.HyphenSpacer + _lineListSummary[i].RowDescription2, string.Empty).ToString().NullSafeString() +
                                                                    Interaction.IIf(!string.IsNullOrEmpty(_lineListSummary[i].RowDescription3), TextConstants.HyphenSpacer + _lineListSummary[i].RowDescription3, string.Empty).ToString().NullSafeString() +
                                                                    ": " +
                                                                    _lineListSummary[i].RowDescription1;
                            }
                            else
                            {
                                // Non-profile rows start from the trimmed first code and add the
                                // others after the hyphen spacer. For cluster rows this leaves
                                // only the trimmed cluster code.
                                _lineListSummary[i].RowCodesCombined = _lineListSummary[i].RowCode1.Trim() +
                                                             Interaction.IIf(!string.IsNullOrEmpty(_lineListSummary[i].RowCode2), TextConstants.HyphenSpacer + _lineListSummary[i].RowCode2, string.Empty).ToString().NullSafeString() +
                                                             Interaction.IIf(!string.IsNullOrEmpty(_lineListSummary[i].RowCode3), TextConstants.HyphenSpacer + _lineListSummary[i].RowCode3, string.Empty).ToString().NullSafeString();
                                _lineListSummary[i].RowDescriptionsCombined = _lineListSummary[i].RowDescription1 +
                                                                    Interaction.IIf(!string.IsNullOrEmpty(_lineListSummary[i].RowDescription2), TextConstants.HyphenSpacer + _lineListSummary[i].RowDescription2, string.Empty).ToString().NullSafeString() +
                                                                    Interaction.IIf(!string.IsNullOrEmpty(_lineListSummary[i].RowDescription3), TextConstants.HyphenSpacer + _lineListSummary[i].RowDescription3, string.Empty).ToString().NullSafeString();
                            }

                            // Both per-row arrays cover time columns 0 to
                            // numLineListSummaryEntries inclusive.
                            Array.Resize(ref _lineListSummary[i].ColumnCode, numLineListSummaryEntries + 1);
                            Array.Resize(ref _lineListSummary[i].ColumnData, numLineListSummaryEntries + 1);
                            for (int columnIndex = 0, lastColumn = numLineListSummaryEntries; columnIndex <= lastColumn; columnIndex++)
                            {
                                // Time columns are read by name (COLUMN0, COLUMN1 and so on), so
                                // only their names matter, not their position in the result.
                                _lineListSummary[i].ColumnData[columnIndex] = Convert.ToInt32(rdrResisSummary["COLUMN" + columnIndex.ToString()].NullSafeLong());
                            }

                            if (_retrieveClusterInfo)
                            {
                                // The format is comma-separated groups of "start[:end]". Group j
                                // is stored at index j of StartDate and EndDate.
                                string ClstDates = rdrResisSummary["ClustDates"].NullSafeString();                        // Cluster:[dates1][:dates2],
                                int currentElement = 0;
                                Misc.ParseDelimitedLine(ClstDates, ",", false, ref currentElement, ref clusterDateGroups, 0, true);
                                // StartDate and EndDate get the same upper bound as
                                // clusterDateGroups, so index j refers to one group in all three.
                                // currentElement is reset to 0 before each parse call.
                                Array.Resize(ref _clusterDates[i].StartDate, Information.UBound(clusterDateGroups, 1) + 1);
                                Array.Resize(ref _clusterDates[i].EndDate, Information.UBound(clusterDateGroups, 1) + 1);
                                for (j = 1, loopTo1 = Information.UBound(clusterDateGroups, 1); j <= loopTo1; j++)
                                {
                                    // Cluster:[dates1][:dates2]
                                    currentElement = 0;
                                    Misc.ParseDelimitedLine(clusterDateGroups[j], ":", false, ref currentElement, ref clusterDates, 2, true);

                                    // Simple date?
                                    if (DateTime.TryParse(clusterDates[1], out DateTime date))
                                    {
                                        _clusterDates[i].StartDate[j] = date;
                                        // With two parts, the second part is the end date, and if
                                        // it does not parse, EndDate keeps its default. With one
                                        // part, the end date equals the start date. A group whose
                                        // start does not parse is left unset.
                                        if (Information.UBound(clusterDates, 1) == 2)
                                        {
                                            // extra :, date range
                                            if (DateTime.TryParse(clusterDates[2], out date))
                                            {
                                                _clusterDates[i].EndDate[j] = date;
                                            }
                                        }
                                        else if (DateTime.TryParse(clusterDates[1], out date))
                                        {
                                            _clusterDates[i].EndDate[j] = date;
                                        }
                                    }
                                }
                            }
                        }
                    }

                    break;
            }


            // Scatterplots skip this whole block, and their else branch only disables the
            // hidden-columns box. Every step inside works on _databaseFields or on the result
            // table.
            if (Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotSameTestMethod && Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotDifferentTestMethod)
            {
                if (Globals.Analysis.Study == AnalysisStudyTypes.ResistanceProfiles || Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing || Globals.Analysis.Study == AnalysisStudyTypes.IsolateListingSummary || Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts)
                {
                    // The column headings come from the field descriptions that follow the data
                    // fields and are stored only on row 1. All readers of ColumnCode use row 1.
                    if (determineStudyTimeInterval && Information.UBound(_lineListSummary, 1) > 0)
                    {
                        // assign the report categories
                        for (int columnNumber2 = 0, lastEntry = numLineListSummaryEntries; columnNumber2 <= lastEntry; columnNumber2++)
                        {
                            // Column k takes the description of field fieldCount + k + 1 in the
                            // 1-based field list. For example, with fieldCount 8, COLUMN0 gets
                            // field 9's description and COLUMN2 gets field 11's.
                            _lineListSummary[1].ColumnCode[columnNumber2] = _databaseFields[fieldCount + columnNumber2 + 1].Description;
                        }
                    }
                }

                // FindEmptyColumns receives this array by reference and fills it. The RIS pass
                // below reads _columnHasData[j] for each field.
                _columnHasData = new bool[1];

                l = Information.UBound(_databaseFields, 1);
                // The first dimension has two rows, indexes 0 and 1. Field columns are 1-based.
                _columnWidths = new Type_ColumnWidths[2, l + 1];           // 1 base

                // find columns with no data
                using (var rdrAnalysis = outputCommand.ExecuteReader())
                {
                    // The "show hidden columns" box is visible only when some column is empty, and
                    // never for nosocomial listings. In screen mode it is set visible again
                    // further down.
                    chkShowHiddenColumns.Visible = Globals.Analysis.Study != AnalysisStudyTypes.NosocomialListing && modReports.FindEmptyColumns(outputConnection, rdrAnalysis, _databaseFields, _databaseFieldsOtherInfo, ref _columnHasData, _currentResultsTable);
                }

                // If RIS output, look through, find out which fields contain data - build methodhasquants here because we have the fields
                if (Globals.Analysis.Study == AnalysisStudyTypes.RIS)
                {
                    // The disk/MIC flags must be set before the per-column loop below, which reads
                    // them to set each column's screen, print and export status.
                    modDatabaseTools.LookForDiskMicData(ref _databaseFields, ref _columnHasData, ref _methodHasQuant[0], ref _methodHasQuant[1], ref noSusceptibilities);
                    for (j = 1, loopTo1 = Information.UBound(_databaseFields, 1); j <= loopTo1; j++)
                    {
                        // The three percentage-column flags are set to true before each field
                        // because RisZoneMICOutputDisplay takes them by reference. This way a
                        // change made for one field does not carry over to the next.
                        pCtResColumn = true;
                        pCtSusColumn = true;
                        pCtNSColumn = true;
                        modReports.RisZoneMICOutputDisplay(ref _databaseFields[j].dbName, ref _columnHasData[j], ref pCtResColumn, ref pCtSusColumn, ref pCtNSColumn, ref _methodHasQuant[0], ref _methodHasQuant[1], ref noSusceptibilities, ref columnScreenStatus, ref columnPrintStatus, ref columnExportStatus);
                        // The status strings are locals shared by all fields, so each field's
                        // values are copied into its own entry straight after the call.
                        _databaseFieldsOtherInfo[j].ColumnScreenStatus = columnScreenStatus;
                        _databaseFieldsOtherInfo[j].ColumnPrintStatus = columnPrintStatus;
                        _databaseFieldsOtherInfo[j].ColumnExportStatus = columnExportStatus;
                    }
                }

                // The split variable is cleared first, so studies whose case sets nothing,
                // including the default case, end with no split variable.
                _splitPrintoutVariable = string.Empty;
                switch (Globals.Analysis.Study)
                {
                    case AnalysisStudyTypes.ResistanceProfiles:
                    default:
                        {
                            break;
                        }

                    case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                    case AnalysisStudyTypes.MultiFileRisAndDistributions:
                        {
                            // Multi-file RIS output, and part 2 of a multi-file summary, are split
                            // by drug. Other studies keep the empty split variable.
                            if (Globals.Analysis.Study == AnalysisStudyTypes.MultiFileRisAndDistributions || _printPart == 2) // 2 for susc summary
                            {
                                _splitPrintoutVariable = "DRUG_CODE";
                            }

                            break;
                        }

                    case AnalysisStudyTypes.IsolateListing:
                    case AnalysisStudyTypes.IsolateListingSummary:
                        {
                            // Only IsolateListing outside print part 2 is split by organism.
                            // IsolateListingSummary reaches this case, but the first test excludes
                            // it.
                            if (Globals.Analysis.Study != AnalysisStudyTypes.IsolateListingSummary && _printPart != 2)
                            {
                                _splitPrintoutVariable = Microbiology.Organism;
                            }

                            break;
                        }

                    case AnalysisStudyTypes.IsolateAlerts:
                        {
                            // Alert listings are split by organism in every print part.
                            _splitPrintoutVariable = Microbiology.Organism;
                            break;
                        }

                    case AnalysisStudyTypes.RIS:
                    case AnalysisStudyTypes.SusceptibilitySummary:
                        {
                            break;
                        }

                    case AnalysisStudyTypes.ScatterplotSameTestMethod:
                        {
                            _splitPrintoutVariable = string.Empty;
                            break;
                        }
                }


                // Display output on screen if that option chosen
                if (Globals.Analysis.OutputMode != OutputModes.File)
                {
                    // "*" in the query is replaced with the explicit bracketed field list, without
                    // the unused element 0. This fixes the grid's column order to match
                    // _databaseFields and keeps only those fields.
                    using (var rdrResisSummary = new SQLiteDataAdapter(outputCommand.CommandText.Replace("*", string.Join(", ", _databaseFields.Skip(1).Select(f => string.Format("[{0}]", f.dbName)))), outputConnection))
                    {
                        // AcceptChangesDuringFill leaves every loaded row in the Unchanged state,
                        // so the table starts with no pending edits.
                        rdrResisSummary.AcceptChangesDuringFill = true;
                        // Fill adds the rows to _outputDataTable as it stands, so that table must
                        // already exist on the form. The adapter runs its own command, built from
                        // the query text.
                        rdrResisSummary.Fill(_outputDataTable);
                    }
                    var dataGrid1 = dataGrid;
                    dataGrid1.DataSource = _outputDataTable;
                    dataGrid1.Visible = true;
                    _showTable = true;
                    dataGrid1.ReadOnly = true;
                    dataGrid1.AllowUserToDeleteRows = false;     // can't delete rows directly in the dbase.
                    // Passing false starts with hidden columns hidden, matching the unchecked box
                    // set at the end of the screen path. The handler added next reapplies the
                    // box's current state after every rebinding.
                    ResetDatabaseFieldsDisplay(false);
                    // Under Mono the grid makes its columns anew when the window is shown (its binding context
                    // changes), with the field names as headings and every column shown: they are laid out again
                    dataGrid1.DataBindingComplete += (s, e) => ResetDatabaseFieldsDisplay(chkShowHiddenColumns.Checked);
                }

                bool highlightRows = false;
                switch (Globals.Analysis.Study)
                {
                    case AnalysisStudyTypes.IsolateListing:
                        // IsolateListing highlights rows only in print section 1 with isolate
                        // alerts on, while IsolateAlerts highlights rows in every print section.
                        if (printSection == 1 && Globals.Analysis.LineListingIsolateAlerts)
                        {
                            highlightRows = true;
                        }
                        break;
                    case AnalysisStudyTypes.IsolateAlerts:
                        highlightRows = true;
                        break;
                }

                if (highlightRows)
                {
                    // The index of the IMP_SPECIE field is stored in element 1 and stays 0 if
                    // there is no such field. It is used to highlight rows.
                    _importantSpeciesFieldNumber = new int[2];
                    for (i = 1, loopTo1 = Information.UBound(_databaseFields, 1); i <= loopTo1; i++)
                    {
                        // The name comparison is ordinal and case-sensitive, and the loop stops at
                        // the first matching field.
                        if (_databaseFields[i].dbName == "IMP_SPECIE")
                        {
                            _importantSpeciesFieldNumber[1] = i;
                            break;
                        }
                    }
                }
            }
            else
            {
                // Only the two scatterplot studies reach this branch.
                chkShowHiddenColumns.Enabled = false;
            }


            var ris = GraphSelectionRIS;
            // Items are cleared first, so the list holds only this run's entries. Its item count
            // later decides how the first graph is drawn.
            ris.Items.Clear();
            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.RIS:
                    // RIS lists the same six categories in this fixed order, whatever the drugs,
                    // so positions 0 to 5 hold the same categories on every run.
                    ris.Items.Add(Resources.Resistant);
                    ris.Items.Add(Intermediate);
                    ris.Items.Add(SusceptibleDoseDependent);
                    ris.Items.Add(Susceptible);
                    ris.Items.Add(Unknown);
                    ris.Items.Add(NumberTested);
                    break;

                case AnalysisStudyTypes.SusceptibilitySummary:
                    {
                        // The counter is reset here and is used as a 1-based index into
                        // _statsIndexSelected in the next block.
                        statsIndexSelected = 0;
                        // Entries get a statistic suffix only when more than one statistic is
                        // selected. With one statistic, each entry is just the organism's combined
                        // code.
                        bool hasMoreThanOneColumn = Globals.Analysis.RisSummaryColumnVariables.Count > 1;
                        for (i = 1, loopTo1 = Information.UBound(_risSummaryStats, 1); i <= loopTo1; i++)
                        {
                            // One graph entry is added per organism row and statistic, in the same
                            // nested order used elsewhere.
                            for (j = 0, loopTo2 = Globals.Analysis.RisSummaryColumnVariables.Count - 1; j <= loopTo2; j++)
                            {
                                var graphName = _risSummaryStats[i].CodesCombined;
                                if (hasMoreThanOneColumn)
                                {
                                    var append = string.Empty;
                                    switch (Globals.Analysis.RisSummaryColumnVariables[j])
                                    {
                                        case SusceptibilitySummaryTypes.Susceptible:
                                            append = "%" + Susceptible;
                                            break;
                                        case SusceptibilitySummaryTypes.Resistant:
                                            append = "%" + Resistant;
                                            break;
                                        case SusceptibilitySummaryTypes.NonSusceptible:
                                            append = "%" + NonSusceptible +
                                                     string.Format(" ({0} + {1} + {2} + {3})", R, NS, I, SDD);
                                            break;
                                        case SusceptibilitySummaryTypes.NonResistant:
                                            append = "%" + NonResistant + string.Format(" ({0} + {1} + {2})", S, I, SDD);
                                            break;
                                        case SusceptibilitySummaryTypes.Intermediate:
                                            append = "%" + Intermediate;
                                            break;
                                        case SusceptibilitySummaryTypes.SusceptibleDoseDependent:
                                            append = "%" + SusceptibleDoseDependent;
                                            break;
                                        case SusceptibilitySummaryTypes.WildType:
                                            append = "%" + WildType;
                                            break;
                                        case SusceptibilitySummaryTypes.NonWildType:
                                            append = "%" + Resources.NonWildType;
                                            break;
                                    }

                                    // For example, a combined code "X" with the Susceptible
                                    // statistic gives X, then " (%", then the Susceptible text,
                                    // then ")".
                                    graphName += string.Format(" ({0})", append);
                                }

                                ris.Items.Add(graphName);
                            }
                        }

                        break;
                    }

                case AnalysisStudyTypes.ResistanceProfiles:
                case AnalysisStudyTypes.IsolateListing:
                case AnalysisStudyTypes.IsolateListingSummary:
                case AnalysisStudyTypes.ClusterAlerts:
                    {
                        if (determineStudyTimeInterval)
                        {
                            // There is one entry per summary row, in row order, so list position n
                            // belongs to row n + 1 of _lineListSummary.
                            for (i = 1, loopTo1 = Information.UBound(_lineListSummary, 1); i <= loopTo1; i++)
                            {
                                ris.Items.Add(_lineListSummary[i].RowDescriptionsCombined);
                            }
                        }

                        break;
                    }
            }

            var lbSummaryStats = GraphSelectionTestMeasurements;
            lbSummaryStats.Items.Clear();

            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.RIS:
                    // The map is indexed by list position, which starts at 0, and holds the
                    // 1-based _risStats index. It is sized for every drug, so positions past the
                    // last listed entry hold 0.
                    _currentRisStatsIndexFromList = new int[Information.UBound(_risStats, 1) + 1];

                    for (i = 1, loopTo1 = Information.UBound(_risStats, 1); i <= loopTo1; i++)
                    {
                        // don't show items that have no results (happens when organism analyses split off)
                        if (_risStats[i].NumQuantTested != 0)
                        {
                            lbSummaryStats.Items.Add(_risStats[i].DescriptionsCombined);
                            // Items.Count - 1 is the position of the item just added. For example,
                            // with drugs 1 to 3 where drug 2 has no quantitative results, position
                            // 0 maps to 1 and position 1 maps to 3.
                            _currentRisStatsIndexFromList[lbSummaryStats.Items.Count - 1] = i;
                        }
                    }
                    break;

                case AnalysisStudyTypes.SusceptibilitySummary:
                    statsIndexSelected = 0;
                    // Row 1 holds the drug list, so an empty summary, with only the unused element
                    // 0, is skipped.
                    if (_risSummaryStats.Length > 1)
                    {
                        bool hasMoreThanOneColumn = Globals.Analysis.RisSummaryColumnVariables.Count > 1;
                        // Drugs come from row 1's DrugTested list and statistics from the selected
                        // list, so entries are ordered by drug first, then by statistic.
                        for (i = 1, loopTo1 = Information.UBound(_risSummaryStats[1].DrugTested, 1); i <= loopTo1; i++)
                        {
                            for (j = 0, loopTo2 = Globals.Analysis.RisSummaryColumnVariables.Count - 1; j <= loopTo2; j++)
                            {
                                // have at least ONE result, otherwise an empty record
                                locGroupHasData = false;
                                // The test depends only on drug i, not on statistic j, so a drug
                                // is listed either once for each statistic or not at all.
                                for (k = 1, loopTo3 = Information.UBound(_risSummaryStats, 1); k <= loopTo3; k++)
                                {
                                    if (_risSummaryStats[k].NumTestedByDrug[i] > 0)
                                    {
                                        locGroupHasData = true;
                                        break;
                                    }
                                }

                                // An entry is added only if the drug was tested in at least one
                                // organism row. Every list item has a matching 1-based pair in
                                // _statsIndexSelected and _graphTypeSelected. Position n in the
                                // list maps to index n.
                                if (locGroupHasData)
                                {
                                    statsIndexSelected++;
                                    // Each array grows by one element per entry: UBound + 1 + 1 is
                                    // the old length plus one.
                                    Array.Resize(ref _statsIndexSelected, Information.UBound(_statsIndexSelected, 1) + 1 + 1); // 1 base
                                    Array.Resize(ref _graphTypeSelected, Information.UBound(_graphTypeSelected, 1) + 1 + 1); // 1 base
                                    _statsIndexSelected[statsIndexSelected] = i;      // 1 base
                                    _graphTypeSelected[statsIndexSelected] = j;      // 1 base

                                    // The drug name is looked up from the column-derived code
                                    // stored on row 1. GetAntibioticNumber takes that code by
                                    // reference.
                                    locDisplayText = Globals.s_labDrugs[modAnalysisRoutines.GetAntibioticNumber(ref _risSummaryStats[1].DrugTested[i])].DrugName;

                                    if (hasMoreThanOneColumn)
                                    {
                                        var tail = string.Empty;
                                        switch (Globals.Analysis.RisSummaryColumnVariables[j])
                                        {
                                            case SusceptibilitySummaryTypes.Susceptible:
                                                tail = "%" + Resources.Susceptible;
                                                break;
                                            case SusceptibilitySummaryTypes.Resistant:
                                                tail = "%" + Resources.Resistant;
                                                break;
                                            case SusceptibilitySummaryTypes.NonSusceptible:
                                                tail = "%" + Resources.NonSusceptible + string.Format(" ({0} + {1} + {2} + {3})", R, NS, I, SDD);
                                                break;
                                            case SusceptibilitySummaryTypes.NonResistant:
                                                tail = "%" + Resources.NonResistant + string.Format(" ({0} + {1} + {2})", S, I, SDD);
                                                break;
                                            case SusceptibilitySummaryTypes.Intermediate:
                                                tail = "%" + Resources.Intermediate;
                                                break;
                                            case SusceptibilitySummaryTypes.SusceptibleDoseDependent:
                                                tail = "%" + Resources.SusceptibleDoseDependent;
                                                break;
                                            case SusceptibilitySummaryTypes.WildType:
                                                tail = "%" + Resources.WildType;
                                                break;
                                            case SusceptibilitySummaryTypes.NonWildType:
                                                tail = "%" + Resources.NonWildType;
                                                break;
                                        }

                                        locDisplayText += string.Format(" ({0})", tail);
                                    }


                                    lbSummaryStats.Items.Add(locDisplayText);
                                }
                            }
                        }
                    }

                    break;

                case AnalysisStudyTypes.ResistanceProfiles:
                case AnalysisStudyTypes.IsolateListing:
                case AnalysisStudyTypes.IsolateListingSummary:
                case AnalysisStudyTypes.ClusterAlerts:
                    {
                        // (a summary without rows, as a cluster study that found no cluster, lists no column)
                        if (determineStudyTimeInterval && Information.UBound(_lineListSummary, 1) > 0)
                        {
                            // Time columns are 0-based, so a stored index can be 0. Only columns
                            // with a positive count in some row are listed.
                            for (k = 0, loopTo1 = Information.UBound(_lineListSummary[1].ColumnData, 1); k <= loopTo1; k++)
                            {
                                // Check to see whether there is any data for this column across all cases (cases are on y)
                                locGroupHasData = false;
                                // A column is listed if any row has a positive count. Rows whose
                                // counts are all zero or negative do not make it listed.
                                for (j = 1, loopTo2 = Information.UBound(_lineListSummary, 1); j <= loopTo2; j++)
                                {
                                    if (_lineListSummary[j].ColumnData[k] > 0)
                                    {
                                        locGroupHasData = true;
                                        break;
                                    }
                                }

                                if (locGroupHasData)
                                {
                                    statsIndexSelected++;
                                    // Only _statsIndexSelected grows here. _graphTypeSelected
                                    // keeps its single element for these studies.
                                    Array.Resize(ref _statsIndexSelected, Information.UBound(_statsIndexSelected, 1) + 1 + 1); // 1 base
                                    _statsIndexSelected[statsIndexSelected] = k;      // 1 base

                                    lbSummaryStats.Items.Add(_lineListSummary[1].ColumnCode[k]); // desc's are the same for all entries
                                }
                            }
                        }
                        break;
                    }
            }

            if (Globals.Analysis.OutputMode == OutputModes.File)
            {
                // A positive value is a lab field index and -1 means the resistance profile. Any
                // other value leaves the description empty.
                if (Globals.Analysis.ClusterAlertsRowVariable1 > 0)
                {
                    rowDescription = Globals.s_labDataFields[Globals.Analysis.ClusterAlertsRowVariable1].dbName;
                }
                else if (Globals.Analysis.ClusterAlertsRowVariable1 == -1)
                {
                    rowDescription = ResistanceProfiles.Profile;
                }

                // The second row variable goes into clusterRows and the third into colDescription.
                // Each stays empty when its setting is 0 or below -1, and all three strings are
                // passed by reference to the export.
                if (Globals.Analysis.ClusterAlertsRowVariable2 > 0)
                {
                    clusterRows = Globals.s_labDataFields[Globals.Analysis.ClusterAlertsRowVariable2].dbName;
                }
                else if (Globals.Analysis.ClusterAlertsRowVariable2 == -1)
                {
                    clusterRows = ResistanceProfiles.Profile;
                }

                if (Globals.Analysis.ClusterAlertsRowVariable3 > 0)
                {
                    colDescription = Globals.s_labDataFields[Globals.Analysis.ClusterAlertsRowVariable3].dbName;
                }
                else if (Globals.Analysis.ClusterAlertsRowVariable3 == -1)
                {
                    colDescription = ResistanceProfiles.Profile;
                }

                if (Globals.Analysis.Study == AnalysisStudyTypes.ResistanceProfiles)
                {
                    // The headings are 1-based and sized from the primary list but read from the
                    // total list. The total list must have at least as many entries as the primary
                    // list.
                    _profileAbxHeadings = new string[Information.UBound(TheProfileDrugsPrimaryCurrent, 1) + 1];
                    for (int index = 1, lastDrug = Information.UBound(TheProfileDrugsPrimaryCurrent, 1); index <= lastDrug; index++)
                    {
                        // The heading at each position uses the drug number stored at that
                        // position of the total list. It combines the profile letter, " = " and
                        // the display code, for example "A = XYZ".
                        currentAntibiotic = TheProfileDrugsTotalCurrent[index];
                        _profileAbxHeadings[index] = Globals.s_labDrugs[currentAntibiotic].DrugProfileLetter + " = " + Globals.s_labDrugs[currentAntibiotic].DrugCodeDisplay;
                        // Breakpoints are appended only when test methods are not combined.
                        // Whether SDD_Range is non-empty is passed to FormatBreakpoints as a flag.
                        if (!Globals.s_analysisOptions.CombineTestMethods)
                        {
                            _profileAbxHeadings[index] =
                                _profileAbxHeadings[index] + " " +
                                modConfigurationRoutines.FormatBreakpoints(
                                    Globals.s_analysisCurrentLabDrugs[currentAntibiotic].LowBreakPoint,
                                    Globals.s_analysisCurrentLabDrugs[currentAntibiotic].HighBreakPoint, Globals.s_labDrugs[currentAntibiotic].TestMethod,
                                    Globals.s_analysisCurrentLabDrugs[currentAntibiotic].BreakpointType,
                                    !string.IsNullOrEmpty(Globals.s_analysisCurrentLabDrugs[currentAntibiotic].SDD_Range)
                                );
                        }
                    }
                }

                // The export graphs are created before the file is written.
                CreateExportGraphs();

                // A new reader over the full query is handed to SaveRecordsetToFile and disposed
                // when the export returns.
                using (var rdrResisSummary = outputCommand.ExecuteReader())
                {
                    // The cluster column variable's dbName is passed by reference straight from
                    // Globals.s_labDataFields, so any change the exporter makes to it lands in the
                    // shared field list. _numSummaryColumns is narrowed to int by Convert.ToInt32
                    // for the call.
                    bool everythingZero = false;
                    // In file mode, the method returns this result and skips all of the screen
                    // display code that follows.
                    fileSaved =
                        modDatabaseTools.SaveRecordsetToFile(
                            outputConnection,
                            rdrResisSummary,
                            ref _currentResultsTable,
                            ref ExportFilePath,
                            ref ExportFileName,
                            ref TheOutputFileFormat,
                            outputToCALNEVIOStructure,
                            ref _databaseFields,
                            ref _databaseFieldsOtherInfo,
                            ref _columnHasData,
                            ref _printPart, ref _analysisOrganismText,
                            ref _perctRes,
                            ref _perctInt,
                            ref _perctSDD,
                            ref _perctSusc,
                            ref _perctUnk,
                            ref _perctNonSusc,
                            ref _profileAbxHeadings,
                            ref _numIsolates,
                            ref _graphTot, ref _regressTot, ref _regressionLineYIntercept, ref _regressionLineSlope, ref _regressionR,
                            ref rowDescription, ref clusterRows, ref colDescription, ref Globals.s_labDataFields[Globals.Analysis.ClusterAlertsColumnVariable].dbName,
                            ref everythingZero, DalmeRix_Month, earsNetCAESARDataSource, earsNetCAESAR_HashSpecimenNumber, whoCandidaReportingPeriodStartDate, whoCandidaReportingPeriodEndDate, Convert.ToInt32(_numSummaryColumns), TheLowestDate, EnforceCodeLists
                            );
                }
            }
            else
            {
                // Both flags are cleared first, so a study with no case below, such as
                // NosocomialListing, shows neither a table nor a graph.
                _showTable = false;
                _showGraph = false;
                switch (Globals.Analysis.Study)
                {
                    case AnalysisStudyTypes.RIS:
                        // RIS takes both flags from its own options and colours grid cells through
                        // RIS_ColorCells.
                        _showTable = Globals.Analysis.RisShowTables;
                        _showGraph = Globals.Analysis.RisShowGraphs;
                        dataGrid.CellPainting += RIS_ColorCells;
                        break;

                    case AnalysisStudyTypes.IsolateListing:
                        if (Globals.Analysis.LineListingAndSummary && printSection == 2)
                        {
                            _showTable = Globals.Analysis.LineListingSummaryShowTables;              // be default, tables allowed
                            // Without a column variable the summary part shows no graph, whatever
                            // the graph option says. The listing part shows a table only.
                            if (Globals.Analysis.ListingSummaryColumnVariable == modAnalysisRoutines.NoneOptionValue)
                            {
                                _showGraph = false;                                       // graph not allowed
                            }
                            else
                            {
                                _showGraph = Globals.Analysis.LineListingSummaryShowGraphs;         // be default, graphs allowed
                            }
                        }
                        else
                        {
                            _showTable = true;
                            _showGraph = false;
                        }

                        // The alert painter is attached whenever LineListingIsolateAlerts is set,
                        // in either print part.
                        if (Globals.Analysis.LineListingIsolateAlerts)
                        {
                            dataGrid.CellPainting += IsolateAlertsAndBacTrack_PaintCellsRed;
                        }
                        break;

                    case AnalysisStudyTypes.ScatterplotSameTestMethod:
                    case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                        _showTable = false;
                        _showGraph = true;
                        _graphType = "SCATTERPLOT";
                        break;
                    case AnalysisStudyTypes.ResistanceProfiles:
                        // Profiles use the summary table and graph options for a summary-only run
                        // or for print section 2, and show a plain table otherwise.
                        if (Globals.Analysis.ProfileListingAndSummaryOption == ResistanceProfileAnalysisOptions.Summary || printSection == 2)
                        {
                            _showTable = Globals.Analysis.ProfileSummaryShowTables;
                            _showGraph = Globals.Analysis.ProfileSummaryShowGraphs;
                        }
                        else
                        {
                            _showTable = true;
                            _showGraph = false;
                        }

                        break;

                    case AnalysisStudyTypes.SusceptibilitySummary:
                        _showTable = Globals.Analysis.RisSummaryShowTables;
                        _showGraph = Globals.Analysis.RisSummaryShowGraphs;
                        break;

                    case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                    case AnalysisStudyTypes.MultiFileRisAndDistributions:
                        // The multi-file studies always show a table and no graph.
                        _showTable = true;
                        _showGraph = false;
                        break;

                    case AnalysisStudyTypes.IsolateListingSummary:
                        _showTable = Globals.Analysis.LineListingSummaryShowTables;
                        if (Globals.Analysis.ListingSummaryColumnVariable == modAnalysisRoutines.NoneOptionValue)
                        {
                            _showGraph = false;
                        }
                        else
                        {
                            _showGraph = Globals.Analysis.LineListingSummaryShowGraphs;
                        }

                        break;

                    case AnalysisStudyTypes.BacTrack:
                    case AnalysisStudyTypes.IsolateAlerts:
                    case AnalysisStudyTypes.CompareDictionaries:
                        _showTable = true;
                        _showGraph = false;
                        // BacTrack, alert listings and dictionary comparisons show a table only
                        // and share the IsolateAlertsAndBacTrack_PaintCellsRed painter.
                        dataGrid.CellPainting += IsolateAlertsAndBacTrack_PaintCellsRed;
                        break;

                    case AnalysisStudyTypes.ClusterAlerts:
                        // DailySignals uses the details options and Summary uses the summary
                        // options. Isolates shows a table only, in line with the time-interval
                        // flag being off for that view.
                        switch (ClusterAnalysis ?? "")
                        {
                            case "DailySignals":
                                _showTable = Globals.Analysis.ClusterAlertsDetailsShowTables;
                                _showGraph = Globals.Analysis.ClusterAlertsDetailsShowGraphs;
                                break;
                            case "Summary":
                                _showTable = Globals.Analysis.ClusterAlertsSummaryShowTables;
                                _showGraph = Globals.Analysis.ClusterAlertsSummaryShowGraphs;
                                break;
                            case "Isolates":
                                _showTable = true;
                                _showGraph = false;
                                break;
                            default:
                                // Only the three known cluster view names are accepted. Any other
                                // value, including an empty one, stops the display.
                                throw new Exception(string.Format("Invalid Cluster analysis: '{0}'", ClusterAnalysis));
                        }

                        break;
                }

                var listViewSelection = GraphSelectionRIS;
                // Selecting the first entry raises the list's selection handler, which draws the
                // first graph. With no entries, the scatterplot or an empty histogram is drawn
                // directly.
                if (listViewSelection.Items.Count >= 1)
                {
                    listViewSelection.SelectedIndex = 0;
                }
                else
                {
                    switch (Globals.Analysis.Study)
                    {
                        case AnalysisStudyTypes.ScatterplotSameTestMethod:
                        case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                            CreateScatterplot();
                            // This reuses the counter as a square side length, so the scatterplot
                            // window is square and fits the primary screen.
                            statsIndexSelected = Math.Min(Screen.PrimaryScreen.WorkingArea.Height, Screen.PrimaryScreen.WorkingArea.Width);
                            // The window is set back to Normal before the size is applied, so the
                            // square size goes to a restored window rather than a maximized or
                            // minimized one.
                            if (WindowState != FormWindowState.Normal)
                            {
                                WindowState = FormWindowState.Normal;
                            }

                            // Height and Width both take the shorter side of the primary screen's
                            // working area. For example, a 1920 by 1040 area gives 1040 by 1040.
                            Height = statsIndexSelected;
                            Width = statsIndexSelected;

                            break;
                        default:
                            text = "";
                            graphType = 0;
                            // text and graphType are passed by reference, so both are reset just
                            // before the call.
                            GraphHistogram(string.Empty, ref text, ref graphType, GraphicalOutput, 0);
                            break;
                    }
                }

                switch (Globals.Analysis.Study)
                {
                    case AnalysisStudyTypes.ScatterplotSameTestMethod:
                    case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                        if (Globals.s_analysisOptions.RegressionLine)
                        {
                            // The y label is the short test-method name for disk results and log2
                            // of that name for MIC and Etest. Any other method leaves
                            // strDependingOn empty, and the x label in tmpStr follows the same
                            // rule.
                            switch (Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod)
                            {
                                case Drug.TestCodes.Disk:
                                    strDependingOn = Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod];
                                    break;

                                case Drug.TestCodes.MIC:
                                case Drug.TestCodes.Etest:
                                    strDependingOn = "log2(" + Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod] + ")";
                                    break;
                            }

                            switch (Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod)
                            {
                                case Drug.TestCodes.Disk:
                                    tmpStr = Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod];
                                    break;

                                case Drug.TestCodes.MIC:
                                case Drug.TestCodes.Etest:
                                    tmpStr = "log2(" + Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod] + ")";
                                    break;
                            }

                            var abxLegend = lstProfileAbxLegend;
                            abxLegend.ColumnWidth = abxLegend.ClientSize.Width;     // 1 column, full width of listview. 
                            abxLegend.Items.Add("  " + Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].DrugName +
                                                  " (" + Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod] + ") vs. " + Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].DrugName +
                                                  " (" + Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod] + ")");
                            // A negative slope is shown with the hyphen spacer and its absolute
                            // value. For example, intercept 30 and slope -1.25 give 30.0, the
                            // spacer, 1.25 and the x label, while a slope of 0.5 shows as "+ 0.5".
                            if (_regressionLineSlope >= 0f)
                                abxLegend.Items.Add("  " + strDependingOn +
                                                    " = " + _regressionLineYIntercept.ToString("###0.0#") + " + " + _regressionLineSlope.ToString("#0.0#") + " " + tmpStr);
                            else
                                abxLegend.Items.Add("  " + strDependingOn +
                                                    " = " + _regressionLineYIntercept.ToString("###0.0#") + TextConstants.HyphenSpacer + Math.Abs(_regressionLineSlope).ToString("#0.0#") + " " + tmpStr);
                            // A value of 99 marks a correlation that was not computed, so the r
                            // line is left out.
                            if (!(_regressionR == 99f))
                            {
                                // "0.00" rounds to two decimals, so an r of 0.857 is shown as "r =
                                // 0.86".
                                abxLegend.Items.Add("  r = " + _regressionR.ToString("0.00"));
                            }

                            abxLegend.Items.Add("");
                            // The closing line states whether the plotted numbers are isolate
                            // counts or percentages of all isolates, following ScatterPlotCounts.
                            if (Globals.s_analysisOptions.ScatterPlotCounts)
                            {
                                abxLegend.Items.Add("  " + Resources.NumbersRepresentTheNumberOfIsolates);
                            }
                            else
                            {
                                abxLegend.Items.Add("  " + Resources.NumbersRepresentThePercentOfTheTotalNumberOfIsolates);
                            }
                        }

                        break;

                    case AnalysisStudyTypes.ResistanceProfiles:
                        // The headings are rebuilt here in the same way as in the file branch,
                        // because the screen path does not pass through that branch.
                        _profileAbxHeadings = new string[Information.UBound(TheProfileDrugsPrimaryCurrent, 1) + 1];
                        // Display antibiotic lists
                        for (i = 1, loopTo1 = Information.UBound(TheProfileDrugsPrimaryCurrent, 1); i <= loopTo1; i++)
                        {
                            currentAntibiotic = TheProfileDrugsTotalCurrent[i];
                            _profileAbxHeadings[i] = Globals.s_labDrugs[currentAntibiotic].DrugProfileLetter + " = " + Globals.s_labDrugs[currentAntibiotic].DrugCodeDisplay;
                            if (!Globals.s_analysisOptions.CombineTestMethods)
                            {
                                _profileAbxHeadings[i] = _profileAbxHeadings[i] + " " +
                                    modConfigurationRoutines.FormatBreakpoints(
                                        Globals.s_analysisCurrentLabDrugs[currentAntibiotic].LowBreakPoint,
                                        Globals.s_analysisCurrentLabDrugs[currentAntibiotic].HighBreakPoint,
                                        Globals.s_labDrugs[currentAntibiotic].TestMethod,
                                        Globals.s_analysisCurrentLabDrugs[currentAntibiotic].BreakpointType,
                                        !string.IsNullOrEmpty(Globals.s_analysisCurrentLabDrugs[currentAntibiotic].SDD_Range)
                                        );
                            }
                        }

                        var profileLegend = lstProfileAbxLegend;

                        // The R/S/not-tested key is shown only when no selection criteria or drug
                        // criteria are set.
                        if (Information.UBound(Globals.s_criteria, 1) == 0 && Information.UBound(Globals.s_drugCriteria, 1) == 0)
                        {
                            profileLegend.Items.Add(Resources.Letter + " = " + Resources.Resistant);
                            // Intermediate is listed with resistant or with susceptible, following
                            // ProfileIntWithSusc. Only one of the two "or intermediate" lines is
                            // added.
                            if (!Globals.s_analysisOptions.ProfileIntWithSusc)
                                profileLegend.Items.Add("      " + Resources.OrIntermediate);
                            profileLegend.Items.Add(Resources.Space + " = " + Resources.Susceptible);
                            if (Globals.s_analysisOptions.ProfileIntWithSusc)
                                profileLegend.Items.Add("      " + Resources.OrIntermediate);
                            profileLegend.Items.Add("-      = " + Resources.NotTested);
                            profileLegend.Items.Add("?      = " + Resources.NoInterpretationPossible);
                        }

                        // The drug headings follow the key, one for each primary profile drug.
                        for (i = 1, loopTo1 = Information.UBound(_profileAbxHeadings, 1); i <= loopTo1; i++)
                        {
                            profileLegend.Items.Add(_profileAbxHeadings[i]);
                        }

                        // End of antibiotic list
                        break;
                }

                // Only Screen mode gets the criteria list, the window title and the control
                // set-up; any other non-file mode skips them.
                switch (Globals.Analysis.OutputMode)
                {
                    case OutputModes.Screen:
                        var criteriaList = lstSelectionCriteria;
                        if (Globals.Analysis.OrCriteria)
                        {
                            // The at-least-one header, followed by a blank line, is added only
                            // when some criteria exist.
                            if (Information.UBound(Globals.s_criteria, 1) != 0 || Information.UBound(Globals.s_drugCriteria, 1) != 0)
                            {
                                criteriaList.Items.Add(Resources.IsolatesSatisfyAtLeastOneOfTheFollowingCriteria);
                                criteriaList.Items.Add("");
                            }
                        }

                        // Both criteria arrays are 1-based, so element 0 is skipped and an upper
                        // bound of 0 adds nothing.
                        for (i = 1, loopTo1 = Information.UBound(Globals.s_criteria, 1); i <= loopTo1; i++)
                        {
                            var criteriaText = string.Empty;
                            // A field number of -1 marks the derived hospital-day criterion, which
                            // has no entry in s_labDataFields.
                            if (Globals.s_criteria[i].VariableFieldNumber == -1)
                            {
                                criteriaText = HospitalDay + ":   ";
                            }
                            else
                            {
                                // Other criteria take their label from the field's description,
                                // passed through DynamicTranslator.DataField.
                                criteriaText = DynamicTranslator.DataField(Globals.s_labDataFields[Globals.s_criteria[i].VariableFieldNumber].Description) + ":   ";
                            }

                            criteriaText += Globals.s_criteria[i].DisplayText;
                            if (Globals.s_criteria[i].ExcludeIsolate)
                            {
                                // A tab separates the criterion text from its Exclude or Include
                                // word.
                                criteriaText += "\t" + Exclude;
                            }
                            else
                            {
                                criteriaText += "\t" + Include;
                            }

                            criteriaList.Items.Add(criteriaText);
                        }

                        for (i = 1, loopTo1 = Information.UBound(Globals.s_drugCriteria, 1); i <= loopTo1; i++)
                        {
                            // Drug criteria are labelled with the drug's full code rather than
                            // with a field description.
                            var drugCriteria = string.Format("{0}:   ", Globals.s_labDrugs[Globals.s_drugCriteria[i].AntibioticNumber].DrugCodeComplete);
                            drugCriteria += Globals.s_drugCriteria[i].DisplayText;
                            if (Globals.s_drugCriteria[i].ExcludeIsolate)
                            {
                                drugCriteria += "\t" + Exclude;
                            }
                            else
                            {
                                drugCriteria += "\t" + Include;
                            }

                            criteriaList.Items.Add(drugCriteria);
                        }

                        text = Resources.Isolates;

                        if (Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotSameTestMethod && Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotDifferentTestMethod)
                        {
                            // Multi-file titles show only the organism. Other studies add the
                            // isolate count, and scatterplots use _graphTot in place of
                            // NumIsolates; for example, a total of 120 gives "(n=120" followed by
                            // the isolates text and ")".
                            if (Globals.Analysis.Study == AnalysisStudyTypes.MultiFileSusceptibilitySummary || Globals.Analysis.Study == AnalysisStudyTypes.MultiFileRisAndDistributions)
                            {
                                Text = OutputTitle + TextConstants.HyphenSpacer + Resources.Organism + " = " + DynamicTranslator.Organism(_analysisOrganismText);
                            }
                            else
                            {
                                Text = OutputTitle + TextConstants.HyphenSpacer + Resources.Organism + " = " + DynamicTranslator.Organism(_analysisOrganismText) + "   (n=" + NumIsolates + " " + text + ")";
                            }
                        }
                        else
                        {
                            Text = OutputTitle + TextConstants.HyphenSpacer + Resources.Organism + " = " + DynamicTranslator.Organism(_analysisOrganismText) + "   (n=" + _graphTot + " " + text + ")";
                        }

                        chkShowHiddenColumns.Visible = true;
                        chkShowHiddenColumns.Checked = false;

                        // FormatAndEnableControls is called last, after the lists, legends and
                        // title have been filled.
                        FormatAndEnableControls();
                        break;
                }

                // Screen and print output always report success.
                return true;                                                  // success
            }

            // Only file mode reaches this return, because the screen path returns true above. The
            // value is the result SaveRecordsetToFile reported.
            return fileSaved;
        }
    }
}
