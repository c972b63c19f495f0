/*
 * Builds the column definitions for line listing reports into two parallel 1-based arrays, one of
 * DataField entries and one of display metadata, and grows both arrays and the caller's column
 * count as it goes. DefineLineListingFields lays out up to three blocks in a fixed order: leading
 * columns chosen by study name, one column per lab data field, and then fifteen alert columns.
 * Each column goes through MakeOutputFieldDefinition, which hands the data part to
 * modDatabaseTools.DefineDataField and writes the visibility, alignment and styling metadata at
 * the same index. The static status strings carry visibility from one call to the next, so the
 * order of the assignments before each alert column matters. DefineFont is a separate helper that
 * copies font attributes into a FontInfo.
 */
using System;
using System.Data;
using System.Data.Odbc;
using System.Data.SQLite;
using System.Linq;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal static partial class modReports
    {
        /// <summary>
        /// Visibility settings for the alert columns. They are shared between calls and overwritten
        /// by DefineLineListingFields before each group of alert columns.
        /// </summary>
        private static string s_printStatus;
        private static string s_screenStatus;
        /// <summary>
        /// Export setting for the alert columns: empty when they are shown and NO_EXPORT when they
        /// are hidden. Unlike the screen and print settings, it is not passed for the MacroName
        /// column of ordinary listings.
        /// </summary>
        private static string s_exportStatus;
        /// <summary>
        /// Compared in DefineLineListingFields but not assigned in this file. While it is
        /// unassigned it is null, which is not equal to AlertSummary, so that part of the
        /// low-frequency check then passes.
        /// </summary>
        private static string s_studyName;

// Linle listing report definition fields

        private static void DefineLineListingFields(string theStudyName, ref DataField[] theLabDataFields, ref DataField[] theOutputFields, ref DataFieldOtherInfo[] theOutputFieldsOtherInfo, ref int numLineListingFields)
        {
            // m is first the drug loop counter and later the last slot before the alert columns. j
            // holds the upper bound of s_labDrugs. numSkip counts the leading columns and stays 0
            // for STUDYDAT and the nosocomial listing.
            int i, j, m, numSkip = 0, fieldIndex;
            string theFieldName, theFieldAlignment;
            int theFieldIndex, theFieldDisplayMethods;
            string theFieldType, theFieldDescription, theFieldScreenSetting, theFieldPrintSetting, theFieldExportSetting, theFieldDefaultPadding;
            bool theFieldExcludeEmpty;
            bool multiMethods;
            // mustshow is never set to true in this method, so every column defined here gets
            // PadPrintField false.
            bool mustshow = false;

            // Cluster listings get four leading columns: report name, macro name, cluster number
            // and signal number. numLineListingFields grows by numSkip and the arrays are resized
            // to count + 1, because slot 0 is never filled.
            if (theStudyName == "IsolateListingClusters" || theStudyName == "ProfileListingClusters")
            {
                // All four cluster columns are centred, because nothing changes the alignment
                // until the lab loop resets it.
                theFieldAlignment = "C";
                numSkip = 4;
                // For example, with 10 lab fields numLineListingFields becomes 14 and both arrays
                // get 15 elements, indices 0 to 14.
                numLineListingFields += numSkip;
                Array.Resize(ref theOutputFields, numLineListingFields + 1);
                Array.Resize(ref theOutputFieldsOtherInfo, numLineListingFields + 1);
                               
                // ReportName and MacroName are hidden on screen and in print but still exported.
                // Both settings are reused by the two calls below and changed only before the
                // cluster columns.
                theFieldScreenSetting = "HIDDEN";
                theFieldPrintSetting = "HIDDEN";

                theFieldName = "ReportName";
                theFieldIndex = 100;
                theFieldType = FieldTypes.Text;
                theFieldDescription = Resources.ReportName;
                theFieldDefaultPadding = "";
                theFieldExportSetting = "EXPORT";
                theFieldExcludeEmpty = true;
                theFieldDisplayMethods = 0;
                // Slots 1 to 4 are fixed in this order, so the lab loop starts writing at slot 5
                // in the cluster case.
                fieldIndex = 1;
                MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref theFieldScreenSetting, ref theFieldPrintSetting, ref theFieldExportSetting, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);
                
                // The column name comes from CommonFields instead of a literal, the same name used
                // for the MacroName column of ordinary listings below.
                theFieldName = CommonFields.AnalysisOutput.MacroName;
                theFieldIndex = 254;
                theFieldType = FieldTypes.Text;
                theFieldDescription = Resources.MacroName;
                theFieldDefaultPadding = "";
                theFieldExportSetting = "EXPORT";
                theFieldExcludeEmpty = true;
                theFieldDisplayMethods = 0;
                fieldIndex = 2;
                MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref theFieldScreenSetting, ref theFieldPrintSetting, ref theFieldExportSetting, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);

                theFieldScreenSetting = "HIDABLE";
                // The cluster and signal number columns are hidable on screen and get an empty
                // print status, unlike the hidden name columns above.
                theFieldPrintSetting = string.Empty;

                theFieldName = "ClustNum1";
                theFieldIndex = 3;
                theFieldType = FieldTypes.Integer_;
                theFieldDescription = Resources.ClusterNumber;
                theFieldDefaultPadding = "";
                theFieldExportSetting = "EXPORT";
                theFieldExcludeEmpty = true;
                theFieldDisplayMethods = 0;
                fieldIndex = 3;
                MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref theFieldScreenSetting, ref theFieldPrintSetting, ref theFieldExportSetting, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);
                
                // Shares the length value 3 with ClustNum1. It is a separate column, labelled as
                // the signal number.
                theFieldName = "ClustNum";
                theFieldIndex = 3;
                theFieldType = FieldTypes.Integer_;
                theFieldDescription = Resources.SignalNumber;
                theFieldDefaultPadding = "";
                theFieldExportSetting = "EXPORT";
                theFieldExcludeEmpty = true;
                theFieldDisplayMethods = 0;
                fieldIndex = 4;
                MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref theFieldScreenSetting, ref theFieldPrintSetting, ref theFieldExportSetting, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);
            }
            else if (theStudyName != "STUDYDAT" && (theStudyName ?? "") != (modAnalysisRoutines.NosocomialListing.OutputRecordsetName ?? ""))
            {
                // This branch covers every study except the two cluster listings, STUDYDAT and the
                // nosocomial listing's recordset, and adds only a MacroName column at slot 1. The
                // excluded studies keep numSkip at 0, so their lab fields start at slot 1 with no
                // leading column.
                numSkip = 1;
                numLineListingFields += numSkip;
                Array.Resize(ref theOutputFields, numLineListingFields + 1);
                Array.Resize(ref theOutputFieldsOtherInfo, numLineListingFields + 1);

                theFieldName = CommonFields.AnalysisOutput.MacroName;
                theFieldIndex = 254;
                theFieldType = FieldTypes.Text;
                theFieldDescription = Resources.MacroName;
                theFieldDefaultPadding = "";
                theFieldExportSetting = "EXPORT";
                // Unlike the cluster branch, this MacroName column is kept even when empty and is
                // left aligned.
                theFieldExcludeEmpty = false;
                theFieldAlignment = "L";
                theFieldDisplayMethods = 0;
                fieldIndex = 1;
                // The screen and print settings come from the static s_screenStatus and
                // s_printStatus. These still hold whatever an earlier call left in them, because
                // they are only set further down in this method.
                MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref s_screenStatus, ref s_printStatus, ref theFieldExportSetting, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);
            }

            // Decides whether lab antibiotic fields come from more than one test method. Each
            // antibiotic field is mapped to the TestMethod of its first matching entry in
            // s_labDrugs, skipping slot 0, or to -1 when no drug entry matches. More than one
            // distinct value means multiMethods is true, so an unmatched field alongside matched
            // ones also counts as a second method.
            multiMethods = Enumerable.Count(Enumerable.Distinct(Enumerable.Select(Enumerable.Where(Enumerable.Skip(theLabDataFields, 1), f => (f.dbType ?? "") == (TorroTec.FieldTypes.Antibiotic ?? "")), 
                                                                f => Enumerable.Any(Enumerable.Skip(Globals.s_labDrugs, 1), d => (f.dbName ?? "") == (d.DrugCodeComplete ?? "")) ? (int)Enumerable.First(Enumerable.Skip(Globals.s_labDrugs, 1), d => ((f.dbName ?? "") == (d.DrugCodeComplete ?? ""))).TestMethod : -1))) > 1;
            // Lab fields are 1-based, and their count is numLineListingFields before the leading
            // columns were added, hence the subtraction of numSkip. Each lab field lands at output
            // slot i + numSkip, directly after those leading columns.
            for (i = 1; i <= numLineListingFields - numSkip; i++)
            {
                // These are reset for every lab field, so settings from an antibiotic or hidden
                // field never carry over to the next one. Any branch below that does not assign a
                // setting leaves it empty.
                theFieldScreenSetting = string.Empty;
                theFieldPrintSetting = string.Empty;
                theFieldAlignment = "L";
                
                // The lab field's dbLength becomes the column length and its dbType the column
                // type, so output columns keep the lab data's shape except where they are
                // overridden below.
                theFieldName = theLabDataFields[i].dbName;
                theFieldIndex = theLabDataFields[i].dbLength;
                theFieldType = theLabDataFields[i].dbType;
                {
                    var labField = theLabDataFields[i];
                    // Fields are classed in priority order: antibiotic type first, then fields
                    // flagged IsolateListing. Everything else is hidden on screen and in print but
                    // is still exported.
                    if ((labField.dbType ?? "") == (TorroTec.FieldTypes.Antibiotic ?? ""))
                    {
                        theFieldScreenSetting = "HIDABLE";
                        theFieldPrintSetting = "NOTFIXED_HIDABLE";

                        Strings.Left(theLabDataFields[i].dbName, 3);

                        // The raw dbName remains the description when no entry in s_labDrugs
                        // matches this field.
                        theFieldDescription = theLabDataFields[i].dbName;
                        // The search covers s_labDrugs from index 1 to its upper bound and stops
                        // at the first match. That is the same entry the multiMethods query picks
                        // with First after skipping slot 0, so both agree on which drug describes
                        // a field.
                        j = Information.UBound(Globals.s_labDrugs, 1);
                        for (m = 1; m <= j; m++)
                        {
                            var drug = Globals.s_labDrugs[m];
                            // The whole dbName is matched against DrugCodeComplete, and a null on
                            // either side is compared as an empty string.
                            if ((theLabDataFields[i].dbName ?? "") == (drug.DrugCodeComplete ?? ""))
                            {
                                // With multiple test methods and CombineTestMethods off, the
                                // complete display code is needed to tell columns for the same
                                // drug apart. Otherwise the short drug display code is used.
                                if (Globals.s_analysisOptions.CombineTestMethods==true ||  multiMethods == false)
                                {
                                    theFieldDescription = drug.DrugCodeDisplay;
                                }
                                else
                                {
                                    theFieldDescription = drug.DrugCodeCompleteDisplay;
                                }

                                break;
                            }
                        }

                        // Antibiotic results are right aligned. Every other lab field stays left
                        // aligned from the reset at the top of the loop.
                        theFieldAlignment = "R";
                        if (Globals.s_analysisOptions.CombineTestMethods==true)
                        {
                            // With test methods combined, the column length is forced to 6 no
                            // matter what the lab field's dbLength holds.
                            theFieldIndex = 6;
                        }
                    }
                    else if (labField.IsolateListing)
                    {
                        // Only PatientID is fixed on screen. The other isolate listing fields keep
                        // the empty screen setting and differ only in their print setting.
                        theFieldDescription = labField.Description;
                        {
                            var fieldDbName = labField.dbName ?? "";
                            if (fieldDbName == (CommonFields.Origin.PatientID ?? ""))
                            {
                                theFieldScreenSetting = "FIXED";
                                theFieldPrintSetting = "FIXED";
                            }
                            else if (fieldDbName == (CommonFields.Location.Ward ?? "") || fieldDbName == (CommonFields.Specimen.SpecimenDate ?? "") || fieldDbName == (CommonFields.Specimen.SpecimenType ?? ""))
                            {
                                theFieldPrintSetting = "NOTFIXED";
                            }
                            else if (fieldDbName == (CommonFields.Specimen.SpecimenNumber ?? "") || fieldDbName == (CommonFields.Microbiology.Organism ?? ""))
                            {
                                theFieldPrintSetting = "FIXED";
                            }
                            else
                            {
                                // Any isolate listing field not named above is treated like ward,
                                // specimen date and specimen type, and is not fixed in print.
                                theFieldPrintSetting = "NOTFIXED";
                            }
                        }
                    }
                    else
                    {
                        // Fields that are neither antibiotics nor flagged for isolate listing
                        // still get a column and are exported, but they are not shown.
                        theFieldScreenSetting = "HIDDEN";
                        theFieldPrintSetting = "HIDDEN";
                        theFieldDescription = labField.Description;
                    }
                }

                // The offset keeps lab fields from overwriting the numSkip leading columns already
                // placed at slots 1..numSkip.
                fieldIndex = i + numSkip;
                // Each lab column is exported and is dropped when all of its values are empty, in
                // contrast to the alert columns below.
                theFieldDefaultPadding = "";
                theFieldExportSetting = "EXPORT";
                theFieldExcludeEmpty = true;
                theFieldDisplayMethods = 0;
                // Every lab field gets a column even when it is hidden, so the number of slots
                // filled by this loop always equals the lab field count.
                MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref theFieldScreenSetting, ref theFieldPrintSetting, ref theFieldExportSetting, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);
            }

            // The microbiological alert columns are visible only for isolate alert line listings,
            // or for the IsolateAlerts study, when ShowMicrobiologicalAlerts is on. In every other
            // case they are hidden and excluded from export.
            if (Globals.Analysis.LineListingIsolateAlerts == true || Globals.Analysis.Study==AnalysisStudyTypes.IsolateAlerts)
            {
                // Both conditions must hold for the columns to be visible. This inner else and the
                // outer else give the same hidden and NO_EXPORT result.
                if (Globals.s_analysisAlerts.ShowMicrobiologicalAlerts==true)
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
            }
            else
            {
                // On this path LineListingIsolateAlerts is false, so the later low-frequency and
                // invalid data checks also take their hidden branch. All fifteen alert columns
                // then end up hidden and unexported.
                s_screenStatus = "HIDDEN";
                s_printStatus = "HIDDEN";
                s_exportStatus = "NO_EXPORT";
            }

            // m marks the end of the leading and lab columns. Fifteen alert-related columns always
            // follow at m+1..m+15, whether they are shown or hidden, so the column layout stays
            // fixed.
            m = numLineListingFields;
            // Continuing the example of 14 columns, m is 14, the count becomes 29, the arrays get
            // 30 elements, and the alert columns take slots 15 to 29. The caller receives 29
            // through the ref parameter.
            numLineListingFields = m + 15;
            Array.Resize(ref theOutputFields, numLineListingFields + 1);
            Array.Resize(ref theOutputFieldsOtherInfo, numLineListingFields + 1);

            theFieldDefaultPadding = "";
            // Alert columns are kept even when every value is empty, unlike the lab fields.
            theFieldExcludeEmpty = false;
            theFieldDisplayMethods = 0;

            // ALERT through OTHER_AL, slots m+1 to m+12, all share the statuses set by the
            // microbiological alert check above.
            fieldIndex = m + 1;
            theFieldName = "ALERT";
            // Boolean flag columns use length 1 and centre alignment. The text columns PRIORITY,
            // ALERT_ORG and ALERT_TEXT use their own lengths and are left aligned.
            theFieldIndex = 1;
            theFieldType = FieldTypes.Boolean_;
            theFieldDescription = Resources.Alert;
            theFieldAlignment = "C";
            MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);

            fieldIndex = m + 2;
            theFieldName = "PRIORITY";
            theFieldIndex = 15;
            theFieldType = FieldTypes.Text;
            theFieldDescription = Resources.Priority;
            theFieldAlignment = "L";
            MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);

            fieldIndex = m + 3;
            theFieldName = "ALERT_ORG";
            theFieldIndex = 40;
            theFieldType = FieldTypes.Text;
            theFieldDescription = Resources.Organisms;
            theFieldAlignment = "L";
            MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);

            fieldIndex = m + 4;
            theFieldName = "ALERT_TEXT";
            theFieldIndex = 200;
            theFieldType = FieldTypes.Text;
            theFieldDescription = Resources.MicrobiologicalAlerts;
            theFieldAlignment = "L";
            MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);

            fieldIndex = m + 5;
            theFieldName = "QUAL_CONT";
            theFieldIndex = 1;
            theFieldType = FieldTypes.Boolean_;
            theFieldDescription = Resources.QualityControl;
            theFieldAlignment = "C";
            MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);

            fieldIndex = m + 6;
            theFieldName = "IMP_SPECIE";
            theFieldIndex = 1;
            theFieldType = FieldTypes.Boolean_;
            theFieldDescription = Resources.ImportantSpecies;
            theFieldAlignment = "C";
            MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);

            fieldIndex = m + 7;
            theFieldName = "IMP_RESIST";
            theFieldIndex = 1;
            theFieldType = FieldTypes.Boolean_;
            theFieldDescription = Resources.ImportantResistance;
            theFieldAlignment = "C";
            MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);

            fieldIndex = m + 8;
            theFieldName = "SAVE_ISOL";
            theFieldIndex = 1;
            theFieldType = FieldTypes.Boolean_;
            theFieldDescription = Resources.SaveTheIsolate;
            theFieldAlignment = "C";
            MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);

            fieldIndex = m + 9;
            theFieldName = "SEND_REF";
            theFieldIndex = 1;
            theFieldType = FieldTypes.Boolean_;
            theFieldDescription = Resources.SendToAReferenceLaboratory;
            theFieldAlignment = "C";
            MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);

            fieldIndex = m + 10;
            theFieldName = "INF_CONT";
            theFieldIndex = 1;
            theFieldType = FieldTypes.Boolean_;
            theFieldDescription = Resources.InfectionControl;
            theFieldAlignment = "C";
            MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);

            fieldIndex = m + 11;
            theFieldName = "RX_COMMENT";
            theFieldIndex = 1;
            theFieldType = FieldTypes.Boolean_;
            theFieldDescription = Resources.TherapyComment;
            theFieldAlignment = "C";
            MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);

            fieldIndex = m + 12;
            theFieldName = "OTHER_AL";
            theFieldIndex = 1;
            theFieldType = FieldTypes.Boolean_;
            theFieldDescription = Resources.OtherAlert;
            theFieldAlignment = "C";
            MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);

            // Low-frequency alerts are also hidden in the AlertSummary study. That check reads the
            // static s_studyName, not the theStudyName parameter.
            if (Globals.s_analysisAlerts.ShowLowFrequencyAlerts == true && (Globals.Analysis.LineListingIsolateAlerts == true && s_studyName != "AlertSummary"))
            {
                // Example: with low-frequency alerts on, LineListingIsolateAlerts true and
                // s_studyName holding AlertSummary, the else branch runs instead, and the
                // INFREQUENT column is hidden and kept out of export.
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

            // The statuses set just above affect only INFREQUENT, because the next check reassigns
            // all three before INVALID.
            fieldIndex = m + 13;
            theFieldName = "INFREQUENT";
            theFieldIndex = 1;
            theFieldType = FieldTypes.Boolean_;
            theFieldDescription = Resources.LowFrequency;
            theFieldAlignment = "C";
            MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);

            // The INVALID and INV_TEXT columns share this visibility setting.
            if (Globals.s_analysisAlerts.ShowInvalidData == true && Globals.Analysis.LineListingIsolateAlerts == true)
            {
                // Unlike the microbiological alert check, this one ignores the IsolateAlerts study
                // type, so the invalid data columns show only for isolate alert line listings.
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

            // INVALID and INV_TEXT close the block at m+14 and m+15, so the last slot of both
            // resized arrays is always filled.
            fieldIndex = m + 14;
            theFieldName = "INVALID";
            theFieldIndex = 1;
            theFieldType = FieldTypes.Boolean_;
            theFieldDescription = Resources.InvalidData;
            theFieldAlignment = "C";
            MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);

            fieldIndex = m + 15;
            theFieldName = "INV_TEXT";
            theFieldIndex = 200;
            theFieldType = FieldTypes.Text;
            theFieldDescription = Resources.InvalidValues;
            theFieldAlignment = "L";
            MakeOutputFieldDefinition(ref fieldIndex, ref theOutputFields, ref theOutputFieldsOtherInfo, ref theFieldName, ref theFieldIndex, ref theFieldType, ref theFieldDescription, ref theFieldDefaultPadding, ref s_screenStatus, ref s_printStatus, ref s_exportStatus, ref theFieldExcludeEmpty, ref theFieldAlignment, ref theFieldDisplayMethods, ref mustshow);
        }

        /// <summary>
        /// Defines the output column at currentIndex through DefineDataField, then fills in the
        /// display metadata at the same index. The arrays must already be sized past currentIndex.
        /// The fieldCategory argument carries the caller's default padding, fieldDecimalPoint
        /// carries the display methods value, and fieldPadding becomes PadPrintField.
        /// </summary>
        private static void MakeOutputFieldDefinition(ref int currentIndex, ref DataField[] fileField, ref DataFieldOtherInfo[] fileFieldMetadata,
            ref string FieldName, ref int fieldLength, ref string fieldType, ref string fieldDescription, ref string fieldCategory,
            ref string fieldColumnScreenStatus, ref string fieldColumnPrintStatus, ref string fieldColumnExportStatus,
            ref bool excludeEmptyColumn,  ref string fieldDataAlignment, ref int fieldDecimalPoint, ref bool fieldPadding)
        {
            string FieldSuperscript = "";
            string FieldVarName = "";
            string FieldDefaultValue = "";
            string FieldCellFormat = "";
            string FieldInvalidValues = "";
            // Every output column is defined with these flags set to true and the other attributes
            // left empty.
            bool fieldPrimaryKey = true;
            bool fieldRequired = true;
            bool fieldEditable = true;
            bool fieldNotCleanable = true;
            bool fieldCriticalForCALNEVIOOperations = true;

            // DefineDataField fills fileField at currentIndex. The metadata below is written at
            // the same index of the parallel array, which keeps the two arrays aligned index for
            // index, and is why the caller always resizes both together.
            modDatabaseTools.DefineDataField(ref currentIndex, ref fileField, ref FieldName, ref fieldLength, ref fieldType, ref fieldDescription, ref fieldCategory, ref FieldSuperscript, ref FieldVarName, ref FieldDefaultValue, ref FieldCellFormat, ref FieldInvalidValues, ref fieldPrimaryKey, ref fieldRequired, ref fieldEditable, ref fieldNotCleanable, ref fieldCriticalForCALNEVIOOperations);
            {
                // The writes go through a reference to the array slot, so they reach the stored
                // element whether DataFieldOtherInfo is a class or a struct.
                ref var metadata = ref fileFieldMetadata[currentIndex];
                metadata.ColumnScreenStatus = fieldColumnScreenStatus;
                metadata.ColumnPrintStatus = fieldColumnPrintStatus;
                metadata.ColumnExportStatus = fieldColumnExportStatus;
                metadata.ExcludeEmptyColumn = excludeEmptyColumn;
                metadata.PadPrintField = fieldPadding;
                // Per-cell styling is fetched only for isolate alert studies that show
                // microbiological alerts, or for isolate listings with line listing alerts turned
                // on. This is decided from global state for every column, whatever its own
                // visibility.
                metadata.FetchCellStyle = (Globals.s_analysisAlerts.ShowMicrobiologicalAlerts == true && Globals.Analysis.Study == AnalysisStudyTypes.IsolateAlerts) || (Globals.Analysis.LineListingIsolateAlerts == true && Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing) ? true : false;
                metadata.DecimalPoint = fieldDecimalPoint;
                // Alignment codes other than L, R or C, including null, leave DataAlignment
                // unchanged.
                switch (fieldDataAlignment ?? "")
                {
                    case "L":
                        {
                            metadata.DataAlignment = "LEFT";
                            break;
                        }

                    case "R":
                        {
                            metadata.DataAlignment = "RIGHT";
                            break;
                        }

                    case "C":
                        {
                            metadata.DataAlignment = "CENTER";
                            break;
                        }
                }
            }
        }

        /// <summary>
        /// Copies the given font attributes into TheFont. Every parameter is passed by reference,
        /// but only TheFont is changed.
        /// </summary>
        public static void DefineFont(ref TorroTec.FontInfo TheFont, ref string TheFontName, ref int TheFontSize, ref int TheFontCharSet, ref bool TheFontBold, ref bool TheFontItalics, ref bool TheFontUnderline)
        {
            // Because TheFont is passed by reference, the caller's own variable is updated even if
            // FontInfo is a value type. The TheFontItalics argument is stored in the TheFontItalic
            // member.
            TheFont.TheFontName = TheFontName;
            TheFont.TheFontSize = TheFontSize;
            TheFont.TheFontCharSet = TheFontCharSet;
            TheFont.TheFontBold = TheFontBold;
            TheFont.TheFontItalic = TheFontItalics;
            TheFont.TheFontUnderline = TheFontUnderline;
        }
    }
}
