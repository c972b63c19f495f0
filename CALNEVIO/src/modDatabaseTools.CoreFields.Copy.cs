/*
 * Builds two pieces of shared state: the table of core lab data-entry fields, and the list of
 * distinct breakpoint guidelines found in the antibiotics table's column names.
 * DefineCoreDataFields stores the core-field count in Globals.s_numLabDataFieldsWithoutAbx and
 * sizes the caller's DataField array from that count plus the slots of Globals.s_labDrugs. It then
 * hands each field's settings to DefineDataField, one call per field, with sequence numbers 1 to
 * 31. RetrieveBreakpointReferences rebuilds Globals.s_breakpointReferences from scratch. It scans
 * every column name of Globals.s_antibioticsTable that ends in "_DR", parses a guideline code and
 * a two-digit year from it, and appends each code not already listed. Globals.s_labDrugs and
 * Globals.s_antibioticsTable must be set before these methods run, since both are read without
 * checks.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using CALNEVIO;

namespace CALNEVIO
{
    static partial class modDatabaseTools
    {
        // defines all core database data entry fields
        public static void DefineCoreDataFields(ref TorroTec.DataField[] TheLabDataFields)
        {
            {
                // The count is stored before the array is sized, because the next line computes
                // the size from it. The value 31 equals the number of DefineDataField calls below,
                // whose sequence numbers run from 1 to 31. Adding or removing a core field means
                // changing this number and renumbering every later field.
                Globals.s_numLabDataFieldsWithoutAbx = 31;
                // The caller's array is replaced rather than grown, so anything it held is
                // dropped. Its length is 31 + UBound(s_labDrugs, 1) + 1. For example, if
                // s_labDrugs has an upper bound of 20, the new array has 52 elements, indexed 0 to
                // 51, which leaves room beyond the 31 core fields.
                TheLabDataFields = new TorroTec.DataField[Globals.s_numLabDataFieldsWithoutAbx + Information.UBound(Globals.s_labDrugs, 1) + 1];
                // Each field gets its own set of locals because DefineDataField takes every
                // argument by ref. A value it writes back into one of them stays with that call
                // and cannot carry into the next field's settings. Country, at sequence 1, is
                // hidden, three characters wide, and has every flag set except the duplicates
                // check.
                int argFieldSeq = 1;
                // Each field name comes from a CommonFields group (Hidden, Origin, Location,
                // Specimen, Microbiology, Other). For all 31 fields, the section passed further
                // down is the matching DataFieldSections value, so keep the two aligned when
                // adding a field.
                string argmyFieldName = TorroTec.CommonFields.Hidden.Country_A;
                int argmyFieldWidth = 3;
                // Every field is typed Text except the four Date_ fields: DateOfBirth,
                // DateOfAdmission, SpecimenDate and DateOfDataEntry.
                string argmyFieldType = TorroTec.FieldTypes.Text;
                // Labels are passed separately from field names and need not match them, as with
                // PatientType labelled "Age category" and Ward labelled "Location".
                string argmyFieldLabel = "Country";
                string argmySortClassification = TorroTec.DataFieldSections.Hidden;
                // Only the Serotype field at sequence 24 passes non-empty droplist and core-data
                // strings; every other field passes empty ones like these.
                string argmyDroplistField = "";
                string argmyDroplistValue = "";
                string argmyDroplistValueInCore = "";
                string argmyCoreDataFieldName = "";
                string argmyCoreDataFieldShortName = "";
                // The five flags come in a fixed order in every call: import, export,
                // myPreferredListof2panelbreakpoints, save analysis results, duplicates check. The
                // import flag is true for all 31 fields. Every hidden field has the first four
                // flags true, and only its duplicates check varies.
                bool argmyImportDone = true;
                bool argmyExportDone = true;
                bool argmyPreferredListof2panelbreakpoints = true;
                bool argmySaveAnalysisResults = true;
                bool argmyDuplicatesCheck = false;
                DefineDataField(ref argFieldSeq, ref TheLabDataFields, ref argmyFieldName, ref argmyFieldWidth, ref argmyFieldType, ref argmyFieldLabel, ref argmySortClassification, ref argmyDroplistField, ref argmyDroplistValue, ref argmyDroplistValueInCore, ref argmyCoreDataFieldName, ref argmyCoreDataFieldShortName, ref argmyImportDone, ref argmyExportDone, ref argmyPreferredListof2panelbreakpoints, ref argmySaveAnalysisResults, ref argmyDuplicatesCheck);
                // Sequence 2, Laboratory, is hidden and ten characters wide. It has the same flags
                // as Country: everything on except the duplicates check.
                int argFieldSeq1 = 2;
                string argmyFieldName1 = TorroTec.CommonFields.Hidden.Laboratory;
                int argmyFieldWidth1 = 10;
                string argmyFieldType1 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel1 = "Laboratory";
                string argmySortClassification1 = TorroTec.DataFieldSections.Hidden;
                string argmyDroplistField1 = "";
                string argmyDroplistValue1 = "";
                string argmyDroplistValueInCore1 = "";
                string argmyCoreDataFieldName1 = "";
                string argmyCoreDataFieldShortName1 = "";
                bool argmyImportDone1 = true;
                bool argmyExportDone1 = true;
                bool argmyPreferredListof2panelbreakpoints1 = true;
                bool argmySaveAnalysisResults1 = true;
                bool argmyDuplicatesCheck1 = false;
                DefineDataField(ref argFieldSeq1, ref TheLabDataFields, ref argmyFieldName1, ref argmyFieldWidth1, ref argmyFieldType1, ref argmyFieldLabel1, ref argmySortClassification1, ref argmyDroplistField1, ref argmyDroplistValue1, ref argmyDroplistValueInCore1, ref argmyCoreDataFieldName1, ref argmyCoreDataFieldShortName1, ref argmyImportDone1, ref argmyExportDone1, ref argmyPreferredListof2panelbreakpoints1, ref argmySaveAnalysisResults1, ref argmyDuplicatesCheck1);
                // Sequence 3, Origin, is a one-character hidden field with every flag but the
                // duplicates check. It shares its name with the Origin section that begins at
                // sequence 4, but it is itself filed under Hidden.
                int argFieldSeq2 = 3;
                string argmyFieldName2 = TorroTec.CommonFields.Hidden.Origin;
                int argmyFieldWidth2 = 1;
                string argmyFieldType2 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel2 = "Origin";
                string argmySortClassification2 = TorroTec.DataFieldSections.Hidden;
                string argmyDroplistField2 = "";
                string argmyDroplistValue2 = "";
                string argmyDroplistValueInCore2 = "";
                string argmyCoreDataFieldName2 = "";
                string argmyCoreDataFieldShortName2 = "";
                bool argmyImportDone2 = true;
                bool argmyExportDone2 = true;
                bool argmyPreferredListof2panelbreakpoints2 = true;
                bool argmySaveAnalysisResults2 = true;
                bool argmyDuplicatesCheck2 = false;
                DefineDataField(ref argFieldSeq2, ref TheLabDataFields, ref argmyFieldName2, ref argmyFieldWidth2, ref argmyFieldType2, ref argmyFieldLabel2, ref argmySortClassification2, ref argmyDroplistField2, ref argmyDroplistValue2, ref argmyDroplistValueInCore2, ref argmyCoreDataFieldName2, ref argmyCoreDataFieldShortName2, ref argmyImportDone2, ref argmyExportDone2, ref argmyPreferredListof2panelbreakpoints2, ref argmySaveAnalysisResults2, ref argmyDuplicatesCheck2);
                // Sequence 4 opens the Origin section. PatientID is 12 characters wide and is the
                // first field with all five flags set. The duplicates check is on for eight fields
                // in all: PatientID, Ward, SpecimenNumber, SpecimenDate, SpecimenType,
                // IsolateNumber, Organism and OrganismType.
                int argFieldSeq3 = 4;
                string argmyFieldName3 = TorroTec.CommonFields.Origin.PatientID;
                int argmyFieldWidth3 = 12;
                string argmyFieldType3 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel3 = "Identification number";
                string argmySortClassification3 = TorroTec.DataFieldSections.Origin;
                string argmyDroplistField3 = "";
                string argmyDroplistValue3 = "";
                string argmyDroplistValueInCore3 = "";
                string argmyCoreDataFieldName3 = "";
                string argmyCoreDataFieldShortName3 = "";
                bool argmyImportDone3 = true;
                bool argmyExportDone3 = true;
                bool argmyPreferredListof2panelbreakpoints3 = true;
                bool argmySaveAnalysisResults3 = true;
                bool argmyDuplicatesCheck3 = true;
                DefineDataField(ref argFieldSeq3, ref TheLabDataFields, ref argmyFieldName3, ref argmyFieldWidth3, ref argmyFieldType3, ref argmyFieldLabel3, ref argmySortClassification3, ref argmyDroplistField3, ref argmyDroplistValue3, ref argmyDroplistValueInCore3, ref argmyCoreDataFieldName3, ref argmyCoreDataFieldShortName3, ref argmyImportDone3, ref argmyExportDone3, ref argmyPreferredListof2panelbreakpoints3, ref argmySaveAnalysisResults3, ref argmyDuplicatesCheck3);
                // Sequence 5, LastName, is 30 characters wide and import-only: export,
                // myPreferredListof2panelbreakpoints, save analysis and duplicates check are all
                // false. The same import-only pattern is used by six fields: LastName, FirstName,
                // DateOfBirth, Institution, Department and DateOfAdmission.
                int argFieldSeq4 = 5;
                string argmyFieldName4 = TorroTec.CommonFields.Origin.LastName;
                int argmyFieldWidth4 = 30;
                string argmyFieldType4 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel4 = "Last name";
                string argmySortClassification4 = TorroTec.DataFieldSections.Origin;
                string argmyDroplistField4 = "";
                string argmyDroplistValue4 = "";
                string argmyDroplistValueInCore4 = "";
                string argmyCoreDataFieldName4 = "";
                string argmyCoreDataFieldShortName4 = "";
                bool argmyImportDone4 = true;
                bool argmyExportDone4 = false;
                bool argmyPreferredListof2panelbreakpoints4 = false;
                bool argmySaveAnalysisResults4 = false;
                bool argmyDuplicatesCheck4 = false;
                DefineDataField(ref argFieldSeq4, ref TheLabDataFields, ref argmyFieldName4, ref argmyFieldWidth4, ref argmyFieldType4, ref argmyFieldLabel4, ref argmySortClassification4, ref argmyDroplistField4, ref argmyDroplistValue4, ref argmyDroplistValueInCore4, ref argmyCoreDataFieldName4, ref argmyCoreDataFieldShortName4, ref argmyImportDone4, ref argmyExportDone4, ref argmyPreferredListof2panelbreakpoints4, ref argmySaveAnalysisResults4, ref argmyDuplicatesCheck4);
                // Sequence 6, FirstName, is 20 characters wide, ten narrower than LastName, and
                // uses the same import-only flags.
                int argFieldSeq5 = 6;
                string argmyFieldName5 = TorroTec.CommonFields.Origin.FirstName;
                int argmyFieldWidth5 = 20;
                string argmyFieldType5 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel5 = "First name";
                string argmySortClassification5 = TorroTec.DataFieldSections.Origin;
                string argmyDroplistField5 = "";
                string argmyDroplistValue5 = "";
                string argmyDroplistValueInCore5 = "";
                string argmyCoreDataFieldName5 = "";
                string argmyCoreDataFieldShortName5 = "";
                bool argmyImportDone5 = true;
                bool argmyExportDone5 = false;
                bool argmyPreferredListof2panelbreakpoints5 = false;
                bool argmySaveAnalysisResults5 = false;
                bool argmyDuplicatesCheck5 = false;
                DefineDataField(ref argFieldSeq5, ref TheLabDataFields, ref argmyFieldName5, ref argmyFieldWidth5, ref argmyFieldType5, ref argmyFieldLabel5, ref argmySortClassification5, ref argmyDroplistField5, ref argmyDroplistValue5, ref argmyDroplistValueInCore5, ref argmyCoreDataFieldName5, ref argmyCoreDataFieldShortName5, ref argmyImportDone5, ref argmyExportDone5, ref argmyPreferredListof2panelbreakpoints5, ref argmySaveAnalysisResults5, ref argmyDuplicatesCheck5);
                // Sequence 7, Sex, is one character wide. Unlike the name fields it keeps the
                // export flag, while myPreferredListof2panelbreakpoints, save analysis and
                // duplicates check stay false. Age and PatientType at sequences 9 and 10 use this
                // same import-and-export pattern.
                int argFieldSeq6 = 7;
                string argmyFieldName6 = TorroTec.CommonFields.Origin.Sex;
                int argmyFieldWidth6 = 1;
                string argmyFieldType6 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel6 = "Sex";
                string argmySortClassification6 = TorroTec.DataFieldSections.Origin;
                string argmyDroplistField6 = "";
                string argmyDroplistValue6 = "";
                string argmyDroplistValueInCore6 = "";
                string argmyCoreDataFieldName6 = "";
                string argmyCoreDataFieldShortName6 = "";
                bool argmyImportDone6 = true;
                bool argmyExportDone6 = true;
                bool argmyPreferredListof2panelbreakpoints6 = false;
                bool argmySaveAnalysisResults6 = false;
                bool argmyDuplicatesCheck6 = false;
                DefineDataField(ref argFieldSeq6, ref TheLabDataFields, ref argmyFieldName6, ref argmyFieldWidth6, ref argmyFieldType6, ref argmyFieldLabel6, ref argmySortClassification6, ref argmyDroplistField6, ref argmyDroplistValue6, ref argmyDroplistValueInCore6, ref argmyCoreDataFieldName6, ref argmyCoreDataFieldShortName6, ref argmyImportDone6, ref argmyExportDone6, ref argmyPreferredListof2panelbreakpoints6, ref argmySaveAnalysisResults6, ref argmyDuplicatesCheck6);
                // Sequence 8, DateOfBirth, is the first Date_ field; all four Date_ fields are
                // eight characters wide. Its flags follow the import-only pattern of the name
                // fields.
                int argFieldSeq7 = 8;
                string argmyFieldName7 = TorroTec.CommonFields.Origin.DateOfBirth;
                int argmyFieldWidth7 = 8;
                string argmyFieldType7 = TorroTec.FieldTypes.Date_;
                string argmyFieldLabel7 = "Date of birth";
                string argmySortClassification7 = TorroTec.DataFieldSections.Origin;
                string argmyDroplistField7 = "";
                string argmyDroplistValue7 = "";
                string argmyDroplistValueInCore7 = "";
                string argmyCoreDataFieldName7 = "";
                string argmyCoreDataFieldShortName7 = "";
                bool argmyImportDone7 = true;
                bool argmyExportDone7 = false;
                bool argmyPreferredListof2panelbreakpoints7 = false;
                bool argmySaveAnalysisResults7 = false;
                bool argmyDuplicatesCheck7 = false;
                DefineDataField(ref argFieldSeq7, ref TheLabDataFields, ref argmyFieldName7, ref argmyFieldWidth7, ref argmyFieldType7, ref argmyFieldLabel7, ref argmySortClassification7, ref argmyDroplistField7, ref argmyDroplistValue7, ref argmyDroplistValueInCore7, ref argmyCoreDataFieldName7, ref argmyCoreDataFieldShortName7, ref argmyImportDone7, ref argmyExportDone7, ref argmyPreferredListof2panelbreakpoints7, ref argmySaveAnalysisResults7, ref argmyDuplicatesCheck7);
                // Sequence 9, Age, is a three-character Text field with only import and export
                // set.
                int argFieldSeq8 = 9;
                string argmyFieldName8 = TorroTec.CommonFields.Origin.Age;
                int argmyFieldWidth8 = 3;
                string argmyFieldType8 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel8 = "Age";
                string argmySortClassification8 = TorroTec.DataFieldSections.Origin;
                string argmyDroplistField8 = "";
                string argmyDroplistValue8 = "";
                string argmyDroplistValueInCore8 = "";
                string argmyCoreDataFieldName8 = "";
                string argmyCoreDataFieldShortName8 = "";
                bool argmyImportDone8 = true;
                bool argmyExportDone8 = true;
                bool argmyPreferredListof2panelbreakpoints8 = false;
                bool argmySaveAnalysisResults8 = false;
                bool argmyDuplicatesCheck8 = false;
                DefineDataField(ref argFieldSeq8, ref TheLabDataFields, ref argmyFieldName8, ref argmyFieldWidth8, ref argmyFieldType8, ref argmyFieldLabel8, ref argmySortClassification8, ref argmyDroplistField8, ref argmyDroplistValue8, ref argmyDroplistValueInCore8, ref argmyCoreDataFieldName8, ref argmyCoreDataFieldShortName8, ref argmyImportDone8, ref argmyExportDone8, ref argmyPreferredListof2panelbreakpoints8, ref argmySaveAnalysisResults8, ref argmyDuplicatesCheck8);
                // Sequence 10 has the field name PatientType and the label "Age category", passed
                // as separate arguments. It is three characters wide, with import and export only.
                int argFieldSeq9 = 10;
                string argmyFieldName9 = TorroTec.CommonFields.Origin.PatientType;
                int argmyFieldWidth9 = 3;
                string argmyFieldType9 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel9 = "Age category";
                string argmySortClassification9 = TorroTec.DataFieldSections.Origin;
                string argmyDroplistField9 = "";
                string argmyDroplistValue9 = "";
                string argmyDroplistValueInCore9 = "";
                string argmyCoreDataFieldName9 = "";
                string argmyCoreDataFieldShortName9 = "";
                bool argmyImportDone9 = true;
                bool argmyExportDone9 = true;
                bool argmyPreferredListof2panelbreakpoints9 = false;
                bool argmySaveAnalysisResults9 = false;
                bool argmyDuplicatesCheck9 = false;
                DefineDataField(ref argFieldSeq9, ref TheLabDataFields, ref argmyFieldName9, ref argmyFieldWidth9, ref argmyFieldType9, ref argmyFieldLabel9, ref argmySortClassification9, ref argmyDroplistField9, ref argmyDroplistValue9, ref argmyDroplistValueInCore9, ref argmyCoreDataFieldName9, ref argmyCoreDataFieldShortName9, ref argmyImportDone9, ref argmyExportDone9, ref argmyPreferredListof2panelbreakpoints9, ref argmySaveAnalysisResults9, ref argmyDuplicatesCheck9);
                // Sequence 11 opens the Location section. Ward, labelled "Location", is 20
                // characters wide and, like PatientID, has all five flags set.
                int argFieldSeq10 = 11;
                string argmyFieldName10 = TorroTec.CommonFields.Location.Ward;
                int argmyFieldWidth10 = 20;
                string argmyFieldType10 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel10 = "Location";
                string argmySortClassification10 = TorroTec.DataFieldSections.Location;
                string argmyDroplistField10 = "";
                string argmyDroplistValue10 = "";
                string argmyDroplistValueInCore10 = "";
                string argmyCoreDataFieldName10 = "";
                string argmyCoreDataFieldShortName10 = "";
                bool argmyImportDone10 = true;
                bool argmyExportDone10 = true;
                bool argmyPreferredListof2panelbreakpoints10 = true;
                bool argmySaveAnalysisResults10 = true;
                bool argmyDuplicatesCheck10 = true;
                DefineDataField(ref argFieldSeq10, ref TheLabDataFields, ref argmyFieldName10, ref argmyFieldWidth10, ref argmyFieldType10, ref argmyFieldLabel10, ref argmySortClassification10, ref argmyDroplistField10, ref argmyDroplistValue10, ref argmyDroplistValueInCore10, ref argmyCoreDataFieldName10, ref argmyCoreDataFieldShortName10, ref argmyImportDone10, ref argmyExportDone10, ref argmyPreferredListof2panelbreakpoints10, ref argmySaveAnalysisResults10, ref argmyDuplicatesCheck10);
                // Sequence 12, Institution, is ten characters wide and import-only.
                int argFieldSeq11 = 12;
                string argmyFieldName11 = TorroTec.CommonFields.Location.Institution;
                int argmyFieldWidth11 = 10;
                string argmyFieldType11 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel11 = "Institution";
                string argmySortClassification11 = TorroTec.DataFieldSections.Location;
                string argmyDroplistField11 = "";
                string argmyDroplistValue11 = "";
                string argmyDroplistValueInCore11 = "";
                string argmyCoreDataFieldName11 = "";
                string argmyCoreDataFieldShortName11 = "";
                bool argmyImportDone11 = true;
                bool argmyExportDone11 = false;
                bool argmyPreferredListof2panelbreakpoints11 = false;
                bool argmySaveAnalysisResults11 = false;
                bool argmyDuplicatesCheck11 = false;
                DefineDataField(ref argFieldSeq11, ref TheLabDataFields, ref argmyFieldName11, ref argmyFieldWidth11, ref argmyFieldType11, ref argmyFieldLabel11, ref argmySortClassification11, ref argmyDroplistField11, ref argmyDroplistValue11, ref argmyDroplistValueInCore11, ref argmyCoreDataFieldName11, ref argmyCoreDataFieldShortName11, ref argmyImportDone11, ref argmyExportDone11, ref argmyPreferredListof2panelbreakpoints11, ref argmySaveAnalysisResults11, ref argmyDuplicatesCheck11);
                // Sequence 13, Department, is 15 characters wide and has the same import-only
                // flags as Institution just before it.
                int argFieldSeq12 = 13;
                string argmyFieldName12 = TorroTec.CommonFields.Location.Department;
                int argmyFieldWidth12 = 15;
                string argmyFieldType12 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel12 = "Department";
                string argmySortClassification12 = TorroTec.DataFieldSections.Location;
                string argmyDroplistField12 = "";
                string argmyDroplistValue12 = "";
                string argmyDroplistValueInCore12 = "";
                string argmyCoreDataFieldName12 = "";
                string argmyCoreDataFieldShortName12 = "";
                bool argmyImportDone12 = true;
                bool argmyExportDone12 = false;
                bool argmyPreferredListof2panelbreakpoints12 = false;
                bool argmySaveAnalysisResults12 = false;
                bool argmyDuplicatesCheck12 = false;
                DefineDataField(ref argFieldSeq12, ref TheLabDataFields, ref argmyFieldName12, ref argmyFieldWidth12, ref argmyFieldType12, ref argmyFieldLabel12, ref argmySortClassification12, ref argmyDroplistField12, ref argmyDroplistValue12, ref argmyDroplistValueInCore12, ref argmyCoreDataFieldName12, ref argmyCoreDataFieldShortName12, ref argmyImportDone12, ref argmyExportDone12, ref argmyPreferredListof2panelbreakpoints12, ref argmySaveAnalysisResults12, ref argmyDuplicatesCheck12);
                // Sequence 14, WardType, labelled "Location type", is three characters wide. It
                // has every flag but the duplicates check, unlike Ward, which has all five.
                int argFieldSeq13 = 14;
                string argmyFieldName13 = TorroTec.CommonFields.Location.WardType;
                int argmyFieldWidth13 = 3;
                string argmyFieldType13 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel13 = "Location type";
                string argmySortClassification13 = TorroTec.DataFieldSections.Location;
                string argmyDroplistField13 = "";
                string argmyDroplistValue13 = "";
                string argmyDroplistValueInCore13 = "";
                string argmyCoreDataFieldName13 = "";
                string argmyCoreDataFieldShortName13 = "";
                bool argmyImportDone13 = true;
                bool argmyExportDone13 = true;
                bool argmyPreferredListof2panelbreakpoints13 = true;
                bool argmySaveAnalysisResults13 = true;
                bool argmyDuplicatesCheck13 = false;
                DefineDataField(ref argFieldSeq13, ref TheLabDataFields, ref argmyFieldName13, ref argmyFieldWidth13, ref argmyFieldType13, ref argmyFieldLabel13, ref argmySortClassification13, ref argmyDroplistField13, ref argmyDroplistValue13, ref argmyDroplistValueInCore13, ref argmyCoreDataFieldName13, ref argmyCoreDataFieldShortName13, ref argmyImportDone13, ref argmyExportDone13, ref argmyPreferredListof2panelbreakpoints13, ref argmySaveAnalysisResults13, ref argmyDuplicatesCheck13);
                // Sequence 15, DateOfAdmission, is the second Date_ field and closes the Location
                // section with the import-only flags.
                int argFieldSeq14 = 15;
                string argmyFieldName14 = TorroTec.CommonFields.Location.DateOfAdmission;
                int argmyFieldWidth14 = 8;
                string argmyFieldType14 = TorroTec.FieldTypes.Date_;
                string argmyFieldLabel14 = "Date of admission";
                string argmySortClassification14 = TorroTec.DataFieldSections.Location;
                string argmyDroplistField14 = "";
                string argmyDroplistValue14 = "";
                string argmyDroplistValueInCore14 = "";
                string argmyCoreDataFieldName14 = "";
                string argmyCoreDataFieldShortName14 = "";
                bool argmyImportDone14 = true;
                bool argmyExportDone14 = false;
                bool argmyPreferredListof2panelbreakpoints14 = false;
                bool argmySaveAnalysisResults14 = false;
                bool argmyDuplicatesCheck14 = false;
                DefineDataField(ref argFieldSeq14, ref TheLabDataFields, ref argmyFieldName14, ref argmyFieldWidth14, ref argmyFieldType14, ref argmyFieldLabel14, ref argmySortClassification14, ref argmyDroplistField14, ref argmyDroplistValue14, ref argmyDroplistValueInCore14, ref argmyCoreDataFieldName14, ref argmyCoreDataFieldShortName14, ref argmyImportDone14, ref argmyExportDone14, ref argmyPreferredListof2panelbreakpoints14, ref argmySaveAnalysisResults14, ref argmyDuplicatesCheck14);
                // Sequence 16 opens the Specimen section. SpecimenNumber, SpecimenDate and
                // SpecimenType, at sequences 16 to 18, all have every flag set, forming a run of
                // three consecutive duplicate-checked fields.
                int argFieldSeq15 = 16;
                string argmyFieldName15 = TorroTec.CommonFields.Specimen.SpecimenNumber;
                int argmyFieldWidth15 = 12;
                string argmyFieldType15 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel15 = "Specimen number";
                string argmySortClassification15 = TorroTec.DataFieldSections.Specimen;
                string argmyDroplistField15 = "";
                string argmyDroplistValue15 = "";
                string argmyDroplistValueInCore15 = "";
                string argmyCoreDataFieldName15 = "";
                string argmyCoreDataFieldShortName15 = "";
                bool argmyImportDone15 = true;
                bool argmyExportDone15 = true;
                bool argmyPreferredListof2panelbreakpoints15 = true;
                bool argmySaveAnalysisResults15 = true;
                bool argmyDuplicatesCheck15 = true;
                DefineDataField(ref argFieldSeq15, ref TheLabDataFields, ref argmyFieldName15, ref argmyFieldWidth15, ref argmyFieldType15, ref argmyFieldLabel15, ref argmySortClassification15, ref argmyDroplistField15, ref argmyDroplistValue15, ref argmyDroplistValueInCore15, ref argmyCoreDataFieldName15, ref argmyCoreDataFieldShortName15, ref argmyImportDone15, ref argmyExportDone15, ref argmyPreferredListof2panelbreakpoints15, ref argmySaveAnalysisResults15, ref argmyDuplicatesCheck15);
                // Sequence 17, SpecimenDate, is the third Date_ field, eight characters wide, with
                // all five flags.
                int argFieldSeq16 = 17;
                string argmyFieldName16 = TorroTec.CommonFields.Specimen.SpecimenDate;
                int argmyFieldWidth16 = 8;
                string argmyFieldType16 = TorroTec.FieldTypes.Date_;
                string argmyFieldLabel16 = "Specimen date";
                string argmySortClassification16 = TorroTec.DataFieldSections.Specimen;
                string argmyDroplistField16 = "";
                string argmyDroplistValue16 = "";
                string argmyDroplistValueInCore16 = "";
                string argmyCoreDataFieldName16 = "";
                string argmyCoreDataFieldShortName16 = "";
                bool argmyImportDone16 = true;
                bool argmyExportDone16 = true;
                bool argmyPreferredListof2panelbreakpoints16 = true;
                bool argmySaveAnalysisResults16 = true;
                bool argmyDuplicatesCheck16 = true;
                DefineDataField(ref argFieldSeq16, ref TheLabDataFields, ref argmyFieldName16, ref argmyFieldWidth16, ref argmyFieldType16, ref argmyFieldLabel16, ref argmySortClassification16, ref argmyDroplistField16, ref argmyDroplistValue16, ref argmyDroplistValueInCore16, ref argmyCoreDataFieldName16, ref argmyCoreDataFieldShortName16, ref argmyImportDone16, ref argmyExportDone16, ref argmyPreferredListof2panelbreakpoints16, ref argmySaveAnalysisResults16, ref argmyDuplicatesCheck16);
                // Sequence 18, SpecimenType, is a 15-character Text field with all five flags.
                int argFieldSeq17 = 18;
                string argmyFieldName17 = TorroTec.CommonFields.Specimen.SpecimenType;
                int argmyFieldWidth17 = 15;
                string argmyFieldType17 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel17 = "Specimen type";
                string argmySortClassification17 = TorroTec.DataFieldSections.Specimen;
                string argmyDroplistField17 = "";
                string argmyDroplistValue17 = "";
                string argmyDroplistValueInCore17 = "";
                string argmyCoreDataFieldName17 = "";
                string argmyCoreDataFieldShortName17 = "";
                bool argmyImportDone17 = true;
                bool argmyExportDone17 = true;
                bool argmyPreferredListof2panelbreakpoints17 = true;
                bool argmySaveAnalysisResults17 = true;
                bool argmyDuplicatesCheck17 = true;
                DefineDataField(ref argFieldSeq17, ref TheLabDataFields, ref argmyFieldName17, ref argmyFieldWidth17, ref argmyFieldType17, ref argmyFieldLabel17, ref argmySortClassification17, ref argmyDroplistField17, ref argmyDroplistValue17, ref argmyDroplistValueInCore17, ref argmyCoreDataFieldName17, ref argmyCoreDataFieldShortName17, ref argmyImportDone17, ref argmyExportDone17, ref argmyPreferredListof2panelbreakpoints17, ref argmySaveAnalysisResults17, ref argmyDuplicatesCheck17);
                // Sections are set per field, not by position. SpecimenTypeNumeric at sequence 19
                // sits between SpecimenType and Reason, yet it is filed under Hidden. It is three
                // characters wide and has every flag but the duplicates check.
                int argFieldSeq18 = 19;
                string argmyFieldName18 = TorroTec.CommonFields.Hidden.SpecimenTypeNumeric;
                int argmyFieldWidth18 = 3;
                string argmyFieldType18 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel18 = "Specimen type (Numeric)";
                string argmySortClassification18 = TorroTec.DataFieldSections.Hidden;
                string argmyDroplistField18 = "";
                string argmyDroplistValue18 = "";
                string argmyDroplistValueInCore18 = "";
                string argmyCoreDataFieldName18 = "";
                string argmyCoreDataFieldShortName18 = "";
                bool argmyImportDone18 = true;
                bool argmyExportDone18 = true;
                bool argmyPreferredListof2panelbreakpoints18 = true;
                bool argmySaveAnalysisResults18 = true;
                bool argmyDuplicatesCheck18 = false;
                DefineDataField(ref argFieldSeq18, ref TheLabDataFields, ref argmyFieldName18, ref argmyFieldWidth18, ref argmyFieldType18, ref argmyFieldLabel18, ref argmySortClassification18, ref argmyDroplistField18, ref argmyDroplistValue18, ref argmyDroplistValueInCore18, ref argmyCoreDataFieldName18, ref argmyCoreDataFieldShortName18, ref argmyImportDone18, ref argmyExportDone18, ref argmyPreferredListof2panelbreakpoints18, ref argmySaveAnalysisResults18, ref argmyDuplicatesCheck18);
                // Sequence 20, Reason, returns to the Specimen section. It is three characters
                // wide with every flag but the duplicates check.
                int argFieldSeq19 = 20;
                string argmyFieldName19 = TorroTec.CommonFields.Specimen.Reason;
                int argmyFieldWidth19 = 3;
                string argmyFieldType19 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel19 = "Reason";
                string argmySortClassification19 = TorroTec.DataFieldSections.Specimen;
                string argmyDroplistField19 = "";
                string argmyDroplistValue19 = "";
                string argmyDroplistValueInCore19 = "";
                string argmyCoreDataFieldName19 = "";
                string argmyCoreDataFieldShortName19 = "";
                bool argmyImportDone19 = true;
                bool argmyExportDone19 = true;
                bool argmyPreferredListof2panelbreakpoints19 = true;
                bool argmySaveAnalysisResults19 = true;
                bool argmyDuplicatesCheck19 = false;
                DefineDataField(ref argFieldSeq19, ref TheLabDataFields, ref argmyFieldName19, ref argmyFieldWidth19, ref argmyFieldType19, ref argmyFieldLabel19, ref argmySortClassification19, ref argmyDroplistField19, ref argmyDroplistValue19, ref argmyDroplistValueInCore19, ref argmyCoreDataFieldName19, ref argmyCoreDataFieldShortName19, ref argmyImportDone19, ref argmyExportDone19, ref argmyPreferredListof2panelbreakpoints19, ref argmySaveAnalysisResults19, ref argmyDuplicatesCheck19);
                // Sequence 21, IsolateNumber, is hidden yet has all five flags; it and
                // OrganismType at sequence 23 are the only hidden fields with the duplicates check
                // on. At 20 characters it is the widest hidden field.
                int argFieldSeq20 = 21;
                string argmyFieldName20 = TorroTec.CommonFields.Hidden.IsolateNumber;
                int argmyFieldWidth20 = 20;
                string argmyFieldType20 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel20 = "Isolate number";
                string argmySortClassification20 = TorroTec.DataFieldSections.Hidden;
                string argmyDroplistField20 = "";
                string argmyDroplistValue20 = "";
                string argmyDroplistValueInCore20 = "";
                string argmyCoreDataFieldName20 = "";
                string argmyCoreDataFieldShortName20 = "";
                bool argmyImportDone20 = true;
                bool argmyExportDone20 = true;
                bool argmyPreferredListof2panelbreakpoints20 = true;
                bool argmySaveAnalysisResults20 = true;
                bool argmyDuplicatesCheck20 = true;
                DefineDataField(ref argFieldSeq20, ref TheLabDataFields, ref argmyFieldName20, ref argmyFieldWidth20, ref argmyFieldType20, ref argmyFieldLabel20, ref argmySortClassification20, ref argmyDroplistField20, ref argmyDroplistValue20, ref argmyDroplistValueInCore20, ref argmyCoreDataFieldName20, ref argmyCoreDataFieldShortName20, ref argmyImportDone20, ref argmyExportDone20, ref argmyPreferredListof2panelbreakpoints20, ref argmySaveAnalysisResults20, ref argmyDuplicatesCheck20);
                // Sequence 22 opens the Microbiology section. Organism is three characters wide
                // with all five flags. Its field name is also passed as the core short name for
                // Serotype at sequence 24.
                int argFieldSeq21 = 22;
                string argmyFieldName21 = TorroTec.CommonFields.Microbiology.Organism;
                int argmyFieldWidth21 = 3;
                string argmyFieldType21 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel21 = "Organism";
                string argmySortClassification21 = TorroTec.DataFieldSections.Microbiology;
                string argmyDroplistField21 = "";
                string argmyDroplistValue21 = "";
                string argmyDroplistValueInCore21 = "";
                string argmyCoreDataFieldName21 = "";
                string argmyCoreDataFieldShortName21 = "";
                bool argmyImportDone21 = true;
                bool argmyExportDone21 = true;
                bool argmyPreferredListof2panelbreakpoints21 = true;
                bool argmySaveAnalysisResults21 = true;
                bool argmyDuplicatesCheck21 = true;
                DefineDataField(ref argFieldSeq21, ref TheLabDataFields, ref argmyFieldName21, ref argmyFieldWidth21, ref argmyFieldType21, ref argmyFieldLabel21, ref argmySortClassification21, ref argmyDroplistField21, ref argmyDroplistValue21, ref argmyDroplistValueInCore21, ref argmyCoreDataFieldName21, ref argmyCoreDataFieldShortName21, ref argmyImportDone21, ref argmyExportDone21, ref argmyPreferredListof2panelbreakpoints21, ref argmySaveAnalysisResults21, ref argmyDuplicatesCheck21);
                // Sequence 23, OrganismType, is hidden, one character wide, and the second hidden
                // field with the duplicates check on.
                int argFieldSeq22 = 23;
                string argmyFieldName22 = TorroTec.CommonFields.Hidden.OrganismType;
                int argmyFieldWidth22 = 1;
                string argmyFieldType22 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel22 = "Organism type";
                string argmySortClassification22 = TorroTec.DataFieldSections.Hidden;
                string argmyDroplistField22 = "";
                string argmyDroplistValue22 = "";
                string argmyDroplistValueInCore22 = "";
                string argmyCoreDataFieldName22 = "";
                string argmyCoreDataFieldShortName22 = "";
                bool argmyImportDone22 = true;
                bool argmyExportDone22 = true;
                bool argmyPreferredListof2panelbreakpoints22 = true;
                bool argmySaveAnalysisResults22 = true;
                bool argmyDuplicatesCheck22 = true;
                DefineDataField(ref argFieldSeq22, ref TheLabDataFields, ref argmyFieldName22, ref argmyFieldWidth22, ref argmyFieldType22, ref argmyFieldLabel22, ref argmySortClassification22, ref argmyDroplistField22, ref argmyDroplistValue22, ref argmyDroplistValueInCore22, ref argmyCoreDataFieldName22, ref argmyCoreDataFieldShortName22, ref argmyImportDone22, ref argmyExportDone22, ref argmyPreferredListof2panelbreakpoints22, ref argmySaveAnalysisResults22, ref argmyDuplicatesCheck22);
                // Sequence 24, Serotype, is the widest field at 40 characters and the only one
                // with droplist settings. It passes droplist field "FILE", in-core value
                // "SEROTYPE.txt", core field name Serotype and core short name Organism. Its
                // duplicates check is off.
                int argFieldSeq23 = 24;
                string argmyFieldName23 = TorroTec.CommonFields.Microbiology.Serotype;
                int argmyFieldWidth23 = 40;
                string argmyFieldType23 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel23 = "Serotype";
                string argmySortClassification23 = TorroTec.DataFieldSections.Microbiology;
                string argmyDroplistField23 = "FILE";
                string argmyDroplistValueInCore23 = "SEROTYPE.txt";
                string argmyCoreDataFieldName23 = TorroTec.CommonFields.Microbiology.Serotype;
                string argmyCoreDataFieldShortName23 = TorroTec.CommonFields.Microbiology.Organism;
                bool argmyImportDone23 = true;
                bool argmyExportDone23 = true;
                bool argmyPreferredListof2panelbreakpoints23 = true;
                bool argmySaveAnalysisResults23 = true;
                bool argmyDuplicatesCheck23 = false;
                // No local is declared for this field's droplist value.
                // Globals.s_applicationCodePath is passed in that position by ref, so any
                // assignment DefineDataField makes to that parameter writes straight into the
                // global.
                DefineDataField(ref argFieldSeq23, ref TheLabDataFields, ref argmyFieldName23, ref argmyFieldWidth23, ref argmyFieldType23, ref argmyFieldLabel23, ref argmySortClassification23, ref argmyDroplistField23, ref Globals.s_applicationCodePath, ref argmyDroplistValueInCore23, ref argmyCoreDataFieldName23, ref argmyCoreDataFieldShortName23, ref argmyImportDone23, ref argmyExportDone23, ref argmyPreferredListof2panelbreakpoints23, ref argmySaveAnalysisResults23, ref argmyDuplicatesCheck23);
                // Sequences 25 to 29 (BetaLactamase, ESBL, CarbapenemResistance, MRSA and
                // InducibleClindamycinResistance) are all one-character Microbiology fields with
                // every flag but the duplicates check. They differ only in name and label.
                int argFieldSeq24 = 25;
                string argmyFieldName24 = TorroTec.CommonFields.Microbiology.BetaLactamase;
                int argmyFieldWidth24 = 1;
                string argmyFieldType24 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel24 = "Beta-lactamase";
                string argmySortClassification24 = TorroTec.DataFieldSections.Microbiology;
                string argmyDroplistField24 = "";
                string argmyDroplistValue24 = "";
                string argmyDroplistValueInCore24 = "";
                string argmyCoreDataFieldName24 = "";
                string argmyCoreDataFieldShortName24 = "";
                bool argmyImportDone24 = true;
                bool argmyExportDone24 = true;
                bool argmyPreferredListof2panelbreakpoints24 = true;
                bool argmySaveAnalysisResults24 = true;
                bool argmyDuplicatesCheck24 = false;
                DefineDataField(ref argFieldSeq24, ref TheLabDataFields, ref argmyFieldName24, ref argmyFieldWidth24, ref argmyFieldType24, ref argmyFieldLabel24, ref argmySortClassification24, ref argmyDroplistField24, ref argmyDroplistValue24, ref argmyDroplistValueInCore24, ref argmyCoreDataFieldName24, ref argmyCoreDataFieldShortName24, ref argmyImportDone24, ref argmyExportDone24, ref argmyPreferredListof2panelbreakpoints24, ref argmySaveAnalysisResults24, ref argmyDuplicatesCheck24);
                // Sequence 26, labelled "ESBL", has the same one-character shape and flags as
                // BetaLactamase.
                int argFieldSeq25 = 26;
                string argmyFieldName25 = TorroTec.CommonFields.Microbiology.ESBL;
                int argmyFieldWidth25 = 1;
                string argmyFieldType25 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel25 = "ESBL";
                string argmySortClassification25 = TorroTec.DataFieldSections.Microbiology;
                string argmyDroplistField25 = "";
                string argmyDroplistValue25 = "";
                string argmyDroplistValueInCore25 = "";
                string argmyCoreDataFieldName25 = "";
                string argmyCoreDataFieldShortName25 = "";
                bool argmyImportDone25 = true;
                bool argmyExportDone25 = true;
                bool argmyPreferredListof2panelbreakpoints25 = true;
                bool argmySaveAnalysisResults25 = true;
                bool argmyDuplicatesCheck25 = false;
                DefineDataField(ref argFieldSeq25, ref TheLabDataFields, ref argmyFieldName25, ref argmyFieldWidth25, ref argmyFieldType25, ref argmyFieldLabel25, ref argmySortClassification25, ref argmyDroplistField25, ref argmyDroplistValue25, ref argmyDroplistValueInCore25, ref argmyCoreDataFieldName25, ref argmyCoreDataFieldShortName25, ref argmyImportDone25, ref argmyExportDone25, ref argmyPreferredListof2panelbreakpoints25, ref argmySaveAnalysisResults25, ref argmyDuplicatesCheck25);
                // Sequence 27, CarbapenemResistance, keeps the same one-character pattern.
                int argFieldSeq26 = 27;
                string argmyFieldName26 = TorroTec.CommonFields.Microbiology.CarbapenemResistance;
                int argmyFieldWidth26 = 1;
                string argmyFieldType26 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel26 = "Carbapenem resistance";
                string argmySortClassification26 = TorroTec.DataFieldSections.Microbiology;
                string argmyDroplistField26 = "";
                string argmyDroplistValue26 = "";
                string argmyDroplistValueInCore26 = "";
                string argmyCoreDataFieldName26 = "";
                string argmyCoreDataFieldShortName26 = "";
                bool argmyImportDone26 = true;
                bool argmyExportDone26 = true;
                bool argmyPreferredListof2panelbreakpoints26 = true;
                bool argmySaveAnalysisResults26 = true;
                bool argmyDuplicatesCheck26 = false;
                DefineDataField(ref argFieldSeq26, ref TheLabDataFields, ref argmyFieldName26, ref argmyFieldWidth26, ref argmyFieldType26, ref argmyFieldLabel26, ref argmySortClassification26, ref argmyDroplistField26, ref argmyDroplistValue26, ref argmyDroplistValueInCore26, ref argmyCoreDataFieldName26, ref argmyCoreDataFieldShortName26, ref argmyImportDone26, ref argmyExportDone26, ref argmyPreferredListof2panelbreakpoints26, ref argmySaveAnalysisResults26, ref argmyDuplicatesCheck26);
                // Sequence 28, labelled "MRSA", keeps the same one-character pattern.
                int argFieldSeq27 = 28;
                string argmyFieldName27 = TorroTec.CommonFields.Microbiology.MRSA;
                int argmyFieldWidth27 = 1;
                string argmyFieldType27 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel27 = "MRSA";
                string argmySortClassification27 = TorroTec.DataFieldSections.Microbiology;
                string argmyDroplistField27 = "";
                string argmyDroplistValue27 = "";
                string argmyDroplistValueInCore27 = "";
                string argmyCoreDataFieldName27 = "";
                string argmyCoreDataFieldShortName27 = "";
                bool argmyImportDone27 = true;
                bool argmyExportDone27 = true;
                bool argmyPreferredListof2panelbreakpoints27 = true;
                bool argmySaveAnalysisResults27 = true;
                bool argmyDuplicatesCheck27 = false;
                DefineDataField(ref argFieldSeq27, ref TheLabDataFields, ref argmyFieldName27, ref argmyFieldWidth27, ref argmyFieldType27, ref argmyFieldLabel27, ref argmySortClassification27, ref argmyDroplistField27, ref argmyDroplistValue27, ref argmyDroplistValueInCore27, ref argmyCoreDataFieldName27, ref argmyCoreDataFieldShortName27, ref argmyImportDone27, ref argmyExportDone27, ref argmyPreferredListof2panelbreakpoints27, ref argmySaveAnalysisResults27, ref argmyDuplicatesCheck27);
                // Sequence 29, InducibleClindamycinResistance, is the last Microbiology field in
                // the one-character pattern.
                int argFieldSeq28 = 29;
                string argmyFieldName28 = TorroTec.CommonFields.Microbiology.InducibleClindamycinResistance;
                int argmyFieldWidth28 = 1;
                string argmyFieldType28 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel28 = "Inducible clindamycin resistance";
                string argmySortClassification28 = TorroTec.DataFieldSections.Microbiology;
                string argmyDroplistField28 = "";
                string argmyDroplistValue28 = "";
                string argmyDroplistValueInCore28 = "";
                string argmyCoreDataFieldName28 = "";
                string argmyCoreDataFieldShortName28 = "";
                bool argmyImportDone28 = true;
                bool argmyExportDone28 = true;
                bool argmyPreferredListof2panelbreakpoints28 = true;
                bool argmySaveAnalysisResults28 = true;
                bool argmyDuplicatesCheck28 = false;
                DefineDataField(ref argFieldSeq28, ref TheLabDataFields, ref argmyFieldName28, ref argmyFieldWidth28, ref argmyFieldType28, ref argmyFieldLabel28, ref argmySortClassification28, ref argmyDroplistField28, ref argmyDroplistValue28, ref argmyDroplistValueInCore28, ref argmyCoreDataFieldName28, ref argmyCoreDataFieldShortName28, ref argmyImportDone28, ref argmyExportDone28, ref argmyPreferredListof2panelbreakpoints28, ref argmySaveAnalysisResults28, ref argmyDuplicatesCheck28);
                // Sequence 30, Comment, is the only field in the Other section. It is 30
                // characters wide with every flag but the duplicates check.
                int argFieldSeq29 = 30;
                string argmyFieldName29 = TorroTec.CommonFields.Other.Comment;
                int argmyFieldWidth29 = 30;
                string argmyFieldType29 = TorroTec.FieldTypes.Text;
                string argmyFieldLabel29 = "Comment";
                string argmySortClassification29 = TorroTec.DataFieldSections.Other;
                string argmyDroplistField29 = "";
                string argmyDroplistValue29 = "";
                string argmyDroplistValueInCore29 = "";
                string argmyCoreDataFieldName29 = "";
                string argmyCoreDataFieldShortName29 = "";
                bool argmyImportDone29 = true;
                bool argmyExportDone29 = true;
                bool argmyPreferredListof2panelbreakpoints29 = true;
                bool argmySaveAnalysisResults29 = true;
                bool argmyDuplicatesCheck29 = false;
                DefineDataField(ref argFieldSeq29, ref TheLabDataFields, ref argmyFieldName29, ref argmyFieldWidth29, ref argmyFieldType29, ref argmyFieldLabel29, ref argmySortClassification29, ref argmyDroplistField29, ref argmyDroplistValue29, ref argmyDroplistValueInCore29, ref argmyCoreDataFieldName29, ref argmyCoreDataFieldShortName29, ref argmyImportDone29, ref argmyExportDone29, ref argmyPreferredListof2panelbreakpoints29, ref argmySaveAnalysisResults29, ref argmyDuplicatesCheck29);
                // Sequence 31, DateOfDataEntry, is the last core field and the fourth Date_ field,
                // filed under Hidden. Its number equals the 31 stored in
                // s_numLabDataFieldsWithoutAbx at the top, which keeps the sequence numbers and
                // that count in step.
                int argFieldSeq30 = 31;
                string argmyFieldName30 = TorroTec.CommonFields.Hidden.DateOfDataEntry;
                int argmyFieldWidth30 = 8;
                string argmyFieldType30 = TorroTec.FieldTypes.Date_;
                string argmyFieldLabel30 = "Date of data entry";
                string argmySortClassification30 = TorroTec.DataFieldSections.Hidden;
                string argmyDroplistField30 = "";
                string argmyDroplistValue30 = "";
                string argmyDroplistValueInCore30 = "";
                string argmyCoreDataFieldName30 = "";
                string argmyCoreDataFieldShortName30 = "";
                bool argmyImportDone30 = true;
                bool argmyExportDone30 = true;
                bool argmyPreferredListof2panelbreakpoints30 = true;
                bool argmySaveAnalysisResults30 = true;
                bool argmyDuplicatesCheck30 = false;
                DefineDataField(ref argFieldSeq30, ref TheLabDataFields, ref argmyFieldName30, ref argmyFieldWidth30, ref argmyFieldType30, ref argmyFieldLabel30, ref argmySortClassification30, ref argmyDroplistField30, ref argmyDroplistValue30, ref argmyDroplistValueInCore30, ref argmyCoreDataFieldName30, ref argmyCoreDataFieldShortName30, ref argmyImportDone30, ref argmyExportDone30, ref argmyPreferredListof2panelbreakpoints30, ref argmySaveAnalysisResults30, ref argmyDuplicatesCheck30);
            }
        }

        // builds a list of unique guidelines found in the breakpoint columns of the antibiotics table
        public static void RetrieveBreakpointReferences()
        {
            {
                // Any earlier list is discarded by replacing the array with a one-element array.
                // Slot 0 is never filled or compared: the duplicate search starts at index 1, and
                // new guidelines are appended after the current upper bound, so real entries sit
                // at 1 and up.
                Globals.s_breakpointReferences = new Guideline[1];
                int guidelinesIndex;
                int startPositionOfCode;
                string guidelinesCode;
                bool flagFound;

                // Columns are visited in table order, so guidelines are listed in the order their
                // first qualifying column appears. The loop bound is taken once, before the first
                // pass.
                for (int iCol = 0, loopTo = Globals.s_antibioticsTable.Columns.Count - 1; iCol <= loopTo; iCol++)
                {
                    guidelinesCode = Globals.s_antibioticsTable.Columns[iCol].ColumnName;
                    // InStr is 1-based and finds only the first underscore. It returns 0 when
                    // there is none, which then fails the position test below.
                    startPositionOfCode = Strings.InStr(guidelinesCode, "_", CompareMethod.Binary);
                    // A column counts only if its name ends in "_DR" and its first underscore is
                    // at position 5 or later. That leaves room for at least two code characters
                    // plus a two-digit year. For "CLSI19_DR" the underscore is at 7, so the column
                    // qualifies; "AB_DR" has it at 3 and is skipped.
                    if (guidelinesCode.EndsWith("_DR") && startPositionOfCode >= 5)
                    {
                        // The code is everything before the two year digits, since Left takes the
                        // underscore position minus 3 characters. "CLSI19_DR" (underscore at 7)
                        // yields "CLSI", and "EUCAST20_DR" (underscore at 9) yields "EUCAST".
                        guidelinesCode = Strings.Left(guidelinesCode, startPositionOfCode - 3);
                        // flagFound starts true and is cleared if the code is already listed, so
                        // true after the loop means the code is new.
                        flagFound = true;
                        for (int iRef = 1, loopTo1 = Information.UBound(Globals.s_breakpointReferences, 1); iRef <= loopTo1; iRef++)
                        {
                            // The comparison is ordinal and case-sensitive, with a null on either
                            // side treated as an empty string, so codes that differ only in case
                            // count as different.
                            if ((guidelinesCode ?? "") == (Globals.s_breakpointReferences[iRef].GuidelinesCode ?? ""))
                            {
                                flagFound = false;
                                break;
                            }
                        }

                        // Only codes not yet listed reach this block, and each one grows the array
                        // by exactly one element.
                        if (flagFound)
                        {
                            // The new entry goes right after the current last slot. With entries
                            // at 1 and 2, UBound is 2, so the new entry takes slot 3 and the array
                            // is resized to 4 elements.
                            guidelinesIndex = Information.UBound(Globals.s_breakpointReferences, 1) + 1;
                            System.Array.Resize(ref Globals.s_breakpointReferences, guidelinesIndex + 1);
                            // The ref local is taken after Resize, which swaps in a new array;
                            // taken earlier, it would point into the old one. It aliases the slot
                            // itself, so the assignments below write into the array element rather
                            // than into a copy.
                            ref Guideline guideline = ref Globals.s_breakpointReferences[guidelinesIndex];
                            // Columns whose upper-cased name starts with "OTHER" take the else
                            // branch and get no year; all others have a year parsed from the name.
                            // The test uses the full column name, not the code extracted above.
                            if (Strings.Left(TorroTec.String_Ext.NullSafeUpperInvariant(Globals.s_antibioticsTable.Columns[iCol].ColumnName), 5) != "OTHER")
                            {
                                // The stored code is the one extracted above, kept in its original
                                // case.
                                guideline.GuidelinesCode = guidelinesCode;
                                // The two characters just before the underscore are read as the
                                // year: for "CLSI19_DR", Mid from position 5 for two characters
                                // gives "19". Val returns 0 for text that does not start with a
                                // digit, and that 0 becomes the year 2000 below.
                                guideline.GuidelinesYear = (int)Math.Round(Conversion.Val(Strings.Mid(Globals.s_antibioticsTable.Columns[iCol].ColumnName, startPositionOfCode - 2, 2)));
                                // Two-digit years from 70 to 99 map into the 1900s and 0 to 69
                                // into the 2000s, so "99" becomes 1999 and "19" becomes 2019.
                                if (guideline.GuidelinesYear >= 70)
                                { guideline.GuidelinesYear = 1900 + guideline.GuidelinesYear; }
                                else
                                { guideline.GuidelinesYear = 2000 + guideline.GuidelinesYear; }
                                // The variable name is rebuilt as the code plus the last two
                                // digits of the four-digit year. "CLSI" with 2019 gives "CLSI19",
                                // and a year read as 5 from "05" comes back as "05", because 2005
                                // is formatted first.
                                guideline.GuidelinesVariable = guideline.GuidelinesCode + Strings.Right(guideline.GuidelinesYear.ToString(), 2);
                            }
                            else
                            {
                                // For these columns the code becomes the first five upper-cased
                                // characters of the name, which the branch test guarantees are
                                // "OTHER". This replaces the code extracted above.
                                guideline.GuidelinesCode = Strings.Left(TorroTec.String_Ext.NullSafeUpperInvariant(Globals.s_antibioticsTable.Columns[iCol].ColumnName), 5);
                                // With no year, the variable name is the code alone.
                                guideline.GuidelinesVariable = guideline.GuidelinesCode;
                                // Year 0 marks a guideline without a year, and the OTHER case
                                // below gives it a name that leaves the year out.
                                guideline.GuidelinesYear = 0;
                            }

                            // The display name is chosen from the code upper-cased with the
                            // invariant culture, so "clsi" and "CLSI" both reach the CLSI case; a
                            // null result becomes an empty string and matches no case. A code
                            // outside these ten cases leaves GuidelinesName unassigned by this
                            // method, though the entry stays in the list.
                            switch (TorroTec.String_Ext.NullSafeUpperInvariant(guideline.GuidelinesCode) ?? "")
                            {
                                case "CLSI":
                                    {
                                        // Names are the code, a space and the four-digit year, so
                                        // "CLSI19_DR" ends up as "CLSI 2019".
                                        guideline.GuidelinesName = "CLSI " + guideline.GuidelinesYear;
                                        break;
                                    }

                                case "EUCAST":
                                    {
                                        // "EUCAST20_DR" ends up as "EUCAST 2020".
                                        guideline.GuidelinesName = "EUCAST " + guideline.GuidelinesYear;
                                        break;
                                    }

                                case "ECV":
                                    {
                                        // ECV, DIN, SFM, SRGA, BSAC and AFA all use the same code,
                                        // space, year form. "ECV19_DR" has its underscore at 6,
                                        // just past the minimum of 5, and yields "ECV 2019".
                                        guideline.GuidelinesName = "ECV " + guideline.GuidelinesYear;
                                        break;
                                    }

                                case "DIN":
                                    {
                                        guideline.GuidelinesName = "DIN " + guideline.GuidelinesYear;
                                        break;
                                    }

                                case "SFM":
                                    {
                                        guideline.GuidelinesName = "SFM " + guideline.GuidelinesYear;
                                        break;
                                    }

                                case "SRGA":
                                    {
                                        guideline.GuidelinesName = "SRGA " + guideline.GuidelinesYear;
                                        break;
                                    }

                                case "BSAC":
                                    {
                                        guideline.GuidelinesName = "BSAC " + guideline.GuidelinesYear;
                                        break;
                                    }

                                case "AFA":
                                    {
                                        guideline.GuidelinesName = "AFA " + guideline.GuidelinesYear;
                                        break;
                                    }

                                case "NEO":
                                    {
                                        // NEO is the one case whose display name does not start
                                        // with the code itself: the fixed prefix in this string is
                                        // followed by the year.
                                        guideline.GuidelinesName = "NeoSensitabs-DK " + guideline.GuidelinesYear;
                                        break;
                                    }

                                case "OTHER":
                                    {
                                        // OTHER gets a name with no year, matching the year 0 set
                                        // for it above.
                                        guideline.GuidelinesName = "Other";
                                        break;
                                    }
                            }
                        }
                    }
                }
            }
        }
    }
}
