/*
 * Builds parts of a printed clinical report in a PrintDataContainer: the top section (logo,
 * heading lines, then two columns of labelled data fields, ending with a page break) and the
 * footer. Each field value is read either from the data-entry text boxes or from the current
 * IDataReader row, chosen by thePrintFromScreen. ClinicalReportAdjustFieldValues then turns each
 * value into printable text. It handles wards, specimen types, organisms and positive/negative
 * tests specially, and otherwise falls back to date formatting or a dictionary lookup in
 * MatchOtherCodes. Arrays are walked from index 1 to their UBound, so slot 0 is never read.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;
using System.Windows.Forms;
using System.Drawing;
using OfficeOpenXml;
using OfficeOpenXml.Style;
using System.IO;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using DictionaryEntry = TorroTec.DictionaryInfoEntry;

namespace CALNEVIO
{
    static partial class modReports
    {
        /// <summary>
        /// Prints the report footer, first putting a default line in place when no footer line from
        /// index 1 upward has text. The default is written into theClinicalReportFormat itself, so
        /// the same format object keeps it for later reports. [DATE] becomes the day without a
        /// leading zero, the abbreviated month name and a four-digit year; [TIME] becomes 24-hour
        /// hours and minutes. Each line that still has text is printed between two NewLine calls.
        /// </summary>
        private static void ClinicalReportPrintNewFooter(PrintDataContainer container, ClinicalReportFormat theClinicalReportFormat)
        {
            bool footerHasContent = false;

            // Only index 1 and up count, so text placed in slot 0 does not stop the default footer
            // from being used.
            for (int i = 1, loopTo = Information.UBound(theClinicalReportFormat.ReportFooter, 1); i <= loopTo; i++)
            {
                if (!string.IsNullOrEmpty(theClinicalReportFormat.ReportFooter[i]))
                {
                    footerHasContent = true;
                    break;
                }
            }

            if (footerHasContent == false)
            {
                // Two-element arrays fit the 1-based loops below: slot 1 holds the single default
                // line and slot 0 stays unused.
                theClinicalReportFormat.ReportFooter = new string[2];
                theClinicalReportFormat.ReportFooterFont = new FontInfo[2];
                theClinicalReportFormat.ReportFooterAlignment = new int[2];

                theClinicalReportFormat.ReportFooter[1] = "[DATE]  [TIME]       " + TorroTec_Resources.Resources.R + " = " + TorroTec_Resources.Resources.Resistant + "     " + TorroTec_Resources.Resources.I + " = " + TorroTec_Resources.Resources.Intermediate + "     " + TorroTec_Resources.Resources.S + " = " + TorroTec_Resources.Resources.Susceptible + "     NS = " + TorroTec_Resources.Resources.NonSusceptible;
                theClinicalReportFormat.ReportFooterFont[1] = Globals.s_clinicalReportsFont;
                theClinicalReportFormat.ReportFooterAlignment[1] = (int)PrintDataContainer.Justification.Left;
            }

            for (int i = 1, loopTo1 = Information.UBound(theClinicalReportFormat.ReportFooter, 1); i <= loopTo1; i++)
            {
                string cleanedLine = theClinicalReportFormat.ReportFooter[i];
                cleanedLine = cleanedLine.Replace("[DATE]", DateTime.Now.ToString("d-MMM-yyyy"));
                cleanedLine = cleanedLine.Replace("[TIME]", DateTime.Now.ToString("HH:mm"));

                // Lines that are empty after the placeholders are replaced print nothing, not even
                // the surrounding blank lines.
                if (!string.IsNullOrEmpty(cleanedLine))
                {
                    container.NewLine();
                    container.AddString(cleanedLine, (PrintDataContainer.Justification)theClinicalReportFormat.ReportFooterAlignment[i], theClinicalReportFormat.ReportFooterFont[i].Font);
                    container.NewLine();
                }
            }
        }

        /// <summary>
        /// Sets printValue from fieldValue according to the field's dbName. printValue is cleared
        /// first, so any case that assigns nothing prints an empty value. For example, a
        /// beta-lactamase field holding "+" prints the Positive resource text, but a value of "x"
        /// prints empty. For organism fields this also resolves the organism and updates the
        /// current drug settings for it.
        /// </summary>
        private static void ClinicalReportAdjustFieldValues(IDataReader reader, string fieldValue, ref string printValue, Organism organism, int fieldNumber,
            DataField[] theClinicalReportFields, Drug[] theClinicalReportDrugs, CurrentDrug[] theClinicalReportCurrentDrugs, SpecialBreakpoint[] theClinicalReportSpeciesBreakpoints,
            CurrentDrug[] theClinicalReportAdditionalBreakpoints, bool thePrintFromScreen)
        {
            int specimenTypeShort;

            string specimenTypeNumeric = string.Empty;

            printValue = string.Empty;

            // The null-coalescing turns a null dbName into an empty string, so it can only match a
            // case whose constant is also null or empty, and otherwise falls to the default case.
            switch (theClinicalReportFields[fieldNumber].dbName ?? "")
            {
                case var @case when @case == (CommonFields.Location.Ward ?? ""):
                    {
                        string location = "";

                        string ward = "";

                        string department = "";

                        // Only printValue is used afterwards; the location, ward and department
                        // outputs are thrown away.
                        modDatabaseTools.MatchLocationCode(ref fieldValue, ref printValue, ref location, ref ward, ref department);
                        break;
                    }

                case var case1 when case1 == (CommonFields.Specimen.SpecimenType ?? ""):
                    {
                        // The long specimen name is looked up only when the report's field list
                        // contains the hidden numeric specimen-type field (a field number above
                        // 0); otherwise the raw code is printed.
                        if (modConfigurationRoutines.GetFieldNumberFromFieldName(ref theClinicalReportFields, CommonFields.Hidden.SpecimenTypeNumeric) > 0)
                        {
                            // Print Specimen Type longname

                            if (thePrintFromScreen == true)
                            {
                                string specimenTypeName = "";

                                // get the long format specimen type name from the screen

                                modDatabaseTools.MatchSpecTypeCode(fieldValue, ref specimenTypeName, ref specimenTypeNumeric);

                                // Conversion.Val reads only a leading number, so a non-numeric
                                // type gives 0, which fails the range check below and prints the
                                // raw code.
                                specimenTypeShort = (int)Math.Round(Conversion.Val(specimenTypeNumeric));
                            }
                            else
                            {
                                specimenTypeShort = (int)Math.Round(Conversion.Val(DatabaseHelper.NullSafeString(reader[CommonFields.Hidden.SpecimenTypeNumeric])));
                            }

                            // The numeric type is checked against the upper bound of s_specimens
                            // and then mapped through s_specimenTypeNumberListPositions to an
                            // array position. For example, type 3 prints
                            // s_specimens[s_specimenTypeNumberListPositions[3]].SpecimenName.
                            if (specimenTypeShort > 0 && specimenTypeShort <= Information.UBound(Globals.s_specimens, 1))
                            {
                                printValue = Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[specimenTypeShort]].SpecimenName;
                            }

                            else
                            {
                                printValue = fieldValue;
                            }
                        }
                        else
                        {
                            printValue = fieldValue;
                        }

                        break;
                    }

                // The hidden numeric specimen-type field always prints empty, because printValue
                // was cleared above.
                case var case2 when case2 == (CommonFields.Hidden.SpecimenTypeNumeric ?? ""):
                    {
                        break;
                    }

                case var case3 when case3 == (CommonFields.Microbiology.Organism ?? ""):
                    {
                        // The organism is matched on its code against the current organism table,
                        // its type is resolved, and its translated name becomes printValue.
                        organism.Code = fieldValue;

                        CodeLookup.MatchOrganism(ref organism, Globals.s_currentOrganismsTable);
                        {
                            // Properties cannot be passed by ref in C#, so TypeValue and
                            // TypeString are copied into locals, passed by ref, and copied back.
                            var argLookupResult = organism.TypeValue;
                            string argTypeString = organism.TypeString;
                            CodeLookup.GetOrganismType(ref argLookupResult, ref argTypeString);
                            organism.TypeValue = argLookupResult;
                            organism.TypeString = argTypeString;
                        }

                        printValue = DynamicTranslator.Organism(organism.Name);

                        {
                            var argLookupResult1 = organism.TypeValue;
                            string argTypeString1 = organism.TypeString;
                            CodeLookup.GetOrganismType(ref argLookupResult1, ref argTypeString1);
                            organism.TypeValue = argLookupResult1;
                            organism.TypeString = argTypeString1;
                        }

                        // ResetCurrentDrugs must run before ExceptionLoop because its returned
                        // reasons are handed to ExceptionLoop, which applies species and
                        // additional breakpoints on top of that reset.
                        var reasons = modDatabaseTools.ResetCurrentDrugs(organism, theClinicalReportDrugs, ref theClinicalReportCurrentDrugs,
                            Globals.Laboratory.UseDynamicBreakpoints, Globals.Laboratory.AMR_EngineConfig);

                        modDatabaseTools.ExceptionLoop(organism, theClinicalReportDrugs, ref theClinicalReportCurrentDrugs, theClinicalReportSpeciesBreakpoints,
                            ref theClinicalReportAdditionalBreakpoints, Globals.Laboratory.UseDynamicBreakpoints, Globals.Laboratory.AMR_EngineConfig, reasons);
                        break;
                    }

                // All of these test-result fields share one mapping: "+" prints Positive, "-"
                // prints Negative, and any other value, including null, prints empty.
                case var case4 when case4 == (CommonFields.Microbiology.BetaLactamase ?? "") || case4 == (CommonFields.Microbiology.ESBL ?? "") || case4 == (CommonFields.Microbiology.InducibleClindamycinResistance ?? "") || case4 == (CommonFields.Microbiology.MrsaScreeningTest ?? ""):
                case "OXA_SCREEN":
                case "MLS_DTEST":
                case "DTEST_ERY":
                case var case5 when case5 == (CommonFields.Microbiology.MRSA ?? "") || case5 == (CommonFields.Microbiology.VRE ?? "") || case5 == (CommonFields.Microbiology.MecA_PCR ?? ""):
                case "PBP2A_AGGL":
                case var case6 when case6 == (CommonFields.Microbiology.MecC_PCR ?? "") || case6 == (CommonFields.Microbiology.CarbapenemResistance ?? "") || case6 == (CommonFields.Microbiology.AmpC ?? ""):
                    {
                        switch (fieldValue ?? "")
                        {
                            case "+":
                                {
                                    printValue = TorroTec_Resources.Resources.Positive;
                                    break;
                                }

                            case "-":
                                {
                                    printValue = TorroTec_Resources.Resources.Negative;
                                    break;
                                }
                        }

                        break;
                    }

                default:
                    {
                        // Date fields print in d-MMM-yyyy when the text parses as a date and print
                        // empty when it does not. All other fields go through the dictionary
                        // lookup, which prints the raw code when no entry matches.
                        if ((theClinicalReportFields[fieldNumber].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                        {
                            if (Information.IsDate(fieldValue))
                            {
                                printValue = Conversions.ToDate(fieldValue).ToInvarientString("d-MMM-yyyy");
                            }
                            else
                            {
                                printValue = string.Empty;
                            }
                        }
                        else
                        {
                            MatchOtherCodes(ref theClinicalReportFields, ref fieldNumber, ref fieldValue, ref printValue);
                        }

                        break;
                    }
            }
        }

        /// <summary>
        /// Prints the top section of a report: an optional logo, BeginReport minus one blank lines,
        /// the non-blank heading lines, and then the data fields in two columns, one row per index.
        /// It finishes with a page break, so this section always stands on its own page.
        /// </summary>
        private static void PrintTopOfReportFromDataReader(ClinicalReportFormat theClinicalReportFormat, PrintDataContainer prn, int theFirstAntibioticTextBoxNumber, Drug[] theClinicalReportDrugs, string[] theTextBoxContents, 
            IDataReader reader, DataField[] theClinicalReportFields, DataEntryForm.TextBoxList textBoxes, bool thePrintFromScreen, string printValue, Organism organism, CurrentDrug[] theClinicalReportCurrentDrugs, SpecialBreakpoint[] theClinicalReportSpeciesBreakpoints, CurrentDrug[] theClinicalReportAdditionalBreakpoints)
        {
            // The logo is added only when a path is set and the file exists, so a missing logo
            // file is skipped silently.
            if (!string.IsNullOrWhiteSpace(theClinicalReportFormat.LogoFile) && File.Exists(theClinicalReportFormat.LogoFile))
            {
                prn.AddLogo();
            }

            // BeginReport counts from 1: a value of 1 adds no blank lines and a value of 4 adds
            // three.
            for (int i = 1, loopTo = theClinicalReportFormat.BeginReport - 1; i <= loopTo; i++)
            {
                prn.NewLine();
            }

            // Now print the header

            bool printedHeaders = false;

            for (int i = 1, loopTo1 = Information.UBound(theClinicalReportFormat.ReportHeading, 1); i <= loopTo1; i++)
            {
                if (!string.IsNullOrEmpty(theClinicalReportFormat.ReportHeading[i].Trim()))
                {
                    printedHeaders = true;
                    prn.AddString(theClinicalReportFormat.ReportHeading[i].Trim(), (PrintDataContainer.Justification)theClinicalReportFormat.ReportHeadingAlignment[i], theClinicalReportFormat.ReportHeadingFont[i].Font);
                    prn.NewLine();
                }
            }

            // The gap after the headings appears only when at least one heading line was printed.
            if (printedHeaders == true)
            {
                prn.NewLine();
            }

            // The row count is the longer of the two column lists. Rows past the end of the
            // shorter list are skipped by the upper-bound checks below.
            int theMaxFields = Information.UBound(theClinicalReportFormat.DataFieldsClinical1);

            if (Information.UBound(theClinicalReportFormat.DataFieldsClinical2) > theMaxFields)
            {
                theMaxFields = Information.UBound(theClinicalReportFormat.DataFieldsClinical2);
            }

            // Each column gets 45% of the printable width. For example, with 700 units between the
            // margins a column is 315 wide.
            float singleColumnWidth = (prn.PageSize.Width - prn.LeftMargin - prn.RightMargin) * 0.45f;

            for (int i = 1, loopTo2 = theMaxFields; i <= loopTo2; i++)
            {
                bool wrotedataFields = false;

                if (i <= Information.UBound(theClinicalReportFormat.DataFieldsClinical1))
                {
                    int theFieldNumber = theClinicalReportFormat.DataFieldsClinical1[i];

                    // Get the field contents

                    var fieldValue = string.Empty;

                    // From the screen, the field is mapped to an index into theTextBoxContents. An
                    // index of -1 (no matching box, or an antibiotic box) leaves the value empty.
                    if (thePrintFromScreen == true)
                    {
                        int theNumAntibiotics = Information.UBound(theClinicalReportDrugs);

                        int theTextBoxNumber = GetTextBoxNumberFromFieldNumber(theFieldNumber, textBoxes, theFirstAntibioticTextBoxNumber, theNumAntibiotics);

                        if (theTextBoxNumber >= 0)
                        {
                            fieldValue = theTextBoxContents[theTextBoxNumber];
                        }
                    }
                    else
                    {
                        fieldValue = DataFieldContentsText(theFieldNumber, reader, theClinicalReportFields);
                    }

                    // Field number 0 marks an empty slot in the column, and nothing is printed for
                    // it.
                    if (theFieldNumber > 0)
                    {
                        string fieldLabel = DynamicTranslator.DataField(theClinicalReportFields[theFieldNumber].Description);

                        // printValue is passed by ref and reused for every field.
                        // ClinicalReportAdjustFieldValues clears it first, so a value never
                        // carries over from the previous field.
                        ClinicalReportAdjustFieldValues(reader, fieldValue, ref printValue, organism, theFieldNumber, theClinicalReportFields, theClinicalReportDrugs, theClinicalReportCurrentDrugs, theClinicalReportSpeciesBreakpoints, theClinicalReportAdditionalBreakpoints, thePrintFromScreen);

                        string theConcatenatedString = $"{fieldLabel} = {printValue}"; 

                        // The font comes from the global Globals.s_clinicalReportFormat, not from
                        // theClinicalReportFormat.
                        prn.AddString(theConcatenatedString, PrintDataContainer.Justification.Left, Globals.s_clinicalReportFormat.DataFieldsFont.Font, singleColumnWidth);

                        wrotedataFields = true;
                    }
                }

                if (i <= Information.UBound(theClinicalReportFormat.DataFieldsClinical2))
                {
                    int theFieldNumber = theClinicalReportFormat.DataFieldsClinical2[i];

                    var fieldValue = string.Empty;

                    if (thePrintFromScreen == true)
                    {
                        int theNumAntibiotics = Information.UBound(theClinicalReportDrugs);

                        int theTextBoxNumber = GetTextBoxNumberFromFieldNumber(theClinicalReportFormat.DataFieldsClinical2[i], textBoxes, theFirstAntibioticTextBoxNumber, theNumAntibiotics);

                        if (theTextBoxNumber >= 0)
                        {
                            fieldValue = theTextBoxContents[theTextBoxNumber];
                        }
                    }
                    else
                    {
                        fieldValue = DataFieldContentsText(theFieldNumber, reader, theClinicalReportFields);
                    }

                    if (theFieldNumber > 0)
                    {
                        string fieldLabel = DynamicTranslator.DataField(theClinicalReportFields[theFieldNumber].Description);

                        ClinicalReportAdjustFieldValues(reader, fieldValue, ref printValue, organism, theFieldNumber, theClinicalReportFields, theClinicalReportDrugs, theClinicalReportCurrentDrugs, theClinicalReportSpeciesBreakpoints, theClinicalReportAdditionalBreakpoints, thePrintFromScreen);

                        string theConcatenatedString = fieldLabel + " = " + printValue;

                        // The second column starts at 55% of the page width, right of the first
                        // column's 45% share.
                        prn.AddStringAtPercentPageWidth(theConcatenatedString, 55f, Globals.s_clinicalReportFormat.DataFieldsFont.Font, singleColumnWidth);

                        wrotedataFields = true;
                    }
                }

                // The row ends with a NewLine only if one of the columns printed, so rows where
                // both columns are empty add no blank line.
                if (wrotedataFields == true)
                {
                    prn.NewLine();
                }
            }

            prn.AddPageBreak();
        }

        /// <summary>
        /// Finds the first text box whose Tag holds theFieldNumber and converts its 1-based
        /// position into a 0-based index into the text-box contents, which leave out the antibiotic
        /// boxes. For example, with the first antibiotic box at 10 and 20 antibiotics, box 5 gives
        /// 4, box 15 gives -1, and box 32 gives 32-20-1 = 11. It returns -1 when no box matches.
        /// </summary>
        private static int GetTextBoxNumberFromFieldNumber(int theFieldNumber, DataEntryForm.TextBoxList textBoxes, int theFirstAntibioticTextBoxNumber, int theNumAntibiotics)
        {
            int functionReturnValue;

            int i;
            int loopTo;

            functionReturnValue = -1;

            loopTo = textBoxes.Count;

            for (i = 1; i <= loopTo; i++)
            {
                // Conversion.Val turns the Tag into a number, so a Tag with no leading number
                // reads as 0.
                if (theFieldNumber == Conversion.Val(textBoxes[i].Tag))
                {
                    if (i >= 1 && i <= theFirstAntibioticTextBoxNumber - 1)
                    {
                        functionReturnValue = i - 1;
                        break;
                    }
                    else if (i >= theFirstAntibioticTextBoxNumber && i <= theFirstAntibioticTextBoxNumber + theNumAntibiotics - 1)
                    {
                        break;
                    }
                    else if (i >= theFirstAntibioticTextBoxNumber + theNumAntibiotics && i <= textBoxes.Count)
                    {
                        functionReturnValue = i - theNumAntibiotics - 1;
                        break;
                    }

                    // The search stops at the first matching box, whatever range that box is in.
                    break;
                }
            }

            return functionReturnValue;
        }


        /// <summary>
        /// Turns a coded value into its dictionary description for the given field. An empty code
        /// gives an empty description and returns true. Otherwise the field's user codes are loaded
        /// and compared without regard to case. A match sets the full text and returns true; no
        /// match copies the code itself into TheDescription and returns false.
        /// </summary>
        public static bool MatchOtherCodes(ref TorroTec.DataField[] TheClinicalReportFields, ref int TheFieldNumber, ref string TheCode, ref string TheDescription)
        {
            bool functionReturnValue = false;

            int i;
            DictionaryEntry[] theDictionaryEntries;
            bool IgnorePathOverride;

            bool resetUserCodes;

            if (string.IsNullOrEmpty(TheCode))
            {
                TheDescription = string.Empty;
                return true;
            }

            // A one-element placeholder array; RetrieveUserCodes fills theDictionaryEntries
            // through its ref parameter.
            theDictionaryEntries = new DictionaryEntry[1];

            string CodeFile = Globals.Laboratory.ConfigurationFile;
            IgnorePathOverride = true;
            resetUserCodes = false;

            modConfigurationRoutines.RetrieveUserCodes(ref TheFieldNumber, ref TheClinicalReportFields, ref Globals.s_applicationConfigPath, ref CodeFile, ref theDictionaryEntries,
                ref IgnorePathOverride, ref resetUserCodes);
            

            // CodeFile is passed by ref, so any path RetrieveUserCodes settles on is written back
            // to the laboratory's configuration file setting.
            Globals.Laboratory.ConfigurationFile = CodeFile;

            int loopTo = Information.UBound(theDictionaryEntries, 1);

            // The loop does not break on a match, so when codes repeat the last matching entry
            // gives the description.
            for (i = 1; i <= loopTo; i++)
            {
                if ((modDatabaseTools.SmartUpperCase(TheCode) ?? "") == (modDatabaseTools.SmartUpperCase(theDictionaryEntries[i].DictCalnevioCode) ?? ""))
                {
                    TheDescription = theDictionaryEntries[i].DictFullText;
                    functionReturnValue = true;
                }
            }

            if (functionReturnValue == false)
            {
                TheDescription = TheCode;
            }
            return functionReturnValue;
        }

        /// <summary>
        /// Reads a field's text from the current reader row. Text and antibiotic fields return the
        /// stored string. Date fields return d-MMM-yyyy text, or empty when NullSafeDate gives
        /// DateTime.MinValue. Any other type, or a field number of 0 or less, returns an empty
        /// string.
        /// </summary>
        private static string DataFieldContentsText(int fieldNumber, IDataReader reader, DataField[] dataFieldInfo)
        {
            if (fieldNumber > 0)
            {
                switch (dataFieldInfo[fieldNumber].dbType ?? "")
                {
                    case var @case when @case == FieldTypes.Text || @case == FieldTypes.Antibiotic:
                        {
                            return DatabaseHelper.NullSafeString(reader[dataFieldInfo[fieldNumber].dbName]);
                        }

                    case var case1 when case1 == FieldTypes.Date_:
                        {
                            DateTime theDate = DatabaseHelper.NullSafeDate(reader[dataFieldInfo[fieldNumber].dbName]);

                            // DateTime.MinValue is treated as "no date", so it falls through to
                            // the empty result rather than printing a date.
                            if (theDate != DateTime.MinValue)
                            {
                                return string.Format(theDate.ToString("d-MMM-yyyy"));
                            }

                            break;
                        }

                    default:
                        {
                            break;
                        }
                }
            }

            return string.Empty;
        }
    }
}
