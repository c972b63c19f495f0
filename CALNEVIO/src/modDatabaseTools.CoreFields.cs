/*
 * Builds the fixed set of laboratory record fields and the list of breakpoint guidelines found in
 * the antibiotics table. DefineCoreDataFields sizes the field array for 31 core fields plus room
 * for the entries of s_labDrugs, then fills slots 1 to 31 through a by-value wrapper that forwards
 * to the by-ref DefineDataField. RetrieveBreakpointReferences scans the column names of
 * s_antibioticsTable that end in _DR and derives a code, year, variable prefix and display name
 * from each. It stores one entry per new code in s_breakpointReferences, starting at index 1. Both
 * methods read shared globals, so s_labDrugs and s_antibioticsTable must be loaded before the
 * matching call.
 */
using Microsoft.VisualBasic;
using System;
using static TorroTec.CommonFields;
using static CALNEVIO.Globals;
using static TorroTec.FieldTypes;
using TorroTec;

namespace CALNEVIO
{
    static partial class modDatabaseTools
    {
        /// <summary>
        /// Accepts plain values so the call sites can pass literals and constants, which cannot be
        /// passed by ref. The by-ref overload then works on this method's own copies, so nothing it
        /// writes back reaches the caller.
        /// </summary>
        private static void DefineDataField(int index, ref DataField[] fields, string fieldCode, int width, string fieldType, string label, string section,
            string listSource, string listPath, string listFile, string listCodeField, string listParentField,
            bool flag1, bool flag2, bool flag3, bool flag4, bool flag5)
        {
            DefineDataField(ref index, ref fields, ref fieldCode, ref width, ref fieldType, ref label, ref section,
                ref listSource, ref listPath, ref listFile, ref listCodeField, ref listParentField,
                ref flag1, ref flag2, ref flag3, ref flag4, ref flag5);
        }

