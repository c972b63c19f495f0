/*
 * Builds, for one named output table, the pair of parallel arrays that describe its columns: each
 * column's name, width, type and heading, and its screen, print and export settings.
 * DefineOutputDataFields takes the table name from RecordsetName, picks a layout branch, sizes
 * both arrays one slot past the last column so that index 0 stays empty, and fills each slot
 * through AddOutputField or by setting DataField members directly. Some branches hand slots to
 * DefineLineListingFields, DefineSummaryClusterDetectionFields and DefineSummaryColumns at
 * positions this method works out first. Global analysis settings are read, and the module fields
 * s_studyName, s_screenStatus, s_printStatus and s_exportStatus are overwritten along the way. At
 * the end an optional row key column is inserted at position 1, and the number of core columns is
 * returned through TheNumCoreFields.
 */
using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

namespace CALNEVIO
{
    internal static partial class modReports
    {
        /// <summary>
        /// Every array here is 1-based: index 0 is left empty and column n is at index n, so each
        /// array is allocated with TotalFields + 1 slots. Most branches replace TheOutputFields and
        /// TheOutputFieldsOtherInfo with new arrays. The default branch and the SpatialMultinomial
        /// cluster paths keep the caller's contents. TheNumberOfSuscAntibiotics is written only by
        /// the SUSC, MSUSC and RISDICT branches. TheStartDate, TheEndDate and TheTimeInterval are
        /// only forwarded to DefineSummaryColumns, so layouts without summary columns ignore them.
        /// </summary>
        public static void DefineOutputDataFields(ref string RecordsetName, ref TorroTec.DataField[] TheLabDataFields, ref TorroTec.DataField[] TheOutputFields, ref DataFieldOtherInfo[] TheOutputFieldsOtherInfo,
            ref string[] TheSummaryColumnHeadings, ref int TheNumberOfSuscAntibiotics, ref int[] TheProfileDrugsTotalCurrent,
            ref int TheNumCoreFields,
            [Optional, DefaultParameterValue("")] ref string TheTimeInterval, [Optional] ref DateTime TheStartDate, [Optional] ref DateTime TheEndDate,
            bool includePrimaryKey = true)
        {
            // Besides marking the last column, this value sets the allocation size. In the profile
            // listing it grows as blocks are appended, and each later block is placed just past
            // its current value.
            int TotalFields = 0;                // index of the last output field
            int iFieldLength = 0;               // length of each field
            // Shared by several branches, each of which sets it before use: it is the histogram
            // bar width in RIS, the result cell width in SUSC, and the width of the FIRST, SECOND
            // and THIRD columns in the profile summary.
            int ColumnWidth = 0;
            int NumFixedFields = 0;             // number of fixed fields before the summary columns
            int NumClusterFields = 0;           // number of cluster detection fields
            // Becomes TheNumCoreFields at the end. Only the listing summary, profile summary and
            // cluster alert branches assign it, so every other layout reports 0, or 1 once the row
            // key is added.
            int LastFixedField = 0;
            // Position where DefineSummaryColumns starts writing. Wherever it is assigned, it is
            // one past LastFixedField.
            int FirstSummaryColumn;
            // GetNumProfileDrugs fills these two lengths by reference. The profile summary uses
            // them to size its profile columns when row variable 1 is 0.
            int ProfileCodeLength = 0;
            int ProfileLongLength = 0;
            // Set to 2 on a two-byte character system, so the resistance classes column, declared
            // as 100 characters, gets a length of 200; otherwise it stays 100.
            int BytesPerChar;
            // Both flags start false and are set only inside the RIS drug scan. They decide
            // whether the zone bars and the MIC bars are shown on screen.
            bool NPerformed = false;            // disk diffusion tests present
            bool RPerformed = false;            // MIC tests present
            // Reused for the zone bars and then the MIC bars. It is reassigned between the two
            // loops, so each set of bars takes its own visibility.
            string HistogramScreenStatus = string.Empty;
            // These start empty. The listing summary and both cluster alert branches pass them on
            // unchanged. Only the profile summary sets them from its column variable's type before
            // calling DefineSummaryColumns.
            string SummaryScreenStatus = string.Empty;
            string SummaryPrintStatus = string.Empty;
            string SummaryExportStatus = string.Empty;
            // Only the listing summary and profile summary branches read this flag. When it is
            // set, they insert the cluster detection columns right after their fixed columns.
            bool ClusterDetectionFields = false;
            ClusterAnalysisMethod AnalysisMethod;

            // The recordset name is split on underscores, and the part stored at index 1 becomes
            // s_studyName. That module field selects the layout below and is also handed to
            // DefineLineListingFields.
            string[] RecordsetNameParts = new string[1];
            int NumRecordsetNameParts = 0;
            TorroTec.Misc.ParseDelimitedLine(RecordsetName, "_", true, ref NumRecordsetNameParts, ref RecordsetNameParts, 0, true);
            s_studyName = RecordsetNameParts[1];

            // Whether cluster detection columns are wanted depends on the study type. Resistance
            // profile studies follow ProfileSummaryClusterDetection, RIS and MRIS studies follow
            // LineListingSummaryClusterDetection, and cluster alert studies always turn them on.
            // Any other study leaves the flag false.
            if (Globals.Analysis.Study == AnalysisStudyTypes.ResistanceProfiles)
            {
                if (Globals.Analysis.ProfileSummaryClusterDetection)
                    ClusterDetectionFields = true;
            }
            else if (Globals.Analysis.Study == AnalysisStudyTypes.RIS | Globals.Analysis.Study == AnalysisStudyTypes.MRIS)
            {
                if (Globals.Analysis.LineListingSummaryClusterDetection)
                    ClusterDetectionFields = true;
            }
            else if (Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts)
            {
                ClusterDetectionFields = true;

                if (s_studyName != "IsolateListingClusters" & s_studyName != "ProfileListingClusters")
                {
                    ClusterDetectionFields = true;
                }
            }

            // Read once here. Both the cluster detection columns and the cluster alert layouts
            // further down are chosen from this value.
            AnalysisMethod = Globals.s_analysisClusterDetectionOptions.AnalysisMethod;

            // A null study name is compared as an empty string and falls through to the default
            // branch, which defines no columns. Each branch allocates its arrays before writing,
            // because the column positions it uses assume that size.
            switch (s_studyName ?? "")
            {
                case "STUDYDAT":
                case "IsolateListing":
                case "IsolateListingClusters":
                // A pattern case with a when clause is needed here, because the nosocomial
                // listing's name is a runtime value, not a constant. A null name on that side is
                // also compared as an empty string.
                case var nosocomial when nosocomial == (modAnalysisRoutines.NosocomialListing.OutputRecordsetName ?? ""):
                    {
                        // =================== LINE LISTING ====================
                        TotalFields = Microsoft.VisualBasic.Information.UBound(TheLabDataFields, 1);
                        // The line listing gets one output slot per lab data field, with
                        // TotalFields starting at the upper bound of TheLabDataFields.
                        // DefineLineListingFields fills these slots and may change TotalFields
                        // through its ref argument.
                        TheOutputFields = new TorroTec.DataField[TotalFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[TotalFields + 1];
                        // All four listing names share this sizing, but each reaches
                        // DefineLineListingFields with its own study name.
                        DefineLineListingFields(s_studyName, ref TheLabDataFields, ref TheOutputFields, ref TheOutputFieldsOtherInfo, ref TotalFields);
                        break;
                    }

                case "ANALYSISOUTPUT":
                    {
                        // The analysis output table has five numeric columns, each 6 wide. Every
                        // status argument is empty, none has decimals or alignment, and none is
                        // dropped when empty.
                        TotalFields = 5;
                        TheOutputFields = new TorroTec.DataField[TotalFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[TotalFields + 1];
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 1, "GRAPH_TOT", 6, TorroTec.FieldTypes.Numeric, TorroTec.TorroTec_Resources.Resources.ScatterplotTotal, "", "", "", "", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 2, "REG_TOT", 6, TorroTec.FieldTypes.Numeric, TorroTec.TorroTec_Resources.Resources.RegressionTotal, "", "", "", "", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 3, "REG_BETA0", 6, TorroTec.FieldTypes.Numeric, "Beta0", "", "", "", "", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 4, "REG_BETA1", 6, TorroTec.FieldTypes.Numeric, "Beta1", "", "", "", "", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 5, "REG_R", 6, TorroTec.FieldTypes.Numeric, "R", "", "", "", "", false, "", 0, false);
                        break;
                    }

                case "ListingSummary":
                    {
                        // The three row variables are indexes into TheLabDataFields. Cluster alert
                        // studies take them from the ClusterAlerts settings, and every other study
                        // takes them from the ListingSummary settings.
                        int RowVariable1;
                        int RowVariable2;
                        int RowVariable3;
                        if (Globals.Analysis.Study != AnalysisStudyTypes.ClusterAlerts)
                        {
                            RowVariable1 = Globals.Analysis.ListingSummaryRowVariable1;
                            RowVariable2 = Globals.Analysis.ListingSummaryRowVariable2;
                            RowVariable3 = Globals.Analysis.ListingSummaryRowVariable3;
                        }
                        else
                        {
                            RowVariable1 = Globals.Analysis.ClusterAlertsRowVariable1;
                            RowVariable2 = Globals.Analysis.ClusterAlertsRowVariable2;
                            RowVariable3 = Globals.Analysis.ClusterAlertsRowVariable3;
                        }

                        // Example: 14 fixed columns give TotalFields = 14 + 200 + 1 = 215 and
                        // arrays of 216 slots. The slots past the 14 fixed columns hold the
                        // cluster detection columns, if any, and then the summary columns.
                        NumFixedFields = 14;
                        NumClusterFields = 0;
                        TotalFields = NumFixedFields + 200 + 1;
                        TheOutputFields = new TorroTec.DataField[TotalFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[TotalFields + 1];

                        // The code column width is the field length GetFieldLength returns, held
                        // between 3 and 255. A length of 1 gives 3, 20 stays 20, and 300 gives
                        // 255. The same clamp is repeated for each row variable.
                        iFieldLength = System.Math.Min(255, System.Math.Max(3, GetFieldLength(TheLabDataFields[RowVariable1])));
                        // Columns 1 to 3 hold the macro name, organisms and isolates. They are
                        // hidden on screen and in print but exported, and are never dropped for
                        // being empty.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 1, TorroTec.CommonFields.AnalysisOutput.MacroName, 254, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.MacroName, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 2, "Organisms", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Organisms, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 3, "Isolates", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Isolates, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                        // Only the first row variable's code and description are fixed in print.
                        // The description is also fixed on screen, while its code keeps the
                        // default screen status. The second and third row variables are marked
                        // optional and hidable.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 4, "CODE1", iFieldLength, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Code, "", "", "FIXED", "EXPORT", false, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 5, "DESCRIPT1", 50, TorroTec.FieldTypes.Text, TheLabDataFields[RowVariable1].Description, "", "FIXED", "FIXED", "EXPORT", false, "L", 0, true);

                        iFieldLength = System.Math.Min(255, System.Math.Max(3, GetFieldLength(TheLabDataFields[RowVariable2])));
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 6, "CODE2", iFieldLength, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Code, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 7, "DESCRIPT2", 50, TorroTec.FieldTypes.Text, TheLabDataFields[RowVariable2].Description, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);

                        iFieldLength = System.Math.Min(255, System.Math.Max(3, GetFieldLength(TheLabDataFields[RowVariable3])));
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 8, "CODE3", iFieldLength, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Code, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 9, "DESCRIPT3", 50, TorroTec.FieldTypes.Text, TheLabDataFields[RowVariable3].Description, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);

                        // Counts are right-aligned integers with no decimals, and the percentages
                        // are doubles with one decimal. Only the isolate count is fixed in print.
                        // The patient percentage and the isolates-per-patient ratio are hidden on
                        // screen and in print but still exported.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 10, "NUMISOLATE", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberOfIsolates, "", "", "FIXED", "EXPORT", false, "R", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 11, "PCTISOLATE", 5, TorroTec.FieldTypes.Double_, "(%)", "", "", "NOTFIXED", "EXPORT", false, "R", 1, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 12, "NUMPATIENT", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberOfPatients, "", "", "FIXED", "EXPORT", false, "R", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 13, "PCTPATIENT", 5, TorroTec.FieldTypes.Double_, "(%)", "", "HIDDEN", "HIDDEN", "EXPORT", false, "R", 1, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 14, TorroTec.CommonFields.AnalysisOutput.IsolatesPerPatient, 5, TorroTec.FieldTypes.Double_, TorroTec.TorroTec_Resources.Resources.IsolatesPerPatient, "", "HIDDEN", "HIDDEN", "EXPORT", false, "R", 1, true);

                        // DefineSummaryClusterDetectionFields is given NumFixedFields and reports
                        // through NumClusterFields how many columns it added. TotalFields goes by
                        // value, so this method's TotalFields stays 215 whatever that call does.
                        if (ClusterDetectionFields)
                            DefineSummaryClusterDetectionFields(AnalysisMethod, ref NumClusterFields, ref TheOutputFields, TotalFields, ref TheOutputFieldsOtherInfo, NumFixedFields);

                        // Example: with no cluster columns, LastFixedField is 14 and the summary
                        // columns start at 15; with 4 cluster columns they start at 19.
                        // LastFixedField later becomes TheNumCoreFields.
                        LastFixedField = NumFixedFields + NumClusterFields;
                        FirstSummaryColumn = LastFixedField + 1;
                        // DefineSummaryColumns fills positions from FirstSummaryColumn onward,
                        // working from the column variable, the date range, the time interval and
                        // TheSummaryColumnHeadings. The screen and print statuses, still empty
                        // here, go by reference; the export status goes by value.
                        DefineSummaryColumns(Globals.Analysis.ListingSummaryColumnVariable, TheStartDate, TheEndDate, TheTimeInterval, ref SummaryScreenStatus, ref SummaryPrintStatus, SummaryExportStatus, FirstSummaryColumn, ref TheOutputFields, ref TheOutputFieldsOtherInfo, TheLabDataFields, TheSummaryColumnHeadings);
                        break;
                    }

                case "RIS":
                case "MRIS":
                    {
                        // ==================== %RIS TABLE ====================
                        int RisFixedFields = 51;
                        // The RIS table has 51 fixed columns, then one column per zone histogram
                        // bar and one per MIC histogram bar. Example: 10 zone bars and 12 MIC bars
                        // give TotalFields 73 and arrays of 74 slots, with zones at 52 to 61 and
                        // MICs at 62 to 73.
                        TotalFields = RisFixedFields + Globals.s_analysisOptions.NumBarsHistogram[0] + Globals.s_analysisOptions.NumBarsHistogram[1];
                        TheOutputFields = new TorroTec.DataField[TotalFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[TotalFields + 1];

                        // The drug code width is the longest display code among the lab drugs, but
                        // never below 10: a longest code of 14 gives 14, and one of 6 gives 10.
                        // Index 0 of s_labDrugs is skipped as the empty slot, and the Any check
                        // keeps Max off an empty sequence, on which it would throw.
                        int DrugCodeWidth = 10;
                        if (Globals.s_labDrugs.Skip(1).Any())
                            DrugCodeWidth = System.Math.Max(10, Globals.s_labDrugs.Skip(1).Max(d => d.DrugCodeCompleteDisplay.Length));

                        // The first three columns match the listing summary: macro name, organisms
                        // and isolates, hidden on screen and in print but exported.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 1, TorroTec.CommonFields.AnalysisOutput.MacroName, 254, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.MacroName, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 2, "Organisms", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Organisms, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 3, "Isolates", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Isolates, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                        // The drug code keeps the default screen status, is fixed in print, is
                        // exported, and has no alignment set.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 4, "DRUG_CODE", DrugCodeWidth, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Code, "", "", "FIXED", "EXPORT", false, "", 0, true);

                        string DescScreenStatus;
                        string DescPrintStatus;
                        string DescExportStatus;
                        // RIS and MRIS differ only in which columns are hidden. RIS hides the
                        // laboratory column from screen, print and export and shows the row
                        // descriptions, fixed in print. MRIS gives the laboratory column empty
                        // statuses and hides the descriptions from all three.
                        if (s_studyName == "RIS")
                        {
                            // s_screenStatus, s_printStatus and s_exportStatus are module fields,
                            // so these values stay set after the method returns. The SUSC branch
                            // also overwrites the screen and print ones.
                            s_screenStatus = "HIDDEN";
                            s_printStatus = "HIDDEN";
                            s_exportStatus = "NO_EXPORT";
                            DescScreenStatus = string.Empty;
                            DescPrintStatus = "FIXED";
                            DescExportStatus = "EXPORT";
                        }
                        else
                        {
                            s_screenStatus = string.Empty;
                            s_printStatus = string.Empty;
                            s_exportStatus = string.Empty;
                            DescScreenStatus = "HIDDEN";
                            DescPrintStatus = "HIDDEN";
                            DescExportStatus = "NO_EXPORT";
                        }

                        // ==================== ANTIBIOTICS COLUMNS ====================
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 5, "DRUG_NAME", 30, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.AntibioticName, "", "FIXED", "NOTFIXED", "EXPORT", false, "L", 0, true);
                        // The drug name (column 5) is fixed on screen but not fixed in print.
                        // Class, subclass, AWaRe category and sort order at 6 to 9 are hidden on
                        // screen and in print but exported.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 6, "CLASS", 25, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.AntibioticClass, "", "HIDDEN", "HIDDEN", "EXPORT", false, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 7, "SUBCLASS", 35, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.AntibioticSubclass, "", "HIDDEN", "HIDDEN", "EXPORT", false, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 8, TorroTec.CommonFields.RIS.WHO_AWaRe, 35, TorroTec.FieldTypes.Text, TorroTec.Properties.Resources.NonTranslatedResources.WHO_AWaRe, "", "HIDDEN", "HIDDEN", "EXPORT", false, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 9, "SORT_ORDER", 4, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Sequence, "", "HIDDEN", "HIDDEN", "EXPORT", false, "L", 0, true);
                        // DRUG_NUM and DRUG_NUM1 are integer columns that are hidden everywhere
                        // and not exported. DRUG_CODE1 uses the same width as the drug code and is
                        // hidden but exported.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 10, "DRUG_NUM", 3, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.AntibioticNumber, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "R", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 11, "DRUG_NUM1", 3, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.AntibioticNumber, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "R", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 12, "DRUG_CODE1", DrugCodeWidth, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Code, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, true);
                        // METHODS is optional and only exportable. The laboratory column takes the
                        // statuses chosen just above, and FILENAME is fixed in print.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 13, "METHODS", 20, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Methods, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 14, TorroTec.CommonFields.Hidden.Laboratory, 10, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Laboratory, "", s_screenStatus, s_printStatus, s_exportStatus, false, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 15, "FILENAME", 30, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.FileName, "", "", "FIXED", "EXPORT", false, "L", 0, true);

                        // ==================== ROW VARIABLES ====================
                        iFieldLength = System.Math.Min(255, System.Math.Max(3, GetFieldLength(TheLabDataFields[Globals.Analysis.RisRowVariable1])));
                        // Each RIS row variable gets a hidable, optional code column and a
                        // description column. The description's heading is the lab data field's
                        // own description, and its statuses come from the RIS or MRIS choice
                        // above. Widths use the same 3-to-255 clamp as the listing summary.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 16, "CODE1", iFieldLength, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Code, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 17, "DESCRIPT1", 50, TorroTec.FieldTypes.Text, TheLabDataFields[Globals.Analysis.RisRowVariable1].Description, "", DescScreenStatus, DescPrintStatus, DescExportStatus, true, "L", 0, true);

                        iFieldLength = System.Math.Min(255, System.Math.Max(3, GetFieldLength(TheLabDataFields[Globals.Analysis.RisRowVariable2])));
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 18, "CODE2", iFieldLength, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Code, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 19, "DESCRIPT2", 50, TorroTec.FieldTypes.Text, TheLabDataFields[Globals.Analysis.RisRowVariable2].Description, "", DescScreenStatus, DescPrintStatus, DescExportStatus, true, "L", 0, true);

                        iFieldLength = System.Math.Min(255, System.Math.Max(3, GetFieldLength(TheLabDataFields[Globals.Analysis.RisRowVariable3])));
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 20, "CODE3", iFieldLength, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Code, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 21, "DESCRIPT3", 50, TorroTec.FieldTypes.Text, TheLabDataFields[Globals.Analysis.RisRowVariable3].Description, "", DescScreenStatus, DescPrintStatus, DescExportStatus, true, "L", 0, true);

                        // ==================== BREAKPOINT COLUMNS ====================
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 22, "BP_TYPE", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.BreakpointType, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "L", 0, true);
                        // Breakpoint type, host and site of infection are optional, hidable and
                        // only exportable. The breakpoint, ECOFF and dilutions columns are centred
                        // and not fixed in print, and the breakpoint column is the only one of
                        // these that is not optional.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 23, "HOST", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Host, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 24, "SITE_INF", 30, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.SiteOfInfection, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 25, "BREAKPOINT", 15, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Breakpoints, "", "", "NOTFIXED", "EXPORT", false, "C", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 26, "ECOFF", 15, TorroTec.FieldTypes.Text, "ECOFF", "", "", "NOTFIXED", "EXPORT", true, "C", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 27, "DILUTIONS", 20, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.DilutionsTested, "", "", "NOTFIXED", "EXPORT", true, "C", 0, true);
                        // NumberTested is the integer count at column 28. It and columns 29 to 44
                        // keep the same positions whichever form the results take below, so later
                        // code can address them by position either way.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 28, TorroTec.CommonFields.RIS.NumberTested, 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.Number, "", "", "NOTFIXED", "EXPORT", false, "R", 0, true);

