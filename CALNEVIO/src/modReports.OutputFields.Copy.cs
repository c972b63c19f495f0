/*
 * Builds the output table layout for an analysis report. The study name is taken from the record
 * set name and chooses one layout, either fixed or sized from the data, and fills the one-based
 * field array and its parallel other-info array. Most layouts write fields through
 * MakeOutputFieldDefinition, while a few set names, lengths and types directly. Global analysis
 * settings, the lab drug lists and the histogram options decide how many columns exist, how wide
 * they are and how they are captioned. DefineLineListingFields,
 * DefineSummaryClusterDetectionFields and DefineSummaryColumns add the parts that depend on data,
 * and the shared study name and status fields are set before those helpers run. At the end a row
 * index column can be put first, and the caller gets back the arrays, the core field count and,
 * for some layouts, the count of susceptibility drugs.
 */
using System;
using System.Linq;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;
using static AMR_Engine.Constants;

using TorroTec;

namespace CALNEVIO
{
	internal static partial class modReports
	{

		#region Methods
		
        /// <summary>
        /// Defines Output Fields.
        /// </summary>
        /// <param name="RecordsetName">The recordset name.</param>
        /// <param name="TheLabDataFields">The lab data fields.</param>
        /// <param name="TheOutputFields">The output fields.</param>
        /// <param name="TheOutputFieldsOtherInfo">The output fields other info.</param>
        /// <param name="TheSummaryColumnHeadings">The summary column headings.</param>
        /// <param name="TheNumberOfSuscAntibiotics">The number of susc antibiotics.</param>
        /// <param name="TheProfileDrugsTotalCurrent">The profile drugs total current.</param>
        /// <param name="TheNumCoreFields">The cum number fields.</param>
        /// <param name="TheTimeInterval">The time interval.</param>
        /// <param name="TheStartDate">The start date.</param>
        /// <param name="TheEndDate">The end date.</param>
        /// <param name="includePrimaryKey">if set to <c>true</c> [include primary key].</param>
        /// <exception cref="System.ArgumentException">Unknown Analysis Method</exception>
        public static void DefineOutputDataFields(ref string RecordsetName,
            ref DataField[] TheLabDataFields, ref DataField[] TheOutputFields,
            ref DataFieldOtherInfo[] TheOutputFieldsOtherInfo,
            ref string[] TheSummaryColumnHeadings, ref int TheNumberOfSuscAntibiotics, ref int[] TheProfileDrugsTotalCurrent,
            ref int TheNumCoreFields,
            [Optional, DefaultParameterValue("")] ref string TheTimeInterval,
            [Optional] ref DateTime TheStartDate, [Optional] ref DateTime TheEndDate,
            bool includePrimaryKey = true)
        {
            // Scratch width for one column at a time. The listing, RIS, SUSC and ProfileSummary
            // layouts set it by clamping a lab field length into the range 3 to 255. The profile
            // listing sets it to 3 or 6 for each drug. It must therefore be assigned right before
            // each call that uses it, because the value left by an earlier column belongs to a
            // different field.
            int theColWidth = 0;
            // Running field count. It sizes both arrays. In the line-listing and profile-listing
            // layouts it is passed by ref, so the helper can change it before more columns are
            // appended. In the summary and cluster alert layouts it counts the reserved slots and
            // not the fields actually written, so it cannot be used to find the last written
            // field.
            int cumNumFields;
            // Position of the field being written. MakeOutputFieldDefinition takes it by ref, so
            // every call sets it first and nothing relies on the value a call leaves behind.
            // Because each position is assigned explicitly, a field can be moved by changing one
            // number without shifting the others.
            int aField;
            // GetNumProfileDrugs fills these two values by ref. In the ProfileSummary layout, when
            // row variable 1 is 0, they give the widths of the short and long profile columns.
            // Both start at 0, so any layout that never calls the helper keeps 0.
            int numProfileFields = 0;
            int maxLenString = 0;
            // These three statuses are passed to DefineSummaryColumns. Only ProfileSummary assigns
            // them, from the type of its column variable, so the listing summary and both cluster
            // alert layouts pass them in while they are still empty.
            string editStatus = string.Empty;
            string tempEditStatus = string.Empty;
            string addStatus = string.Empty;
            // Cell width shared by the zone and MIC histograms, the SUSC statistic blocks and the
            // ProfileSummary ranking columns. It has no initial value, so each of those layouts
            // must set it before its first use or the code does not compile.
            int statisticWidth;
            // These two flags are set only by the RIS drug scan. They decide whether the zone and
            // MIC histogram columns start hidden on screen. Both start false, so when no drug of a
            // test method exists, the histogram for that method is hidden.
            bool diskDataFieldFound = false;
            bool micDataFieldFound = false;
            // Screen status for the current histogram block. It is empty when a drug of the
            // matching method exists and HIDDEN otherwise. It is overwritten between the zone loop
            // and the MIC loop, so each block gets its own status.
            string hiddenStatus = string.Empty;
            string newMicUsualValue = string.Empty;
            // Drug count for the SUSC and RISDICT layouts. It is taken from the upper bound of a
            // drug array and is also returned to the caller through TheNumberOfSuscAntibiotics.
            int numSuscAntibiotics;
            // First position handed to DefineSummaryColumns. Every layout that sets it uses
            // coreFieldCount + 1, so summary columns always begin right after the core fields.
            int firstSummaryColumn;
            // Statuses for the three RIS description columns. RIS and MRIS give them values
            // opposite to those of the laboratory column.
            string descriptScreenStatus, descriptPrintStatus, descriptExportStatus;
            // Lab field indexes for the three row variables of the listing summary.
            // currentRowVariable holds the one whose field length is being clamped for the next
            // code column.
            int rowVariable1, rowVariable2, rowVariable3, currentRowVariable;
            // numFixedFields counts the positions filled before any cluster fields. In the cluster
            // alert layouts it is the full fixed field count.
            int numFixedFields = 0;
            // Returned by DefineSummaryClusterDetectionFields. It stays 0 when that helper is not
            // called, so the later positions then fall right after the fixed fields.
            int numClusterFields = 0;
            // Reported to the caller as TheNumCoreFields. Only the ListingSummary, ProfileSummary
            // and the two cluster alert layouts set it, and each sets it to the number of
            // positions before the summary columns. The primary key step adds one more.
            int coreFieldCount = 0;
            // Caption of the current zone histogram bar. It also forms the field name, as ZONE_
            // plus the caption.
            string newStatisticStringValue;
            // Set from the study type at the top, and ProfileSummary can turn it on again. When it
            // is true, DefineSummaryClusterDetectionFields adds columns, and the summary or
            // ranking columns after them move right by the number added.
            bool isOtherClusteringApproachAvailable;
            // Cluster detection method from the global options. It decides which cluster fields
            // the summary layouts add and which fixed layout the two cluster alert tables use. A
            // method that the cluster alert tables do not list makes them throw.
            ClusterAnalysisMethod analysisMethod;
            // Byte multiplier for the resistance class column. It is 2 on a two-byte system and 1
            // otherwise, so the column is 200 or 100 wide.
            int newNumByte;
            // Captions for the two profile columns in ProfileSummary, chosen by row variable 1.
            // Both start empty, and an unmatched row variable keeps them empty.
            string tableCaption = string.Empty, tempCaption = string.Empty;
            // Widths for the same two columns. Both stay 0 if row variable 1 is outside the range
            // 0 to 3.
            int profileColWidth = 0, profileLongColWidth = 0;
            // Drug record being turned into columns. The RIS scan, the SUSC blocks and the profile
            // listing read it from s_labDrugs by drug number.
            Drug currentDrugRecord;

            // Output array for the split of RecordsetName. It starts with one slot. The split gets
            // it by ref and may replace it, but if it still has only one slot afterwards, reading
            // index 1 below throws IndexOutOfRangeException.
            string[] recordsetNameArray = new string[1];
            // Count of parts filled by ParseDelimitedLine.
            int numParts = 0;
            // The record set name is split on underscores, and the study name is the part at index
            // 1. Every table layout below is chosen by that name, so a name whose part at index 1
            // is not one of the known names defines no fields.
            TorroTec.Misc.ParseDelimitedLine(RecordsetName, "_", true, ref numParts, ref recordsetNameArray, 0, true);
            // The study name is kept in a shared field because DefineLineListingFields receives it
            // and the status fields below are also shared.
            s_studyName = recordsetNameArray[1];

            // Cluster summary fields are added only when this flag ends up true. It is set from
            // the study type and its cluster-detection option, and the ProfileSummary layout
            // evaluates it again below.
            isOtherClusteringApproachAvailable = false;
            // Study types that this switch does not name leave the flag false, so their listing
            // summaries get no cluster columns. The only other place it can become true is inside
            // the ProfileSummary layout.
            switch (Globals.Analysis.Study)
            {
                // Resistance profile studies take the flag only from the profile summary
                // cluster-detection option.
                case AnalysisStudyTypes.ResistanceProfiles:

                    if (Globals.Analysis.ProfileSummaryClusterDetection)
                    {
                        isOtherClusteringApproachAvailable = true;
                    }
                    break;
                // Specimen profile studies and line-listing studies share the line-listing summary
                // option.
                case AnalysisStudyTypes.SpecimenProfiles:
                case AnalysisStudyTypes.LineListingAndSummary:

                    if (Globals.Analysis.LineListingSummaryClusterDetection)
                    {
                        isOtherClusteringApproachAvailable = true;
                    }
                    break;
                // Cluster alert studies turn the flag on for every table name.
                case AnalysisStudyTypes.ClusterAlerts:
                    isOtherClusteringApproachAvailable = true;
                    if (s_studyName != "IsolateListingClusters" && s_studyName != "ProfileListingClusters")
                    {
                        isOtherClusteringApproachAvailable = true;
                    }

                    break;
            }

            // The cluster method is read once here. It drives the ListingSummary cluster fields
            // and chooses which layout the two cluster alert tables use.
            analysisMethod = Globals.s_analysisClusterDetectionOptions.AnalysisMethod;

            // Null is mapped to an empty string so the comparisons and the switch below work on a
            // null study name. An unmatched name falls to the default branch and defines no
            // fields.
            string studyName = s_studyName ?? "";

            // Line-listing style tables copy the lab data field layout, so their output arrays are
            // sized from the lab fields and not from a fixed count.
            if (studyName == "STUDYDAT" || studyName == "IsolateListing" || studyName == "IsolateListingClusters" ||
                studyName == (modAnalysisRoutines.NosocomialListing.OutputRecordsetName ?? ""))
            {
                // Arrays here are one-based in the VB style: the upper bound is the last field
                // number and index 0 is unused. Every allocation below is therefore count + 1.
                cumNumFields = Information.UBound(TheLabDataFields, 1);
                // Both arrays get the same upper bound, so a field and its other info share an
                // index. For example, 60 lab fields give two arrays of 61 slots with slot 0 empty.
                TheOutputFields = new DataField[cumNumFields + 1];
                TheOutputFieldsOtherInfo = new DataFieldOtherInfo[cumNumFields + 1];
                // DefineLineListingFields fills the arrays from the lab fields. It receives
                // cumNumFields by ref, so the count can change inside the call. The study name is
                // passed along with it.
                DefineLineListingFields(s_studyName, ref TheLabDataFields, ref TheOutputFields,
                    ref TheOutputFieldsOtherInfo, ref cumNumFields);
            }
            else
            {
                // Each case below sizes both arrays itself. An unknown name reaches the default
                // branch and leaves the arrays as the caller passed them, so the result then
                // depends entirely on what the caller supplied.
                switch (studyName)
                {
                    case "ANALYSISOUTPUT":

                        // Five regression and scatterplot totals. No print or export status is
                        // set, so these columns get the default statuses.
                        cumNumFields = 5;
                        TheOutputFields = new DataField[cumNumFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[cumNumFields + 1];

                        // All five fields are numeric and 6 wide, with empty statuses and an empty
                        // alignment. Only their names and captions differ, and the last two
                        // arguments are 0 and false for each.
                        aField = 1;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "GRAPH_TOT", 6, FieldTypes.Numeric,
                            TorroTec.TorroTec_Resources.Resources.ScatterplotTotal, string.Empty,
                            string.Empty, string.Empty, string.Empty, false, string.Empty, 0, false);

                        aField = 2;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "REG_TOT", 6, FieldTypes.Numeric,
                            TorroTec.TorroTec_Resources.Resources.RegressionTotal, string.Empty,
                            string.Empty, string.Empty, string.Empty, false, string.Empty, 0, false);

                        aField = 3;
                        // Beta0, Beta1 and R are literal captions and not resource strings, so
                        // they do not change with the resource language the way the two total
                        // captions do.
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "REG_BETA0", 6, FieldTypes.Numeric, "Beta0", string.Empty,
                            string.Empty, string.Empty, string.Empty, false, string.Empty, 0, false);

                        aField = 4;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "REG_BETA1", 6, FieldTypes.Numeric, "Beta1", string.Empty,
                            string.Empty, string.Empty, string.Empty, false, string.Empty, 0, false);

                        aField = 5;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "REG_R", 6, FieldTypes.Numeric, "R", string.Empty,
                            string.Empty, string.Empty, string.Empty, false, string.Empty, 0, false);
                        break;

                    case "ListingSummary":