        public static void DefineCoreDataFields(ref DataField[] TheLabDataFields)
        {
            // This count must equal the highest index used below; adding or removing a core field
            // means changing it too.
            s_numLabDataFieldsWithoutAbx = 31;
            // Length is 31 + UBound(s_labDrugs) + 1. For example, with a UBound of 40 the array
            // has 72 slots (0 to 71). The core fields take 1 to 31, leaving 32 to 71, one slot per
            // drug index from 1 to 40. Because the array is passed by ref, the caller's reference
            // is replaced by this new array.
            TheLabDataFields = new DataField[s_numLabDataFieldsWithoutAbx + Information.UBound(s_labDrugs, 1) + 1];

            // Indices start at 1, so slot 0 is left as created here. Fields in the Hidden section
            // still take a width, type and flags like the visible ones.
            DefineDataField(1, ref TheLabDataFields, Hidden.Country_A, 3, Text, "Country", DataFieldSections.Hidden, "", "", "", "", "", true, true, true, true, false);
            DefineDataField(2, ref TheLabDataFields, Hidden.Laboratory, 10, Text, "Laboratory", DataFieldSections.Hidden, "", "", "", "", "", true, true, true, true, false);
            DefineDataField(3, ref TheLabDataFields, Hidden.Origin, 1, Text, "Origin", DataFieldSections.Hidden, "", "", "", "", "", true, true, true, true, false);
            DefineDataField(4, ref TheLabDataFields, Origin.PatientID, 12, Text, "Identification number", DataFieldSections.Origin, "", "", "", "", "", true, true, true, true, true);
            DefineDataField(5, ref TheLabDataFields, Origin.LastName, 30, Text, "Last name", DataFieldSections.Origin, "", "", "", "", "", true, false, false, false, false);
            DefineDataField(6, ref TheLabDataFields, Origin.FirstName, 20, Text, "First name", DataFieldSections.Origin, "", "", "", "", "", true, false, false, false, false);
            DefineDataField(7, ref TheLabDataFields, Origin.Sex, 1, Text, "Sex", DataFieldSections.Origin, "", "", "", "", "", true, true, false, false, false);
            DefineDataField(8, ref TheLabDataFields, Origin.DateOfBirth, 8, Date_, "Date of birth", DataFieldSections.Origin, "", "", "", "", "", true, false, false, false, false);
            DefineDataField(9, ref TheLabDataFields, Origin.Age, 3, Text, "Age", DataFieldSections.Origin, "", "", "", "", "", true, true, false, false, false);
            DefineDataField(10, ref TheLabDataFields, Origin.PatientType, 3, Text, "Age category", DataFieldSections.Origin, "", "", "", "", "", true, true, false, false, false);
            DefineDataField(11, ref TheLabDataFields, CommonFields.Location.Ward, 20, Text, "Location", DataFieldSections.Location, "", "", "", "", "", true, true, true, true, true);
            DefineDataField(12, ref TheLabDataFields, CommonFields.Location.Institution, 10, Text, "Institution", DataFieldSections.Location, "", "", "", "", "", true, false, false, false, false);
            DefineDataField(13, ref TheLabDataFields, CommonFields.Location.Department, 15, Text, "Department", DataFieldSections.Location, "", "", "", "", "", true, false, false, false, false);
            DefineDataField(14, ref TheLabDataFields, CommonFields.Location.WardType, 3, Text, "Location type", DataFieldSections.Location, "", "", "", "", "", true, true, true, true, false);
            DefineDataField(15, ref TheLabDataFields, CommonFields.Location.DateOfAdmission, 8, Date_, "Date of admission", DataFieldSections.Location, "", "", "", "", "", true, false, false, false, false);
            DefineDataField(16, ref TheLabDataFields, CommonFields.Specimen.SpecimenNumber, 12, Text, "Specimen number", DataFieldSections.Specimen, "", "", "", "", "", true, true, true, true, true);
            DefineDataField(17, ref TheLabDataFields, CommonFields.Specimen.SpecimenDate, 8, Date_, "Specimen date", DataFieldSections.Specimen, "", "", "", "", "", true, true, true, true, true);
            DefineDataField(18, ref TheLabDataFields, CommonFields.Specimen.SpecimenType, 15, Text, "Specimen type", DataFieldSections.Specimen, "", "", "", "", "", true, true, true, true, true);
            DefineDataField(19, ref TheLabDataFields, Hidden.SpecimenTypeNumeric, 3, Text, "Specimen type (Numeric)", DataFieldSections.Hidden, "", "", "", "", "", true, true, true, true, false);
            DefineDataField(20, ref TheLabDataFields, CommonFields.Specimen.Reason, 3, Text, "Reason", DataFieldSections.Specimen, "", "", "", "", "", true, true, true, true, false);
            DefineDataField(21, ref TheLabDataFields, Hidden.IsolateNumber, 20, Text, "Isolate number", DataFieldSections.Hidden, "", "", "", "", "", true, true, true, true, true);
            DefineDataField(22, ref TheLabDataFields, Microbiology.Organism, 3, Text, "Organism", DataFieldSections.Microbiology, "", "", "", "", "", true, true, true, true, true);
            DefineDataField(23, ref TheLabDataFields, Hidden.OrganismType, 1, Text, "Organism type", DataFieldSections.Hidden, "", "", "", "", "", true, true, true, true, true);
            // The only core field given a list source: FILE, with SEROTYPE.txt in
            // s_applicationCodePath, Serotype as the code field and Organism as the parent field.
            DefineDataField(24, ref TheLabDataFields, Microbiology.Serotype, 40, Text, "Serotype", DataFieldSections.Microbiology, "FILE", s_applicationCodePath, "SEROTYPE.txt", Microbiology.Serotype, Microbiology.Organism, true, true, true, true, false);
            DefineDataField(25, ref TheLabDataFields, Microbiology.BetaLactamase, 1, Text, "Beta-lactamase", DataFieldSections.Microbiology, "", "", "", "", "", true, true, true, true, false);
            DefineDataField(26, ref TheLabDataFields, Microbiology.ESBL, 1, Text, "ESBL", DataFieldSections.Microbiology, "", "", "", "", "", true, true, true, true, false);
            DefineDataField(27, ref TheLabDataFields, Microbiology.CarbapenemResistance, 1, Text, "Carbapenem resistance", DataFieldSections.Microbiology, "", "", "", "", "", true, true, true, true, false);
            DefineDataField(28, ref TheLabDataFields, Microbiology.MRSA, 1, Text, "MRSA", DataFieldSections.Microbiology, "", "", "", "", "", true, true, true, true, false);
            DefineDataField(29, ref TheLabDataFields, Microbiology.InducibleClindamycinResistance, 1, Text, "Inducible clindamycin resistance", DataFieldSections.Microbiology, "", "", "", "", "", true, true, true, true, false);
            DefineDataField(30, ref TheLabDataFields, Other.Comment, 30, Text, "Comment", DataFieldSections.Other, "", "", "", "", "", true, true, true, true, false);
            // Index 31 is the last core slot and matches s_numLabDataFieldsWithoutAbx.
            DefineDataField(31, ref TheLabDataFields, Hidden.DateOfDataEntry, 8, Date_, "Date of data entry", DataFieldSections.Hidden, "", "", "", "", "", true, true, true, true, false);
        }