                        // With RISCounts off, columns 29 to 44 hold percentages: width 5, one
                        // decimal, headings prefixed with %. With it on, they hold integer counts:
                        // width 6, no decimals. Most categories are followed by a twin whose field
                        // name ends in X and whose heading ends in a question mark.
                        if (!Globals.s_analysisOptions.RISCounts)
                        {
                            // In both forms, only the resistant, intermediate and susceptible
                            // columns and their twins are shown without an option to hide. Of
                            // those, only the three main ones are not optional. The rest can be
                            // hidden.
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 29, "PERC_RES", 5, TorroTec.FieldTypes.Numeric, "%" + TorroTec.TorroTec_Resources.Resources.R, "", "", "NOTFIXED", "EXPORT", false, "R", 1, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 30, "PERC_RESX", 5, TorroTec.FieldTypes.Numeric, "%" + TorroTec.TorroTec_Resources.Resources.R + "?", "", "HIDABLE", "NOTFIXED", "EXPORT", true, "R", 1, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 31, "PERC_INT", 5, TorroTec.FieldTypes.Numeric, "%" + TorroTec.TorroTec_Resources.Resources.I, "", "", "NOTFIXED", "EXPORT", false, "R", 1, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 32, "PERC_INTX", 5, TorroTec.FieldTypes.Numeric, "%" + TorroTec.TorroTec_Resources.Resources.I + "?", "", "", "HIDABLE", "EXPORT", true, "R", 1, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 33, "PERC_NS", 5, TorroTec.FieldTypes.Numeric, "%" + TorroTec.TorroTec_Resources.Resources.NS, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 1, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 34, "PERC_NSX", 5, TorroTec.FieldTypes.Numeric, "%" + TorroTec.TorroTec_Resources.Resources.NS + "?", "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 1, true);
                            // The SDD heading is built from the shared interpretation code
                            // constant, not from a translated resource. The same holds in the
                            // counts branch.
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 35, "PERC_SDD", 5, TorroTec.FieldTypes.Numeric, "%" + AMRIE.Library.Constants.InterpretationCodes.SusceptibleDoseDependent, "", "", "HIDABLE", "EXPORT", true, "R", 1, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 36, "PERC_SDDX", 5, TorroTec.FieldTypes.Numeric, "%" + AMRIE.Library.Constants.InterpretationCodes.SusceptibleDoseDependent + "?", "", "", "HIDABLE", "EXPORT", true, "R", 1, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 37, "PERC_SUSC", 5, TorroTec.FieldTypes.Numeric, "%" + TorroTec.TorroTec_Resources.Resources.S, "", "", "NOTFIXED", "EXPORT", false, "R", 1, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 38, "PERC_SUSCX", 5, TorroTec.FieldTypes.Numeric, "%" + TorroTec.TorroTec_Resources.Resources.S + "?", "", "HIDABLE", "NOTFIXED", "EXPORT", true, "R", 1, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 39, "PERC_UNK", 5, TorroTec.FieldTypes.Numeric, "%?", "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 1, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 40, "PERC_WT", 5, TorroTec.FieldTypes.Numeric, "%" + TorroTec.TorroTec_Resources.Resources.WT, "", "", "HIDABLE", "EXPORT", true, "R", 1, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 41, "PERC_WTX", 5, TorroTec.FieldTypes.Numeric, "%" + TorroTec.TorroTec_Resources.Resources.WT + "?", "", "", "HIDABLE", "EXPORT", true, "R", 1, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 42, "PERC_NWT", 5, TorroTec.FieldTypes.Numeric, "%" + TorroTec.TorroTec_Resources.Resources.NWT, "", "", "HIDABLE", "EXPORT", true, "R", 1, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 43, "PERC_NWTX", 5, TorroTec.FieldTypes.Numeric, "%" + TorroTec.TorroTec_Resources.Resources.NWT + "?", "", "", "HIDABLE", "EXPORT", true, "R", 1, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 44, "PERC_NT", 5, TorroTec.FieldTypes.Numeric, "%" + TorroTec.TorroTec_Resources.Resources.NotTested, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "R", 1, true);
                        }
                        else
                        {
                            // Field names and positions mirror the percentage branch one for one,
                            // so column 29 is the resistant value in both. Here the NS and unknown
                            // headings are literal text.
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 29, "NUM_RES", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.R, "", "", "NOTFIXED", "EXPORT", false, "R", 0, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 30, "NUM_RESX", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.R + "?", "", "", "HIDABLE", "EXPORT", true, "R", 0, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 31, "NUM_INT", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.I, "", "", "NOTFIXED", "EXPORT", false, "R", 0, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 32, "NUM_INTX", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.I + "?", "", "", "HIDABLE", "EXPORT", true, "R", 0, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 33, "NUM_NS", 6, TorroTec.FieldTypes.Integer_, "NS", "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 34, "NUM_NSX", 6, TorroTec.FieldTypes.Integer_, "NS?", "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 35, "NUM_SDD", 6, TorroTec.FieldTypes.Integer_, AMRIE.Library.Constants.InterpretationCodes.SusceptibleDoseDependent, "", "", "HIDABLE", "EXPORT", true, "R", 0, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 36, "NUM_SDDX", 6, TorroTec.FieldTypes.Integer_, AMRIE.Library.Constants.InterpretationCodes.SusceptibleDoseDependent + "?", "", "", "HIDABLE", "EXPORT", true, "R", 0, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 37, "NUM_SUSC", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.S, "", "", "NOTFIXED", "EXPORT", false, "R", 0, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 38, "NUM_SUSCX", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.S + "?", "", "", "HIDABLE", "EXPORT", true, "R", 0, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 39, "NUM_UNK", 6, TorroTec.FieldTypes.Integer_, "?", "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 40, "NUM_WT", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.WT, "", "", "HIDABLE", "EXPORT", true, "R", 0, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 41, "NUM_WTX", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.WT + "?", "", "", "HIDABLE", "EXPORT", true, "R", 0, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 42, "NUM_NWT", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NWT, "", "", "HIDABLE", "EXPORT", true, "R", 0, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 43, "NUM_NWTX", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NWT + "?", "", "", "HIDABLE", "EXPORT", true, "R", 0, true);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 44, "NUM_NT", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NotTested, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "R", 0, true);
                        }