                        // Cluster alert studies take their three row variables from the cluster
                        // alert settings, and every other study uses the listing summary ones. The
                        // values are lab field indexes, used below both to size the code columns
                        // and to caption the description columns.
                        if (Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts)
                        {
                            rowVariable1 = Globals.Analysis.ClusterAlertsRowVariable1;
                            rowVariable2 = Globals.Analysis.ClusterAlertsRowVariable2;
                            rowVariable3 = Globals.Analysis.ClusterAlertsRowVariable3;
                        }
                        else
                        {
                            rowVariable1 = Globals.Analysis.ListingSummaryRowVariable1;
                            rowVariable2 = Globals.Analysis.ListingSummaryRowVariable2;
                            rowVariable3 = Globals.Analysis.ListingSummaryRowVariable3;
                        }

                        // There are 14 fixed columns, and 200 more slots are reserved for the
                        // summary columns that DefineSummaryColumns adds after them. The extra 1
                        // is a spare slot. With no cluster fields this gives 215 fields plus the
                        // unused slot 0.
                        numFixedFields = 14;
                        numClusterFields = 0;
                        cumNumFields = numFixedFields + 200 + 1;
                        TheOutputFields = new DataField[cumNumFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[cumNumFields + 1];

                        // Each code column is sized from the row variable that it shows, so
                        // currentRowVariable is switched before each clamp. Reading
                        // TheLabDataFields at that index needs the row variable to be within the
                        // array bounds.
                        currentRowVariable = rowVariable1;
                        // Code column width is the lab field length clamped to the range 3 to 255.
                        // For example, a length of 1 gives 3, 40 stays 40, and 300 gives 255. The
                        // clamp keeps narrow codes readable and keeps text columns within 255.
                        theColWidth = Math.Min(255, Math.Max(3, GetFieldLength(TheLabDataFields[currentRowVariable])));

                        aField = 1;
                        // The macro name, organism and isolate lists are hidden on screen and in
                        // print but always exported, so exported tables keep the context of the
                        // run.
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.AnalysisOutput.MacroName, 254, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.MacroName, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                        // Organisms and Isolates are 255 wide, the widest text columns in this
                        // layout, and have no alignment set. They follow the same
                        // hidden-but-exported rule as the macro name.
                        aField = 2;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "Organisms", 255, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Organisms, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                        aField = 3;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "Isolates", 255, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Isolates, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                        aField = 4;
                        // Only the first code column is fixed in print. The second and third row
                        // variables are hidable and flagged to be dropped when empty.
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "CODE1", theColWidth, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Code, string.Empty,
                            string.Empty, "FIXED", "EXPORT", false, "L", 0, true);

