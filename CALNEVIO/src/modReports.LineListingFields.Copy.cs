/*
 * Builds the ordered column definitions for an isolate line listing. Up to four report and cluster
 * columns come first, then one column per laboratory data field, then fifteen alert and
 * data-quality flag columns. DefineLineListingFields grows the two 1-based output arrays and fills
 * them slot by slot through MakeOutputFieldDefinition. MakeOutputFieldDefinition sends the basic
 * field properties to DefineDataField and writes the screen, print and export status, alignment
 * and cell-style flag into the matching metadata slot. The alert columns take their statuses from
 * the module-wide s_screenStatus, s_printStatus and s_exportStatus, and these keep the last values
 * set here after the method returns. DefineFont copies five font settings into a FontInfo record.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal static partial class modReports
    {
        /// <summary>
        /// On entry numLineListingFields must equal the number of lab fields to list, indexed 1..n
        /// in theLabDataFields. On exit it is n plus any prefix columns plus 15, and both output
        /// arrays are one longer than that, so index 0 stays unused. For a STUDYDAT or nosocomial
        /// listing the arrays are not resized before the lab-field loop, so they must already hold
        /// n+1 slots.
        /// </summary>
        private static void DefineLineListingFields(string theStudyName, ref DataField[] theLabDataFields, ref DataField[] theOutputFields, ref DataFieldOtherInfo[] theOutputFieldsOtherInfo, ref int numLineListingFields)
        {
            // Counts the columns placed before the lab fields. It shifts every lab field's output
            // index and is subtracted back out to get the lab-field loop count.
            int numClusterFields = 0;
            int a;
            string FieldName;
            int fieldLength;
            string fieldType;
            string fieldDescription;
            // This flag is never changed in the cluster and lab-field calls. Because it is the
            // last argument, it fills the padding parameter there, so those columns are never
            // padded.
            bool excludeEmptyColumn = false;
            string fieldCategory;
            int fieldDecimalPoint;
            bool fieldPadding;
            string fieldColumnScreenStatus, fieldColumnPrintStatus;
            string fieldColumnExportStatus;
            string fieldDataAlignment;
            int c;
            bool drugHasTestMethods = false;
            string aText;
            int loopCounter;
            int columnCounter;
            int outputRows;
            int currentIndex;
            string outputCategory;
            string hidableStatus;
            bool excludeEmptyOutput;

            // The non-short-circuit | evaluates both comparisons; either study name adds four
            // leading columns: report name, macro name and two cluster numbers.
            if (theStudyName == "IsolateListingClusters" | theStudyName == "ProfileListingClusters")
            {
                fieldCategory = "C";
                numClusterFields = 4;
                numLineListingFields = numLineListingFields + numClusterFields;
                // The array length is count + 1 because the arrays are 1-based. For example, 30
                // lab fields plus 4 cluster fields give a length of 35, with slots 1..34 used.
                Array.Resize(ref theOutputFields, numLineListingFields + 1);
                Array.Resize(ref theOutputFieldsOtherInfo, numLineListingFields + 1);

                // The report name and macro name are hidden on screen and in print but still
                // marked EXPORT, so they appear only in exported output.
                fieldColumnScreenStatus = "HIDDEN";
                fieldColumnPrintStatus = "HIDDEN";
                FieldName = "ReportName";
                fieldLength = 100;
                fieldType = FieldTypes.Text;
                fieldDescription = Resources.ReportName;
                currentIndex = 1;
                outputCategory = "";
                fieldColumnExportStatus = "EXPORT";
                excludeEmptyOutput = true;
                fieldDecimalPoint = 0;
                // Arguments are matched by position. outputCategory fills the category parameter,
                // excludeEmptyOutput fills the exclude-empty flag, fieldCategory ("C") fills the
                // alignment parameter (giving CENTER), and excludeEmptyColumn fills the padding
                // flag.
                MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref outputCategory, ref fieldColumnScreenStatus, ref fieldColumnPrintStatus, ref fieldColumnExportStatus, ref excludeEmptyOutput, ref fieldCategory, ref fieldDecimalPoint, ref excludeEmptyColumn);
                FieldName = CommonFields.AnalysisOutput.MacroName;
                fieldLength = 254;
                fieldType = FieldTypes.Text;
                fieldDescription = Resources.MacroName;
                currentIndex = 2;
                outputCategory = "";
                fieldColumnExportStatus = "EXPORT";
                excludeEmptyOutput = true;
                fieldDecimalPoint = 0;
                MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref outputCategory, ref fieldColumnScreenStatus, ref fieldColumnPrintStatus, ref fieldColumnExportStatus, ref excludeEmptyOutput, ref fieldCategory, ref fieldDecimalPoint, ref excludeEmptyColumn);
                // Clears the HIDDEN values so the two cluster-number columns are not hidden in
                // print.
                fieldColumnScreenStatus = string.Empty;
                fieldColumnPrintStatus = string.Empty;
                FieldName = "ClustNum1";
                fieldLength = 3;
                fieldType = FieldTypes.Integer_;
                fieldDescription = Resources.ClusterNumber;
                currentIndex = 3;
                outputCategory = "";
                hidableStatus = "HIDABLE";
                fieldColumnExportStatus = "EXPORT";
                excludeEmptyOutput = true;
                fieldDecimalPoint = 0;
                // hidableStatus takes the screen-status slot, so cluster numbers are HIDABLE on
                // screen while the print status stays empty.
                MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref outputCategory, ref hidableStatus, ref fieldColumnPrintStatus, ref fieldColumnExportStatus, ref excludeEmptyOutput, ref fieldCategory, ref fieldDecimalPoint, ref excludeEmptyColumn);
                FieldName = "ClustNum";
                fieldLength = 3;
                fieldType = FieldTypes.Integer_;
                fieldDescription = Resources.SignalNumber;
                currentIndex = 4;
                outputCategory = "";
                hidableStatus = "HIDABLE";
                fieldColumnExportStatus = "EXPORT";
                excludeEmptyOutput = true;
                fieldDecimalPoint = 0;
                MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref outputCategory, ref hidableStatus, ref fieldColumnPrintStatus, ref fieldColumnExportStatus, ref excludeEmptyOutput, ref fieldCategory, ref fieldDecimalPoint, ref excludeEmptyColumn);
            }
            else if ((theStudyName ?? "") != "STUDYDAT")
            {
                // A STUDYDAT listing, or a listing whose name matches the nosocomial output
                // recordset, gets no leading column, and numClusterFields stays 0. Every other
                // study name gets exactly one macro-name column at index 1.
                if ((theStudyName ?? "") != (modAnalysisRoutines.NosocomialListing.OutputRecordsetName ?? ""))
                {
                    {
                        numClusterFields = 1;
                        numLineListingFields = numLineListingFields + numClusterFields;
                        Array.Resize(ref theOutputFields, numLineListingFields + 1);
                        Array.Resize(ref theOutputFieldsOtherInfo, numLineListingFields + 1);
                        currentIndex = 1;
                        FieldName = CommonFields.AnalysisOutput.MacroName;
                        fieldLength = 254;
                        fieldType = FieldTypes.Text;
                        fieldDescription = Resources.MacroName;
                        outputCategory = "";
                        fieldColumnExportStatus = "EXPORT";
                        excludeEmptyColumn = false;
                        // "L" reaches the alignment parameter by position, so this column is
                        // left-aligned.
                        fieldCategory = "L";
                        fieldDecimalPoint = 0;
                        fieldPadding = false;
                        // Screen and print status come from the shared s_screenStatus and
                        // s_printStatus as they stand on entry. This method assigns them only
                        // later, for the alert columns.
                        MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref outputCategory, ref s_screenStatus, ref s_printStatus, ref fieldColumnExportStatus, ref excludeEmptyColumn, ref fieldCategory, ref fieldDecimalPoint, ref fieldPadding);
                    }
                }
            }

            // True when the antibiotic fields map to more than one distinct test method. Each
            // antibiotic field maps to the TestMethod of the first drug whose DrugCodeComplete
            // equals its dbName, or to -1 when no drug matches. For example, two fields on one
            // test method give 1 value (false). One matched field plus one unmatched field give a
            // test method and -1, which is 2 values (true).
            drugHasTestMethods = theLabDataFields.Skip(1).Where(f => (f.dbType ?? "") == (FieldTypes.Antibiotic ?? "")).Select(f => Globals.s_labDrugs.Skip(1).Any(d => (f.dbName ?? "") == (d.DrugCodeComplete ?? "")) ? (int)Globals.s_labDrugs.Skip(1).First(d => (f.dbName ?? "") == (d.DrugCodeComplete ?? "")).TestMethod : -1).Distinct().Count() > 1;
            // loopCounter is the original lab-field count, because the prefix columns were added
            // to numLineListingFields above.
            for (a = 1, loopCounter = numLineListingFields - numClusterFields; a <= loopCounter; a++)
            {
                fieldColumnScreenStatus = string.Empty;
                fieldColumnPrintStatus = string.Empty;
                fieldCategory = "L";
                // By default the column takes its name, length and type from the lab field; the
                // antibiotic branch may shorten the length.
                FieldName = theLabDataFields[a].dbName;
                fieldLength = theLabDataFields[a].dbLength;
                fieldType = theLabDataFields[a].dbType;
                var withBlock1 = theLabDataFields[a];
                switch (withBlock1.dbType ?? "")
                {
                    case var @case when @case == (FieldTypes.Antibiotic ?? ""):
                        {
                            {
                                var withBlock = theLabDataFields[a];
                                fieldColumnScreenStatus = "HIDABLE";
                                fieldColumnPrintStatus = "NOTFIXED_HIDABLE";
                                aText = Strings.Left(withBlock.dbName, 3);
                                // If no entry in s_labDrugs matches, the raw field name becomes
                                // the column header.
                                fieldDescription = withBlock.dbName;
                                var loopTo = Information.UBound(Globals.s_labDrugs, 1);
                                // Index 0 of s_labDrugs is skipped, matching the 1-based layout
                                // used throughout.
                                for (c = 1; c <= loopTo; c++)
                                {
                                    if ((withBlock.dbName ?? "") == (Globals.s_labDrugs[c].DrugCodeComplete ?? ""))
                                    {
                                        // The short drug code is enough when test methods are
                                        // merged or all antibiotics share one method. Otherwise
                                        // the full display code keeps columns for the same drug
                                        // under different methods distinguishable.
                                        if (Globals.s_analysisOptions.CombineTestMethods | !drugHasTestMethods)
                                        {
                                            fieldDescription = Globals.s_labDrugs[c].DrugCodeDisplay;
                                        }
                                        else
                                        {
                                            fieldDescription = Globals.s_labDrugs[c].DrugCodeCompleteDisplay;
                                        }

                                        // Stops at the first matching drug, so a duplicate code
                                        // later in the list is never used.
                                        break;
                                    }
                                }

                                // "R" reaches the alignment parameter, so result columns are
                                // right-aligned.
                                fieldCategory = "R";
                                // With combined test methods every antibiotic column is fixed at 6
                                // characters, whatever its stored dbLength.
                                if (Globals.s_analysisOptions.CombineTestMethods)
                                    fieldLength = 6;
                            }

                            break;
                        }

                    default:
                        {
                            // Fields not flagged for the isolate listing are still output and
                            // exported, but are hidden on screen and in print.
                            if (withBlock1.IsolateListing)
                            {
                                fieldDescription = withBlock1.Description;
                                switch (withBlock1.dbName ?? "")
                                {
                                    case var case1 when case1 == (CommonFields.Origin.PatientID ?? ""):
                                        {
                                            // Patient ID is the only field fixed on screen as well
                                            // as in print; every other visible field keeps an
                                            // empty screen status.
                                            fieldColumnScreenStatus = "FIXED";
                                            fieldColumnPrintStatus = "FIXED";
                                            break;
                                        }

                                    case var case2 when case2 == (CommonFields.Location.Ward ?? ""):
                                    case var case3 when case3 == (CommonFields.Specimen.SpecimenDate ?? ""):
                                    case var case4 when case4 == (CommonFields.Specimen.SpecimenType ?? ""):
                                        {
                                            // These fields get the same result as the default
                                            // branch below, NOTFIXED in print.
                                            fieldColumnPrintStatus = "NOTFIXED";
                                            break;
                                        }

                                    case var case5 when case5 == (CommonFields.Specimen.SpecimenNumber ?? ""):
                                    case var case6 when case6 == (CommonFields.Microbiology.Organism ?? ""):
                                        {
                                            // Specimen number and organism stay fixed in print
                                            // next to patient ID.
                                            fieldColumnPrintStatus = "FIXED";
                                            break;
                                        }

                                    default:
                                        {
                                            fieldColumnPrintStatus = "NOTFIXED";
                                            break;
                                        }
                                }
                            }
                            else
                            {
                                fieldColumnScreenStatus = "HIDDEN";
                                fieldColumnPrintStatus = "HIDDEN";
                                fieldDescription = withBlock1.Description;
                            }

                            break;
                        }
                }

                // Shifts each lab field past the leading columns. For example, with 4 cluster
                // columns, lab field 1 goes to slot 5 and lab field 30 to slot 34.
                currentIndex = a + numClusterFields;
                outputCategory = "";
                fieldColumnExportStatus = "EXPORT";
                // By position this fills the exclude-empty flag, while the last argument fills the
                // padding flag.
                excludeEmptyOutput = true;
                fieldDecimalPoint = 0;
                MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref outputCategory, ref fieldColumnScreenStatus, ref fieldColumnPrintStatus, ref fieldColumnExportStatus, ref excludeEmptyOutput, ref fieldCategory, ref fieldDecimalPoint, ref excludeEmptyColumn);
            }

            // The shared statuses set here apply to all twelve columns from ALERT to OTHER_AL.
            // They are visible only when alerts are shown and the run is either an alert line
            // listing or an isolate-alert study; otherwise they are hidden and not exported.
            if (Globals.Analysis.LineListingIsolateAlerts | Globals.Analysis.Study == AnalysisStudyTypes.IsolateAlerts)
            {
                if (Globals.s_analysisAlerts.ShowMicrobiologicalAlerts)
                {
                    // Empty status strings carry none of the HIDDEN or NO_EXPORT markers used in
                    // the else branches.
                    s_screenStatus = string.Empty;
                    s_printStatus = string.Empty;
                    s_exportStatus = string.Empty;
                }
                else
                {
                    s_screenStatus = "HIDDEN";
                    s_printStatus = "HIDDEN";
                    s_exportStatus = "NO_EXPORT";
                }
            }
            else
            {
                s_screenStatus = "HIDDEN";
                s_printStatus = "HIDDEN";
                s_exportStatus = "NO_EXPORT";
            }

            // outputRows keeps the count before the 15 flag columns are appended. For example, 34
            // existing columns put ALERT at slot 35 and INV_TEXT at slot 49, in arrays of length
            // 50.
            outputRows = numLineListingFields;
            numLineListingFields += 15;
            Array.Resize(ref theOutputFields, numLineListingFields + 1);
            Array.Resize(ref theOutputFieldsOtherInfo, numLineListingFields + 1);
            // The first flag column uses columnCounter rather than currentIndex; both hold an
            // absolute slot number.
            columnCounter = outputRows + 1;
            FieldName = "ALERT";
            fieldLength = 1;
            fieldType = FieldTypes.Boolean_;
            fieldDescription = Resources.Alert;
            fieldCategory = "";
            excludeEmptyColumn = false;
            fieldDataAlignment = "C";
            fieldDecimalPoint = 0;
            fieldPadding = false;
            // From here on fieldCategory ("") and fieldDataAlignment are passed in their matching
            // positions, so alignment comes from fieldDataAlignment.
            MakeOutputFieldDefinition(ref columnCounter, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref fieldCategory, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref excludeEmptyColumn, ref fieldDataAlignment, ref fieldDecimalPoint, ref fieldPadding);

            currentIndex = outputRows + 2;
            FieldName = "PRIORITY";
            fieldLength = 15;
            fieldType = FieldTypes.Text;
            fieldDescription = Resources.Priority;
            fieldCategory = "";
            excludeEmptyColumn = false;
            fieldDataAlignment = "L";
            fieldDecimalPoint = 0;
            fieldPadding = false;
            MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref fieldCategory, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref excludeEmptyColumn, ref fieldDataAlignment, ref fieldDecimalPoint, ref fieldPadding);
            currentIndex = outputRows + 3;
            FieldName = "ALERT_ORG";
            fieldLength = 40;
            fieldType = FieldTypes.Text;
            fieldDescription = Resources.Organisms;
            fieldCategory = "";
            excludeEmptyColumn = false;
            fieldDataAlignment = "L";
            fieldDecimalPoint = 0;
            fieldPadding = false;
            MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref fieldCategory, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref excludeEmptyColumn, ref fieldDataAlignment, ref fieldDecimalPoint, ref fieldPadding);
            currentIndex = outputRows + 4;
            FieldName = "ALERT_TEXT";
            fieldLength = 200;
            fieldType = FieldTypes.Text;
            fieldDescription = Resources.MicrobiologicalAlerts;
            fieldCategory = "";
            excludeEmptyColumn = false;
            fieldDataAlignment = "L";
            fieldDecimalPoint = 0;
            fieldPadding = false;
            MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref fieldCategory, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref excludeEmptyColumn, ref fieldDataAlignment, ref fieldDecimalPoint, ref fieldPadding);
            currentIndex = outputRows + 5;
            FieldName = "QUAL_CONT";
            fieldLength = 1;
            fieldType = FieldTypes.Boolean_;
            fieldDescription = Resources.QualityControl;
            fieldCategory = "";
            excludeEmptyColumn = false;
            fieldDataAlignment = "C";
            fieldDecimalPoint = 0;
            fieldPadding = false;
            MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref fieldCategory, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref excludeEmptyColumn, ref fieldDataAlignment, ref fieldDecimalPoint, ref fieldPadding);
            currentIndex = outputRows + 6;
            FieldName = "IMP_SPECIE";
            fieldLength = 1;
            fieldType = FieldTypes.Boolean_;
            fieldDescription = Resources.ImportantSpecies;
            fieldCategory = "";
            excludeEmptyColumn = false;
            fieldDataAlignment = "C";
            fieldDecimalPoint = 0;
            fieldPadding = false;
            MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref fieldCategory, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref excludeEmptyColumn, ref fieldDataAlignment, ref fieldDecimalPoint, ref fieldPadding);
            currentIndex = outputRows + 7;
            FieldName = "IMP_RESIST";
            fieldLength = 1;
            fieldType = FieldTypes.Boolean_;
            fieldDescription = Resources.ImportantResistance;
            fieldCategory = "";
            excludeEmptyColumn = false;
            fieldDataAlignment = "C";
            fieldDecimalPoint = 0;
            fieldPadding = false;
            MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref fieldCategory, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref excludeEmptyColumn, ref fieldDataAlignment, ref fieldDecimalPoint, ref fieldPadding);
            currentIndex = outputRows + 8;
            FieldName = "SAVE_ISOL";
            fieldLength = 1;
            fieldType = FieldTypes.Boolean_;
            fieldDescription = Resources.SaveTheIsolate;
            fieldCategory = "";
            excludeEmptyColumn = false;
            fieldDataAlignment = "C";
            fieldDecimalPoint = 0;
            fieldPadding = false;
            MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref fieldCategory, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref excludeEmptyColumn, ref fieldDataAlignment, ref fieldDecimalPoint, ref fieldPadding);
            currentIndex = outputRows + 9;
            FieldName = "SEND_REF";
            fieldLength = 1;
            fieldType = FieldTypes.Boolean_;
            fieldDescription = Resources.SendToAReferenceLaboratory;
            fieldCategory = "";
            excludeEmptyColumn = false;
            fieldDataAlignment = "C";
            fieldDecimalPoint = 0;
            fieldPadding = false;
            MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref fieldCategory, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref excludeEmptyColumn, ref fieldDataAlignment, ref fieldDecimalPoint, ref fieldPadding);
            currentIndex = outputRows + 10;
            FieldName = "INF_CONT";
            fieldLength = 1;
            fieldType = FieldTypes.Boolean_;
            fieldDescription = Resources.InfectionControl;
            fieldCategory = "";
            excludeEmptyColumn = false;
            fieldDataAlignment = "C";
            fieldDecimalPoint = 0;
            fieldPadding = false;
            MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref fieldCategory, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref excludeEmptyColumn, ref fieldDataAlignment, ref fieldDecimalPoint, ref fieldPadding);
            currentIndex = outputRows + 11;
            FieldName = "RX_COMMENT";
            fieldLength = 1;
            fieldType = FieldTypes.Boolean_;
            fieldDescription = Resources.TherapyComment;
            fieldCategory = "";
            excludeEmptyColumn = false;
            fieldDataAlignment = "C";
            fieldDecimalPoint = 0;
            fieldPadding = false;
            MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref fieldCategory, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref excludeEmptyColumn, ref fieldDataAlignment, ref fieldDecimalPoint, ref fieldPadding);
            currentIndex = outputRows + 12;
            FieldName = "OTHER_AL";
            fieldLength = 1;
            fieldType = FieldTypes.Boolean_;
            fieldDescription = Resources.OtherAlert;
            fieldCategory = "";
            excludeEmptyColumn = false;
            fieldDataAlignment = "C";
            fieldDecimalPoint = 0;
            fieldPadding = false;
            MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref fieldCategory, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref excludeEmptyColumn, ref fieldDataAlignment, ref fieldDecimalPoint, ref fieldPadding);
            // Unlike the block above, this needs LineListingIsolateAlerts itself; an isolate-alert
            // study alone is not enough. It also reads the module field s_studyName, not
            // theStudyName, so the AlertSummary exclusion depends on that shared value.
            if (Globals.Analysis.LineListingIsolateAlerts && Globals.s_analysisAlerts.ShowLowFrequencyAlerts && s_studyName != "AlertSummary")
            {
                s_screenStatus = string.Empty;
                s_printStatus = string.Empty;
                s_exportStatus = string.Empty;
            }
            else
            {
                s_screenStatus = "HIDDEN";
                s_printStatus = "HIDDEN";
                s_exportStatus = "NO_EXPORT";
            }

            // The low-frequency status applies to this one column only; the statuses are reset
            // just below.
            currentIndex = outputRows + 13;
            FieldName = "INFREQUENT";
            fieldLength = 1;
            fieldType = FieldTypes.Boolean_;
            fieldDescription = Resources.LowFrequency;
            fieldCategory = "";
            excludeEmptyColumn = false;
            fieldDataAlignment = "C";
            fieldDecimalPoint = 0;
            fieldPadding = false;
            MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref fieldCategory, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref excludeEmptyColumn, ref fieldDataAlignment, ref fieldDecimalPoint, ref fieldPadding);
            // These statuses apply to the last two columns and remain in the shared fields after
            // the method returns.
            if (Globals.Analysis.LineListingIsolateAlerts && Globals.s_analysisAlerts.ShowInvalidData)
            {
                s_screenStatus = string.Empty;
                s_printStatus = string.Empty;
                s_exportStatus = string.Empty;
            }
            else
            {
                s_screenStatus = "HIDDEN";
                s_printStatus = "HIDDEN";
                s_exportStatus = "NO_EXPORT";
            }

            currentIndex = outputRows + 14;
            FieldName = "INVALID";
            fieldLength = 1;
            fieldType = FieldTypes.Boolean_;
            fieldDescription = Resources.InvalidData;
            fieldCategory = "";
            excludeEmptyColumn = false;
            fieldDataAlignment = "C";
            fieldDecimalPoint = 0;
            fieldPadding = false;
            MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref fieldCategory, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref excludeEmptyColumn, ref fieldDataAlignment, ref fieldDecimalPoint, ref fieldPadding);
            // INV_TEXT shares the invalid-data visibility with the INVALID flag, so the two
            // columns are shown or hidden together.
            currentIndex = outputRows + 15;
            FieldName = "INV_TEXT";
            fieldLength = 200;
            fieldType = FieldTypes.Text;
            fieldDescription = Resources.InvalidValues;
            fieldCategory = "";
            excludeEmptyColumn = false;
            fieldDataAlignment = "L";
            fieldDecimalPoint = 0;
            fieldPadding = false;
            MakeOutputFieldDefinition(ref currentIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref fieldCategory, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref excludeEmptyColumn, ref fieldDataAlignment, ref fieldDecimalPoint, ref fieldPadding);
        }

        /// <summary>
        /// Fills slot currentIndex of both arrays, so the caller must resize them first. The basic
        /// field properties go through DefineDataField. Status, empty-column, padding, decimal and
        /// alignment settings go into the metadata slot. All parameters are ref, so callers pass
        /// variables, not literals or expressions.
        /// </summary>
        private static void MakeOutputFieldDefinition(ref int currentIndex, ref DataField[] fileField, ref DataFieldOtherInfo[] fileFieldMetadata, ref string FieldName, ref int fieldLength, ref string fieldType, ref string fieldDescription, ref string fieldCategory, ref string fieldColumnScreenStatus, ref string fieldColumnPrintStatus, ref string fieldColumnExportStatus, ref bool excludeEmptyColumn, ref string fieldDataAlignment, ref int fieldDecimalPoint,
                                                        ref bool fieldPadding)

        {
            // Every output column gets the same fixed values for these extra field properties:
            // empty strings and true flags.
            string dbCS = "";
            string dpTL = "";
            string dpFDFile = "";
            string dpFDRef = "";
            string valueSets = "";
            bool CS = true;
            bool nullData = true;
            bool allNullData = true;
            bool validOnly = true;
            bool chkCvd = true;
            modDatabaseTools.DefineDataField(ref currentIndex, ref fileField, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref fieldCategory, ref dbCS, ref dpTL, ref dpFDFile, ref dpFDRef, ref valueSets, ref CS, ref nullData, ref allNullData, ref validOnly, ref chkCvd);
            // A ref local writes straight into the array slot. If DataFieldOtherInfo is a value
            // type, a plain copy would lose these assignments.
            ref var withBlock = ref fileFieldMetadata[currentIndex];
            withBlock.ColumnScreenStatus = fieldColumnScreenStatus;
            withBlock.ColumnPrintStatus = fieldColumnPrintStatus;
            withBlock.ColumnExportStatus = fieldColumnExportStatus;
            withBlock.ExcludeEmptyColumn = excludeEmptyColumn;
            withBlock.PadPrintField = fieldPadding;
            // && binds tighter than ||: the flag is true for an isolate-alert study showing
            // microbiological alerts, or for an isolate listing with alert line listing on. Within
            // one run every column gets the same value.
            withBlock.FetchCellStyle = Globals.s_analysisAlerts.ShowMicrobiologicalAlerts && Globals.Analysis.Study == AnalysisStudyTypes.IsolateAlerts || Globals.Analysis.LineListingIsolateAlerts && Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing;
            withBlock.DecimalPoint = fieldDecimalPoint;
            // Only "L", "R" and "C" set DataAlignment. Any other value, including "" or null,
            // leaves the slot's existing alignment unchanged.
            switch (fieldDataAlignment ?? "")
            {
                case "L":
                    {
                        withBlock.DataAlignment = "LEFT";
                        break;
                    }

                case "R":
                    {
                        withBlock.DataAlignment = "RIGHT";
                        break;
                    }

                case "C":
                    {
                        withBlock.DataAlignment = "CENTER";
                        break;
                    }
            }

        }

        /// <summary>
        /// Copies five values into the caller's FontInfo; because TheFont is passed by ref, the
        /// caller's variable is updated even if FontInfo is a value type. The TheFontItalics
        /// argument goes to the TheFontItalic member.
        /// </summary>
        public static void DefineFont(ref FontInfo TheFont, ref string TheFontName, ref int TheFontSize, ref bool TheFontBold, ref bool TheFontItalics, ref bool TheFontUnderline)
        {
            TheFont.TheFontName = TheFontName;
            TheFont.TheFontSize = TheFontSize;
            TheFont.TheFontBold = TheFontBold;
            TheFont.TheFontItalic = TheFontItalics;
            TheFont.TheFontUnderline = TheFontUnderline;
        }
    }
}