                        // Columns 45 to 51 are the same in both branches: confidence interval text
                        // for %R and %S, MIC50 and MIC90 as text, the geometric mean with five
                        // decimals, the MIC range and the number of quantitative results. All are
                        // optional and only exportable.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 45, "RES_CI", 9, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.PercentR + " " + TorroTec.TorroTec_Resources.Resources.NinetyFivePercentConfidenceInterval, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 46, "SUSC_CI", 9, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.PercentS + " " + TorroTec.TorroTec_Resources.Resources.NinetyFivePercentConfidenceInterval, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 47, "MIC50", 6, TorroTec.FieldTypes.Text, "MIC50", "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 48, "MIC90", 6, TorroTec.FieldTypes.Text, "MIC90", "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 49, "GEOM_MEAN", 8, TorroTec.FieldTypes.Numeric, TorroTec.TorroTec_Resources.Resources.GeomMean, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 5, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 50, "MIC_RANGE", 15, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.MICRange, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 51, "NUM_QUANT", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.Number, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);

                        // ============= ZONE_ AND MIC_ COLUMNS ==============
                        var loopTo = Microsoft.VisualBasic.Information.UBound(Globals.s_labDrugs, 1);
                        // Scans the lab drugs from index 1 to learn whether any disk diffusion
                        // test exists (NPerformed) and whether any MIC or Etest
                        // test exists (RPerformed). The loop stops once both are found, since
                        // nothing later can change them.
                        for (int i = 1; i <= loopTo; i++)
                        {
                            if (Globals.s_labDrugs[i].TestMethod == TorroTec.Drug.TestCodes.Disk_Diffusion)
                                NPerformed = true;

                            if (Globals.s_labDrugs[i].TestMethod == TorroTec.Drug.TestCodes.MIC || Globals.s_labDrugs[i].TestMethod == TorroTec.Drug.TestCodes.ETest)
                                RPerformed = true;
                            // The single & on two bools evaluates both sides and gives their
                            // logical AND.
                            if (NPerformed & RPerformed)
                                break;
                        }

                        // Zone bars are hidden on screen when no disk diffusion drug exists. Their
                        // print and export statuses do not depend on this.
                        if (NPerformed)
                            HistogramScreenStatus = string.Empty;
                        else
                            HistogramScreenStatus = "HIDDEN";

                        // Histogram cells are 3 wide for percentages and 6 wide for counts. Both
                        // forms are stored as doubles with one decimal.
                        if (!Globals.s_analysisOptions.RISCounts)
                            ColumnWidth = 3;
                        else
                            ColumnWidth = 6;

                        // Zone labels count up from 6, and the last bar is open-ended. Example
                        // with 10 bars: i = 1 gives 6, i = 9 gives 14, and i = 10 gives ">14" (10
                        // + 4). The field names therefore run ZONE_6 to ZONE_14 and then ZONE_>14.
                        var loopTo1 = Globals.s_analysisOptions.NumBarsHistogram[0];
                        for (int i = 1; i <= loopTo1; i++)
                        {
                            string ZoneLabel;
                            if (i != Globals.s_analysisOptions.NumBarsHistogram[0])
                                ZoneLabel = (5 + i).ToString();
                            else
                                ZoneLabel = ">" + (Globals.s_analysisOptions.NumBarsHistogram[0] + 4).ToString();

                            // Zone columns sit right after the 51 fixed ones at 51 + i. They are
                            // never dropped when empty, while the MIC columns below pass true for
                            // that flag.
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, RisFixedFields + i, "ZONE_" + ZoneLabel, ColumnWidth, TorroTec.FieldTypes.Double_, ZoneLabel, "", HistogramScreenStatus, "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 1, false);
                        }

                        // The status is reassigned for the MIC bars from RPerformed, so MIC bars
                        // are hidden on screen only when no MIC or combined test exists.
                        if (RPerformed)
                            HistogramScreenStatus = string.Empty;
                        else
                            HistogramScreenStatus = "HIDDEN";

                        // MIC bars follow the zone bars, at 51 + zone count + i, and take their
                        // values from s_micUsualValues starting at index 1. The field name is MIC_
                        // plus the trimmed stored value, passed through ValidateDBaseFieldName.
                        var loopTo2 = Globals.s_analysisOptions.NumBarsHistogram[1];
                        for (int i = 1; i <= loopTo2; i++)
                        {
                            // Replace acts on every occurrence, so each L becomes <= and each G
                            // becomes >. For example, a stored L2 is shown as <=2 in the heading.
                            string MicLabel = Globals.s_micUsualValues[i].Replace("L", "<=").Replace("G", ">").Trim();
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, RisFixedFields + Globals.s_analysisOptions.NumBarsHistogram[0] + i, modDatabaseTools.ValidateDBaseFieldName("MIC_" + Globals.s_micUsualValues[i].Trim()), ColumnWidth, TorroTec.FieldTypes.Double_, MicLabel, "", HistogramScreenStatus, "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 1, true);
                        }
                        break;
                    }