                        // The caption is the lab field's own description, so the heading follows
                        // whatever variable was chosen as row variable 1 and not a fixed resource
                        // text.
                        aField = 5;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "DESCRIPT1", 50, FieldTypes.Text,
                            TheLabDataFields[rowVariable1].Description, string.Empty,
                            "FIXED", "FIXED", "EXPORT", false, "L", 0, true);

                        // The second code column is sized from row variable 2. A field 1 long
                        // still gets a width of 3, so the code heading stays readable.
                        currentRowVariable = rowVariable2;
                        theColWidth = Math.Min(255, Math.Max(3, GetFieldLength(TheLabDataFields[currentRowVariable])));

                        aField = 6;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "CODE2", theColWidth, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Code, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);

                        aField = 7;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "DESCRIPT2", 50, FieldTypes.Text,
                            TheLabDataFields[rowVariable2].Description, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);

                        // Row variable 3 sizes the third code column in the same way. The matching
                        // description at position 9 uses that field's description as its caption.
                        currentRowVariable = rowVariable3;
                        theColWidth = Math.Min(255, Math.Max(3, GetFieldLength(TheLabDataFields[currentRowVariable])));

                        aField = 8;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "CODE3", theColWidth, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Code, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);

                        aField = 9;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "DESCRIPT3", 50, FieldTypes.Text,
                            TheLabDataFields[rowVariable3].Description, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);

                        // The count columns NUMISOLATE and NUMPATIENT are fixed in print, while
                        // their percentage columns beside them are not.
                        aField = 10;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "NUMISOLATE", 6, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.NumberOfIsolates, string.Empty,
                            string.Empty, "FIXED", "EXPORT", false, "R", 0, true);

                        // Percentage columns are Double, 5 wide, with 1 decimal. Count columns are
                        // integers with 0 decimals. That pairing holds for both the isolate and
                        // the patient columns.
                        aField = 11;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "PCTISOLATE", 5, FieldTypes.Double_, "(%)", string.Empty,
                            string.Empty, "NOTFIXED", "EXPORT", false, "R", 1, true);

                        aField = 12;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "NUMPATIENT", 6, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.NumberOfPatients, string.Empty,
                            string.Empty, "FIXED", "EXPORT", false, "R", 0, true);

                        // The patient percentage and the isolates-per-patient column are hidden on
                        // screen and in print but are still exported, so exported tables carry
                        // values that the printed table does not.
                        aField = 13;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "PCTPATIENT", 5, FieldTypes.Double_, "(%)", string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, "R", 1, true);

                        aField = 14;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.AnalysisOutput.IsolatesPerPatient, 5, FieldTypes.Double_,
                            TorroTec.TorroTec_Resources.Resources.IsolatesPerPatient, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, "R", 1, true);

                        // Cluster detection columns are placed straight after the 14 fixed fields.
                        // numClusterFields returns how many were added, which moves the first
                        // summary column to the right.
                        if (isOtherClusteringApproachAvailable)
                        {
                            // The method was read once before the table switch, so the cluster
                            // fields here use the same method as the cluster alert tables.
                            // numClusterFields comes back by ref and stays 0 until this call sets
                            // it, so with the flag false the summary columns start at 15.
                            DefineSummaryClusterDetectionFields(analysisMethod, ref numClusterFields, ref TheOutputFields,
                                cumNumFields, ref TheOutputFieldsOtherInfo, numFixedFields);
                        }

                        // The core field count covers the fixed and cluster columns. Summary
                        // columns start at the next position. For example, 14 fixed fields and 4
                        // cluster fields put the first summary column at 19.
                        coreFieldCount = numFixedFields + numClusterFields;
                        firstSummaryColumn = coreFieldCount + 1;

                        // DefineSummaryColumns gets the listing summary column variable, the date
                        // range and time interval passed to this method, the first free position
                        // and the heading array. editStatus and tempEditStatus go by ref and are
                        // still empty in this layout, and addStatus is empty too.
                        DefineSummaryColumns(Globals.Analysis.ListingSummaryColumnVariable, TheStartDate, TheEndDate, TheTimeInterval,
                            ref editStatus, ref tempEditStatus, addStatus, firstSummaryColumn, ref TheOutputFields,
                            ref TheOutputFieldsOtherInfo, TheLabDataFields, TheSummaryColumnHeadings);
                        break;

                    case "RIS":
                    case "MRIS":
                    {
                        // Fields 1 to 51 have fixed positions. The zone histogram bars come next
                        // and the MIC bars after them. For example, 10 zone bars and 12 MIC bars
                        // give 73 fields.
                        int firstHistogramField = 51;
                        // NumBarsHistogram[0] gives the number of zone bars and [1] the number of
                        // MIC bars. Both are read from the global analysis options, and the loops
                        // below use the same two values, so the array size and the bar positions
                        // stay in step.
                        cumNumFields = firstHistogramField + Globals.s_analysisOptions.NumBarsHistogram[0] +
                                       Globals.s_analysisOptions.NumBarsHistogram[1];
                        TheOutputFields = new DataField[cumNumFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[cumNumFields + 1];

                        // Minimum width for the DRUG_CODE and DRUG_CODE1 columns. It is kept when
                        // every display code is shorter.
                        int drugCodeWidth = 10;
                        // Drug slot 0 is unused, so it is skipped. The code column is at least 10
                        // wide, or wider to fit the longest complete display code. With no drugs
                        // it stays at 10.
                        if (Globals.s_labDrugs.Skip(1).Any())
                        {
                            // Max is taken over the display code lengths of every drug from slot 1
                            // on. For example, codes of 8 and 14 characters give 14, and codes
                            // that are all shorter than 10 leave 10. The Any check comes first
                            // because Max throws on an empty sequence.
                            drugCodeWidth = Math.Max(10, Globals.s_labDrugs.Skip(1).Max(d => d.DrugCodeCompleteDisplay.Length));
                        }

                        aField = 1;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.AnalysisOutput.MacroName, 254, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.MacroName, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                        aField = 2;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "Organisms", 255, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Organisms, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                        aField = 3;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "Isolates", 255, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Isolates, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                        // DRUG_CODE is fixed in print and always exported. Its width follows the
                        // longest display code found above, so no drug code is cut off.
                        aField = 4;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "DRUG_CODE", drugCodeWidth, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Code, string.Empty,
                            string.Empty, "FIXED", "EXPORT", false, string.Empty, 0, true);

                        // RIS and MRIS show opposite columns. RIS hides and does not export the
                        // laboratory column but shows the row descriptions. MRIS shows the
                        // laboratory and hides the descriptions instead.
                        if (s_studyName == "RIS")
                        {
                            // These shared status fields are used by the laboratory column at
                            // position 14 below.
                            s_screenStatus = "HIDDEN";
                            s_printStatus = "HIDDEN";
                            s_exportStatus = "NO_EXPORT";
                            descriptScreenStatus = string.Empty;
                            descriptPrintStatus = "FIXED";
                            descriptExportStatus = "EXPORT";
                        }
                        else
                        {
                            // MRIS leaves the laboratory statuses empty, so that column gets the
                            // default screen, print and export handling, in the same way as the
                            // analysis output columns that set no status.
                            s_screenStatus = string.Empty;
                            s_printStatus = string.Empty;
                            s_exportStatus = string.Empty;
                            descriptScreenStatus = "HIDDEN";
                            descriptPrintStatus = "HIDDEN";
                            descriptExportStatus = "NO_EXPORT";
                        }

                        // The antibiotic name is fixed on screen but not in print, the reverse of
                        // DRUG_CODE.
                        aField = 5;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "DRUG_NAME", 30, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.AntibioticName, string.Empty,
                            "FIXED", "NOTFIXED", "EXPORT", false, "L", 0, true);

                        // Class, subclass, WHO_AWaRe and the sort order are hidden on screen and
                        // in print but exported, so an export can be sorted or grouped by them
                        // even though the screen does not show them.
                        aField = 6;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "CLASS", 25, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.AntibioticClass, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, "L", 0, true);

                        aField = 7;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "SUBCLASS", 35, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.AntibioticSubclass, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, "L", 0, true);

                        aField = 8;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.RIS.WHO_AWaRe, 35, FieldTypes.Text,
                            TorroTec.Properties.Resources.NonTranslatedResources.WHO_AWaRe, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, "L", 0, true);

                        aField = 9;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "SORT_ORDER", 4, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Sequence, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, "L", 0, true);

                        // The two drug number columns are hidden and not exported, so they appear
                        // neither on screen, nor in print, nor in export.
                        aField = 10;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "DRUG_NUM", 3, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.AntibioticNumber, string.Empty,
                            "HIDDEN", "HIDDEN", "NO_EXPORT", false, "R", 0, true);

                        aField = 11;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "DRUG_NUM1", 3, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.AntibioticNumber, string.Empty,
                            "HIDDEN", "HIDDEN", "NO_EXPORT", false, "R", 0, true);

                        // DRUG_CODE1 reuses the drug code width, but it is hidden on screen and in
                        // print while still being exported.
                        aField = 12;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "DRUG_CODE1", drugCodeWidth, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Code, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, true);

                        // METHODS is hidable on screen and in print. It is marked EXPORTABLE
                        // rather than EXPORT, and so are the other optional columns at positions
                        // 22 to 24.
                        aField = 13;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "METHODS", 20, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Methods, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, string.Empty, 0, true);

                        // This call reads the shared statuses set just above for RIS or MRIS, so
                        // those assignments must stay before it. Moving this field ahead of them
                        // would give it the statuses left by an earlier run.
                        aField = 14;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.Hidden.Laboratory, 10, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Laboratory, string.Empty,
                            s_screenStatus, s_printStatus, s_exportStatus, false, "L", 0, true);

                        // FILENAME is fixed in print and always exported, for both RIS and MRIS.
                        aField = 15;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "FILENAME", 30, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.FileName, string.Empty,
                            string.Empty, "FIXED", "EXPORT", false, "L", 0, true);

                        // Each row variable's code width is clamped to the range 3 to 255, the
                        // same as in the listing summary.
                        theColWidth = Math.Min(255, Math.Max(3, GetFieldLength(TheLabDataFields[Globals.Analysis.RisRowVariable1])));
                        // Each code and description pair shows one RIS row variable. The codes are
                        // hidable in both RIS and MRIS, while the descriptions take the statuses
                        // chosen above, so MRIS hides and does not export all three descriptions.
                        aField = 16;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "CODE1", theColWidth, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Code, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);

                        aField = 17;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "DESCRIPT1", 50, FieldTypes.Text,
                            TheLabDataFields[Globals.Analysis.RisRowVariable1].Description, string.Empty,
                            descriptScreenStatus, descriptPrintStatus, descriptExportStatus, true, "L", 0, true);

                        // Row variable 2 is clamped the same way before CODE2, and row variable 3
                        // before CODE3. A field 300 long therefore still gives 255.
                        theColWidth = Math.Min(255, Math.Max(3, GetFieldLength(TheLabDataFields[Globals.Analysis.RisRowVariable2])));
                        aField = 18;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "CODE2", theColWidth, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Code, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);

                        aField = 19;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "DESCRIPT2", 50, FieldTypes.Text,
                            TheLabDataFields[Globals.Analysis.RisRowVariable2].Description, string.Empty,
                            descriptScreenStatus, descriptPrintStatus, descriptExportStatus, true, "L", 0, true);

                        theColWidth = Math.Min(255, Math.Max(3, GetFieldLength(TheLabDataFields[Globals.Analysis.RisRowVariable3])));
                        aField = 20;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "CODE3", theColWidth, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Code, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);

                        aField = 21;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "DESCRIPT3", 50, FieldTypes.Text,
                            TheLabDataFields[Globals.Analysis.RisRowVariable3].Description, string.Empty,
                            descriptScreenStatus, descriptPrintStatus, descriptExportStatus, true, "L", 0, true);

                        // Breakpoint type, host and site of infection are hidable columns marked
                        // EXPORTABLE. The first two are 255 wide and site of infection is 30.
                        aField = 22;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "BP_TYPE", 255, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.BreakpointType, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "L", 0, true);

                        aField = 23;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "HOST", 255, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Host, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "L", 0, true);

                        aField = 24;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "SITE_INF", 30, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.SiteOfInfection, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "L", 0, true);

                        // BREAKPOINT, ECOFF and DILUTIONS are text columns that are not fixed in
                        // print. ECOFF and DILUTIONS pass true in the argument after the export
                        // status, while BREAKPOINT passes false.
                        aField = 25;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "BREAKPOINT", 15, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Breakpoints, string.Empty,
                            string.Empty, "NOTFIXED", "EXPORT", false, "C", 0, true);

                        aField = 26;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "ECOFF", 15, FieldTypes.Text, "ECOFF", string.Empty,
                            string.Empty, "NOTFIXED", "EXPORT", true, "C", 0, true);

                        aField = 27;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "DILUTIONS", 20, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.DilutionsTested, string.Empty,
                            string.Empty, "NOTFIXED", "EXPORT", true, "C", 0, true);

                        // The tested count at position 28 is an integer column in both the
                        // percentage and the count layouts below, so its position and type never
                        // change.
                        aField = 28;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.RIS.NumberTested, 6, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.Number, string.Empty,
                            string.Empty, "NOTFIXED", "EXPORT", false, "R", 0, true);

                        // Percentages and counts take the same positions 29 to 44, so positions
                        // after 44 do not depend on this option. Percent columns are numeric with
                        // one decimal, and count columns are integers.
                        if (!Globals.s_analysisOptions.RISCounts)
                        {
                            // Percentage branch: names start with PERC_, captions start with %,
                            // and every column is 5 wide with 1 decimal.
                            aField = 29;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "PERC_RES", 5, FieldTypes.Numeric,
                                "%" + TorroTec.TorroTec_Resources.Resources.R, string.Empty,
                                string.Empty, "NOTFIXED", "EXPORT", false, "R", 1, true);

                            aField = 30;
                            // Each interpretation has a second column, captioned with a trailing
                            // "?", next to the plain one. Both branches keep that pairing at the
                            // same positions.
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "PERC_RESX", 5, FieldTypes.Numeric,
                                "%" + TorroTec.TorroTec_Resources.Resources.R + "?", string.Empty,
                                "HIDABLE", "NOTFIXED", "EXPORT", true, "R", 1, true);

                            aField = 31;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "PERC_INT", 5, FieldTypes.Numeric,
                                "%" + TorroTec.TorroTec_Resources.Resources.I, string.Empty,
                                string.Empty, "NOTFIXED", "EXPORT", false, "R", 1, true);

                            aField = 32;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "PERC_INTX", 5, FieldTypes.Numeric,
                                "%" + TorroTec.TorroTec_Resources.Resources.I + "?", string.Empty,
                                string.Empty, "HIDABLE", "EXPORT", true, "R", 1, true);

                            // The NS pair is hidable in print as well as on screen and is only
                            // EXPORTABLE, while most other interpretation columns here use EXPORT.
                            aField = 33;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "PERC_NS", 5, FieldTypes.Numeric,
                                "%" + TorroTec.TorroTec_Resources.Resources.NS, string.Empty,
                                "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 1, true);

                            aField = 34;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "PERC_NSX", 5, FieldTypes.Numeric,
                                "%" + TorroTec.TorroTec_Resources.Resources.NS + "?", string.Empty,
                                "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 1, true);

                            // The SDD captions come from an interpretation code constant and not
                            // from a resource string, and the count branch does the same.
                            aField = 35;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "PERC_SDD", 5, FieldTypes.Numeric,
                                "%" + InterpretationCodes.SusceptibleDoseDependent, string.Empty,
                                string.Empty, "HIDABLE", "EXPORT", true, "R", 1, true);

                            aField = 36;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "PERC_SDDX", 5, FieldTypes.Numeric,
                                "%" + InterpretationCodes.SusceptibleDoseDependent + "?", string.Empty,
                                string.Empty, "HIDABLE", "EXPORT", true, "R", 1, true);

                            aField = 37;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "PERC_SUSC", 5, FieldTypes.Numeric,
                                "%" + TorroTec.TorroTec_Resources.Resources.S, string.Empty,
                                string.Empty, "NOTFIXED", "EXPORT", false, "R", 1, true);

                            aField = 38;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "PERC_SUSCX", 5, FieldTypes.Numeric,
                                "%" + TorroTec.TorroTec_Resources.Resources.S + "?", string.Empty,
                                "HIDABLE", "NOTFIXED", "EXPORT", true, "R", 1, true);

                            // PERC_UNK has no partner column, and its caption is just %?. That
                            // keeps the pairs before and after it at the same positions in both
                            // branches.
                            aField = 39;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "PERC_UNK", 5, FieldTypes.Numeric, "%?", string.Empty,
                                "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 1, true);

                            aField = 40;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "PERC_WT", 5, FieldTypes.Numeric,
                                "%" + TorroTec.TorroTec_Resources.Resources.WT, string.Empty,
                                string.Empty, "HIDABLE", "EXPORT", true, "R", 1, true);

                            aField = 41;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "PERC_WTX", 5, FieldTypes.Numeric,
                                "%" + TorroTec.TorroTec_Resources.Resources.WT + "?", string.Empty,
                                string.Empty, "HIDABLE", "EXPORT", true, "R", 1, true);

                            aField = 42;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "PERC_NWT", 5, FieldTypes.Numeric,
                                "%" + TorroTec.TorroTec_Resources.Resources.NWT, string.Empty,
                                string.Empty, "HIDABLE", "EXPORT", true, "R", 1, true);

                            aField = 43;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "PERC_NWTX", 5, FieldTypes.Numeric,
                                "%" + TorroTec.TorroTec_Resources.Resources.NWT + "?", string.Empty,
                                string.Empty, "HIDABLE", "EXPORT", true, "R", 1, true);

                            // PERC_NT closes the block at position 44 and is hidable on screen and
                            // in print.
                            aField = 44;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "PERC_NT", 5, FieldTypes.Numeric,
                                "%" + TorroTec.TorroTec_Resources.Resources.NotTested, string.Empty,
                                "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "R", 1, true);
                        }
                        else
                        {
                            // Count branch: names start with NUM_, captions drop the % prefix,
                            // every column is 6 wide with 0 decimals, and the positions match the
                            // percentage branch one for one.
                            aField = 29;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "NUM_RES", 6, FieldTypes.Integer_,
                                TorroTec.TorroTec_Resources.Resources.R, string.Empty,
                                string.Empty, "NOTFIXED", "EXPORT", false, "R", 0, true);

                            aField = 30;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "NUM_RESX", 6, FieldTypes.Integer_,
                                TorroTec.TorroTec_Resources.Resources.R + "?", string.Empty,
                                string.Empty, "HIDABLE", "EXPORT", true, "R", 0, true);

                            aField = 31;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "NUM_INT", 6, FieldTypes.Integer_,
                                TorroTec.TorroTec_Resources.Resources.I, string.Empty,
                                string.Empty, "NOTFIXED", "EXPORT", false, "R", 0, true);

                            aField = 32;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "NUM_INTX", 6, FieldTypes.Integer_,
                                TorroTec.TorroTec_Resources.Resources.I + "?", string.Empty,
                                string.Empty, "HIDABLE", "EXPORT", true, "R", 0, true);

                            // The NS captions here are literal text, while the percentage branch
                            // builds them from a resource string.
                            aField = 33;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "NUM_NS", 6, FieldTypes.Integer_, "NS", string.Empty,
                                "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);

                            aField = 34;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "NUM_NSX", 6, FieldTypes.Integer_, "NS?", string.Empty,
                                "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);

                            aField = 35;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "NUM_SDD", 6, FieldTypes.Integer_,
                                InterpretationCodes.SusceptibleDoseDependent, string.Empty,
                                string.Empty, "HIDABLE", "EXPORT", true, "R", 0, true);

                            aField = 36;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "NUM_SDDX", 6, FieldTypes.Integer_,
                                InterpretationCodes.SusceptibleDoseDependent + "?", string.Empty,
                                string.Empty, "HIDABLE", "EXPORT", true, "R", 0, true);

                            aField = 37;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "NUM_SUSC", 6, FieldTypes.Integer_,
                                TorroTec.TorroTec_Resources.Resources.S, string.Empty,
                                string.Empty, "NOTFIXED", "EXPORT", false, "R", 0, true);

                            aField = 38;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "NUM_SUSCX", 6, FieldTypes.Integer_,
                                TorroTec.TorroTec_Resources.Resources.S + "?", string.Empty,
                                string.Empty, "HIDABLE", "EXPORT", true, "R", 0, true);

                            // NUM_UNK has the caption ? and, like PERC_UNK, has no partner column.
                            aField = 39;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "NUM_UNK", 6, FieldTypes.Integer_, "?", string.Empty,
                                "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);

                            aField = 40;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "NUM_WT", 6, FieldTypes.Integer_,
                                TorroTec.TorroTec_Resources.Resources.WT, string.Empty,
                                string.Empty, "HIDABLE", "EXPORT", true, "R", 0, true);

                            aField = 41;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "NUM_WTX", 6, FieldTypes.Integer_,
                                TorroTec.TorroTec_Resources.Resources.WT + "?", string.Empty,
                                string.Empty, "HIDABLE", "EXPORT", true, "R", 0, true);

                            aField = 42;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "NUM_NWT", 6, FieldTypes.Integer_,
                                TorroTec.TorroTec_Resources.Resources.NWT, string.Empty,
                                string.Empty, "HIDABLE", "EXPORT", true, "R", 0, true);

                            aField = 43;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "NUM_NWTX", 6, FieldTypes.Integer_,
                                TorroTec.TorroTec_Resources.Resources.NWT + "?", string.Empty,
                                string.Empty, "HIDABLE", "EXPORT", true, "R", 0, true);

                            aField = 44;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "NUM_NT", 6, FieldTypes.Integer_,
                                TorroTec.TorroTec_Resources.Resources.NotTested, string.Empty,
                                "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "R", 0, true);
                        }

                        // Positions 45 to 51 are shared by both branches. Position 51 is the last
                        // fixed field, and the histograms are numbered from there.
                        aField = 45;
                        // The two confidence interval captions join a percentage resource and the
                        // interval resource with a single space between them.
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "RES_CI", 9, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.PercentR + " " + TorroTec.TorroTec_Resources.Resources.NinetyFivePercentConfidenceInterval,
                            string.Empty, "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);

                        aField = 46;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "SUSC_CI", 9, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.PercentS + " " + TorroTec.TorroTec_Resources.Resources.NinetyFivePercentConfidenceInterval,
                            string.Empty, "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);

                        // MIC50 and MIC90 are 6-wide text columns with literal captions.
                        aField = 47;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "MIC50", 6, FieldTypes.Text, "MIC50", string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);

                        aField = 48;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "MIC90", 6, FieldTypes.Text, "MIC90", string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);

                        // GEOM_MEAN is the only RIS field with 5 decimals. Every other field in
                        // this layout uses 0 or 1.
                        aField = 49;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "GEOM_MEAN", 8, FieldTypes.Numeric,
                            TorroTec.TorroTec_Resources.Resources.GeomMean, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 5, true);

                        aField = 50;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "MIC_RANGE", 15, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.MICRange, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);

                        // NUM_QUANT is at position 51, which equals firstHistogramField, so zone
                        // bar 1 comes right after it.
                        aField = 51;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "NUM_QUANT", 6, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.Number, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);

                        // This scans the lab drugs only to learn whether any disk or MIC/Etest
                        // drug exists, and it stops as soon as both are found. An empty drug list
                        // leaves both flags false.
                        for (int currentDrugNum = 1, loopTo3 = Information.UBound(Globals.s_labDrugs, 1); currentDrugNum <= loopTo3; currentDrugNum++)
                        {
                            // Slot 0 is skipped because the loop starts at 1 and runs to the upper
                            // bound of s_labDrugs.
                            currentDrugRecord = Globals.s_labDrugs[currentDrugNum];

                            if (currentDrugRecord.TestMethod == Drug.TestCodes.Disk)
                            {
                                diskDataFieldFound = true;
                            }

                            // MIC and Etest drugs both count toward the MIC histogram.
                            if (currentDrugRecord.TestMethod == Drug.TestCodes.Mic || currentDrugRecord.TestMethod == Drug.TestCodes.Etest)
                            {
                                micDataFieldFound = true;
                            }

                            // Once both flags are true, no later drug can change them.
                            if (diskDataFieldFound & micDataFieldFound)
                            {
                                break;
                            }
                        }

                        // Zone histogram columns are hidden on screen when no disk drug exists,
                        // but they are still defined so the field numbers stay stable.
                        if (diskDataFieldFound)
                        {
                            hiddenStatus = string.Empty;
                        }
                        else
                        {
                            // HIDDEN affects only the screen status. Print stays NOTFIXED_HIDABLE
                            // and export stays EXPORTABLE, so hidden bars can still be printed or
                            // exported when shown.
                            hiddenStatus = "HIDDEN";
                        }

                        // Histogram cells are 3 wide for percentages and 6 wide for counts.
                        if (!Globals.s_analysisOptions.RISCounts)
                        {
                            statisticWidth = 3;
                        }
                        else
                        {
                            statisticWidth = 6;
                        }

                        // Zone bar captions start at 6, and the last bar is an open ">" bar. For
                        // example, 5 bars give 6, 7, 8, 9 and ">9", because the last caption is
                        // ">" plus (5 + 4).
                        for (int q = 1; q <= Globals.s_analysisOptions.NumBarsHistogram[0]; q++)
                        {
                            // Every bar except the last gets 5 plus its number. With a single bar,
                            // that bar is the last one and is captioned >5. With 3 bars the
                            // captions are 6, 7 and >7.
                            if (q != Globals.s_analysisOptions.NumBarsHistogram[0])
                            {
                                newStatisticStringValue = (5 + q).ToString();
                            }
                            else
                            {
                                newStatisticStringValue = ">" + (Globals.s_analysisOptions.NumBarsHistogram[0] + 4).ToString();
                            }

                            // Zone bar q goes to position 51 + q, so bar 1 is field 52.
                            aField = firstHistogramField + q;
                            // The field name is ZONE_ plus the caption, so the last bar's name
                            // contains the > sign. With 5 bars it is ZONE_>9. Unlike the MIC
                            // names, it is not passed through ValidateDBaseFieldName.
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "ZONE_" + newStatisticStringValue, statisticWidth, FieldTypes.Double_, newStatisticStringValue,
                                string.Empty, hiddenStatus, "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 1, false);
                        }

                        // The MIC block uses the same hiding rule, driven by the MIC flag.
                        if (micDataFieldFound)
                        {
                            hiddenStatus = string.Empty;
                        }
                        else
                        {
                            hiddenStatus = "HIDDEN";
                        }

                        // s_micUsualValues is read from index 1 up to the MIC bar count, so it
                        // needs at least that many entries after slot 0.
                        for (int q = 1; q <= Globals.s_analysisOptions.NumBarsHistogram[1]; q++)
                        {
                            // In the caption, L becomes "<=" and G becomes ">". The field name
                            // uses the raw trimmed value passed through ValidateDBaseFieldName, so
                            // the caption and the name can differ.
                            newMicUsualValue = Globals.s_micUsualValues[q].Replace("L", "<=").Replace("G", ">").Trim();

                            // MIC bars follow the last zone bar. For example, with 10 zone bars,
                            // MIC bar 1 is field 62.
                            aField = firstHistogramField + Globals.s_analysisOptions.NumBarsHistogram[0] + q;
                            // The field name is built from MIC_ plus the trimmed raw value, before
                            // the L and G replacement, and then passed through
                            // ValidateDBaseFieldName. The caption uses the replaced value.
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                modDatabaseTools.ValidateDBaseFieldName("MIC_" + Globals.s_micUsualValues[q].Trim()),
                                statisticWidth, FieldTypes.Double_, newMicUsualValue, string.Empty, hiddenStatus,
                                "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 1, true);
                        }
                        break;
                    }

                    case "SUSC":
                    case "MSUSC":
                    {
                        // Organism name statuses, set opposite to the laboratory and file name
                        // statuses below.
                        string orgNameScreenStatus;
                        string orgNamePrintStatus;
                        // Positions 1 to 11 are fixed, so the first statistic column is at
                        // position 12.
                        int numSuscFixedFields = 11;

                        // The number of drugs comes from the current analysis drug list, and it is
                        // also returned through TheNumberOfSuscAntibiotics.
                        numSuscAntibiotics = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1);
                        // The count goes back to the caller through the ref parameter.
                        TheNumberOfSuscAntibiotics = numSuscAntibiotics;
                        // The layout is 11 fixed fields, then one block of drug columns for each
                        // summary type, then one count block. For example, 20 drugs and 2 summary
                        // types give 11 + 40 + 20 = 71 fields.
                        cumNumFields = numSuscFixedFields + numSuscAntibiotics +
                                       numSuscAntibiotics * Globals.Analysis.RisSummaryColumnVariables.Count;
                        // For example, 20 drugs and 2 summary types give arrays of 72 slots with
                        // slot 0 empty.
                        TheOutputFields = new DataField[cumNumFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[cumNumFields + 1];

                        // SUSC shows the organism name and hides the laboratory and file name on
                        // screen. MSUSC does the reverse and fixes the laboratory and file name in
                        // print.
                        if (s_studyName == "SUSC")
                        {
                            // SUSC hides the laboratory and file name on screen and in print. Both
                            // are still exported, because their export status is always EXPORT.
                            s_screenStatus = "HIDDEN";
                            s_printStatus = "HIDDEN";
                            orgNameScreenStatus = string.Empty;
                            orgNamePrintStatus = "NOTFIXED";
                        }
                        else
                        {
                            s_screenStatus = string.Empty;
                            s_printStatus = "FIXED";
                            orgNameScreenStatus = "HIDDEN";
                            orgNamePrintStatus = "HIDDEN";
                        }

                        aField = 1;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.AnalysisOutput.MacroName, 254, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.MacroName, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                        // The country column is 3 wide, hidden and not exported.
                        aField = 2;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.Hidden.Country_A, 3, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Country, string.Empty,
                            "HIDDEN", "HIDDEN", "NO_EXPORT", false, "L", 0, true);

                        aField = 3;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.Hidden.Laboratory, 10, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Lab, string.Empty,
                            s_screenStatus, s_printStatus, "EXPORT", false, "L", 0, true);

                        aField = 4;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "FILENAME", 30, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.FileName, string.Empty,
                            s_screenStatus, s_printStatus, "EXPORT", false, "L", 0, true);

                        // The organism code is fixed on screen and in print and is 3 wide.
                        aField = 5;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.Microbiology.Organism, 3, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Org, string.Empty,
                            "FIXED", "FIXED", "EXPORT", false, "L", 0, true);

                        aField = 6;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "ORG_NAME", 50, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Organism, string.Empty,
                            orgNameScreenStatus, orgNamePrintStatus, "EXPORT", false, "L", 0, true);

                        // SUSC rows size and caption their two code columns from row variables 2
                        // and 3.
                        currentRowVariable = Globals.Analysis.RisSummaryRowVariable2;
                        theColWidth = Math.Min(255, Math.Max(3, GetFieldLength(TheLabDataFields[currentRowVariable])));

                        aField = 7;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "CODE1", theColWidth, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Code, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);

                        aField = 8;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "DESCRIPT1", 50, FieldTypes.Text,
                            TheLabDataFields[Globals.Analysis.RisSummaryRowVariable2].Description, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);

                        currentRowVariable = Globals.Analysis.RisSummaryRowVariable3;
                        theColWidth = Math.Min(255, Math.Max(3, GetFieldLength(TheLabDataFields[currentRowVariable])));

                        aField = 9;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "CODE2", theColWidth, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Code, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);

                        aField = 10;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "DESCRIPT2", 50, FieldTypes.Text,
                            TheLabDataFields[Globals.Analysis.RisSummaryRowVariable3].Description, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);

                        // Position 11 holds the isolate count when the one-per-patient option is
                        // at its default value, and the patient count otherwise.
                        aField = 11;
                        // default is the value of the option's type with all bits zero. For an
                        // enum that is the member with value 0, and any other value gives the
                        // patient column.
                        if (Globals.s_analysisOptions.OnePerPatientOption == default)
                        {
                            // Both choices use width 6 and the same statuses, so only the name and
                            // the caption differ.
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                CommonFields.RIS.NumberTested, 6, FieldTypes.Integer_,
                                TorroTec.TorroTec_Resources.Resources.NumberOfIsolates, string.Empty,
                                string.Empty, "NOTFIXED_HIDABLE", "EXPORTABLE", false, "R", 0, true);
                        }
                        else
                        {
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "NUM_PATIEN", 6, FieldTypes.Integer_,
                                TorroTec.TorroTec_Resources.Resources.NumberOfPatients, string.Empty,
                                string.Empty, "NOTFIXED_HIDABLE", "EXPORTABLE", false, "R", 0, true);
                        }

                        // Each selected summary type gets one caption code and one column-name
                        // prefix. A type not listed in the switch keeps empty strings and would
                        // produce unprefixed names.
                        for (int summaryIndex = 0; summaryIndex <= Globals.Analysis.RisSummaryColumnVariables.Count - 1; summaryIndex++)
                        {
                            // The caption and prefix are reset for each summary type, so nothing
                            // carries over from the type before it.
                            string statisticCaption = string.Empty;
                            string columnNamePrefix = string.Empty;
                            string captionSuffix;

                            // Each of the eight listed types maps to a caption code and a
                            // column-name code with the same member name.
                            switch (Globals.Analysis.RisSummaryColumnVariables[summaryIndex])
                            {
                                case SusceptibilitySummaryTypes.PropSusceptible:
                                    statisticCaption = SusceptibilitySummaryTypeCodes.Susceptible;
                                    columnNamePrefix = SusceptibilitySummaryTypeColumnNameCodes.Susceptible;
                                    break;
                                case SusceptibilitySummaryTypes.PropResistant:
                                    statisticCaption = SusceptibilitySummaryTypeCodes.Resistant;
                                    columnNamePrefix = SusceptibilitySummaryTypeColumnNameCodes.Resistant;
                                    break;
                                case SusceptibilitySummaryTypes.PropNonSusceptible:
                                    statisticCaption = SusceptibilitySummaryTypeCodes.NonSusceptible;
                                    columnNamePrefix = SusceptibilitySummaryTypeColumnNameCodes.NonSusceptible;
                                    break;
                                case SusceptibilitySummaryTypes.PropNonResistant:
                                    statisticCaption = SusceptibilitySummaryTypeCodes.NonResistant;
                                    columnNamePrefix = SusceptibilitySummaryTypeColumnNameCodes.NonResistant;
                                    break;
                                case SusceptibilitySummaryTypes.PropIntermediate:
                                    statisticCaption = SusceptibilitySummaryTypeCodes.Intermediate;
                                    columnNamePrefix = SusceptibilitySummaryTypeColumnNameCodes.Intermediate;
                                    break;
                                case SusceptibilitySummaryTypes.PropSDD:
                                    statisticCaption = SusceptibilitySummaryTypeCodes.SusceptibleDoseDependent;
                                    columnNamePrefix = SusceptibilitySummaryTypeColumnNameCodes.SusceptibleDoseDependent;
                                    break;
                                case SusceptibilitySummaryTypes.PropWildType:
                                    statisticCaption = SusceptibilitySummaryTypeCodes.WildType;
                                    columnNamePrefix = SusceptibilitySummaryTypeColumnNameCodes.WildType;
                                    break;
                                case SusceptibilitySummaryTypes.PropNonWildType:
                                    statisticCaption = SusceptibilitySummaryTypeCodes.NonWildType;
                                    columnNamePrefix = SusceptibilitySummaryTypeColumnNameCodes.NonWildType;
                                    break;
                            }

                            // The caption gets a "%" prefix and width 5 for percentages, and width
                            // 6 for counts.
                            captionSuffix = statisticCaption;
                            if (!Globals.s_analysisOptions.RISCounts)
                            {
                                captionSuffix = "%" + captionSuffix;
                                statisticWidth = 5;
                            }
                            else
                            {
                                statisticWidth = 6;
                            }

                            // Drug numbers run from 1 to numSuscAntibiotics, and each record is
                            // read from s_labDrugs at that number.
                            for (int drugNum = 1; drugNum <= numSuscAntibiotics; drugNum++)
                            {
                                currentDrugRecord = Globals.s_labDrugs[drugNum];

                                // Block layout: summary type i, drug d goes to 11 + N·i + d. For
                                // example, with 20 drugs, type index 1 and drug 3 give field 34.
                                aField = numSuscFixedFields + numSuscAntibiotics * summaryIndex + drugNum;
                                // The column name is the prefix plus the complete drug code. The
                                // caption is the display code, a carriage return and the statistic
                                // caption.
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    columnNamePrefix + currentDrugRecord.DrugCodeComplete, statisticWidth, FieldTypes.Double_,
                                    currentDrugRecord.DrugCodeDisplay + "\r" + captionSuffix, string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 1, true);
                            }
                        }

                        // Each drug then gets one count column, named N plus its complete code, 8
                        // wide with 0 decimals.
                        for (int drugNum = 1; drugNum <= numSuscAntibiotics; drugNum++)
                        {
                            currentDrugRecord = Globals.s_labDrugs[drugNum];

                            // The count columns come after all statistic blocks. For example, with
                            // 20 drugs and 2 types, drug 1's count is field 52.
                            aField = numSuscFixedFields + numSuscAntibiotics * Globals.Analysis.RisSummaryColumnVariables.Count + drugNum;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                "N" + currentDrugRecord.DrugCodeComplete, 8, FieldTypes.Integer_,
                                currentDrugRecord.DrugCodeDisplay + "\r" + TorroTec.TorroTec_Resources.Resources.Number,
                                string.Empty, "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "R", 0, true);
                        }
                        break;
                    }

                    case "ProfileListing":
                    case "ProfileListingClusters":
                    {
                        // Twelve columns follow the line-listing fields, from Organisms to the
                        // count of nonsusceptible classes.
                        int numProfileExtraFields = 12;
                        bool drugIsUsed;

                        // The profile listing starts from the lab fields without antibiotics.
                        // DefineLineListingFields returns the updated field count in cumNumFields,
                        // and the extra columns are appended after it.
                        cumNumFields = Globals.s_numLabDataFieldsWithoutAbx;
                        TheOutputFields = new DataField[cumNumFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[cumNumFields + 1];
                        DefineLineListingFields(s_studyName, ref TheLabDataFields, ref TheOutputFields,
                            ref TheOutputFieldsOtherInfo, ref cumNumFields);

                        // GetNumProfileDrugs takes the profile drug list and fills
                        // numProfileFields and maxLenString by ref.
                        GetNumProfileDrugs(ref numProfileFields, ref maxLenString, TheProfileDrugsTotalCurrent);
                        // The arrays are grown, not rebuilt, so the line-listing fields already
                        // defined are kept.
                        Array.Resize(ref TheOutputFields, cumNumFields + numProfileExtraFields + 1);
                        Array.Resize(ref TheOutputFieldsOtherInfo, cumNumFields + numProfileExtraFields + 1);

                        // The extra columns are numbered from cumNumFields as returned by
                        // DefineLineListingFields. For example, a count of 40 puts Organisms at 41
                        // and the last extra column at 52.
                        aField = cumNumFields + 1;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "Organisms", 255, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Organisms, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                        aField = cumNumFields + 2;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "Isolates", 255, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Isolates, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                        aField = cumNumFields + 3;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.Profile, 255, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Profile, string.Empty,
                            string.Empty, "NOTFIXED", "EXPORT", false, "L", 0, true);

                        // ProfileLong has empty screen and print statuses and is exported.
                        aField = cumNumFields + 4;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.ProfileLong, 255, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.ResistanceProfile, string.Empty,
                            string.Empty, string.Empty, "EXPORT", false, "L", 0, true);

                        // Resistance class text is 100 wide, doubled to 200 on a two-byte system.
                        if (Globals.s_twoByteSystem)
                        {
                            newNumByte = 2;
                        }
                        else
                        {
                            newNumByte = 1;
                        }

                        aField = cumNumFields + 5;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.ResistanceClasses, 100 * newNumByte, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.ResistanceClasses, string.Empty,
                            "HIDDEN", "HIDDEN", "NO_EXPORT", false, "L", 0, true);

                        // MDR, XDR and PDR are 30-wide text columns with literal captions here,
                        // while ProfileSummary makes them 6-wide integers.
                        aField = cumNumFields + 6;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.MDR, 30, FieldTypes.Text, "MDR", string.Empty,
                            string.Empty, string.Empty, "EXPORT", false, "L", 0, true);

                        aField = cumNumFields + 7;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.XDR, 30, FieldTypes.Text, "XDR", string.Empty,
                            string.Empty, string.Empty, "EXPORT", false, "L", 0, true);

                        aField = cumNumFields + 8;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.PDR, 30, FieldTypes.Text, "PDR", string.Empty,
                            string.Empty, string.Empty, "EXPORT", false, "L", 0, true);

                        // The resistant and missing counts are hidden and not exported.
                        aField = cumNumFields + 9;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.NumberResistant, 10, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.NumberResistant, string.Empty,
                            "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, true);

                        aField = cumNumFields + 10;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.NumberMissing, 10, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.NumberMissing, string.Empty,
                            "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, true);

                        aField = cumNumFields + 11;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.NumberOfClassesTested, 10, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.NumberOfClassesTested, string.Empty,
                            string.Empty, string.Empty, "_EXPORT", false, "C", 0, true);

                        // The count of nonsusceptible classes is the twelfth extra column,
                        // matching numProfileExtraFields.
                        aField = cumNumFields + 12;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.NumberOfClassesNonsusceptible, 10, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.NumberOfClassesNonsusceptible, string.Empty,
                            string.Empty, string.Empty, "EXPORT", false, "C", 0, true);

                        // The field count now includes the 12 extra columns, so the optional age
                        // group and hospital day columns are appended after them.
                        cumNumFields += numProfileExtraFields;
                        // An age group column is added only when the profile column variable is
                        // age.
                        if (Globals.s_labDataFields[Globals.Analysis.ProfileSummaryColumnVariable].dbName ==
                            CommonFields.Origin.Age)
                        {
                            // Here cumNumFields itself is the target position. It is raised by
                            // one, the arrays grow to match, and it is then passed by ref as the
                            // new last slot.
                            cumNumFields += 1;
                            Array.Resize(ref TheOutputFields, cumNumFields + 1);
                            Array.Resize(ref TheOutputFieldsOtherInfo, cumNumFields + 1);

                            MakeOutputFieldDefinition(ref cumNumFields, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                CommonFields.Origin.AgeGroup, 20, FieldTypes.Text,
                                TorroTec.TorroTec_Resources.Resources.AgeGroup, string.Empty,
                                "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", false, "L", 0, true);
                        }

                        // A hospital day column is added only when the profile column variable is
                        // date of admission.
                        if (Globals.s_labDataFields[Globals.Analysis.ProfileSummaryColumnVariable].dbName ==
                            CommonFields.Location.DateOfAdmission)
                        {
                            // The hospital day column is appended in the same way, after any age
                            // group column.
                            cumNumFields += 1;
                            Array.Resize(ref TheOutputFields, cumNumFields + 1);
                            Array.Resize(ref TheOutputFieldsOtherInfo, cumNumFields + 1);

                            MakeOutputFieldDefinition(ref cumNumFields, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                CommonFields.Specimen.HospitalDay, 20, FieldTypes.Text,
                                TorroTec.TorroTec_Resources.Resources.HospitalDay, string.Empty,
                                "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", false, "L", 0, true);
                        }

                        // Index 0 of the profile drug list is unused. Its upper bound is the
                        // number of profile drugs, and each one gets a column after cumNumFields.
                        Array.Resize(ref TheOutputFields, cumNumFields + Information.UBound(TheProfileDrugsTotalCurrent, 1) + 1);
                        Array.Resize(ref TheOutputFieldsOtherInfo, cumNumFields + Information.UBound(TheProfileDrugsTotalCurrent, 1) + 1);

                        // TheProfileDrugsTotalCurrent holds drug numbers into s_labDrugs. i walks
                        // the profile slots, and the value at i picks the drug record.
                        for (int i = 1; i <= Information.UBound(TheProfileDrugsTotalCurrent, 1); i++)
                        {
                            currentDrugRecord = Globals.s_labDrugs[TheProfileDrugsTotalCurrent[i]];

                            // When the current profile number is 0, every drug column is 6 wide
                            // and is not flagged. Otherwise only disk drugs, when test methods are
                            // not combined, are 3 wide and flagged.
                            if (Globals.s_currentProfileNumber == 0)
                            {
                                theColWidth = 6;
                                drugIsUsed = false;
                            }
                            else if (currentDrugRecord.TestMethod == Drug.TestCodes.Disk && !Globals.s_analysisOptions.CombineTestMethods)
                            {
                                theColWidth = 3;
                                drugIsUsed = true;
                            }
                            else
                            {
                                theColWidth = 6;
                                drugIsUsed = false;
                            }

                            // Drug i goes to cumNumFields + i, so with 52 fields so far, drug 1 is
                            // field 53. Drug columns use the Antibiotic field type and are named
                            // by the complete drug code.
                            aField = cumNumFields + i;
                            MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                currentDrugRecord.DrugCodeComplete, theColWidth, FieldTypes.Antibiotic,
                                currentDrugRecord.DrugCodeDisplay, string.Empty, string.Empty,
                                "NOTFIXED", "EXPORT", false, "R", 0, drugIsUsed);
                        }

                        // The field count is moved past the drug columns so it is right for the
                        // code that follows.
                        cumNumFields += Information.UBound(TheProfileDrugsTotalCurrent, 1);
                        break;
                    }

                    case "ProfileSummary":
                    case "ProfileOrgTotals":

                        // ProfileSummary and ProfileOrgTotals share this layout, and nothing below
                        // tells the two apart.
                        numFixedFields = 21;
                        numClusterFields = 0;
                        // There are 21 fixed fields, then FIRST, SECOND and THIRD, then a spare
                        // slot, then 200 reserved summary columns, for 225 in all.
                        cumNumFields = numFixedFields + 3 + 1 + 200;
                        TheOutputFields = new DataField[cumNumFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[cumNumFields + 1];

                        // The helper fills numProfileFields and maxLenString, which size the
                        // profile columns when row variable 1 is 0.
                        GetNumProfileDrugs(ref numProfileFields, ref maxLenString, TheProfileDrugsTotalCurrent);

                        aField = 1;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.AnalysisOutput.MacroName, 254, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.MacroName, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                        aField = 2;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "Organisms", 255, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Organisms, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                        aField = 3;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "Isolates", 255, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Isolates, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                        // A row variable outside the range 0 to 3 matches no case, so both widths
                        // stay 0 and both captions stay empty.
                        switch (Globals.Analysis.ProfileSummaryRowVariable1)
                        {
                            // Row variable 0 sizes the profile columns from the data: at least 10
                            // for the short profile and at least 20 for the long one. For example,
                            // 14 profile fields give 14, and 6 give 10.
                            case 0:
                                tableCaption = TorroTec.TorroTec_Resources.Resources.Profile;
                                // IIf evaluates both values and returns an object, which
                                // Convert.ToInt32 turns back into an int. The result is the larger
                                // of numProfileFields and 10.
                                profileColWidth = Convert.ToInt32(Interaction.IIf(numProfileFields >= 10, numProfileFields, 10));
                                tempCaption = TorroTec.TorroTec_Resources.Resources.ResistanceProfile;
                                profileLongColWidth = Convert.ToInt32(Interaction.IIf(maxLenString >= 20, maxLenString, 20));
                                break;
                            // Row variables 2 and 3 show counts, so the profile column is 5 wide
                            // and the long profile caption is empty.
                            case 1:
                                // Row variable 1 gives the short profile the full width of 255 and
                                // the long profile a width of 10.
                                tableCaption = TorroTec.TorroTec_Resources.Resources.Profile;
                                profileColWidth = 255;
                                tempCaption = TorroTec.TorroTec_Resources.Resources.ResistanceProfile;
                                profileLongColWidth = 10;
                                break;
                            case 2:
                                tableCaption = TorroTec.TorroTec_Resources.Resources.NumberOfAntibiotics;
                                profileColWidth = 5;
                                tempCaption = string.Empty;
                                profileLongColWidth = 10;
                                break;
                            case 3:
                                tableCaption = TorroTec.TorroTec_Resources.Resources.NumberOfClasses;
                                profileColWidth = 5;
                                tempCaption = string.Empty;
                                profileLongColWidth = 10;
                                break;
                        }

                        // The profile column is fixed on screen and in print, and its caption
                        // comes from the switch above.
                        aField = 4;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.Profile, profileColWidth, FieldTypes.Text, tableCaption,
                            string.Empty, "FIXED", "FIXED", "EXPORT", false, "L", 0, true);

                        // ProfileLong is hidable on screen and in print. For row variables 2 and 3
                        // its caption is empty.
                        aField = 5;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.ProfileLong, profileLongColWidth, FieldTypes.Text, tempCaption,
                            string.Empty, "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "L", 0, true);

                        // Same doubling as in the profile listing, giving a width of 100 or 200.
                        if (Globals.s_twoByteSystem)
                        {
                            newNumByte = 2;
                        }
                        else
                        {
                            newNumByte = 1;
                        }

                        aField = 6;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.ResistanceClasses, 100 * newNumByte, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.ResistanceClasses, string.Empty,
                            "HIDDEN", "HIDDEN", "NO_EXPORT", false, "L", 0, true);

                        // CODE1 here is sized from row variable 2 and CODE2 from row variable 3,
                        // because row variable 1 sets the profile columns.
                        theColWidth = Math.Min(255, Math.Max(3, GetFieldLength(TheLabDataFields[Globals.Analysis.ProfileSummaryRowVariable2])));
                        aField = 7;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "CODE1", theColWidth, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Code, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "L", 0, true);

                        aField = 8;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "DESCRIPT1", 50, FieldTypes.Text,
                            TheLabDataFields[Globals.Analysis.ProfileSummaryRowVariable2].Description, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "L", 0, true);

                        theColWidth = Math.Min(255, Math.Max(3, GetFieldLength(TheLabDataFields[Globals.Analysis.ProfileSummaryRowVariable3])));
                        aField = 9;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "CODE2", theColWidth, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Code, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "L", 0, true);

                        aField = 10;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "DESCRIPT2", 50, FieldTypes.Text,
                            TheLabDataFields[Globals.Analysis.ProfileSummaryRowVariable3].Description, string.Empty,
                            "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "L", 0, true);

                        // MDR, XDR and PDR are hidable on screen and have an empty print status.
                        aField = 11;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.MDR, 6, FieldTypes.Integer_, "MDR",
                            string.Empty, "HIDABLE", string.Empty, "EXPORT", true, "L", 0, true);

                        aField = 12;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.XDR, 6, FieldTypes.Integer_, "XDR",
                            string.Empty, "HIDABLE", string.Empty, "EXPORT", true, "L", 0, true);

                        aField = 13;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.PDR, 6, FieldTypes.Integer_, "PDR",
                            string.Empty, "HIDABLE", string.Empty, "EXPORT", true, "L", 0, true);

                        // Positions 14 to 17 are hidden and not exported.
                        aField = 14;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.NumberResistant, 10, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.NumberResistant, string.Empty,
                            "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, true);

                        aField = 15;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.NumberMissing, 10, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.NumberMissing, string.Empty,
                            "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, true);

                        aField = 16;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.NumberOfClassesTested, 10, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.NumberOfClassesTested, string.Empty,
                            "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, true);

                        aField = 17;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.ResistanceProfiles.NumberOfClassesNonsusceptible, 10, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.NumberOfClassesNonsusceptible, string.Empty,
                            "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, true);

                        // The isolate and patient counts and their percentages fill positions 18
                        // to 21, the last fixed positions.
                        aField = 18;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "NUMISOLATE", 6, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.NumberOfIsolates, string.Empty,
                            string.Empty, "NOTFIXED", "EXPORT", false, "R", 0, true);

                        aField = 19;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "PERC_ISOL", 5, FieldTypes.Numeric,
                            TorroTec.TorroTec_Resources.Resources.PercentIsolates, string.Empty,
                            string.Empty, "NOTFIXED", "EXPORT", false, "R", 1, true);

                        aField = 20;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "NUMPATIENT", 6, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.NumberOfPatients, string.Empty,
                            string.Empty, "NOTFIXED", "EXPORT", false, "R", 0, true);

                        aField = 21;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "PERC_PAT", 5, FieldTypes.Numeric,
                            TorroTec.TorroTec_Resources.Resources.PercentPatients, string.Empty,
                            string.Empty, "NOTFIXED", "EXPORT", false, "R", 1, true);

                        // This repeats the cluster availability check for this table.
                        // ClusterAlerts always adds the cluster columns here.
                        switch (Globals.Analysis.Study)
                        {
                            // For resistance profile studies the flag can only turn on here. Study
                            // types that are not listed keep the value set at the top.
                            case AnalysisStudyTypes.ResistanceProfiles:
                                if (Globals.Analysis.ProfileSummaryClusterDetection)
                                {
                                    isOtherClusteringApproachAvailable = true;
                                }
                                break;
                            case AnalysisStudyTypes.ClusterAlerts:
                                isOtherClusteringApproachAvailable = true;
                                break;
                        }

                        // The method is read again from the same global option.
                        analysisMethod = Globals.s_analysisClusterDetectionOptions.AnalysisMethod;
                        if (isOtherClusteringApproachAvailable)
                        {
                            // This is the same helper as in the listing summary, given 21 here as
                            // the fixed field count.
                            DefineSummaryClusterDetectionFields(analysisMethod, ref numClusterFields, ref TheOutputFields,
                                cumNumFields, ref TheOutputFieldsOtherInfo, numFixedFields);
                        }

                        // When the column variable is a date, the FIRST, SECOND and THIRD columns
                        // are hidden, not exported and 8 wide. Otherwise they are the variable's
                        // length plus 7 wide, for example 3 + 7 = 10.
                        if (TheLabDataFields[Globals.Analysis.ProfileSummaryColumnVariable].dbType == FieldTypes.Date_)
                        {
                            // A date column variable hides the ranking columns and gives them a
                            // width of 8.
                            editStatus = "HIDDEN";
                            tempEditStatus = "HIDDEN";
                            addStatus = "NO_EXPORT";
                            statisticWidth = 8;
                        }
                        else
                        {
                            editStatus = string.Empty;
                            tempEditStatus = "NOTFIXED";
                            addStatus = "EXPORT";
                            statisticWidth = TheLabDataFields[Globals.Analysis.ProfileSummaryColumnVariable].dbLength + 7;
                        }

                        // FIRST, SECOND and THIRD follow any cluster fields, so their positions
                        // depend on numClusterFields.
                        aField = numFixedFields + numClusterFields + 1;
                        // With no cluster fields, FIRST is at 22, SECOND at 23 and THIRD at 24.
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "FIRST", statisticWidth, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.First, string.Empty, editStatus, tempEditStatus,
                            addStatus, false, "R", 0, true);

                        aField = numFixedFields + numClusterFields + 2;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "SECOND", statisticWidth, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Second, string.Empty, editStatus, tempEditStatus,
                            addStatus, false, "R", 0, true);

                        aField = numFixedFields + numClusterFields + 3;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "THIRD", statisticWidth, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Third, string.Empty, editStatus, tempEditStatus,
                            addStatus, false, "R", 0, true);

                        // The summary columns begin after the three ranking columns.
                        coreFieldCount = numFixedFields + numClusterFields + 3;
                        // For example, 21 fixed fields and no cluster fields put the first summary
                        // column at 25.
                        firstSummaryColumn = coreFieldCount + 1;

                        // This call passes the statuses set just above from the column variable's
                        // type. The other summary layouts pass them empty.
                        DefineSummaryColumns(Globals.Analysis.ProfileSummaryColumnVariable, TheStartDate, TheEndDate, TheTimeInterval,
                            ref editStatus, ref tempEditStatus, addStatus, firstSummaryColumn, ref TheOutputFields,
                            ref TheOutputFieldsOtherInfo, TheLabDataFields, TheSummaryColumnHeadings);
                        break;

                    case "RISDICT":

                        // The drug count is the upper bound of s_labDrugs, not of the analysis
                        // drug list that SUSC uses.
                        numSuscAntibiotics = Information.UBound(Globals.s_labDrugs, 1);
                        TheNumberOfSuscAntibiotics = numSuscAntibiotics;
                        // The layout is the organism, the tested count and 13 month columns
                        // (indexes 0 to 12), then an S/N pair for each drug. That gives 15 + 2N
                        // fields. Only the name, length and type are set, and no display status.
                        cumNumFields = 15 + TheNumberOfSuscAntibiotics * 2;
                        TheOutputFields = new DataField[cumNumFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[cumNumFields + 1];

                        // These fields are written straight into the array elements without
                        // MakeOutputFieldDefinition, so the other-info entries are left as
                        // allocated.
                        TheOutputFields[1].dbName = CommonFields.Microbiology.Organism;
                        TheOutputFields[1].dbLength = 3;
                        TheOutputFields[1].dbType = FieldTypes.Text;

                        TheOutputFields[2].dbName = CommonFields.RIS.NumberTested;
                        TheOutputFields[2].dbLength = 5;
                        TheOutputFields[2].dbType = FieldTypes.Numeric;

                        // Month indexes 0 to 12 fill fields 3 to 15, named by the second item of
                        // each s_monthNames tuple, so that array needs at least 13 entries.
                        for (int month = 0; month <= 12; month++)
                        {
                            TheOutputFields[3 + month].dbName = Globals.s_monthNames[month].Item2;
                            TheOutputFields[3 + month].dbLength = 5;
                            TheOutputFields[3 + month].dbType = FieldTypes.Numeric;
                        }

                        for (int drugNum = 1; drugNum <= TheNumberOfSuscAntibiotics; drugNum++)
                        {
                            // Drug pairs start at field 16. For example, drug 3 uses fields 20 (S)
                            // and 21 (N).
                            int drugField = 16 + (drugNum - 1) * 2;
                            // S or N plus the complete drug code names each field of the pair.
                            // Both fields are numeric and 5 wide.
                            TheOutputFields[drugField].dbName = "S" + Globals.s_labDrugs[drugNum].DrugCodeComplete;
                            TheOutputFields[drugField].dbLength = 5;
                            TheOutputFields[drugField].dbType = FieldTypes.Numeric;

                            TheOutputFields[drugField + 1].dbName = "N" + Globals.s_labDrugs[drugNum].DrugCodeComplete;
                            TheOutputFields[drugField + 1].dbLength = 5;
                            TheOutputFields[drugField + 1].dbType = FieldTypes.Numeric;
                        }
                        break;

                    case "BacTrack Antibiotics":

                        // This is one ALL column plus 30 profile columns, Prof_1 to Prof_30.
                        cumNumFields = 31;
                        TheOutputFields = new DataField[cumNumFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[cumNumFields + 1];
                        // As in RISDICT, these fields are written directly and get no statuses or
                        // captions.
                        TheOutputFields[1].dbName = "ALL";
                        TheOutputFields[1].dbLength = 10;
                        TheOutputFields[1].dbType = FieldTypes.Text;

                        // Prof_1 goes to field 2 and Prof_30 to field 31.
                        for (int i = 1; i <= 30; i++)
                        {
                            TheOutputFields[1 + i].dbName = "Prof_" + i.ToString();
                            TheOutputFields[1 + i].dbLength = 10;
                            TheOutputFields[1 + i].dbType = FieldTypes.Text;
                        }
                        break;

                    case "Dictionary Parameters":

                        // A single text field named Version, one character long.
                        cumNumFields = 1;
                        TheOutputFields = new DataField[cumNumFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[cumNumFields + 1];
                        TheOutputFields[1].dbName = "Version";
                        TheOutputFields[1].dbLength = 1;
                        TheOutputFields[1].dbType = FieldTypes.Text;
                        break;

                    case "AlertSummary":

                        // There are 6 alert columns, then 100 laboratory columns at positions 7 to
                        // 106, then 8 flags at positions 107 to 114.
                        cumNumFields = 114;
                        TheOutputFields = new DataField[cumNumFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[cumNumFields + 1];

                        // The six alert columns come first. From ALERT_NUM onward their screen,
                        // print and export statuses are empty.
                        aField = 1;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            CommonFields.AnalysisOutput.MacroName, 254, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.MacroName, string.Empty,
                            "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                        aField = 2;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "ALERT_NUM", 6, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.RuleNumber, string.Empty, string.Empty, string.Empty,
                            string.Empty, false, "C", 0, false);

                        aField = 3;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "ALERT_ORG", 40, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Organisms, string.Empty, string.Empty, string.Empty,
                            string.Empty, false, string.Empty, 0, false);

                        aField = 4;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "ALERT_TEXT", 100, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Alert, string.Empty, string.Empty, string.Empty,
                            string.Empty, false, string.Empty, 0, false);

                        aField = 5;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "ALERT_TOT", 6, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.NumberOfIsolates, string.Empty, string.Empty, string.Empty,
                            string.Empty, false, string.Empty, 0, false);

                        aField = 6;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "PRIORITY", 15, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Priority, string.Empty, string.Empty, string.Empty,
                            string.Empty, false, "L", 0, false);

                        // Laboratory q goes to field 6 + q, so laboratory 3 is field 9.
                        for (int q = 1; q <= 100; q++)
                        {
                            aField = 6 + q;
                            // Laboratory columns beyond the headings supplied are captioned with
                            // the generic laboratory text and their number. With no headings,
                            // every one of the 100 uses it.
                            if (q <= Information.UBound(TheSummaryColumnHeadings, 1))
                            {
                                // Headings are read from index 1 up to the array's upper bound.
                                // For example, 5 headings caption LAB_1 to LAB_5, and the other 95
                                // get the generic text.
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "LAB_" + q.ToString(), 6, FieldTypes.Integer_,
                                    TheSummaryColumnHeadings[q], string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "C", 0, false);
                            }
                            else
                            {
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "LAB_" + q.ToString(), 6, FieldTypes.Integer_,
                                    TorroTec.TorroTec_Resources.Resources.Laboratory + " " + q.ToString(), string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORTABLE", true, "C", 0, false);
                            }
                        }

                        // Each flag column is Boolean, 1 wide, with empty statuses.
                        aField = 107;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "QUAL_CONT", 1, FieldTypes.Boolean_,
                            TorroTec.TorroTec_Resources.Resources.QualityControl, string.Empty, string.Empty, string.Empty,
                            string.Empty, false, "C", 0, false);

                        aField = 108;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "IMP_SPECIE", 1, FieldTypes.Boolean_,
                            TorroTec.TorroTec_Resources.Resources.ImportantSpecies, string.Empty, string.Empty, string.Empty,
                            string.Empty, false, "C", 0, false);

                        aField = 109;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "IMP_RESIST", 1, FieldTypes.Boolean_,
                            TorroTec.TorroTec_Resources.Resources.ImportantResistance, string.Empty, string.Empty, string.Empty,
                            string.Empty, false, "C", 0, false);

                        aField = 110;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "SAVE_ISOL", 1, FieldTypes.Boolean_,
                            TorroTec.TorroTec_Resources.Resources.SaveTheIsolate, string.Empty, string.Empty, string.Empty,
                            string.Empty, false, "C", 0, false);

                        aField = 111;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "SEND_REF", 1, FieldTypes.Boolean_,
                            TorroTec.TorroTec_Resources.Resources.SendToAReferenceLaboratory, string.Empty, string.Empty, string.Empty,
                            string.Empty, false, "C", 0, false);

                        aField = 112;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "INF_CONT", 1, FieldTypes.Boolean_,
                            TorroTec.TorroTec_Resources.Resources.InfectionControl, string.Empty, string.Empty, string.Empty,
                            string.Empty, false, "C", 0, false);

                        aField = 113;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "RX_COMMENT", 1, FieldTypes.Boolean_,
                            TorroTec.TorroTec_Resources.Resources.TherapyComment, string.Empty, string.Empty, string.Empty,
                            string.Empty, false, "C", 0, false);

                        aField = 114;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "OTHER_AL", 1, FieldTypes.Boolean_,
                            TorroTec.TorroTec_Resources.Resources.OtherAlert, string.Empty, string.Empty, string.Empty,
                            string.Empty, false, "C", 0, false);
                        break;

                    case "ClusterAlertDetails":

                        // Scan-statistic methods use the 24-field layout, and the CUSUM and
                        // moving-average methods use the 12-field layout. An unlisted method
                        // throws.
                        switch (analysisMethod)
                        {
                            case ClusterAnalysisMethod.SpaceTimePermutation:
                            case ClusterAnalysisMethod.SpaceTimePoisson:
                            case ClusterAnalysisMethod.TemporalPoisson:
                            case ClusterAnalysisMethod.SpaceTimeUniform:
                            case ClusterAnalysisMethod.TemporalUniform:
                            case ClusterAnalysisMethod.TemporalMultinomial:
                            case ClusterAnalysisMethod.SpaceTimeMultinomial:

                                // The arrays are sized to hold exactly the fixed fields here and
                                // are grown to the summary size after the switch.
                                numFixedFields = 24;
                                TheOutputFields = new DataField[numFixedFields + 1];
                                TheOutputFieldsOtherInfo = new DataFieldOtherInfo[numFixedFields + 1];

                                // ReportName is hidden on screen and in print but exported.
                                aField = 1;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ReportName", 100, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.ReportName, string.Empty,
                                    "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                                aField = 2;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    CommonFields.AnalysisOutput.MacroName, 254, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.MacroName, string.Empty,
                                    "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                                aField = 3;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "MacroSect", 5, FieldTypes.Integer_,
                                    TorroTec.TorroTec_Resources.Resources.MacroSection, string.Empty,
                                    "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                                // ClustNum1 and ClustNum are hidable on screen, hidden in print
                                // and exported.
                                aField = 4;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ClustNum1", 5, FieldTypes.Integer_,
                                    TorroTec.TorroTec_Resources.Resources.ClusterNumber, string.Empty,
                                    "HIDABLE", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                                aField = 5;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "Organisms", 255, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.Organisms, string.Empty,
                                    "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                                aField = 6;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "Isolates", 255, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.Isolates, string.Empty,
                                    "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                                aField = 7;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ClustNum", 5, FieldTypes.Integer_,
                                    TorroTec.TorroTec_Resources.Resources.SignalNumber, string.Empty,
                                    "HIDABLE", "HIDDEN", "EXPORT", false, "C", 0, false);

                                // Cluster code and cluster description have empty screen and print
                                // statuses and are exported.
                                aField = 8;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ClustCode", 255, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.ClusterCode, string.Empty,
                                    string.Empty, string.Empty, "EXPORT", false, string.Empty, 0, false);

                                aField = 9;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ClustDesc", 255, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.ClusterDescription, string.Empty,
                                    string.Empty, string.Empty, "EXPORT", false, string.Empty, 0, false);

                                aField = 10;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ClustDates", 255, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.Dates, string.Empty,
                                    "HIDDEN", "HIDDEN", "NO_EXPORT", false, "L", 0, false);

                                // StartDate and EndDate are 15-wide date fields, and EndDate is
                                // captioned as the signal date.
                                aField = 11;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "StartDate", 15, FieldTypes.Date_,
                                    TorroTec.TorroTec_Resources.Resources.StartDate, string.Empty,
                                    string.Empty, string.Empty, "EXPORT", false, "L", 0, false);

                                aField = 12;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "EndDate", 15, FieldTypes.Date_,
                                    TorroTec.TorroTec_Resources.Resources.SignalDate, string.Empty,
                                    string.Empty, string.Empty, "EXPORT", false, "L", 0, false);

                                // Both branches define fields 13 to 18 at the same positions. Only
                                // the screen, print and export statuses change with the analysis
                                // type.
                                if (Globals.s_analysisClusterDetectionOptions.AnalysisType !=
                                    ClusterAnalysisType.SimulatedProspective)
                                {
                                    // For analysis types other than simulated prospective, the
                                    // recurrence interval, observed over expected and test
                                    // statistic are hidden and not exported, while the p-value is
                                    // shown.
                                    aField = 13;
                                    MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                        "Rec_Interv", 64, FieldTypes.Double_,
                                        TorroTec.TorroTec_Resources.Resources.RecurrenceInterval, string.Empty,
                                        "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, false);

                                    aField = 14;
                                    MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                        "pvalue", 6, FieldTypes.Double_,
                                        TorroTec.TorroTec_Resources.Resources.PValue, string.Empty,
                                        string.Empty, string.Empty, "EXPORT", false, "C", -1, false);

                                    aField = 15;
                                    MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                        "ObsClusts", 10, FieldTypes.Integer_,
                                        TorroTec.TorroTec_Resources.Resources.NumberObserved, string.Empty,
                                        string.Empty, string.Empty, "EXPORT", false, "C", 0, false);

                                    aField = 16;
                                    MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                        "ExpClusts", 10, FieldTypes.Numeric,
                                        TorroTec.TorroTec_Resources.Resources.NumberExpected, string.Empty,
                                        string.Empty, string.Empty, "EXPORT", false, "C", 2, false);

                                    aField = 17;
                                    MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                        "ObsOverExp", 15, FieldTypes.Numeric,
                                        TorroTec.TorroTec_Resources.Resources.Observed_Expected, string.Empty,
                                        "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 2, false);

                                    aField = 18;
                                    MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                        "TestStats", 10, FieldTypes.Numeric,
                                        TorroTec.TorroTec_Resources.Resources.TestStatistic, string.Empty,
                                        "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 5, false);
                                }
                                else
                                {
                                    // For simulated prospective runs the recurrence interval is
                                    // shown and exported, the p-value is hidden, and the hidden
                                    // statistics are still exported.
                                    aField = 13;
                                    MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                        "Rec_Interv", 64, FieldTypes.Double_,
                                        TorroTec.TorroTec_Resources.Resources.RecurrenceInterval, string.Empty,
                                        string.Empty, string.Empty, "EXPORT", false, "C", 0, false);

                                    aField = 14;
                                    MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                        "pvalue", 6, FieldTypes.Double_,
                                        TorroTec.TorroTec_Resources.Resources.PValue, string.Empty,
                                        "HIDDEN", "HIDDEN", "EXPORT", false, "C", -1, false);

                                    aField = 15;
                                    MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                        "ObsClusts", 10, FieldTypes.Integer_,
                                        TorroTec.TorroTec_Resources.Resources.NumberObserved, string.Empty,
                                        string.Empty, string.Empty, "EXPORT", false, "C", 0, false);

                                    aField = 16;
                                    MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                        "ExpClusts", 10, FieldTypes.Numeric,
                                        TorroTec.TorroTec_Resources.Resources.NumberExpected, string.Empty,
                                        string.Empty, string.Empty, "EXPORT", false, "C", 2, false);

                                    aField = 17;
                                    MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                        "ObsOverExp", 15, FieldTypes.Numeric,
                                        TorroTec.TorroTec_Resources.Resources.Observed_Expected, string.Empty,
                                        "HIDDEN", "HIDDEN", "EXPORT", false, "C", 2, false);

                                    aField = 18;
                                    MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                        "TestStats", 10, FieldTypes.Numeric,
                                        TorroTec.TorroTec_Resources.Resources.TestStatistic, string.Empty,
                                        "HIDDEN", "HIDDEN", "EXPORT", false, "C", 5, false);
                                }

                                // AllLocs has all three statuses empty.
                                aField = 19;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "AllLocs", 255, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.Locations, string.Empty,
                                    string.Empty, string.Empty, string.Empty, false, string.Empty, 0, false);

                                // Radius, coordinates and location count are hidden and not
                                // exported here, while ClusterAlertSummary exports them.
                                aField = 20;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "Radius", 4, FieldTypes.Double_,
                                    TorroTec.TorroTec_Resources.Resources.Radius, string.Empty,
                                    "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, false);

                                aField = 21;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "CoordX", 4, FieldTypes.Double_, "X", string.Empty,
                                    "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, false);

                                aField = 22;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "CoordY", 4, FieldTypes.Double_, "Y", string.Empty,
                                    "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, false);

                                aField = 23;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "NumLocs", 10, FieldTypes.Integer_,
                                    TorroTec.TorroTec_Resources.Resources.NumberOfLocations, string.Empty,
                                    "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, false);

                                // OrgCodes is the 24th and last field, matching numFixedFields.
                                aField = 24;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "OrgCodes", 255, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.OrganismCodes, string.Empty,
                                    "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);
                                break;

                            // SpatialMultinomial writes no fields. numFixedFields stays 0, so the
                            // resize after the switch works on the arrays as the caller passed
                            // them, and the summary columns start at 1.
                            case ClusterAnalysisMethod.SpatialMultinomial:
                                break;

                            case ClusterAnalysisMethod.CusumMild:
                            case ClusterAnalysisMethod.CusumMedium:
                            case ClusterAnalysisMethod.CusumUltra:
                            case ClusterAnalysisMethod.MovingAverage:
                            case ClusterAnalysisMethod.ExponentialWeightedMovingAverage:

                                // The CUSUM and moving-average methods get twelve fields.
                                numFixedFields = 12;
                                TheOutputFields = new DataField[numFixedFields + 1];
                                TheOutputFieldsOtherInfo = new DataFieldOtherInfo[numFixedFields + 1];

                                aField = 1;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ReportName", 100, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.ReportName, string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);

                                // MacroName here is a 100-wide field with a literal name, not the
                                // common macro name field used elsewhere.
                                aField = 2;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "MacroName", 100, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.MacroName, string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);

                                aField = 3;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "MacroSect", 5, FieldTypes.Integer_,
                                    TorroTec.TorroTec_Resources.Resources.MacroSection, string.Empty,
                                    "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                                aField = 4;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ClustCode", 255, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.ClusterCode, string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);

                                aField = 5;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ClustDesc", 255, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.ClusterDescription, string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, string.Empty, 0, true);

                                aField = 6;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "Per_Total", 200, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.PeriodTotal, string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);

                                aField = 7;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "Mean", 200, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.Mean, string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);

                                aField = 8;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "StdDev", 200, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.StandardDeviation, string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);

                                aField = 9;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "NumStdDev", 200, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.StandardDeviationsAboveTheMean, string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);

                                aField = 10;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "CUSUM", 200, FieldTypes.Text, "CUSUM", string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);

                                aField = 11;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "EWMA", 200, FieldTypes.Text, "EWMA", string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);

                                // ClustDates is the only field in this layout that is not
                                // exported.
                                aField = 12;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ClustDates", 200, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.ClusterDates, string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "NO_EXPORT", false, "L", 0, false);
                                break;

                            default:
                                // This throw uses a literal message, while the summary table uses
                                // a resource string.
                                throw new ArgumentException("Unknown Analysis Method");
                        }

                        // 200 summary column slots plus a spare slot are reserved after the fixed
                        // fields. Resizing keeps the fields already defined.
                        coreFieldCount = numFixedFields;
                        firstSummaryColumn = coreFieldCount + 1;
                        cumNumFields = numFixedFields + 200 + 1;
                        // The resize keeps the fields already written and adds default entries.
                        // For example, 24 fixed fields give 225 fields plus slot 0.
                        Array.Resize(ref TheOutputFields, cumNumFields + 1);
                        Array.Resize(ref TheOutputFieldsOtherInfo, cumNumFields + 1);

                        // The summary columns come from the cluster alerts column variable and
                        // start right after the fixed fields, for example at 25 in the 24-field
                        // layout.
                        DefineSummaryColumns(Globals.Analysis.ClusterAlertsColumnVariable, TheStartDate, TheEndDate, TheTimeInterval,
                            ref editStatus, ref tempEditStatus, addStatus, firstSummaryColumn, ref TheOutputFields,
                            ref TheOutputFieldsOtherInfo, TheLabDataFields, TheSummaryColumnHeadings);
                        break;

                    case "ClusterAlertSummary":

                        switch (analysisMethod)
                        {
                            case ClusterAnalysisMethod.SpaceTimePermutation:
                            case ClusterAnalysisMethod.SpaceTimePoisson:
                            case ClusterAnalysisMethod.TemporalPoisson:
                            case ClusterAnalysisMethod.SpaceTimeUniform:
                            case ClusterAnalysisMethod.TemporalUniform:
                            case ClusterAnalysisMethod.TemporalMultinomial:
                            case ClusterAnalysisMethod.SpaceTimeMultinomial:

                                // The scan-statistic summary has 34 fixed fields.
                                numFixedFields = 34;
                                TheOutputFields = new DataField[numFixedFields + 1];
                                TheOutputFieldsOtherInfo = new DataFieldOtherInfo[numFixedFields + 1];

                                aField = 1;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ReportName", 100, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.ReportName, string.Empty,
                                    "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                                aField = 2;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "MacroName", 100, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.MacroName, string.Empty,
                                    "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                                aField = 3;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "MacroSect", 5, FieldTypes.Integer_,
                                    TorroTec.TorroTec_Resources.Resources.MacroSection, string.Empty,
                                    "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                                aField = 4;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ClustNum1", 255, FieldTypes.Integer_,
                                    TorroTec.TorroTec_Resources.Resources.ClusterNumber, string.Empty,
                                    "HIDABLE", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                                aField = 5;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "Organisms", 255, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.Organisms, string.Empty,
                                    "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                                aField = 6;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "Isolates", 255, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.Isolates, string.Empty,
                                    "HIDDEN", "HIDDEN", "EXPORT", false, string.Empty, 0, false);

                                // The signal number is hidden and not exported here, while the
                                // details table makes it hidable on screen and exports it.
                                aField = 7;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ClustNum", 5, FieldTypes.Integer_,
                                    TorroTec.TorroTec_Resources.Resources.SignalNumber, string.Empty,
                                    "HIDDEN", "HIDDEN", "NO_EXPORT", false, "C", 0, false);

                                aField = 8;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ClustCode", 255, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.ClusterCode, string.Empty,
                                    string.Empty, string.Empty, "EXPORT", false, string.Empty, 0, false);

                                aField = 9;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ClustDesc", 255, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.ClusterDescription, string.Empty,
                                    string.Empty, string.Empty, "EXPORT", false, string.Empty, 0, false);

                                aField = 10;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ClustDates", 200, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.ClusterDates, string.Empty,
                                    "HIDDEN", "HIDDEN", "NO_EXPORT", false, "L", 0, false);

                                aField = 11;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "StartDate", 15, FieldTypes.Date_,
                                    TorroTec.TorroTec_Resources.Resources.ClusterStartDate, string.Empty,
                                    string.Empty, string.Empty, "EXPORT", false, "L", 0, false);

                                aField = 12;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "EndDate", 15, FieldTypes.Date_,
                                    TorroTec.TorroTec_Resources.Resources.ClusterEndDate, string.Empty,
                                    string.Empty, string.Empty, "EXPORT", false, "L", 0, false);

                                aField = 13;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "DateFirst", 15, FieldTypes.Date_,
                                    TorroTec.TorroTec_Resources.Resources.DateOfFirstSignal, string.Empty,
                                    string.Empty, string.Empty, "EXPORT", false, "C", 0, false);

                                aField = 14;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "DateLast", 15, FieldTypes.Date_,
                                    TorroTec.TorroTec_Resources.Resources.DateOfLastSignal, string.Empty,
                                    string.Empty, string.Empty, "EXPORT", false, "L", 0, false);

                                // Positions 15 to 27 build their captions from a resource, a
                                // hyphen spacer and a qualifier such as First, Highest, Final or
                                // Total.
                                aField = 15;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "RI_First", 6, FieldTypes.Double_,
                                    TorroTec.TorroTec_Resources.Resources.RecurrenceInterval + TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.First,
                                    string.Empty, string.Empty, string.Empty, "EXPORT", false, "C", 0, false);

                                aField = 16;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "RI_Highest", 6, FieldTypes.Double_,
                                    TorroTec.TorroTec_Resources.Resources.RecurrenceInterval + TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.Highest,
                                    string.Empty, string.Empty, string.Empty, "EXPORT", false, "C", 0, false);

                                aField = 17;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "RI_Final", 6, FieldTypes.Double_,
                                    TorroTec.TorroTec_Resources.Resources.RecurrenceInterval + TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.Final,
                                    string.Empty, string.Empty, string.Empty, "EXPORT", false, "C", 0, false);

                                // The p-value columns pass -1 as decimals, the same as the p-value
                                // in the details table.
                                aField = 18;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "p_First", 6, FieldTypes.Double_,
                                    TorroTec.TorroTec_Resources.Resources.PValue + TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.First,
                                    string.Empty, string.Empty, string.Empty, "EXPORT", false, "C", -1, false);

                                aField = 19;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "p_Lowest", 6, FieldTypes.Double_,
                                    TorroTec.TorroTec_Resources.Resources.PValue + TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.Lowest,
                                    string.Empty, string.Empty, string.Empty, "EXPORT", false, "C", -1, false);

                                aField = 20;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "p_Final", 6, FieldTypes.Double_,
                                    TorroTec.TorroTec_Resources.Resources.PValue + TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.Final,
                                    string.Empty, string.Empty, string.Empty, "EXPORT", false, "C", -1, false);

                                aField = 21;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ObsFirst", 10, FieldTypes.Integer_,
                                    TorroTec.TorroTec_Resources.Resources.NumberObserved + TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.First,
                                    string.Empty, string.Empty, string.Empty, "EXPORT", false, "C", 0, false);

                                aField = 22;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ObsMax", 10, FieldTypes.Integer_,
                                    TorroTec.TorroTec_Resources.Resources.NumberObserved + TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.Maximum,
                                    string.Empty, string.Empty, string.Empty, "EXPORT", false, "C", 0, false);

                                aField = 23;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ObsFinal", 10, FieldTypes.Integer_,
                                    TorroTec.TorroTec_Resources.Resources.NumberObserved + TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.Final,
                                    string.Empty, string.Empty, string.Empty, "EXPORT", false, "C", 0, false);

                                aField = 24;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ObsTotal", 10, FieldTypes.Integer_,
                                    TorroTec.TorroTec_Resources.Resources.NumberObserved + TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.Total,
                                    string.Empty, string.Empty, string.Empty, "EXPORT", false, "C", 0, false);

                                aField = 25;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ExpFirst", 10, FieldTypes.Numeric,
                                    TorroTec.TorroTec_Resources.Resources.NumberExpected + TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.First,
                                    string.Empty, string.Empty, string.Empty, "EXPORT", false, "C", 2, false);

                                aField = 26;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ExpMax", 10, FieldTypes.Numeric,
                                    TorroTec.TorroTec_Resources.Resources.NumberExpected + TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.Maximum,
                                    string.Empty, string.Empty, string.Empty, "EXPORT", false, "C", 2, false);

                                aField = 27;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "ExpFinal", 10, FieldTypes.Numeric,
                                    TorroTec.TorroTec_Resources.Resources.NumberExpected + TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.Final,
                                    string.Empty, string.Empty, string.Empty, "EXPORT", false, "C", 2, false);

                                // The day and count columns from 28 to 31 are 5-wide integers.
                                aField = 28;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "DaysFirst", 5, FieldTypes.Integer_,
                                    TorroTec.TorroTec_Resources.Resources.DaysToFirstSignal, string.Empty,
                                    string.Empty, string.Empty, "EXPORT", false, "C", 0, false);

                                aField = 29;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "DaysTotal", 5, FieldTypes.Integer_,
                                    TorroTec.TorroTec_Resources.Resources.TotalDaysInCluster, string.Empty,
                                    string.Empty, string.Empty, "EXPORT", false, "C", 0, false);

                                aField = 30;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "NumSignals", 5, FieldTypes.Integer_,
                                    TorroTec.TorroTec_Resources.Resources.NumberOfSignals, string.Empty,
                                    string.Empty, string.Empty, "EXPORT", false, "C", 0, false);

                                aField = 31;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "NumLocs", 5, FieldTypes.Integer_,
                                    TorroTec.TorroTec_Resources.Resources.NumberOfLocations, string.Empty,
                                    string.Empty, string.Empty, "EXPORT", false, "C", 0, false);

                                aField = 32;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "Radius", 5, FieldTypes.Double_,
                                    TorroTec.TorroTec_Resources.Resources.Radius, string.Empty,
                                    string.Empty, string.Empty, "EXPORT", false, "C", 0, false);

                                // The coordinates are the only fields here with 5 decimals.
                                aField = 33;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "CoordX", 5, FieldTypes.Double_, "X", string.Empty,
                                    string.Empty, string.Empty, "EXPORT", false, "C", 5, false);

                                aField = 34;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "CoordY", 5, FieldTypes.Double_, "Y", string.Empty,
                                    string.Empty, string.Empty, "EXPORT", false, "C", 5, false);
                                break;

                            case ClusterAnalysisMethod.SpatialMultinomial:
                                break;

                            case ClusterAnalysisMethod.CusumMild:
                            case ClusterAnalysisMethod.CusumMedium:
                            case ClusterAnalysisMethod.CusumUltra:
                            case ClusterAnalysisMethod.MovingAverage:
                            case ClusterAnalysisMethod.ExponentialWeightedMovingAverage:

                                // The CUSUM and moving-average summary has nine fields, and their
                                // names are in upper case, unlike the details table.
                                numFixedFields = 9;
                                TheOutputFields = new DataField[numFixedFields + 1];
                                TheOutputFieldsOtherInfo = new DataFieldOtherInfo[numFixedFields + 1];

                                aField = 1;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "CLUSTCODE", 255, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.ClusterCode, string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);

                                aField = 2;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "CLUSTDESC", 255, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.ClusterDescription, string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);

                                aField = 3;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "PER_TOTAL", 255, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.PeriodTotal, string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);

                                aField = 4;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "MEAN", 200, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.Mean, string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);

                                aField = 5;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "STDDEV", 200, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.StandardDeviation, string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);

                                aField = 6;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "EWMA", 200, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.ExponentialWeightedMovingAverage, string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);

                                aField = 7;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "NUMSTDDEV", 200, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.StandardDeviationsAboveTheMean, string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);

                                aField = 8;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "CUSUM", 200, FieldTypes.Text, "CUSUM", string.Empty,
                                    "HIDABLE", "NOTFIXED_HIDABLE", "EXPORT", true, "C", 0, true);

                                // CLUSTDATES is hidden and not exported, like ClustDates in the
                                // scan layout.
                                aField = 9;
                                MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                                    "CLUSTDATES", 200, FieldTypes.Text,
                                    TorroTec.TorroTec_Resources.Resources.ClusterDates, string.Empty,
                                    "HIDDEN", "HIDDEN", "NO_EXPORT", false, "L", 0, false);
                                break;

                            default:
                                // This message comes from a resource string.
                                throw new ArgumentException(TorroTec.TorroTec_Resources.Resources.UnknownClusterAnalysisMethod);
                        }

                        // This reserves the same 200 summary slots after the fixed summary fields.
                        coreFieldCount = numFixedFields;
                        firstSummaryColumn = coreFieldCount + 1;
                        // For example, 34 fixed fields give 235 fields plus slot 0, and 9 give
                        // 210.
                        cumNumFields = numFixedFields + 200 + 1;
                        Array.Resize(ref TheOutputFields, cumNumFields + 1);
                        Array.Resize(ref TheOutputFieldsOtherInfo, cumNumFields + 1);

                        // The same column variable as in the details table drives the summary
                        // columns.
                        DefineSummaryColumns(Globals.Analysis.ClusterAlertsColumnVariable, TheStartDate, TheEndDate, TheTimeInterval,
                            ref editStatus, ref tempEditStatus, addStatus, firstSummaryColumn, ref TheOutputFields,
                            ref TheOutputFieldsOtherInfo, TheLabDataFields, TheSummaryColumnHeadings);
                        break;

                    case "DashboardMetaDataMacros":

                        // Four plain columns with empty statuses and no alignment.
                        cumNumFields = 4;
                        TheOutputFields = new DataField[cumNumFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[cumNumFields + 1];

                        aField = 1;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "TableIndex", 3, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.TableIndex, string.Empty,
                            string.Empty, string.Empty, string.Empty, false, string.Empty, 0, false);

                        aField = 2;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "MacroName", 200, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.MacroName, string.Empty,
                            string.Empty, string.Empty, string.Empty, false, string.Empty, 0, false);

                        aField = 3;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "ReportName", 200, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.ReportName, string.Empty,
                            string.Empty, string.Empty, string.Empty, false, string.Empty, 0, false);

                        aField = 4;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "ORG_NAME", 50, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.Organism, string.Empty,
                            string.Empty, string.Empty, string.Empty, false, string.Empty, 0, false);
                        break;

                    case "DashboardMetaDataFieldNames":

                        // Five columns: table index, field index, field name, field description
                        // and screen display status.
                        cumNumFields = 5;
                        TheOutputFields = new DataField[cumNumFields + 1];
                        TheOutputFieldsOtherInfo = new DataFieldOtherInfo[cumNumFields + 1];

                        aField = 1;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "TableIndex", 3, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.TableIndex, string.Empty,
                            string.Empty, string.Empty, string.Empty, false, string.Empty, 0, false);

                        aField = 2;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "FieldIndex", 3, FieldTypes.Integer_,
                            TorroTec.TorroTec_Resources.Resources.ColumnIndex, string.Empty,
                            string.Empty, string.Empty, string.Empty, false, string.Empty, 0, false);

                        aField = 3;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "FieldName", 10, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.FieldName, string.Empty,
                            string.Empty, string.Empty, string.Empty, false, string.Empty, 0, false);

                        aField = 4;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "FieldDesc", 50, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.FieldDescription, string.Empty,
                            string.Empty, string.Empty, string.Empty, false, string.Empty, 0, false);

                        aField = 5;
                        MakeOutputFieldDefinition(ref aField, ref TheOutputFields, ref TheOutputFieldsOtherInfo,
                            "ScreenDisp", 10, FieldTypes.Text,
                            TorroTec.TorroTec_Resources.Resources.ScreenDisplayStatus, string.Empty,
                            string.Empty, string.Empty, string.Empty, false, string.Empty, 0, false);
                        break;

                    // Nothing after the switch reads cumNumFields, so this branch needs no count.
                    default:
                        break;
                }
            }

            // The primary key is inserted as field 1. Slot 0 stays empty and every existing field
            // moves up one position, so positions set above are offset by one in the result. The
            // core field count grows to match.
            if (includePrimaryKey)
            {
                // The row index takes position 1, so a core count of 14 becomes 15.
                coreFieldCount++;
                // Concat builds a new array from an empty slot 0, the row index field, and then
                // every field from index 1 on. For example, 215 fields become 216 plus slot 0.
                TheOutputFields = new[]
                {
                    new DataField()
                }.Concat(new[]
                {
                    new DataField
                    {
                        // The type is the string INTEGER, not one of the FieldTypes members used
                        // above.
                        dbName = DatabaseHelper.RowIndexColumnName,
                        dbType = "INTEGER"
                    }
                }).Concat(TheOutputFields.Skip(1)).ToArray();
                // The other-info array is rebuilt in the same way, so both arrays keep matching
                // indexes.
                TheOutputFieldsOtherInfo = new[]
                {
                    new DataFieldOtherInfo()
                }.Concat(new[]
                {
                    new DataFieldOtherInfo
                    {
                        // The row index column is hidden on screen, in print and in export.
                        ColumnScreenStatus = "HIDDEN",
                        ColumnPrintStatus = "HIDDEN",
                        ColumnExportStatus = "HIDDEN",
                        ExcludeEmptyColumn = false
                    }
                }).Concat(TheOutputFieldsOtherInfo.Skip(1)).ToArray();
            }

            // Tables that never set coreFieldCount return 0, or 1 when a primary key was added.
            TheNumCoreFields = coreFieldCount;
		}
		#endregion
	}
}
