/*
 * Handles the entry and exit of the per-antibiotic result boxes on the data entry form. On entry
 * it builds a list of display lines and binds it to CodeValueListBox: the drug name, guideline and
 * potency, then either its breakpoints or, for a QC strain, its QC range, then any alert text. On
 * exit it validates and normalises the typed result and stores the string, value and raw
 * interpretation in the shared DataEntryCurrentDrugs entry. It then recomputes the alert codes in
 * Globals.s_bactrackComment, which the next entry reads. Box position N always maps to drug index
 * N + 1, because the drug arrays are read from index 1.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace CALNEVIO
{
    partial class DataEntryForm
    {
        #region "TextBox Methods"

        #region AntibioticsTextBox_Enter

        /// <summary>
        /// Shared by every antibiotic box. The box is identified by its position in
        /// _antibioticTextBoxes, and box 0 maps to drug 1. Because of this, the order of that list
        /// must match the order of the drug arrays.
        /// </summary>
        private void AntibioticsTextBox_Enter(System.Object eventSender, System.EventArgs eventArgs)
        {
            TextBox thisTextBox = (TextBox)eventSender;
            int locTextBoxNumber = _antibioticTextBoxes.IndexOf(thisTextBox);
            int locDrugIndex = locTextBoxNumber + 1;
            List<string> locFlbBoxEntries = new List<string>();
            // Cleared on every entry so that the Leave handler, which acts only on a non-empty
            // value, never applies a value left over from another box.
            MadagascarEntry = string.Empty;

            TextBoxGotFocus();

            // Each list element becomes one display row. Empty strings act as spacer rows, and a
            // leading space indents text rows.
            locFlbBoxEntries.Add(string.Empty);
            locFlbBoxEntries.Add(" " + DataEntryDrugs[locDrugIndex].DrugName);
            locFlbBoxEntries.Add(" " + DataEntryDrugs[locDrugIndex].DrugGuideline);
            
            // The potency row is added only when a potency is set. Without it, the breakpoint
            // block follows the guideline row directly.
            if (!string.IsNullOrEmpty(DataEntryDrugs[locDrugIndex].DiskPotency))
            {
                locFlbBoxEntries.Add(" "  + DataEntryDrugs[locDrugIndex].DiskPotency);
            }

            //Breakpoints and QC for the box you just entered
            if (!QCStrainFound) 
            {
                CurrentDrug currentDrug = DataEntryCurrentDrugs[locDrugIndex];
                locFlbBoxEntries.Add(string.Empty);
                // The main breakpoint is shown as stored when its type is blank, Human, ECOFF or
                // Intrinsic (compared case-insensitively), or when OriginType is not human. Any
                // other type on human data falls back to the laboratory defaults, and only when
                // dynamic breakpoints are off. Otherwise no main breakpoint row appears.
                locFlbBoxEntries.Add(TorroTec.TorroTec_Resources.Resources.Breakpoints);
            
                //Testing for 5-col values
                if (String.IsNullOrWhiteSpace(currentDrug.BreakpointType) || currentDrug.BreakpointType.ToLowerInvariant() == "Human".ToLowerInvariant() || currentDrug.BreakpointType.ToLowerInvariant() == "ECOFF".ToLowerInvariant() || (currentDrug.BreakpointType.ToLowerInvariant() == "Intrinsic".ToLowerInvariant()) || (OriginType.ToLowerInvariant() != "Human".ToLowerInvariant()))
                {
                    //For veterinary data a 5-col breakpoint will be returned, for human data a 6-col or 5-col will be return
                    string bpText = FormatBreakpointText(currentDrug, DataEntryDrugs[locDrugIndex].TestMethod);
                    locFlbBoxEntries.Add(bpText);
                }
                else if (!Globals.Laboratory.UseDynamicBreakpoints)
                {
                    // The defaults come from the laboratory drug table, keyed by the drug's own
                    // DrugNumber. They are used only if at least one default is above zero, so a
                    // drug whose defaults are both 0 shows no main breakpoint row.
                    Drug lDrug = Globals.s_labDrugs[currentDrug.DrugNumber];
                    if (lDrug.HighBreakpointDefault > 0.0F || lDrug.LowBreakpointDefault > 0.0F)
                    {
                        // Type, host, site, intermediate and SDD fields are blanked before
                        // formatting. The row therefore shows only the default low and high
                        // values, with no qualifiers and no SDD flag.
                        currentDrug.BreakpointType = string.Empty;
                        currentDrug.Host = string.Empty;
                        currentDrug.SiteOfInfection = string.Empty;
                        currentDrug.HighBreakPoint = lDrug.HighBreakpointDefault;
                        currentDrug.IntermediateRange = string.Empty;
                        currentDrug.SDD_Range = string.Empty;
                        currentDrug.LowBreakPoint = lDrug.LowBreakpointDefault;
                        string bpText = FormatBreakpointText(currentDrug, DataEntryDrugs[locDrugIndex].TestMethod);
                        locFlbBoxEntries.Add(bpText);
                    }
                }

                //If other breakpoints exist add them as well
                for (int i = 1; i <=Information.UBound(DataEntryAdditionalBreakpoints, 1); i++)
                {
                    // Every additional breakpoint from index 1 to the upper bound is checked. Each
                    // entry carries its own DrugNumber, so only entries for this box's drug
                    // produce a row, one row each.
                    var additionalBreakpoint = DataEntryAdditionalBreakpoints[i];

                    // This is the same type filter used for the main breakpoint. Additional
                    // entries that fail it are simply skipped; they have no default fallback.
                    if (!(string.IsNullOrWhiteSpace(additionalBreakpoint.BreakpointType) || additionalBreakpoint.BreakpointType.ToLowerInvariant() == "Human".ToLowerInvariant() || additionalBreakpoint.BreakpointType.ToLowerInvariant() == "ECOFF".ToLowerInvariant() || (additionalBreakpoint.BreakpointType.ToLowerInvariant() == "Intrinsic".ToLowerInvariant()) || (OriginType.ToLowerInvariant() != "Human".ToLowerInvariant())))
                        continue;

                    if (additionalBreakpoint.DrugNumber == locDrugIndex)
                    {
                        string bpText = FormatBreakpointText(additionalBreakpoint, DataEntryDrugs[locDrugIndex].TestMethod);
                        locFlbBoxEntries.Add(bpText);
                    }
                }
            }
            else
            {
                // For a QC strain the breakpoints are replaced by the patient number field's text
                // and the QC range. The field text is added only when that field index is not
                // negative.
                locFlbBoxEntries.Add(string.Empty);
                if (TextBoxFieldNumber.PatientNumber >= 0)
                {
                    locFlbBoxEntries.Add(string.Format(" {0}", _standardTextBoxes[TextBoxFieldNumber.PatientNumber].Text));
                }
                // A low QC bound of 0 or more means a range exists. A high bound above 0 gives a
                // closed range: low 18 and high 24 show " 18 - 24". A high bound of 0 gives an
                // open range, shown as " >= 18". A negative low bound shows the no-range message
                // instead.
                if (DataEntryCurrentDrugs[locDrugIndex].LowQCBreakpoint >= 0.0F)
                {
                    locFlbBoxEntries.Add(string.Format(" {0}", TorroTec.TorroTec_Resources.Resources.QCRange));
                    if(DataEntryCurrentDrugs[locDrugIndex].HighQCBreakpoint > 0.0F)
                    {
                        locFlbBoxEntries.Add(string.Format(" {0} - {1}", DataEntryCurrentDrugs[locDrugIndex].LowQCBreakpoint, DataEntryCurrentDrugs[locDrugIndex].HighQCBreakpoint));
                    }
                    else
                    {
                        locFlbBoxEntries.Add(string.Format(" >= {0}", DataEntryCurrentDrugs[locDrugIndex].LowQCBreakpoint));
                    }
                }
                else
                {
                    locFlbBoxEntries.Add(string.Format(" {0}",TorroTec.TorroTec_Resources.Resources.NoQCRangeForThisAntibiotic));
                }
            }
            
            //Display BacTrack comment if frequency is unusual
            if (Globals.s_bactrackComment[locTextBoxNumber + 1] != 0)
            {
                // Codes are set by the Leave handler: 2 means the antibiotic is rarely tested, 3
                // an unusual non-susceptible result, 4 an unusual susceptible result, and 5 a
                // result outside the QC range. Code 0 skips this whole section. Any other non-zero
                // code adds only the spacer and the closing infrequency row.
                locFlbBoxEntries.Add(string.Empty);
                switch (Globals.s_bactrackComment[locDrugIndex])
                {
                    case 2: //New antibiotic code
                        // The heading is followed by a spacer, the drug's display code, and then
                        // the not-tested-before text.
                        locFlbBoxEntries.Add(TorroTec.TorroTec_Resources.Resources.UnusualAntibiotic);
                        locFlbBoxEntries.Add("");
                        locFlbBoxEntries.Add(DataEntryDrugs[locDrugIndex].DrugCodeDisplay);
                        locFlbBoxEntries.Add(TorroTec.TorroTec_Resources.Resources.ThisAntibioticHasNotBeenTestedBefore);
                        break;
                    case 3: //Unusual non susceptible result
                        // A history of exactly 100 percent susceptible means this is the first
                        // non-susceptible result; any lower value means it is merely infrequent.
                        // The percentage is rounded to one decimal place, so 93.46 shows as 93.5.
                        if (Globals.s_bacTrackPerctSusceptibleLookup[locDrugIndex] == 100.0F)
                        {
                            locFlbBoxEntries.Add(TorroTec.TorroTec_Resources.Resources.FirstTimeNonSusceptible);
                        }
                        else
                        {
                            locFlbBoxEntries.Add(TorroTec.TorroTec_Resources.Resources.NonSusceptibleInfrequent);
                        }
                        locFlbBoxEntries.Add(TorroTec.TorroTec_Resources.Resources.PercentSusceptible + " = " + Math.Round(Globals.s_bacTrackPerctSusceptibleLookup[locTextBoxNumber + 1],1).ToInvariant());
                        // The test-count row is added only when the form has an organism field.
                        // The count is followed by that field's text.
                        if (TextBoxFieldNumber.Organism >= 0)
                        {
                            locFlbBoxEntries.Add(TorroTec.TorroTec_Resources.Resources.NumberOfTests + " = " + Globals.s_numTestedByDrugLookup[locTextBoxNumber + 1].ToString() + " " + _standardTextBoxes[TextBoxFieldNumber.Organism].Text);
                        }
                        break;
                    case 4: //Unusual susceptible result
                        // A history of exactly 0 percent susceptible means this is the first
                        // susceptible result for the drug.
                        if (Globals.s_bacTrackPerctSusceptibleLookup[locDrugIndex] == 0.0F)
                        {
                            locFlbBoxEntries.Add(TorroTec.TorroTec_Resources.Resources.FirstTimeSusceptible);
                        }
                        else
                        {
                            locFlbBoxEntries.Add(TorroTec.TorroTec_Resources.Resources.SusceptibleInfrequent);
                        }
                        locFlbBoxEntries.Add(TorroTec.TorroTec_Resources.Resources.PercentSusceptible + " = " + Math.Round(Globals.s_bacTrackPerctSusceptibleLookup[locTextBoxNumber + 1],1).ToInvariant());
                        if (TextBoxFieldNumber.Organism >= 0)
                        {
                            locFlbBoxEntries.Add(TorroTec.TorroTec_Resources.Resources.NumberOfTests + " = " + Globals.s_numTestedByDrugLookup[locTextBoxNumber + 1].ToString() + " " + _standardTextBoxes[TextBoxFieldNumber.Organism].Text);
                        }
                        break;
                    case 5: //QC Failure
                        locFlbBoxEntries.Add(" " + TorroTec.TorroTec_Resources.Resources.TheResultIsOutOfTheQCRange);
                        break;
                }
                // A QC failure is not a frequency alert, so the closing infrequency note is added
                // for every code except 5.
                if (Globals.s_bactrackComment[locDrugIndex] != 5)
                {
                    locFlbBoxEntries.Add(string.Empty);
                    locFlbBoxEntries.Add(TorroTec.TorroTec_Resources.Resources.InYourLaboratoryThisIsAnInfrequentResult);
                }
            }
            
            // The same list is kept in Tag and used as DataSource. Assigning DataSource replaces
            // the list box items with these rows.
            CodeValueListBox.Tag = locFlbBoxEntries;
            CodeValueListBox.DataSource = locFlbBoxEntries;
        }

        /// <summary>
        /// Builds a row of the form " range\tqualifiers". The library formats the range from the
        /// low and high values, the test method, the type, and whether an SDD range exists. Blank
        /// type, host and site values are left out and the rest are joined with ", ". For example,
        /// type Human, no host and site Urine give " range\tHuman, Urine".
        /// </summary>
        private string FormatBreakpointText(CurrentDrug thisDrug, Drug.TestCodes testMethod)
        {
            string bpText;
            List<String> locHostAndSite = new List<string>();

            bpText = string.Format(" {0}\t", modConfigurationRoutines.FormatBreakpoints(thisDrug.LowBreakPoint, thisDrug.HighBreakPoint, testMethod, thisDrug.BreakpointType, !string.IsNullOrEmpty(thisDrug.SDD_Range)));

            if (!string.IsNullOrWhiteSpace(thisDrug.BreakpointType))
            {
                locHostAndSite.Add(thisDrug.BreakpointType);
            }
            if (!string.IsNullOrWhiteSpace(thisDrug.Host))
            {
                locHostAndSite.Add(thisDrug.Host);
            }
            if (!string.IsNullOrWhiteSpace(thisDrug.SiteOfInfection))
            {
                locHostAndSite.Add(thisDrug.SiteOfInfection);
            }
            bpText = bpText + string.Join(", ",locHostAndSite);
            // The row is whitespace-only, for example " \t", only when the formatted range is
            // empty or blank and there are no qualifiers. In that case "(None)" is shown instead.
            if (string.IsNullOrWhiteSpace(bpText))
            {
                bpText = string.Format("({0})", TorroTec.TorroTec_Resources.Resources.None);
            }
            return bpText;
        }

        /// <summary>
        /// Returns tab-joined guideline, type, host, site, organism code and code type. It then
        /// appends R, I, SDD and S when either R or S is non-zero. Failing that, it appends the
        /// ECOFF value when that is non-zero. Otherwise it appends the fixed "Method not
        /// recommended" text.
        /// </summary>
        private string Format_AMR_EngineBreakpoint(AMRIE.Library.Breakpoint bp)
        {
            if (bp.R != 0 || bp.S != 0)
            {
                return string.Join("\t", bp.GUIDELINES, bp.BREAKPOINT_TYPE, bp.HOST, bp.SITE_OF_INFECTION, bp.ORGANISM_CODE, bp.ORGANISM_CODE_TYPE, bp.R, bp.I, bp.SDD, bp.S);
            }
            else if (bp.ECV_ECOFF != 0)
            {
                return string.Join("\t", bp.GUIDELINES, bp.BREAKPOINT_TYPE, bp.HOST, bp.SITE_OF_INFECTION, bp.ORGANISM_CODE, bp.ORGANISM_CODE_TYPE, bp.ECV_ECOFF);
            }
            else
            {
                return string.Join("\t", bp.GUIDELINES, bp.BREAKPOINT_TYPE, bp.HOST, bp.SITE_OF_INFECTION, bp.ORGANISM_CODE, bp.ORGANISM_CODE_TYPE, "Method not recommended");
            }
        }

        #endregion

        #region AntibioticsTextBox_Leave

        /// <summary>
        /// Does nothing unless DataEntryDrugs holds more than one element. Drugs are addressed from
        /// index 1, so element 0 is never read here.
        /// </summary>
        private void AntibioticsTextBox_Leave(System.Object eventSender, System.EventArgs eventArgs)
        {
            TextBox thisTextBox = (TextBox)eventSender;
            int locTextBoxNumber = _antibioticTextBoxes.IndexOf(thisTextBox);
            int locDrugIndex;
            string locTextResult;

            string locInterpretationRaw = string.Empty;
            
            //Drug Results
            if (DataEntryDrugs.Count() > 1)
            {
                if (!string.IsNullOrEmpty(MadagascarEntry))
                {
                    // When the entry starts with "+" and the laboratory code is "MDG", commas are
                    // first turned into dots. The entry is then converted to a short value, which
                    // replaces the box text. The entry is cleared so it is applied only once.
                    if (Strings.Left(MadagascarEntry, 1) == "+" && Globals.Laboratory.LaboratoryCode == "MDG")
                    {
                        _antibioticTextBoxes[locTextBoxNumber].Text = Conversions.ToShort(MadagascarEntry.Replace(",", ".")).ToString();
                        MadagascarEntry = string.Empty;
                    }
                }

                locDrugIndex = locTextBoxNumber + 1;
                locTextResult = _antibioticTextBoxes[locTextBoxNumber].Text;

                // The validator takes the test method as its numeric value rather than the enum.
                int testMethodNumeric = (int)DataEntryDrugs[locDrugIndex].TestMethod;

                string origText = locTextResult;
                // The validator may rewrite the text by reference. Invalid input clears the box
                // and its interpretation label, then puts focus back in the box. It returns before
                // anything is stored, so the previous stored result and alerts for this drug
                // remain as they were.
                if (!CheckValidAntibioticResult(ref locTextResult, testMethodNumeric))
                {
                    _antibioticTextBoxes[locTextBoxNumber].Text = string.Empty;//Now we don't allow invalid 
                    _antibioticInterpretationLabels[locTextBoxNumber].Text = string.Empty;
                    TextBox lTextBox = (TextBox)eventSender;
                    lTextBox.Focus();
                    return;
                }
                else
                {
                    // The box is rewritten only when the validator actually changed the text.
                    if (origText != locTextResult)
                        _antibioticTextBoxes[locTextBoxNumber].Text = locTextResult;
                }

                
                //We need to check if this one was originally entered with a < and then fix display as >.
                ref CurrentDrug thisDrug = ref DataEntryCurrentDrugs[locDrugIndex];
                // The slot is taken by reference. This means the string, value and interpretation
                // written below land in DataEntryCurrentDrugs itself, where the alert loop and the
                // Enter handler read them.
                thisDrug.TestResultString = _antibioticTextBoxes[locTextBoxNumber].Text;

                float result = modAnalysisRoutines.GetDrugResultValue(ref thisDrug.TestResultString, DataEntryDrugs[locDrugIndex].TestMethod);
                _antibioticTextBoxes[locTextBoxNumber].Text = thisDrug.TestResultString; //This will contain the <= corrected value, if relevant

                thisDrug.TestResultValue = result;

                if (result != 0) //0 is equivalent to no value
                {
                    // Data with origin "h" and a drug code not starting with "X_" uses the same
                    // type filter as the Enter handler. All other data is interpreted against the
                    // main breakpoint and every matching additional breakpoint with no filtering.
                    if (DataEntryOrigin == "h" && !DataEntryDrugs[locDrugIndex].DrugCodeComplete.StartsWith("X_"))
                    {
                        //Testing for 5-col values
                        if (string.IsNullOrWhiteSpace(thisDrug.BreakpointType) || thisDrug.BreakpointType.ToLowerInvariant() == "Human".ToLowerInvariant() || thisDrug.BreakpointType.ToLowerInvariant() == "ECOFF".ToLowerInvariant() || (thisDrug.BreakpointType.ToLowerInvariant() == "Intrinsic".ToLowerInvariant()) || (OriginType.ToLowerInvariant() != "Human".ToLowerInvariant()))
                        {
                            locInterpretationRaw = modAnalysisRoutines.GetRawInterpretation(ref result, ref thisDrug.TestResultString, DataEntryDrugs[locDrugIndex].TestMethod, ref thisDrug.LowBreakPoint, ref thisDrug.HighBreakPoint, thisDrug.BreakpointType, !string.IsNullOrEmpty(thisDrug.SDD_Range));
                        }
                        else if (!Globals.Laboratory.UseDynamicBreakpoints)
                        {
                            // The fallback interprets against the laboratory default breakpoints,
                            // with a blank type and no SDD. Like the display, it applies only when
                            // at least one default is above zero.
                            Drug lDrug = Globals.s_labDrugs[locDrugIndex];
                            if (lDrug.HighBreakpointDefault > 0.0F || lDrug.LowBreakpointDefault > 0.0F)
                            {
                                locInterpretationRaw = modAnalysisRoutines.GetRawInterpretation(ref result, ref thisDrug.TestResultString, DataEntryDrugs[locDrugIndex].TestMethod, ref lDrug.LowBreakpointDefault, ref lDrug.HighBreakpointDefault, string.Empty, false);
                            }
                        }
                        //If other breakpoints exist add then as well
                        for (int i = 1; i <= Information.UBound(DataEntryAdditionalBreakpoints, 1); i++)
                        {
                            // Taken by reference, so each additional entry's own breakpoints are
                            // passed with the entered result string of the main drug.
                            ref CurrentDrug additionalBreakpoint = ref DataEntryAdditionalBreakpoints[i];
                            if (additionalBreakpoint.DrugNumber == locDrugIndex)
                            {
                                if (!(string.IsNullOrWhiteSpace(additionalBreakpoint.BreakpointType) || additionalBreakpoint.BreakpointType.ToLowerInvariant() == "Human".ToLowerInvariant() || additionalBreakpoint.BreakpointType.ToLowerInvariant() == "ECOFF".ToLowerInvariant() || (additionalBreakpoint.BreakpointType.ToLowerInvariant() == "Intrinsic".ToLowerInvariant()) || (OriginType.ToLowerInvariant() != "Human".ToLowerInvariant())))
                                    continue;
                                if (!string.IsNullOrEmpty(locInterpretationRaw))
                                {
                                    // A comma is added only when earlier text exists. For example,
                                    // a main "S" followed by an additional "R" gives "S,R". If the
                                    // main interpretation is empty, the first additional one has
                                    // no leading comma.
                                    locInterpretationRaw += ",";
                                }
                                locInterpretationRaw += modAnalysisRoutines.GetRawInterpretation(ref result, ref thisDrug.TestResultString, DataEntryDrugs[locDrugIndex].TestMethod, ref additionalBreakpoint.LowBreakPoint, ref additionalBreakpoint.HighBreakPoint, additionalBreakpoint.BreakpointType, !string.IsNullOrEmpty(additionalBreakpoint.SDD_Range));
                            }
                        }

                    }
                    else
                    {
                        locInterpretationRaw = modAnalysisRoutines.GetRawInterpretation(ref result, ref thisDrug.TestResultString, DataEntryDrugs[locDrugIndex].TestMethod, ref thisDrug.LowBreakPoint, ref thisDrug.HighBreakPoint, thisDrug.BreakpointType, !string.IsNullOrEmpty(thisDrug.SDD_Range));

                        //If other breakpoints exist add then as well
                        for (int i = 1; i <= Information.UBound(DataEntryAdditionalBreakpoints, 1); i++)
                        {
                            ref CurrentDrug additionalBreakpoint = ref DataEntryAdditionalBreakpoints[i];
                            if (additionalBreakpoint.DrugNumber == locDrugIndex)
                            {
                                if (!string.IsNullOrEmpty(locInterpretationRaw))
                                {
                                    locInterpretationRaw += ",";
                                }
                                locInterpretationRaw += modAnalysisRoutines.GetRawInterpretation(ref result, ref thisDrug.TestResultString, DataEntryDrugs[locDrugIndex].TestMethod, ref additionalBreakpoint.LowBreakPoint, ref additionalBreakpoint.HighBreakPoint, additionalBreakpoint.BreakpointType, !string.IsNullOrEmpty(additionalBreakpoint.SDD_Range));
                            }
                        }
                    }
                }

                // Always stored, even when empty. An emptied box or a zero result therefore clears
                // any earlier interpretation.
                thisDrug.TestInterpretationRaw = locInterpretationRaw;

                if (!QCStrainFound)
                {
                    // Every drug that has a result string is rescored after each edit, not just
                    // this one. Only this drug's code is reset to 0 first. The loop only ever sets
                    // codes 2, 3 or 4, so an earlier code on another drug stays unless it is
                    // replaced.
                    if (UsingBacTrack)
                    {
                        //BacTrack
                        Globals.s_bactrackComment[locDrugIndex] = 0;
                        for (int i = 1; i <= Information.UBound(DataEntryCurrentDrugs, 1); i++)
                        {
                            if (!string.IsNullOrEmpty(DataEntryCurrentDrugs[i].TestResultString))
                            {
                                // This is the share of the organism's isolates tested with the
                                // drug. For example, 3 tested out of 200 isolates is 1.5 percent,
                                // which gives code 2 against a threshold of 2. A zero isolate
                                // count yields infinity or NaN, so the test fails and the
                                // interpretation check runs instead.
                                if (Globals.s_numTestedByDrugLookup[i] / Convert.ToDouble(Globals.s_numIsolatesByOrganismRISLookup) * 100d <= Globals.s_analysisAlerts.BacTrackUncommonPerct[1])
                                {
                                    Globals.s_bactrackComment[i] = 2; //New antibiotic code
                                }
                                else
                                {
                                    // Non-susceptible interpretations, with or without "?", give
                                    // code 3 when the drug's susceptibility history is 90 percent
                                    // or more. S and S? give code 4 when it is 10 percent or less.
                                    // Combined strings such as "S,R" match no case and set no
                                    // code.
                                    switch (DataEntryCurrentDrugs[i].TestInterpretationRaw ?? "")
                                    {
                                        case "I?": //Unusual result
                                        case "NS":
                                        case "R?":
                                        case "SDD":
                                        case "NS?":
                                        case "SDD?":
                                        case "I":
                                        case "R":
                                            if (Globals.s_bacTrackPerctSusceptibleLookup[i] >= 90.0F)
                                            {
                                                Globals.s_bactrackComment[i] = 3;
                                            } //Unusual non susceptible result 
                                            break;
                                        case "S?":
                                        case "S":
                                            if (Globals.s_bacTrackPerctSusceptibleLookup[i] <= 10.0F)
                                            {
                                                Globals.s_bactrackComment[i] = 4; //Unusual susceptible result
                                            }
                                            break;
                                    }

                                }
                            }
                        }
                    }
                }
                else
                {
                    // QC results are checked only when a range exists and the result is above 0.
                    // Take low 18 and high 24: 16 gives code 5 and 20 gives 0. With a high bound
                    // of 0, only the low bound is checked, so 30 gives 0.
                    if (DataEntryCurrentDrugs[locDrugIndex].LowQCBreakpoint >= 0.0F && result > 0.0F)
                    {
                        if ((result < DataEntryCurrentDrugs[locDrugIndex].LowQCBreakpoint) || (DataEntryCurrentDrugs[locDrugIndex].HighQCBreakpoint > 0.0F && result > DataEntryCurrentDrugs[locDrugIndex].HighQCBreakpoint))
                        {
                            Globals.s_bactrackComment[locDrugIndex] = 5;
                        }
                        else
                        {
                            Globals.s_bactrackComment[locDrugIndex] = 0;
                        }
                    }
                    else
                    {
                        Globals.s_bactrackComment[locDrugIndex] = 0;
                    }
                }

                // With expert rules on, 0 is passed instead of this drug's index. A local is used
                // because the method takes the index by reference.
                if (Globals.s_ifUseExpertRulesDataEntry)
                {
                    var lIndex = 0;
                    AdjustAntibioticBackgroundAndInterpretation(ref lIndex, false);
                }
                else
                {
                    AdjustAntibioticBackgroundAndInterpretation(ref locDrugIndex, false);
                }
            }
        }

        /// <summary>
        /// Copies an organism name into the form control bound to the serotype field.
        /// </summary>
        private void CheckSalmonella(ref string locOrganismName)
        {
            // Finds the first DataEntryFields entry, from index 1, whose upper-cased dbName
            // matches the serotype field name. The loop stops after that match.
            for (int locIndex = 1, loopTo = Information.UBound(DataEntryFields, 1); locIndex <= loopTo; locIndex++)
            {
                if ((DataEntryFields[locIndex].dbName.NullSafeUpperInvariant()) == (TorroTec.CommonFields.Microbiology.Serotype))
                {
                    for (int i = 1, loopTo1 = DataEntryFieldList.Count; i <= loopTo1; i++)
                    {
                        // A control is linked to a field when its Tag equals the field's index.
                        // Every such control gets the name, cut to its MaxLength; a limit of 10
                        // keeps the first 10 characters.
                        if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(locIndex, DataEntryFieldList[i].Tag, false)))
                        {
                            DataEntryFieldList[i].Text = Strings.Left(locOrganismName, DataEntryFieldList[i].MaxLength);
                        }
                    }
                    break;
                }
            }
        }

        #endregion

        #endregion

    }
}