                case "SUSC":
                case "MSUSC":
                    {
                        // ==================== SUSCEPTIBILITY SUMMARY ====================
                        int SuscFixedFields = 11;
                        // The drug count is the upper bound of s_analysisCurrentLabDrugs, and it
                        // is reported back as TheNumberOfSuscAntibiotics. The layout is 11 fixed
                        // columns, then one block of NumDrugs result columns per chosen summary
                        // type, then one count column per drug. Example: 20 drugs and 2 summary
                        // types give 11 + 20 + 40 = 71 columns.
                        int NumDrugs = Microsoft.VisualBasic.Information.UBound(Globals.s_analysisCurrentLabDrugs, 1);
                        TheNumberOfSuscAntibiotics = NumDrugs;
                        TotalFields = SuscFixedFields + NumDrugs + NumDrugs * Globals.Analysis.RisSummaryColumnVariables.Count;
                        TheOutputFields = new TorroTec.DataField[TotalFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[TotalFields + 1];

                        string OrgNameScreenStatus = string.Empty;
                        string OrgNamePrintStatus = string.Empty;
                        // SUSC hides the laboratory and file name columns and shows the organism
                        // name, not fixed in print. MSUSC shows the laboratory and file name,
                        // fixed in print, and hides the organism name. Any other name leaves the
                        // organism statuses empty.
                        if (s_studyName == "SUSC")
                        {
                            s_screenStatus = "HIDDEN";
                            s_printStatus = "HIDDEN";
                            OrgNameScreenStatus = string.Empty;
                            OrgNamePrintStatus = "NOTFIXED";
                        }
                        else if (s_studyName == "MSUSC")
                        {
                            s_screenStatus = string.Empty;
                            s_printStatus = "FIXED";
                            OrgNameScreenStatus = "HIDDEN";
                            OrgNamePrintStatus = "HIDDEN";
                        }

                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 1, TorroTec.CommonFields.AnalysisOutput.MacroName, 254, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.MacroName, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                        // Country is hidden and never exported. The organism code is 3 wide and
                        // fixed on screen and in print.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 2, TorroTec.CommonFields.Hidden.Country_A, 3, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Country, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 3, TorroTec.CommonFields.Hidden.Laboratory, 10, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Lab, "", s_screenStatus, s_printStatus, "EXPORT", false, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 4, "FILENAME", 30, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.FileName, "", s_screenStatus, s_printStatus, "EXPORT", false, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 5, TorroTec.CommonFields.Microbiology.Organism, 3, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Org, "", "FIXED", "FIXED", "EXPORT", false, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 6, "ORG_NAME", 50, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Organism, "", OrgNameScreenStatus, OrgNamePrintStatus, "EXPORT", false, "L", 0, true);

                        // The susceptibility summary's code and description columns come from row
                        // variables 2 and 3 of the RisSummary settings but are named CODE1 and
                        // CODE2. Widths are clamped to 3 to 255.
                        iFieldLength = System.Math.Min(255, System.Math.Max(3, GetFieldLength(TheLabDataFields[Globals.Analysis.RisSummaryRowVariable2])));
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 7, "CODE1", iFieldLength, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Code, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 8, "DESCRIPT1", 50, TorroTec.FieldTypes.Text, TheLabDataFields[Globals.Analysis.RisSummaryRowVariable2].Description, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);

                        iFieldLength = System.Math.Min(255, System.Math.Max(3, GetFieldLength(TheLabDataFields[Globals.Analysis.RisSummaryRowVariable3])));
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 9, "CODE2", iFieldLength, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Code, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 10, "DESCRIPT2", 50, TorroTec.FieldTypes.Text, TheLabDataFields[Globals.Analysis.RisSummaryRowVariable3].Description, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);