        public static void RetrieveBreakpointReferences()
        {
            int a, i, start;
            string sColName;
            int slashPos;
            bool isNewCode;

            // The list is rebuilt from scratch on every call. Slot 0 stays empty, and both the
            // search and the append below start at index 1.
            s_breakpointReferences = new Guideline[1];

            // Go through antibiotics table columns, building a list of the breakpoint reference guidelines of format
            // e.g. <AAA>##_DR

            for (start = 0; start <= s_antibioticsTable.Columns.Count - 1; start++)
            {
                sColName = s_antibioticsTable.Columns[start].ColumnName;
                // InStr is 1-based and finds the first underscore only, returning 0 when there is
                // none.
                slashPos = Strings.InStr(sColName, "_", CompareMethod.Binary);
                // Needs at least two code characters and two year digits before the underscore.
                // With the first underscore at position 5 or later, a column such as CLSI19_DR
                // qualifies, while names like AB_DR or a column not ending in _DR are skipped.
                if ((sColName ?? "").EndsWith("_DR") && slashPos >= 5)
                {
                    // Drops the two year digits in front of the underscore. For CLSI19_DR the
                    // underscore is at 7, so Left takes 4 characters and gives CLSI.
                    var sGuidelinesCode = Strings.Left(sColName, slashPos - 3);
                    isNewCode = true;
                    // Duplicates are judged on the code alone, case-sensitively. Of several
                    // columns sharing a code, the first in column order sets the entry and its
                    // year.
                    for (i = 1; i <= Information.UBound(s_breakpointReferences, 1); i++)
                    {
                        if ((sGuidelinesCode ?? "") == (s_breakpointReferences[i].GuidelinesCode ?? ""))
                        {
                            isNewCode = false;
                            break;
                        }
                    }
                    if (isNewCode)
                    {
                        a = Information.UBound(s_breakpointReferences, 1) + 1;
                        // The array grows by one entry for each new code, so a equals the new last
                        // index.
                        Array.Resize(ref s_breakpointReferences, a + 1);
                        // The check is case-insensitive and looks at the column name, not the
                        // derived code.
                        if (Strings.Left(String_Ext.NullSafeUpperInvariant(sColName), 5) != "OTHER")
                        {
                            s_breakpointReferences[a].GuidelinesCode = sGuidelinesCode;
                            // Reads the two characters just before the underscore, "19" in
                            // CLSI19_DR. Val reads leading digits only, so non-digit characters
                            // there give 0.
                            s_breakpointReferences[a].GuidelinesYear = (int)Math.Round(Conversion.Val(Strings.Mid(sColName, slashPos - 2, 2)));
                            // Two-digit years from 70 to 99 map to 1970 to 1999 and 00 to 69 map
                            // to 2000 to 2069. For example, DIN98_DR gives 1998, and a value of 0
                            // gives 2000.
                            if (s_breakpointReferences[a].GuidelinesYear >= 70)
                            {
                                s_breakpointReferences[a].GuidelinesYear = 1900 + s_breakpointReferences[a].GuidelinesYear;
                            }
                            else
                            {
                                s_breakpointReferences[a].GuidelinesYear = 2000 + s_breakpointReferences[a].GuidelinesYear;
                            }
                            // Rebuilds the column prefix from code and year, keeping a leading
                            // zero. For example, year 2005 becomes CLSI05.
                            s_breakpointReferences[a].GuidelinesVariable = s_breakpointReferences[a].GuidelinesCode + Strings.Right(s_breakpointReferences[a].GuidelinesYear.ToString(), 2);
                        }
                        else
                        {
                            // Every column name starting with OTHER in any case becomes code OTHER
                            // with year 0, so its variable carries no year digits.
                            s_breakpointReferences[a].GuidelinesCode = Strings.Left(String_Ext.NullSafeUpperInvariant(sColName), 5);
                            s_breakpointReferences[a].GuidelinesVariable = s_breakpointReferences[a].GuidelinesCode;
                            s_breakpointReferences[a].GuidelinesYear = 0;
                        }

                        // Matching is on the upper-cased code, so a lower-case prefix still gets a
                        // name, while GuidelinesCode keeps its original case. Codes not listed
                        // here get no name assigned in this method.
                        switch (String_Ext.NullSafeUpperInvariant(s_breakpointReferences[a].GuidelinesCode) ?? "")
                        {
                            case "CLSI":
                                {
                                    s_breakpointReferences[a].GuidelinesName = "CLSI " + s_breakpointReferences[a].GuidelinesYear.ToString();
                                    break;
                                }

                            case "EUCAST":
                                {
                                    s_breakpointReferences[a].GuidelinesName = "EUCAST " + s_breakpointReferences[a].GuidelinesYear.ToString();
                                    break;
                                }

                            case "ECV":
                                {
                                    s_breakpointReferences[a].GuidelinesName = "ECV " + s_breakpointReferences[a].GuidelinesYear.ToString();
                                    break;
                                }

                            case "DIN":
                                {
                                    s_breakpointReferences[a].GuidelinesName = "DIN " + s_breakpointReferences[a].GuidelinesYear.ToString();
                                    break;
                                }

                            case "SFM":
                                {
                                    s_breakpointReferences[a].GuidelinesName = "SFM " + s_breakpointReferences[a].GuidelinesYear.ToString();
                                    break;
                                }

                            case "SRGA":
                                {
                                    s_breakpointReferences[a].GuidelinesName = "SRGA " + s_breakpointReferences[a].GuidelinesYear.ToString();
                                    break;
                                }

                            case "BSAC":
                                {
                                    s_breakpointReferences[a].GuidelinesName = "BSAC " + s_breakpointReferences[a].GuidelinesYear.ToString();
                                    break;
                                }

                            case "AFA":
                                {
                                    s_breakpointReferences[a].GuidelinesName = "AFA " + s_breakpointReferences[a].GuidelinesYear.ToString();
                                    break;
                                }

                            case "NEO":
                                {
                                    // This code's display name differs from its code, unlike the
                                    // other named cases.
                                    s_breakpointReferences[a].GuidelinesName = "NeoSensitabs-DK " + s_breakpointReferences[a].GuidelinesYear.ToString();
                                    break;
                                }

                            case "OTHER":
                                {
                                    // Other carries no year, since the year was set to 0 above.
                                    s_breakpointReferences[a].GuidelinesName = "Other";
                                    break;
                                }
                        }
                    }
                }
            }
        }
    }
}