                        // Column 11 is the denominator. When every isolate is counted, it is the
                        // isolate count stored under the NumberTested field name; otherwise it is
                        // a patient count named NUM_PATIEN.
                        if (Globals.s_analysisOptions.OnePerPatientOption == AnalysisOptions.OnePerPatientOptions.AllIsolates)
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 11, TorroTec.CommonFields.RIS.NumberTested, 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberOfIsolates, "", "", "NOTFIXED_HIDABLE", "EXPORTABLE", false, "R", 0, true);
                        else
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 11, "NUM_PATIEN", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberOfPatients, "", "", "NOTFIXED_HIDABLE", "EXPORTABLE", false, "R", 0, true);

                        // ==================== ANTIBIOTIC RESULT COLUMNS ====================
                        var loopTo = Globals.Analysis.RisSummaryColumnVariables.Count - 1;
                        // k runs over the chosen summary types in list order, so their blocks of
                        // drug columns appear in the table in that same order.
                        for (int k = 0; k <= loopTo; k++)
                        {
                            string SummaryCode = string.Empty;
                            string ColumnNamePrefix = string.Empty;
                            // Maps each summary type to its heading code and its field-name prefix
                            // from the library tables. A type with no case here leaves both empty,
                            // which gives columns named by the drug code alone.
                            switch (Globals.Analysis.RisSummaryColumnVariables[k])
                            {
                                case TorroTec.SusceptibilitySummaryTypes.Susceptible:
                                    SummaryCode = TorroTec.SusceptibilitySummaryTypeCodes.Susceptible;
                                    ColumnNamePrefix = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.Susceptible;
                                    break;
                                case TorroTec.SusceptibilitySummaryTypes.Resistant:
                                    SummaryCode = TorroTec.SusceptibilitySummaryTypeCodes.Resistant;
                                    ColumnNamePrefix = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.Resistant;
                                    break;
                                case TorroTec.SusceptibilitySummaryTypes.NonSusceptible:
                                    SummaryCode = TorroTec.SusceptibilitySummaryTypeCodes.NonSusceptible;
                                    ColumnNamePrefix = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.NonSusceptible;
                                    break;
                                case TorroTec.SusceptibilitySummaryTypes.NonResistant:
                                    SummaryCode = TorroTec.SusceptibilitySummaryTypeCodes.NonResistant;
                                    ColumnNamePrefix = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.NonResistant;
                                    break;
                                case TorroTec.SusceptibilitySummaryTypes.Intermediate:
                                    SummaryCode = TorroTec.SusceptibilitySummaryTypeCodes.Intermediate;
                                    ColumnNamePrefix = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.Intermediate;
                                    break;
                                case TorroTec.SusceptibilitySummaryTypes.SusceptibleDoseDependent:
                                    SummaryCode = TorroTec.SusceptibilitySummaryTypeCodes.SusceptibleDoseDependent;
                                    ColumnNamePrefix = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.SusceptibleDoseDependent;
                                    break;
                                case TorroTec.SusceptibilitySummaryTypes.WildType:
                                    SummaryCode = TorroTec.SusceptibilitySummaryTypeCodes.WildType;
                                    ColumnNamePrefix = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.WildType;
                                    break;
                                case TorroTec.SusceptibilitySummaryTypes.NonWildType:
                                    SummaryCode = TorroTec.SusceptibilitySummaryTypeCodes.NonWildType;
                                    ColumnNamePrefix = TorroTec.SusceptibilitySummaryTypeColumnNameCodes.NonWildType;
                                    break;
                            }

                            string SummaryHeading = SummaryCode;
                            // Percentages get a % in front of the heading and width 5; counts keep
                            // the bare code and width 6. Both are doubles with one decimal.
                            if (!Globals.s_analysisOptions.RISCounts)
                            {
                                SummaryHeading = "%" + SummaryHeading;
                                ColumnWidth = 5;
                            }
                            else
                            {
                                ColumnWidth = 6;
                            }

                            // Position is 11 + NumDrugs times k + d. Example: 20 drugs, second
                            // summary type (k = 1), third drug gives 11 + 20 + 3 = 34. The drug is
                            // taken from s_labDrugs at position d, and its heading joins the
                            // display code and the summary label with a carriage return.
                            for (int d = 1; d <= NumDrugs; d++)
                            {
                                var drug = Globals.s_labDrugs[d];
                                AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, SuscFixedFields + NumDrugs * k + d, ColumnNamePrefix + drug.DrugCodeComplete, ColumnWidth, TorroTec.FieldTypes.Double_, drug.DrugCodeDisplay + "\r" + SummaryHeading, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 1, true);
                            }
                        }

                        // The count columns take the last NumDrugs slots. Example: 20 drugs and 2
                        // summary types put the first at 11 + 40 + 1 = 52 and the last at 71,
                        // which equals TotalFields. Each is named N plus the drug code and is 8
                        // wide.
                        for (int d = 1; d <= NumDrugs; d++)
                        {
                            var drug = Globals.s_labDrugs[d];
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, SuscFixedFields + NumDrugs * Globals.Analysis.RisSummaryColumnVariables.Count + d, "N" + drug.DrugCodeComplete, 8, TorroTec.FieldTypes.Integer_, drug.DrugCodeDisplay + "\r" + TorroTec.TorroTec_Resources.Resources.Number, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);
                        }
                        break;
                    }

                case "ProfileListing":
                case "ProfileListingClusters":
                    {
                        // ====================== RESISTANCE PROFILE LISTING =======================
                        int NumProfileFields = 12;
                        // Starts from the lab data fields that are not antibiotic results.
                        // DefineLineListingFields fills them and may change TotalFields, and every
                        // later block is placed after the value it leaves.
                        TotalFields = Globals.s_numLabDataFieldsWithoutAbx;
                        TheOutputFields = new TorroTec.DataField[TotalFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[TotalFields + 1];
                        DefineLineListingFields(s_studyName, ref TheLabDataFields, ref TheOutputFields, ref TheOutputFieldsOtherInfo, ref TotalFields);

                        // Fills ProfileCodeLength and ProfileLongLength from the current profile
                        // drugs.
                        GetNumProfileDrugs(ref ProfileCodeLength, ref ProfileLongLength, TheProfileDrugsTotalCurrent);
                        // Array.Resize copies the existing definitions into a larger array. The
                        // line listing columns stay where they are, and 12 empty slots are added
                        // after TotalFields.
                        System.Array.Resize(ref TheOutputFields, TotalFields + NumProfileFields + 1);
                        System.Array.Resize(ref TheOutputFieldsOtherInfo, TotalFields + NumProfileFields + 1);

                        // The 12 profile columns take TotalFields + 1 to TotalFields + 12.
                        // Example: 40 listing columns put Organisms at 41 and the last profile
                        // column at 52.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, TotalFields + 1, "Organisms", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Organisms, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, TotalFields + 2, "Isolates", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Isolates, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                        // Profile and long profile are 255-character text columns shown with the
                        // default screen status. The short profile is not fixed in print, and the
                        // long one has no print status set.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, TotalFields + 3, TorroTec.CommonFields.ResistanceProfiles.Profile, 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Profile, "", "", "NOTFIXED", "EXPORT", false, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, TotalFields + 4, TorroTec.CommonFields.ResistanceProfiles.ProfileLong, 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ResistanceProfile, "", "", "", "EXPORT", false, "L", 0, true);

                        // On a two-byte character system the resistance classes column gets length
                        // 200 instead of 100.
                        if (Globals.s_twoByteSystem)
                            BytesPerChar = 2;
                        else
                            BytesPerChar = 1;

                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, TotalFields + 5, TorroTec.CommonFields.ResistanceProfiles.ResistanceClasses, 100 * BytesPerChar, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ResistanceClasses, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "L", 0, true);
                        // MDR, XDR and PDR are 30-character text columns in the listing. The
                        // resistant and missing counts are hidden and not exported, while the two
                        // class counts keep default screen and print statuses.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, TotalFields + 6, TorroTec.CommonFields.ResistanceProfiles.MDR, 30, TorroTec.FieldTypes.Text, "MDR", "", "", "", "EXPORT", false, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, TotalFields + 7, TorroTec.CommonFields.ResistanceProfiles.XDR, 30, TorroTec.FieldTypes.Text, "XDR", "", "", "", "EXPORT", false, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, TotalFields + 8, TorroTec.CommonFields.ResistanceProfiles.PDR, 30, TorroTec.FieldTypes.Text, "PDR", "", "", "", "EXPORT", false, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, TotalFields + 9, TorroTec.CommonFields.ResistanceProfiles.NumberResistant, 10, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberResistant, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, TotalFields + 10, TorroTec.CommonFields.ResistanceProfiles.NumberMissing, 10, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberMissing, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, TotalFields + 11, TorroTec.CommonFields.ResistanceProfiles.NumberOfClassesTested, 10, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberOfClassesTested, "", "", "", "_EXPORT", false, "C", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, TotalFields + 12, TorroTec.CommonFields.ResistanceProfiles.NumberOfClassesNonsusceptible, 10, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberOfClassesNonsusceptible, "", "", "", "EXPORT", false, "C", 0, true);

                        // TotalFields now points at the last profile column. The optional age or
                        // admission column and the drug columns are placed after it.
                        TotalFields += NumProfileFields;

                        // If the profile summary's column variable is the age field, an AgeGroup
                        // column is appended. Both arrays first grow by one slot, and the new
                        // column takes the new TotalFields. Null names are compared as empty
                        // strings.
                        if ((Globals.s_labDataFields[Globals.Analysis.ProfileSummaryColumnVariable].dbName ?? "") == (TorroTec.CommonFields.Origin.Age ?? ""))
                        {
                            TotalFields += 1;
                            System.Array.Resize(ref TheOutputFields, TotalFields + 1);
                            System.Array.Resize(ref TheOutputFieldsOtherInfo, TotalFields + 1);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, TotalFields, TorroTec.CommonFields.Origin.AgeGroup, 20, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.AgeGroup, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", false, "L", 0, true);
                        }

                        // Same pattern for the admission date field, which appends a HospitalDay
                        // column at the next position.
                        if ((Globals.s_labDataFields[Globals.Analysis.ProfileSummaryColumnVariable].dbName ?? "") == (TorroTec.CommonFields.Location.DateOfAdmission ?? ""))
                        {
                            TotalFields += 1;
                            System.Array.Resize(ref TheOutputFields, TotalFields + 1);
                            System.Array.Resize(ref TheOutputFieldsOtherInfo, TotalFields + 1);
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, TotalFields, TorroTec.CommonFields.Specimen.HospitalDay, 20, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.HospitalDay, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", false, "L", 0, true);
                        }

                        // ================ ADD PROFILE ANTIBIOTICS =================
                        int NumProfileDrugs = Microsoft.VisualBasic.Information.UBound(TheProfileDrugsTotalCurrent, 1);
                        // TheProfileDrugsTotalCurrent holds, from index 1, positions into
                        // s_labDrugs, and its upper bound is the number of drug columns. Example:
                        // TotalFields 52 and 5 drugs put them at 53 to 57 in arrays of 58 slots.
                        System.Array.Resize(ref TheOutputFields, TotalFields + NumProfileDrugs + 1);
                        System.Array.Resize(ref TheOutputFieldsOtherInfo, TotalFields + NumProfileDrugs + 1);
                        for (int i = 1; i <= NumProfileDrugs; i++)
                        {
                            var drug = Globals.s_labDrugs[TheProfileDrugsTotalCurrent[i]];
                            bool ExcludeEmptyColumn;
                            // When s_currentProfileNumber is 0, every drug column is 6 wide and
                            // kept. Otherwise a disk diffusion drug, when test methods are not
                            // combined, is 3 wide and dropped when empty. Any other drug is 6 wide
                            // and kept.
                            if (Globals.s_currentProfileNumber == 0)
                            {
                                iFieldLength = 6;
                                ExcludeEmptyColumn = false;
                            }
                            else if (drug.TestMethod == TorroTec.Drug.TestCodes.Disk_Diffusion && !Globals.s_analysisOptions.CombineTestMethods)
                            {
                                iFieldLength = 3;
                                ExcludeEmptyColumn = true;
                            }
                            else
                            {
                                iFieldLength = 6;
                                ExcludeEmptyColumn = false;
                            }

                            // Each drug column has field type Antibiotic, the drug's display code
                            // as heading, right alignment, and is not fixed in print.
                            AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, TotalFields + i, drug.DrugCodeComplete, iFieldLength, TorroTec.FieldTypes.Antibiotic, drug.DrugCodeDisplay, "", "", "NOTFIXED", "EXPORT", false, "R", 0, ExcludeEmptyColumn);
                        }
                        // TotalFields ends at the last drug column. LastFixedField is not set in
                        // this branch, so only the row key counts as a core column.
                        TotalFields += NumProfileDrugs;
                        break;
                    }

                case "ProfileSummary":
                case "ProfileOrgTotals":
                    {
                        // ====================== RESISTANCE PROFILE SUMMARY =======================
                        NumFixedFields = 21;
                        // 21 fixed columns, then 3 for FIRST, SECOND and THIRD, then 1 more, then
                        // 200 for cluster and summary columns. That gives TotalFields = 225 and
                        // arrays of 226 slots.
                        NumClusterFields = 0;
                        TotalFields = NumFixedFields + 3 + 1 + 200;
                        TheOutputFields = new TorroTec.DataField[TotalFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[TotalFields + 1];
                        // Supplies ProfileCodeLength and ProfileLongLength for the row variable 0
                        // case below.
                        GetNumProfileDrugs(ref ProfileCodeLength, ref ProfileLongLength, TheProfileDrugsTotalCurrent);

                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 1, TorroTec.CommonFields.AnalysisOutput.MacroName, 254, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.MacroName, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 2, "Organisms", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Organisms, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 3, "Isolates", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Isolates, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);

                        string ProfileDescription = string.Empty;
                        string ProfileLongDescription = string.Empty;
                        int ProfileFieldLength = 0;
                        int ProfileLongFieldLength = 0;
                        // ProfileSummaryRowVariable1 picks what the profile column holds. 0 gives
                        // the profile code, at least 10 wide, and the long profile, at least 20
                        // wide; a code length of 6 gives 10, one of 14 gives 14. 1 gives the
                        // profile at 255 and the long profile at 10. 2 and 3 give a count of
                        // antibiotics or classes, 5 wide, with no long heading. Any other value
                        // leaves empty headings and zero widths.
                        switch (Globals.Analysis.ProfileSummaryRowVariable1)
                        {
                            case 0:
                                ProfileDescription = TorroTec.TorroTec_Resources.Resources.Profile;
                                ProfileFieldLength = System.Math.Max(ProfileCodeLength, 10);
                                ProfileLongDescription = TorroTec.TorroTec_Resources.Resources.ResistanceProfile;
                                ProfileLongFieldLength = System.Math.Max(ProfileLongLength, 20);
                                break;
                            case 1:
                                ProfileDescription = TorroTec.TorroTec_Resources.Resources.Profile;
                                ProfileFieldLength = 255;
                                ProfileLongDescription = TorroTec.TorroTec_Resources.Resources.ResistanceProfile;
                                ProfileLongFieldLength = 10;
                                break;
                            case 2:
                                ProfileDescription = TorroTec.TorroTec_Resources.Resources.NumberOfAntibiotics;
                                ProfileFieldLength = 5;
                                ProfileLongDescription = string.Empty;
                                ProfileLongFieldLength = 10;
                                break;
                            case 3:
                                ProfileDescription = TorroTec.TorroTec_Resources.Resources.NumberOfClasses;
                                ProfileFieldLength = 5;
                                ProfileLongDescription = string.Empty;
                                ProfileLongFieldLength = 10;
                                break;
                        }

                        // The profile column is fixed on screen and in print. The long profile is
                        // optional and hidable.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 4, TorroTec.CommonFields.ResistanceProfiles.Profile, ProfileFieldLength, TorroTec.FieldTypes.Text, ProfileDescription, "", "FIXED", "FIXED", "EXPORT", false, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 5, TorroTec.CommonFields.ResistanceProfiles.ProfileLong, ProfileLongFieldLength, TorroTec.FieldTypes.Text, ProfileLongDescription, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);

                        if (Globals.s_twoByteSystem)
                            BytesPerChar = 2;
                        else
                            BytesPerChar = 1;

                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 6, TorroTec.CommonFields.ResistanceProfiles.ResistanceClasses, 100 * BytesPerChar, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ResistanceClasses, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "L", 0, true);
                        iFieldLength = System.Math.Min(255, System.Math.Max(3, GetFieldLength(TheLabDataFields[Globals.Analysis.ProfileSummaryRowVariable2])));
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 7, "CODE1", iFieldLength, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Code, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "L", 0, true);
                        // The description headings come from row variables 2 and 3 of the profile
                        // summary settings. The code and description columns are optional, hidable
                        // and only exportable.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 8, "DESCRIPT1", 50, TorroTec.FieldTypes.Text, TheLabDataFields[Globals.Analysis.ProfileSummaryRowVariable2].Description, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "L", 0, true);
                        iFieldLength = System.Math.Min(255, System.Math.Max(3, GetFieldLength(TheLabDataFields[Globals.Analysis.ProfileSummaryRowVariable3])));
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 9, "CODE2", iFieldLength, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Code, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 10, "DESCRIPT2", 50, TorroTec.FieldTypes.Text, TheLabDataFields[Globals.Analysis.ProfileSummaryRowVariable3].Description, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "L", 0, true);
                        // Here MDR, XDR and PDR are integer counts, 6 wide, hidable on screen,
                        // with an empty print status, unlike the text columns of the profile
                        // listing.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 11, TorroTec.CommonFields.ResistanceProfiles.MDR, 6, TorroTec.FieldTypes.Integer_, "MDR", "", "HIDABLE", "", "EXPORT", true, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 12, TorroTec.CommonFields.ResistanceProfiles.XDR, 6, TorroTec.FieldTypes.Integer_, "XDR", "", "HIDABLE", "", "EXPORT", true, "L", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 13, TorroTec.CommonFields.ResistanceProfiles.PDR, 6, TorroTec.FieldTypes.Integer_, "PDR", "", "HIDABLE", "", "EXPORT", true, "L", 0, true);
                        // Resistant, missing, tested-class and nonsusceptible-class counts are all
                        // hidden and not exported in the summary.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 14, TorroTec.CommonFields.ResistanceProfiles.NumberResistant, 10, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberResistant, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 15, TorroTec.CommonFields.ResistanceProfiles.NumberMissing, 10, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberMissing, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 16, TorroTec.CommonFields.ResistanceProfiles.NumberOfClassesTested, 10, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberOfClassesTested, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 17, TorroTec.CommonFields.ResistanceProfiles.NumberOfClassesNonsusceptible, 10, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberOfClassesNonsusceptible, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, true);
                        // Isolate and patient counts and their percentages are shown and not fixed
                        // in print. The percentages carry one decimal.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 18, "NUMISOLATE", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberOfIsolates, "", "", "NOTFIXED", "EXPORT", false, "R", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 19, "PERC_ISOL", 5, TorroTec.FieldTypes.Numeric, TorroTec.TorroTec_Resources.Resources.PercentIsolates, "", "", "NOTFIXED", "EXPORT", false, "R", 1, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 20, "NUMPATIENT", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberOfPatients, "", "", "NOTFIXED", "EXPORT", false, "R", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 21, "PERC_PAT", 5, TorroTec.FieldTypes.Numeric, TorroTec.TorroTec_Resources.Resources.PercentPatients, "", "", "NOTFIXED", "EXPORT", false, "R", 1, true);

                        // Cluster columns go after the 21 fixed ones. TotalFields is passed as
                        // 225.
                        if (ClusterDetectionFields)
                            DefineSummaryClusterDetectionFields(AnalysisMethod, ref NumClusterFields, ref TheOutputFields, TotalFields, ref TheOutputFieldsOtherInfo, NumFixedFields);

                        // When the column variable is a date, the FIRST, SECOND and THIRD columns
                        // are hidden, not exported and 8 wide. Otherwise they are shown, not fixed
                        // in print, exported, and as wide as the field plus 7, so a 3-character
                        // field gives 10. A null type is compared as empty. These same statuses
                        // are then handed to DefineSummaryColumns.
                        if ((TheLabDataFields[Globals.Analysis.ProfileSummaryColumnVariable].dbType ?? "") == (TorroTec.FieldTypes.Date_ ?? ""))
                        {
                            SummaryScreenStatus = "HIDDEN";
                            SummaryPrintStatus = "HIDDEN";
                            SummaryExportStatus = "NO_EXPORT";
                            ColumnWidth = 8;
                        }
                        else
                        {
                            SummaryScreenStatus = string.Empty;
                            SummaryPrintStatus = "NOTFIXED";
                            SummaryExportStatus = "EXPORT";
                            ColumnWidth = TheLabDataFields[Globals.Analysis.ProfileSummaryColumnVariable].dbLength + 7;
                        }

                        // The three columns sit right after the fixed and cluster columns.
                        // Example: with no cluster columns they take 22, 23 and 24, LastFixedField
                        // becomes 24, and summary columns start at 25.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, NumFixedFields + NumClusterFields + 1, "FIRST", ColumnWidth, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.First, "", SummaryScreenStatus, SummaryPrintStatus, SummaryExportStatus, false, "R", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, NumFixedFields + NumClusterFields + 2, "SECOND", ColumnWidth, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Second, "", SummaryScreenStatus, SummaryPrintStatus, SummaryExportStatus, false, "R", 0, true);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, NumFixedFields + NumClusterFields + 3, "THIRD", ColumnWidth, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Third, "", SummaryScreenStatus, SummaryPrintStatus, SummaryExportStatus, false, "R", 0, true);

                        LastFixedField = NumFixedFields + NumClusterFields + 3;
                        FirstSummaryColumn = LastFixedField + 1;
                        // The screen and print statuses go by reference, so DefineSummaryColumns
                        // may change them; the export status goes by value.
                        DefineSummaryColumns(Globals.Analysis.ProfileSummaryColumnVariable, TheStartDate, TheEndDate, TheTimeInterval, ref SummaryScreenStatus, ref SummaryPrintStatus, SummaryExportStatus, FirstSummaryColumn, ref TheOutputFields, ref TheOutputFieldsOtherInfo, TheLabDataFields, TheSummaryColumnHeadings);
                        break;
                    }

                case "RISDICT":
                    {
                        // RISDICT sets only name, length and type on each DataField and leaves
                        // every other-info entry at its default. Layout: organism code, number
                        // tested, 13 month columns at 3 to 15, then an S and N pair per lab drug.
                        // Example: 30 drugs give 15 + 60 = 75 columns.
                        int NumDrugs = Microsoft.VisualBasic.Information.UBound(Globals.s_labDrugs, 1);
                        TheNumberOfSuscAntibiotics = NumDrugs;
                        TotalFields = 15 + TheNumberOfSuscAntibiotics * 2;
                        TheOutputFields = new TorroTec.DataField[TotalFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[TotalFields + 1];

                        TheOutputFields[1].dbName = TorroTec.CommonFields.Microbiology.Organism;
                        TheOutputFields[1].dbLength = 3;
                        TheOutputFields[1].dbType = TorroTec.FieldTypes.Text;
                        TheOutputFields[2].dbName = TorroTec.CommonFields.RIS.NumberTested;
                        TheOutputFields[2].dbLength = 5;
                        TheOutputFields[2].dbType = TorroTec.FieldTypes.Numeric;

                        // m runs from 0 to 12, so s_monthNames needs at least 13 entries. Each
                        // column is named by the second item of its pair.
                        for (int m = 0; m <= 12; m++)
                        {
                            TheOutputFields[3 + m].dbName = Globals.s_monthNames[m].Item2;
                            TheOutputFields[3 + m].dbLength = 5;
                            TheOutputFields[3 + m].dbType = TorroTec.FieldTypes.Numeric;
                        }

                        for (int d = 1; d <= TheNumberOfSuscAntibiotics; d++)
                        {
                            // Pairs start at 16. Example: drug 1 uses 16 and 17, drug 3 uses 20
                            // and 21, and the last drug n uses 14 + 2n and 15 + 2n, the second of
                            // which is TotalFields.
                            int iColIndex = 16 + (d - 1) * 2;
                            TheOutputFields[iColIndex].dbName = "S" + Globals.s_labDrugs[d].DrugCodeComplete;
                            TheOutputFields[iColIndex].dbLength = 5;
                            TheOutputFields[iColIndex].dbType = TorroTec.FieldTypes.Numeric;
                            TheOutputFields[iColIndex + 1].dbName = "N" + Globals.s_labDrugs[d].DrugCodeComplete;
                            TheOutputFields[iColIndex + 1].dbLength = 5;
                            TheOutputFields[iColIndex + 1].dbType = TorroTec.FieldTypes.Numeric;
                        }
                        break;
                    }

                case "BacTrack Antibiotics":
                    {
                        // One ALL column plus 30 columns named Prof_1 to Prof_30, all 10-character
                        // text. They are set directly, so their other-info entries keep defaults.
                        TotalFields = 31;
                        TheOutputFields = new TorroTec.DataField[TotalFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[TotalFields + 1];

                        TheOutputFields[1].dbName = "ALL";
                        TheOutputFields[1].dbLength = 10;
                        TheOutputFields[1].dbType = TorroTec.FieldTypes.Text;
                        for (int p = 1; p <= 30; p++)
                        {
                            TheOutputFields[1 + p].dbName = "Prof_" + p.ToString();
                            TheOutputFields[1 + p].dbLength = 10;
                            TheOutputFields[1 + p].dbType = TorroTec.FieldTypes.Text;
                        }
                        break;
                    }

                case "Dictionary Parameters":
                    {
                        // A single one-character text column named Version, set directly with
                        // default other info.
                        TotalFields = 1;
                        TheOutputFields = new TorroTec.DataField[TotalFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[TotalFields + 1];

                        TheOutputFields[1].dbName = "Version";
                        TheOutputFields[1].dbLength = 1;
                        TheOutputFields[1].dbType = TorroTec.FieldTypes.Text;
                        break;
                    }

                case "AlertSummary":
                    {
                        // The alert summary has 6 alert columns, 100 laboratory columns at 7 to
                        // 106, and 8 boolean flags at 107 to 114.
                        TotalFields = 114;
                        TheOutputFields = new TorroTec.DataField[TotalFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[TotalFields + 1];

                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 1, TorroTec.CommonFields.AnalysisOutput.MacroName, 254, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.MacroName, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 2, "ALERT_NUM", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.RuleNumber, "", "", "", "", false, "C", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 3, "ALERT_ORG", 40, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Organisms, "", "", "", "", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 4, "ALERT_TEXT", 100, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Alert, "", "", "", "", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 5, "ALERT_TOT", 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberOfIsolates, "", "", "", "", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 6, "PRIORITY", 15, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Priority, "", "", "", "", false, "L", 0, false);

                        // One column per laboratory
                        for (int n = 1; n <= 100; n++)
                        {
                            // A laboratory column takes its heading from TheSummaryColumnHeadings
                            // while that array reaches n, and otherwise a generic Laboratory n
                            // heading. Example: 3 headings give LAB_1 to LAB_3 those names and
                            // LAB_4 onward the generic text. All 100 columns are created either
                            // way, hidable and optional.
                            if (n <= Microsoft.VisualBasic.Information.UBound(TheSummaryColumnHeadings, 1))
                                AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 6 + n, "LAB_" + n.ToString(), 6, TorroTec.FieldTypes.Integer_, TheSummaryColumnHeadings[n], "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "C", 0, false);
                            else
                                AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 6 + n, "LAB_" + n.ToString(), 6, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.Laboratory + " " + n.ToString(), "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "C", 0, false);
                        }

                        // The flags are one-character boolean columns, centred, with empty
                        // statuses. None of them is dropped when empty.
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 107, "QUAL_CONT", 1, TorroTec.FieldTypes.Boolean_, TorroTec.TorroTec_Resources.Resources.QualityControl, "", "", "", "", false, "C", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 108, "IMP_SPECIE", 1, TorroTec.FieldTypes.Boolean_, TorroTec.TorroTec_Resources.Resources.ImportantSpecies, "", "", "", "", false, "C", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 109, "IMP_RESIST", 1, TorroTec.FieldTypes.Boolean_, TorroTec.TorroTec_Resources.Resources.ImportantResistance, "", "", "", "", false, "C", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 110, "SAVE_ISOL", 1, TorroTec.FieldTypes.Boolean_, TorroTec.TorroTec_Resources.Resources.SaveTheIsolate, "", "", "", "", false, "C", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 111, "SEND_REF", 1, TorroTec.FieldTypes.Boolean_, TorroTec.TorroTec_Resources.Resources.SendToAReferenceLaboratory, "", "", "", "", false, "C", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 112, "INF_CONT", 1, TorroTec.FieldTypes.Boolean_, TorroTec.TorroTec_Resources.Resources.InfectionControl, "", "", "", "", false, "C", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 113, "RX_COMMENT", 1, TorroTec.FieldTypes.Boolean_, TorroTec.TorroTec_Resources.Resources.TherapyComment, "", "", "", "", false, "C", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 114, "OTHER_AL", 1, TorroTec.FieldTypes.Boolean_, TorroTec.TorroTec_Resources.Resources.OtherAlert, "", "", "", "", false, "C", 0, false);
                        break;
                    }

                case "ClusterAlertDetails":
                    {
                        // ====================== CLUSTER ALERT DETAILS =======================
                        switch (AnalysisMethod)
                        {
                            // The scan statistic methods share a 24-column layout, and the CUSUM,
                            // moving average and EWMA methods share a 12-column one.
                            // SpatialMultinomial defines no fixed columns, and any other method
                            // throws ArgumentException.
                            case ClusterAnalysisMethod.SpaceTimePermutation:
                            case ClusterAnalysisMethod.SpaceTimePoisson:
                            case ClusterAnalysisMethod.TemporalPoisson:
                            case ClusterAnalysisMethod.SpaceTimeUniform:
                            case ClusterAnalysisMethod.TemporalUniform:
                            case ClusterAnalysisMethod.TemporalMultinomial:
                            case ClusterAnalysisMethod.SpaceTimeMultinomial:
                                {
                                    // The arrays are sized to the fixed columns only. They are
                                    // grown after the switch to make room for the summary columns.
                                    NumFixedFields = 24;
                                    TheOutputFields = new TorroTec.DataField[NumFixedFields + 1];
                                    TheOutputFieldsOtherInfo = new DataFieldOtherInfo[NumFixedFields + 1];

                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 1, "ReportName", 100, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ReportName, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 2, TorroTec.CommonFields.AnalysisOutput.MacroName, 254, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.MacroName, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 3, "MacroSect", 5, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.MacroSection, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                                    // The cluster and signal numbers are hidable on screen, hidden
                                    // in print, and exported.
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 4, "ClustNum1", 5, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.ClusterNumber, "", "HIDABLE", "HIDDEN", "EXPORT", false, "", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 5, "Organisms", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Organisms, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 6, "Isolates", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Isolates, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 7, "ClustNum", 5, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.SignalNumber, "", "HIDABLE", "HIDDEN", "EXPORT", false, "C", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 8, "ClustCode", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ClusterCode, "", "", "", "EXPORT", false, "", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 9, "ClustDesc", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ClusterDescription, "", "", "", "EXPORT", false, "", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 10, "ClustDates", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Dates, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "L", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 11, "StartDate", 15, TorroTec.FieldTypes.Date_, TorroTec.TorroTec_Resources.Resources.StartDate, "", "", "", "EXPORT", false, "L", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 12, "EndDate", 15, TorroTec.FieldTypes.Date_, TorroTec.TorroTec_Resources.Resources.SignalDate, "", "", "", "EXPORT", false, "L", 0, false);

                                    // Outside a simulated prospective run, the p-value and the
                                    // observed and expected counts are shown, while the recurrence
                                    // interval, the observed/expected ratio and the test statistic
                                    // are hidden and not exported. In a simulated prospective run
                                    // the recurrence interval is shown instead, and the p-value,
                                    // ratio and test statistic are hidden but still exported.
                                    if (Globals.s_analysisClusterDetectionOptions.AnalysisType != ClusterAnalysisType.SimulatedProspective)
                                    {
                                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 13, "Rec_Interv", 64, TorroTec.FieldTypes.Double_, TorroTec.TorroTec_Resources.Resources.RecurrenceInterval, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, false);
                                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 14, "pvalue", 6, TorroTec.FieldTypes.Double_, TorroTec.TorroTec_Resources.Resources.PValue, "", "", "", "EXPORT", false, "C", -1, false);
                                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 15, "ObsClusts", 10, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberObserved, "", "", "", "EXPORT", false, "C", 0, false);
                                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 16, "ExpClusts", 10, TorroTec.FieldTypes.Numeric, TorroTec.TorroTec_Resources.Resources.NumberExpected, "", "", "", "EXPORT", false, "C", 2, false);
                                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 17, "ObsOverExp", 15, TorroTec.FieldTypes.Numeric, TorroTec.TorroTec_Resources.Resources.Observed_Expected, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 2, false);
                                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 18, "TestStats", 10, TorroTec.FieldTypes.Numeric, TorroTec.TorroTec_Resources.Resources.TestStatistic, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 5, false);
                                    }
                                    else
                                    {
                                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 13, "Rec_Interv", 64, TorroTec.FieldTypes.Double_, TorroTec.TorroTec_Resources.Resources.RecurrenceInterval, "", "", "", "EXPORT", false, "C", 0, false);
                                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 14, "pvalue", 6, TorroTec.FieldTypes.Double_, TorroTec.TorroTec_Resources.Resources.PValue, "", "HIDDEN", "HIDDEN", "EXPORT", false, "C", -1, false);
                                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 15, "ObsClusts", 10, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberObserved, "", "", "", "EXPORT", false, "C", 0, false);
                                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 16, "ExpClusts", 10, TorroTec.FieldTypes.Numeric, TorroTec.TorroTec_Resources.Resources.NumberExpected, "", "", "", "EXPORT", false, "C", 2, false);
                                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 17, "ObsOverExp", 15, TorroTec.FieldTypes.Numeric, TorroTec.TorroTec_Resources.Resources.Observed_Expected, "", "HIDDEN", "HIDDEN", "EXPORT", false, "C", 2, false);
                                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 18, "TestStats", 10, TorroTec.FieldTypes.Numeric, TorroTec.TorroTec_Resources.Resources.TestStatistic, "", "HIDDEN", "HIDDEN", "EXPORT", false, "C", 5, false);
                                    }

                                    // Locations are shown with empty statuses. Radius, coordinates
                                    // and location count are hidden and not exported, and organism
                                    // codes are hidden but exported.
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 19, "AllLocs", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Locations, "", "", "", "", false, "", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 20, "Radius", 4, TorroTec.FieldTypes.Double_, TorroTec.TorroTec_Resources.Resources.Radius, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 21, "CoordX", 4, TorroTec.FieldTypes.Double_, "X", "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 22, "CoordY", 4, TorroTec.FieldTypes.Double_, "Y", "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 23, "NumLocs", 10, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberOfLocations, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 24, "OrgCodes", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.OrganismCodes, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                                    break;
                                }

                            // No fixed columns are defined here. NumFixedFields stays 0 and the
                            // arrays keep what the caller passed, so after the resize the summary
                            // columns start at position 1.
                            case ClusterAnalysisMethod.SpatialMultinomial:
                                break;

                            case ClusterAnalysisMethod.CusumMild:
                            case ClusterAnalysisMethod.CusumMedium:
                            case ClusterAnalysisMethod.CusumUltra:
                            case ClusterAnalysisMethod.MovingAverage:
                            case ClusterAnalysisMethod.ExponentialWeightedMovingAverage:
                                {
                                    // Control-chart layout: the report and macro names, the
                                    // cluster code and description, and the statistics are
                                    // optional, hidable text columns. The macro section is hidden,
                                    // and the cluster dates are not exported and never dropped
                                    // when empty.
                                    NumFixedFields = 12;
                                    TheOutputFields = new TorroTec.DataField[NumFixedFields + 1];
                                    TheOutputFieldsOtherInfo = new DataFieldOtherInfo[NumFixedFields + 1];

                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 1, "ReportName", 100, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ReportName, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 2, "MacroName", 100, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.MacroName, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 3, "MacroSect", 5, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.MacroSection, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 4, "ClustCode", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ClusterCode, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 5, "ClustDesc", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ClusterDescription, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "", 0, true);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 6, "Per_Total", 200, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.PeriodTotal, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 7, "Mean", 200, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Mean, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 8, "StdDev", 200, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.StandardDeviation, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 9, "NumStdDev", 200, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.StandardDeviationsAboveTheMean, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 10, "CUSUM", 200, TorroTec.FieldTypes.Text, "CUSUM", "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 11, "EWMA", 200, TorroTec.FieldTypes.Text, "EWMA", "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 12, "ClustDates", 200, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ClusterDates, "", "HIDABLE", "NOTFIXED_HIDABLE", "NO_EXPORT", false, "L", 0, false);
                                    break;
                                }

                            default:
                                throw new ArgumentException("Unknown Analysis Method");
                        }

                        // Shared tail for every method that did not throw. The fixed columns
                        // become the core columns, TotalFields becomes fixed + 201, both arrays
                        // grow to that size keeping their entries, and DefineSummaryColumns fills
                        // from the next position using ClusterAlertsColumnVariable. Example: 24
                        // fixed columns give TotalFields 225 and summary columns from 25.
                        LastFixedField = NumFixedFields;
                        FirstSummaryColumn = LastFixedField + 1;
                        TotalFields = NumFixedFields + 200 + 1;
                        System.Array.Resize(ref TheOutputFields, TotalFields + 1);
                        System.Array.Resize(ref TheOutputFieldsOtherInfo, TotalFields + 1);
                        DefineSummaryColumns(Globals.Analysis.ClusterAlertsColumnVariable, TheStartDate, TheEndDate, TheTimeInterval, ref SummaryScreenStatus, ref SummaryPrintStatus, SummaryExportStatus, FirstSummaryColumn, ref TheOutputFields, ref TheOutputFieldsOtherInfo, TheLabDataFields, TheSummaryColumnHeadings);
                        break;
                    }

                case "ClusterAlertSummary":
                    {
                        // ====================== CLUSTER ALERT SUMMARY =======================
                        switch (AnalysisMethod)
                        {
                            // Same grouping of methods as the details table: 34 columns for the
                            // scan statistics, 9 for the control charts, none for
                            // SpatialMultinomial, and an ArgumentException with a translated
                            // message for anything else.
                            case ClusterAnalysisMethod.SpaceTimePermutation:
                            case ClusterAnalysisMethod.SpaceTimePoisson:
                            case ClusterAnalysisMethod.TemporalPoisson:
                            case ClusterAnalysisMethod.SpaceTimeUniform:
                            case ClusterAnalysisMethod.TemporalUniform:
                            case ClusterAnalysisMethod.TemporalMultinomial:
                            case ClusterAnalysisMethod.SpaceTimeMultinomial:
                                {
                                    NumFixedFields = 34;
                                    TheOutputFields = new TorroTec.DataField[NumFixedFields + 1];
                                    TheOutputFieldsOtherInfo = new DataFieldOtherInfo[NumFixedFields + 1];

                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 1, "ReportName", 100, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ReportName, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 2, "MacroName", 100, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.MacroName, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 3, "MacroSect", 5, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.MacroSection, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 4, "ClustNum1", 255, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.ClusterNumber, "", "HIDABLE", "HIDDEN", "EXPORT", false, "", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 5, "Organisms", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Organisms, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 6, "Isolates", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Isolates, "", "HIDDEN", "HIDDEN", "EXPORT", false, "", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 7, "ClustNum", 5, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.SignalNumber, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 8, "ClustCode", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ClusterCode, "", "", "", "EXPORT", false, "", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 9, "ClustDesc", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ClusterDescription, "", "", "", "EXPORT", false, "", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 10, "ClustDates", 200, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ClusterDates, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "L", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 11, "StartDate", 15, TorroTec.FieldTypes.Date_, TorroTec.TorroTec_Resources.Resources.ClusterStartDate, "", "", "", "EXPORT", false, "L", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 12, "EndDate", 15, TorroTec.FieldTypes.Date_, TorroTec.TorroTec_Resources.Resources.ClusterEndDate, "", "", "", "EXPORT", false, "L", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 13, "DateFirst", 15, TorroTec.FieldTypes.Date_, TorroTec.TorroTec_Resources.Resources.DateOfFirstSignal, "", "", "", "EXPORT", false, "C", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 14, "DateLast", 15, TorroTec.FieldTypes.Date_, TorroTec.TorroTec_Resources.Resources.DateOfLastSignal, "", "", "", "EXPORT", false, "L", 0, false);
                                    // For each statistic there is a first value, a highest or
                                    // lowest value and a final value. HyphenSpacer joins the
                                    // statistic's name to which value it is. All are shown and
                                    // exported, and the p-values share the decimals setting of the
                                    // details table.
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 15, "RI_First", 6, TorroTec.FieldTypes.Double_, TorroTec.TorroTec_Resources.Resources.RecurrenceInterval + TorroTec.TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.First, "", "", "", "EXPORT", false, "C", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 16, "RI_Highest", 6, TorroTec.FieldTypes.Double_, TorroTec.TorroTec_Resources.Resources.RecurrenceInterval + TorroTec.TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.Highest, "", "", "", "EXPORT", false, "C", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 17, "RI_Final", 6, TorroTec.FieldTypes.Double_, TorroTec.TorroTec_Resources.Resources.RecurrenceInterval + TorroTec.TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.Final, "", "", "", "EXPORT", false, "C", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 18, "p_First", 6, TorroTec.FieldTypes.Double_, TorroTec.TorroTec_Resources.Resources.PValue + TorroTec.TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.First, "", "", "", "EXPORT", false, "C", -1, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 19, "p_Lowest", 6, TorroTec.FieldTypes.Double_, TorroTec.TorroTec_Resources.Resources.PValue + TorroTec.TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.Lowest, "", "", "", "EXPORT", false, "C", -1, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 20, "p_Final", 6, TorroTec.FieldTypes.Double_, TorroTec.TorroTec_Resources.Resources.PValue + TorroTec.TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.Final, "", "", "", "EXPORT", false, "C", -1, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 21, "ObsFirst", 10, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberObserved + TorroTec.TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.First, "", "", "", "EXPORT", false, "C", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 22, "ObsMax", 10, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberObserved + TorroTec.TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.Maximum, "", "", "", "EXPORT", false, "C", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 23, "ObsFinal", 10, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberObserved + TorroTec.TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.Final, "", "", "", "EXPORT", false, "C", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 24, "ObsTotal", 10, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberObserved + TorroTec.TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.Total, "", "", "", "EXPORT", false, "C", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 25, "ExpFirst", 10, TorroTec.FieldTypes.Numeric, TorroTec.TorroTec_Resources.Resources.NumberExpected + TorroTec.TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.First, "", "", "", "EXPORT", false, "C", 2, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 26, "ExpMax", 10, TorroTec.FieldTypes.Numeric, TorroTec.TorroTec_Resources.Resources.NumberExpected + TorroTec.TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.Maximum, "", "", "", "EXPORT", false, "C", 2, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 27, "ExpFinal", 10, TorroTec.FieldTypes.Numeric, TorroTec.TorroTec_Resources.Resources.NumberExpected + TorroTec.TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.Final, "", "", "", "EXPORT", false, "C", 2, false);
                                    // Days to first signal, total days, signal count and location
                                    // count are centred integers, shown and exported.
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 28, "DaysFirst", 5, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.DaysToFirstSignal, "", "", "", "EXPORT", false, "C", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 29, "DaysTotal", 5, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.TotalDaysInCluster, "", "", "", "EXPORT", false, "C", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 30, "NumSignals", 5, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberOfSignals, "", "", "", "EXPORT", false, "C", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 31, "NumLocs", 5, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.NumberOfLocations, "", "", "", "EXPORT", false, "C", 0, false);
                                    // Unlike the details table, radius and coordinates are shown
                                    // and exported here, and the coordinates carry five decimals.
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 32, "Radius", 5, TorroTec.FieldTypes.Double_, TorroTec.TorroTec_Resources.Resources.Radius, "", "", "", "EXPORT", false, "C", 0, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 33, "CoordX", 5, TorroTec.FieldTypes.Double_, "X", "", "", "", "EXPORT", false, "C", 5, false);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 34, "CoordY", 5, TorroTec.FieldTypes.Double_, "Y", "", "", "", "EXPORT", false, "C", 5, false);
                                    break;
                                }

                            case ClusterAnalysisMethod.SpatialMultinomial:
                                break;

                            case ClusterAnalysisMethod.CusumMild:
                            case ClusterAnalysisMethod.CusumMedium:
                            case ClusterAnalysisMethod.CusumUltra:
                            case ClusterAnalysisMethod.MovingAverage:
                            case ClusterAnalysisMethod.ExponentialWeightedMovingAverage:
                                {
                                    // The control-chart summary has 9 columns, all optional and
                                    // hidable except the cluster dates, which are hidden and not
                                    // exported.
                                    NumFixedFields = 9;
                                    TheOutputFields = new TorroTec.DataField[NumFixedFields + 1];
                                    TheOutputFieldsOtherInfo = new DataFieldOtherInfo[NumFixedFields + 1];

                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 1, "CLUSTCODE", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ClusterCode, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 2, "CLUSTDESC", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ClusterDescription, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 3, "PER_TOTAL", 255, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.PeriodTotal, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 4, "MEAN", 200, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Mean, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 5, "STDDEV", 200, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.StandardDeviation, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 6, "EWMA", 200, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ExponentialWeightedMovingAverage, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 7, "NUMSTDDEV", 200, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.StandardDeviationsAboveTheMean, "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 8, "CUSUM", 200, TorroTec.FieldTypes.Text, "CUSUM", "", "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);
                                    AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 9, "CLUSTDATES", 200, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ClusterDates, "", "HIDDEN", "HIDDEN", "NO_EXPORT", false, "L", 0, false);
                                    break;
                                }

                            default:
                                throw new ArgumentException(TorroTec.TorroTec_Resources.Resources.UnknownClusterAnalysisMethod);
                        }

                        // Same tail as the details table. Example: 34 fixed columns give
                        // TotalFields 235 and summary columns from 35; 9 give 210 and summary
                        // columns from 10.
                        LastFixedField = NumFixedFields;
                        FirstSummaryColumn = LastFixedField + 1;
                        TotalFields = NumFixedFields + 200 + 1;
                        System.Array.Resize(ref TheOutputFields, TotalFields + 1);
                        System.Array.Resize(ref TheOutputFieldsOtherInfo, TotalFields + 1);
                        DefineSummaryColumns(Globals.Analysis.ClusterAlertsColumnVariable, TheStartDate, TheEndDate, TheTimeInterval, ref SummaryScreenStatus, ref SummaryPrintStatus, SummaryExportStatus, FirstSummaryColumn, ref TheOutputFields, ref TheOutputFieldsOtherInfo, TheLabDataFields, TheSummaryColumnHeadings);
                        break;
                    }

                case "DashboardMetaDataMacros":
                    {
                        // The dashboard macro table has four columns with empty statuses: table
                        // index, macro name, report name and organism name.
                        TotalFields = 4;
                        TheOutputFields = new TorroTec.DataField[TotalFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[TotalFields + 1];

                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 1, "TableIndex", 3, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.TableIndex, "", "", "", "", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 2, "MacroName", 200, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.MacroName, "", "", "", "", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 3, "ReportName", 200, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ReportName, "", "", "", "", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 4, "ORG_NAME", 50, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.Organism, "", "", "", "", false, "", 0, false);
                        break;
                    }

                case "DashboardMetaDataFieldNames":
                    {
                        // The dashboard field-name table has five columns with empty statuses,
                        // describing each table's columns by index, name, description and screen
                        // status.
                        TotalFields = 5;
                        TheOutputFields = new TorroTec.DataField[TotalFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[TotalFields + 1];

                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 1, "TableIndex", 3, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.TableIndex, "", "", "", "", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 2, "FieldIndex", 3, TorroTec.FieldTypes.Integer_, TorroTec.TorroTec_Resources.Resources.ColumnIndex, "", "", "", "", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 3, "FieldName", 10, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.FieldName, "", "", "", "", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 4, "FieldDesc", 50, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.FieldDescription, "", "", "", "", false, "", 0, false);
                        AddOutputField(ref TheOutputFields, ref TheOutputFieldsOtherInfo, 5, "ScreenDisp", 10, TorroTec.FieldTypes.Text, TorroTec.TorroTec_Resources.Resources.ScreenDisplayStatus, "", "", "", "", false, "", 0, false);
                        break;
                    }

                // Unknown names define no columns. The arrays, TotalFields and LastFixedField stay
                // as they were.
                default:
                    break;
            }

            // Adds a row key column at position 1 and shifts every defined column up by one: a
            // column at 4 moves to 5, and the old last index n becomes n + 1. LastFixedField grows
            // by one, so the key counts as a core column.
            if (includePrimaryKey)
            {
                LastFixedField += 1;
                // Insert the row index primary key as the first data column; index 0 stays unused
                var outputFields = new List<TorroTec.DataField>();
                // A default entry is added first to keep index 0 empty. Skip(1) then drops the old
                // empty slot 0 before the old columns are appended after the key.
                outputFields.Add(default(TorroTec.DataField));
                // The key column has only a name and the type text INTEGER. No length or heading
                // is set.
                outputFields.Add(new TorroTec.DataField { dbName = TorroTec.DatabaseHelper.RowIndexColumnName, dbType = "INTEGER" });
                outputFields.AddRange(TheOutputFields.Skip(1));
                TheOutputFields = outputFields.ToArray();

                var outputFieldsOtherInfo = new List<DataFieldOtherInfo>();
                outputFieldsOtherInfo.Add(default(DataFieldOtherInfo));
                // The key column is hidden on screen and in print, its export status is set to the
                // text HIDDEN, and it is never dropped for being empty.
                outputFieldsOtherInfo.Add(new DataFieldOtherInfo { ColumnExportStatus = "HIDDEN", ColumnPrintStatus = "HIDDEN", ColumnScreenStatus = "HIDDEN", ExcludeEmptyColumn = false });
                outputFieldsOtherInfo.AddRange(TheOutputFieldsOtherInfo.Skip(1));
                TheOutputFieldsOtherInfo = outputFieldsOtherInfo.ToArray();
            }

            // Example: a listing summary with no cluster columns plus the key gives 14 + 1 = 15. A
            // line listing gives 1 with the key and 0 without it.
            TheNumCoreFields = LastFixedField;
        }

        /// <summary>
        /// Forwards one column definition to MakeOutputFieldDefinition, with the index moved to the
        /// front. The scalar arguments are copies, so passing them by ref lets that routine change
        /// only these locals; only changes to the two arrays reach the caller. Status texts used in
        /// this module include HIDDEN, HIDABLE, FIXED, NOTFIXED, NOTFIXED_HIDABLE, EXPORT,
        /// EXPORTABLE and NO_EXPORT, and alignment is L, C, R or empty.
        /// </summary>
        private static void AddOutputField(ref TorroTec.DataField[] TheOutputFields, ref DataFieldOtherInfo[] TheOutputFieldsOtherInfo,
            int index, string dbName, int length, string fieldType, string displayName, string description2,
            string screenStatus, string printStatus, string exportStatus, bool optionalColumn, string alignment, int decimalPlaces, bool excludeEmptyColumn)
        {
            MakeOutputFieldDefinition(ref index, ref TheOutputFields, ref TheOutputFieldsOtherInfo, ref dbName, ref length, ref fieldType, ref displayName, ref description2,
                ref screenStatus, ref printStatus, ref exportStatus, ref optionalColumn, ref alignment, ref decimalPlaces, ref excludeEmptyColumn);
        }
    }
}
