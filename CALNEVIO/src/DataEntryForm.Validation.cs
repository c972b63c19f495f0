/*
 * Validates and normalises what the user types into the isolate data-entry form, and rearranges
 * the form around those values. Each text box edit goes through CheckValidTextBoxEntry, which
 * hands the value to modAnalysisRoutines.CheckValidEntry. For patient-name and ID fields it also
 * calls CheckQC, which treats a value starting with atcc or nctc as a reference strain and reloads
 * its organism, panel, breakpoints and interpretations into the shared DataEntryCurrentDrugs
 * array. Antibiotic results are checked separately by CheckValidAntibioticResult, and
 * GetBacTrackComments later compares the stored interpretations with lookup statistics held in
 * Globals to fill Globals.s_bactrackComment. PlaceNormalTextBoxes lays out the ten field sections
 * for the current origin and then places the antibiotic boxes, and ExitDataEntry asks to save
 * before closing.
 */
using AMRIE.Library;
using Microsoft.CSharp.RuntimeBinder;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal partial class DataEntryForm : FormTemplate
    {
        /// <summary>
        /// Normalises a typed antibiotic result in place and reports whether it is acceptable,
        /// showing one message box when it is not. Letters are checked as an interpretation code,
        /// and text starting with a digit, dot or comparison sign is checked as a number in the way
        /// Globals.s_mic selects for the test method. Blank input returns true, and in that case
        /// the caller's string is not rewritten.
        /// </summary>
        private bool CheckValidAntibioticResult(ref string drugResultString, int drugTestMethod)
        {
            string leftChar;
            string rightChar;
            string result;
            // Any failed check below sets this, and the single message box and the return value
            // both come from it.
            bool invalidEntry = false;

            string drugResult = drugResultString;

            // clean up numeric breakpoints
            drugResult = drugResult.NullSafeUpperInvariant().Trim();
            // Comma decimals and reversed comparison signs are brought to one form, so "=<0,5"
            // becomes "<=0.5" before the first-character tests run.
            drugResult = drugResult.Replace(",", ".").Replace("=>", ">=").Replace("=<", "<=");
            // Single-character ≤ and ≥ are expanded too, so the later parse only ever has to strip
            // "<", "<=", ">", ">=" or "=".
            drugResult = drugResult.Replace("≤", "<=").Replace("≥", ">=");

            // Blank or whitespace-only entry counts as valid; this return comes before the
            // write-back on the next statement, so the caller keeps its original text.
            if (string.IsNullOrEmpty(drugResult))
            {
                return true;
            }

            drugResultString = drugResult;

            // Only the first character picks the branch below; the rest of the string is examined
            // inside each branch.
            leftChar = Conversions.ToString(drugResultString.FirstOrDefault());

            bool checkNumericResult = false;
            string lsResult = leftChar ?? "";
            // A lone R, I, S or ? is accepted as is. Longer text starting with these characters
            // passes only when it is exactly R?, S?, I?, SDD or SDD?, so "RS" or "S1" is rejected.
            if (lsResult == "?" || lsResult == "R" || lsResult == "I" || lsResult == "S")
            {
                if (Strings.Len(drugResultString) > 1)
                {
                    string lsResult1 = drugResultString ?? "";
                    if (lsResult1 != "R?" && lsResult1 != "S?" && lsResult1 != "I?" && lsResult1 != "SDD" && lsResult1 != "SDD?")
                        invalidEntry = true;
                }
            }
            else if (lsResult == "N")
            {
                // Anything whose first two letters are NS is accepted, while a bare "N" is
                // rejected because its two-character prefix is just "N".
                if (Strings.Left(drugResultString.Trim().NullSafeUpperInvariant(), 2) != "NS")
                    invalidEntry = true;
            }
            else if (lsResult != "" && lsResult != "\0")
            {
                // A first character of "\0" or "" skips all checks. Otherwise only text opening
                // with a character that matches s_decimalDigitRegex, a dot or a comparison sign
                // goes on to the numeric check, and any other leading character is invalid.
                if (s_decimalDigitRegex.IsMatch(lsResult) || lsResult == "." || lsResult == "<" || lsResult == ">" || lsResult == "=")
                    checkNumericResult = true;
                else
                    invalidEntry = true;
            }

            if (checkNumericResult)
            {
                // The test method's Globals.s_mic entry chooses the numeric rule. 0 is a
                // whole-number check and 1 is a real-number check with an optional comparison
                // prefix. Any other value leaves numeric text unchecked and accepted.
                switch (Globals.s_mic[drugTestMethod])
                {
                    case 0:
                        {
                            string lsLeftChar1 = leftChar ?? "";
                            // Under rule 0 the text must start with a character matching
                            // s_decimalDigitRegex, so a prefixed value such as "<20" is rejected
                            // here even though it reached the numeric check.
                            if (s_decimalDigitRegex.IsMatch(lsLeftChar1))
                            {
                                int tmpRes = 0;
                                if (NumericExtensions.TryToInvariantInt(drugResultString, ref tmpRes))
                                {
                                    // Accepts 0 and whole numbers from 6 to 80 inclusive, so 3 or
                                    // 81 fails. Because && binds tighter than ||, zero is not
                                    // caught by the lower bound.
                                    if (tmpRes < 6 && tmpRes != 0 || tmpRes > 80)
                                    {
                                        invalidEntry = true;
                                    }
                                    else
                                    {
                                        // The parsed integer replaces the typed text, so the
                                        // caller receives the formatted number rather than the raw
                                        // keystrokes.
                                        drugResultString = tmpRes.ToInvariant();
                                    }
                                }
                                else
                                {
                                    invalidEntry = true;
                                }
                            }
                            else
                            {
                                invalidEntry = true;
                            }

                            break;
                        }
                    case 1:
                        {
                            // Strings.Mid is one-based, so this is the second character, used to
                            // tell "<=" from "<" and ">=" from ">".
                            rightChar = Strings.Mid(drugResultString, 2, 1);
                            // Strips the comparison prefix to leave the number: "<=0.5" gives
                            // "0.5", ">8" gives "8", "=2" gives "2", and text without a prefix is
                            // parsed whole.
                            switch (leftChar ?? "")
                            {
                                case "<":
                                    {
                                        switch (rightChar ?? "")
                                        {
                                            case "=":
                                                {
                                                    result = Strings.Mid(drugResultString, 3);
                                                    break;
                                                }
                                            default:
                                                {
                                                    result = Strings.Mid(drugResultString, 2);
                                                    break;
                                                }
                                        }

                                        break;
                                    }
                                case ">":
                                    {
                                        switch (rightChar ?? "")
                                        {
                                            case "=":
                                                {
                                                    result = Strings.Mid(drugResultString, 3);
                                                    break;
                                                }
                                            default:
                                                {
                                                    result = Strings.Mid(drugResultString, 2);
                                                    break;
                                                }
                                        }

                                        break;
                                    }
                                case "=":
                                    {
                                        result = Strings.Mid(drugResultString, 2);
                                        break;
                                    }
                                default:
                                    {
                                        result = drugResultString;
                                        break;
                                    }
                            }

                            float testRes = 0.0f;
                            // Text that fails TryToInvariantSingle after the prefix is stripped
                            // makes the entry invalid.
                            if (NumericExtensions.TryToInvariantSingle(result, ref testRes))
                            {
                                // For test method 2 the value must also equal one of the fixed
                                // steps listed, so 0.19 and 0.25 pass but 0.2 fails. The
                                // comparison is exact on float values, so each literal must match
                                // what the parser returns.
                                if (drugTestMethod == 2)
                                {
                                    if (testRes != 0.001f && testRes != 0.002f && testRes != 0.003f && testRes != 0.004f && testRes != 0.006f && testRes != 0.008f && testRes != 0.012f && testRes != 0.015f && testRes != 0.016f && testRes != 0.023f && testRes != 0.030f && testRes != 0.032f && testRes != 0.047f && testRes != 0.060f && testRes != 0.064f && testRes != 0.094f && testRes != 0.120f && testRes != 0.125f && testRes != 0.19f && testRes != 0.25f && testRes != 0.38f && testRes != 0.50f && testRes != 0.750f && testRes != 1.0f && testRes != 1.5f && testRes != 2f && testRes != 3f && testRes != 4f && testRes != 6f && testRes != 8f && testRes != 12f && testRes != 16f && testRes != 24f && testRes != 32f && testRes != 48f && testRes != 64f && testRes != 96f && testRes != 128f && testRes != 192f && testRes != 256f && testRes != 384f && testRes != 512f && testRes != 768f && testRes != 1024f && testRes != 2048f)
                                    {
                                        invalidEntry = true;
                                    }
                                }

                                // Zero or negative numbers are rejected for every method that
                                // reaches this rule.
                                if (testRes <= 0f)
                                {
                                    invalidEntry = true;
                                }
                            }
                            else
                            {
                                invalidEntry = true;
                            }

                            break;
                        }
                }
            }

            if (invalidEntry)
            {
                // Method 2 gets its own wording, and both messages append the re-enter prompt
                // after two carriage returns.
                if (drugTestMethod != 2)
                {
                    _ = Interaction.MsgBox( TorroTec_Resources.Resources.ThisIsNotAValidResult + "\r\r" +  TorroTec_Resources.Resources.PleaseReEnter, MsgBoxStyle.OkOnly);
                }
                else
                {
                    _ = Interaction.MsgBox( TorroTec_Resources.Resources.ThisIsNotAValidEtestResult + "\r\r" +  TorroTec_Resources.Resources.PleaseReEnter, MsgBoxStyle.OkOnly);
                }
            }

            bool resultCheck = !invalidEntry;
            return resultCheck;
        }

        /// <summary>
        /// Validates the text of one data-entry box through modAnalysisRoutines.CheckValidEntry,
        /// then runs follow-up actions that depend on which field the box holds. The box's Tag is
        /// its index into DataEntryFields. dataDescription is stored as _dataEntryOrg.Name before
        /// the check and may come back changed. The box is overwritten with the checked value only
        /// when noChanges is false.
        /// </summary>
        private void CheckValidTextBoxEntry( ref TextBox txtTextBox, ref string dataDescription, ref bool noChanges)
        {
            DateTime month_;
            DateTime year_;
            // Both dates are passed to CheckValidEntry at their default value.
            month_ = default(DateTime);
            year_ = default(DateTime);
            string incomingIsolateData = txtTextBox.Text;
            _dataEntryOrg.Name = dataDescription;
            int fieldNumber = Conversions.ToShort(txtTextBox.Tag);
            bool freeNumber = true;
            bool yearCheck = false;

            {
                // C# cannot pass properties by ref, so each one is copied to a local, passed, and
                // copied back afterwards. Dropping the copy-back would lose any replacement
                // CheckValidEntry makes.
                DataField[] refDataEntryFields = DataEntryFields;
            string refDataEntryInstitution = DataEntryInstitution;
            string refDataEntryDepartment = DataEntryDepartment;
            string refDataEntryLocationType = DataEntryLocationType;
            string refDataEntrySpecimenCodeNumber = DataEntrySpecimenCodeNumber;
            ListBox refCodeValueListBox = CodeValueListBox;
            DoubleBufferedDataGridView refCodeDataGridView = CodeDataGridView;
            modAnalysisRoutines.CheckValidEntry(ref incomingIsolateData, ref fieldNumber, ref freeNumber, ref dataDescription, ref yearCheck, ref refDataEntryFields, ref refDataEntryInstitution, ref refDataEntryDepartment, ref refDataEntryLocationType, ref refDataEntrySpecimenCodeNumber, ref _dataEntryOrg, month_, year_, ref refCodeValueListBox, ref refCodeDataGridView);
                DataEntryFields = refDataEntryFields;
                DataEntryInstitution = refDataEntryInstitution;
                DataEntryDepartment = refDataEntryDepartment;
                DataEntryLocationType = refDataEntryLocationType;
                DataEntrySpecimenCodeNumber = refDataEntrySpecimenCodeNumber;
                CodeValueListBox = refCodeValueListBox;
                CodeDataGridView = refCodeDataGridView;
            }
            
            // Tag is read again here through Conversion.Val and rounding rather than through the
            // by-ref fieldNumber, so the lookup uses the box's own field even if CheckValidEntry
            // changed fieldNumber.
            string origin = DataEntryFields[(int)Math.Round(Conversion.Val(txtTextBox.Tag))].dbName;

            string lsOrigin = origin ?? "";
            // A value typed into patient ID, first name or last name may be a reference strain
            // name, so it goes through CheckQC, which can refill those same fields.
            if (lsOrigin == CommonFields.Origin.PatientID || lsOrigin == CommonFields.Origin.FirstName || lsOrigin == CommonFields.Origin.LastName)
            {
                CheckQC( ref incomingIsolateData);
            }
            else if (lsOrigin == CommonFields.Microbiology.ESBL)
            {
                // Cleared first, so any value other than + or - leaves it empty; the default
                // branch below sets the same empty value for blank input.
                DataEntryElretiaEsbl = string.Empty;

                // Skip(1) leaves element 0 out of the search, and the mapping applies only when
                // some later field is named X_BLEE.
                if (DataEntryFields.Skip(1).Any(field => field.dbName == "X_BLEE"))
                {
                    string lsincomingIsolateData = incomingIsolateData ?? "";
                    switch (lsincomingIsolateData)
                    {
                        // + maps to P and - maps to N; any other text, such as "pos", leaves the
                        // value cleared.
                        case "+":
                            {
                                DataEntryElretiaEsbl = "P";
                                break;
                            }

                        case "-":
                            {
                                DataEntryElretiaEsbl = "N";
                                break;
                            }
                        default:
                            {
                                if (lsincomingIsolateData == "")
                                {
                                    DataEntryElretiaEsbl = string.Empty;
                                }

                                break;
                            }
                    }
                }
            }

            // When noChanges is set, the box keeps what the user typed even if CheckValidEntry
            // rewrote the value.
            if (!noChanges)
            {
                txtTextBox.Text = incomingIsolateData;
            }
        }

        /// <summary>
        /// Treats an isolate ID starting with atcc or nctc, in any case and ignoring leading
        /// spaces, as a quality-control strain. It fills the name and ID boxes with the compacted
        /// strain name and sets the specimen to the entry listed at position 99. When ReadQCRanges
        /// returns an organism name, it also loads that organism, its panel and breakpoints,
        /// recomputes each drug's raw interpretation and refreshes the antibiotic boxes.
        /// QCStrainFound and QCStrain are reset on every call, so a non-QC ID clears an earlier
        /// match.
        /// </summary>
        public void CheckQC(ref string TheIsolateID)
        {
            string qcOrgName = string.Empty;
            int qcOrganismType = 0;
            QCStrainFound = false;
            QCStrain = string.Empty;

            // Left is taken after trimming, so "  ATCC" with leading spaces still matches; an ID
            // shorter than four characters cannot match.
            string lsCheckQC1Left = Strings.Left(TheIsolateID.Trim(), 4).NullSafeLowerInvariant() ?? "";
            if (lsCheckQC1Left == "atcc" || lsCheckQC1Left == "nctc")
            {
                // Lower-cased with all spaces removed, so "Atcc 1 2" becomes "atcc12". This
                // compact form is both the lookup key and the text written back to the fields.
                QCStrain = TheIsolateID.Trim().NullSafeLowerInvariant().Replace(" ", string.Empty);

                {
                    Drug[] refDataEntryDrugs = DataEntryDrugs;
                    CurrentDrug[] refDataEntryCurrentDrugs = DataEntryCurrentDrugs;
                    // ReadQCRanges receives the strain key and may replace both drug arrays;
                    // qcOrgName stays empty unless it is set there, and an empty name means the
                    // strain was not recognised.
                    modConfigurationRoutines.ReadQCRanges(QCStrain, ref qcOrgName, ref refDataEntryDrugs, ref refDataEntryCurrentDrugs);
                    DataEntryDrugs = refDataEntryDrugs;
                    DataEntryCurrentDrugs = refDataEntryCurrentDrugs;
                }
                
                if (!string.IsNullOrEmpty(qcOrgName))
                {
                    QCStrainFound = true;
                }

                // A negative field number means the form has no such box, so each write is
                // guarded. The name fields are filled even when the strain was not found.
                if (TextBoxFieldNumber.LastName >= 0)
                {
                    _standardTextBoxes[TextBoxFieldNumber.LastName].Text = QCStrain;
                }

                if (TextBoxFieldNumber.FirstName >= 0)
                {
                    _standardTextBoxes[TextBoxFieldNumber.FirstName].Text = QCStrain;
                }

                if (TextBoxFieldNumber.FullName >= 0)
                {
                    _standardTextBoxes[TextBoxFieldNumber.FullName].Text = QCStrain;
                }

                if (TextBoxFieldNumber.PatientNumber >= 0)
                {
                    _standardTextBoxes[TextBoxFieldNumber.PatientNumber].Text = QCStrain;
                }

                if (TextBoxFieldNumber.SpecimenType >= 0)
                {
                    // The specimen box gets the code of the s_specimens entry whose position
                    // s_specimenTypeNumberListPositions holds at index 99, matching the "99"
                    // stored below.
                    _standardTextBoxes[TextBoxFieldNumber.SpecimenType].Text = Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[99]].SpecimenCode;
                }

                DataEntrySpecimenCodeNumber = "99"; // same as default

                // This is set before GetPanel, which receives CurrentPanelNumber by ref and may
                // change it.
                if (Globals.Laboratory.CountryCode == "ARG")
                {
                    // panel 0 has all the drugs for elretia
                    CurrentPanelNumber = 0;
                }

                if (QCStrainFound)
                {
                    _dataEntryOrg.Code = qcOrgName;
                    // MatchOrganism fills the rest of _dataEntryOrg from s_allOrganismsTable using
                    // the code just set, and the organism box shows the resulting code and name.
                    CodeLookup.MatchOrganism(ref _dataEntryOrg, Globals.s_allOrganismsTable);
                    if (TextBoxFieldNumber.Organism >= 0)
                    {
                        _standardTextBoxes[TextBoxFieldNumber.Organism].Text = _dataEntryOrg.Code;
                        _codeDescriptionLabels[TextBoxFieldNumber.Organism].Text = _dataEntryOrg.Name;
                    }

                    {
                        string refDataEntryOrgTypeString = _dataEntryOrg.TypeString;
                        // qcOrganismType starts at 0 and is passed by ref with the organism's
                        // TypeString; its returned value is then stored as TypeValue.
                        CodeLookup.GetOrganismType(ref qcOrganismType, ref refDataEntryOrgTypeString);
                        _dataEntryOrg.TypeString = refDataEntryOrgTypeString;
                    }

                    _dataEntryOrg.TypeValue = qcOrganismType;

                    {
                        int refCurrentPanelNumber = CurrentPanelNumber;
                        string refDataEntrySpecimenCodeNumber = DataEntrySpecimenCodeNumber;
                        // GetPanel is given the organism and the specimen number set above, and
                        // may update both the panel number and the specimen number.
                        modDatabaseTools.GetPanel(ref refCurrentPanelNumber, ref _dataEntryOrg, ref refDataEntrySpecimenCodeNumber);
                        CurrentPanelNumber = refCurrentPanelNumber;
                        DataEntrySpecimenCodeNumber = refDataEntrySpecimenCodeNumber;
                    }
                    
                    // Restores the current panel selection flags from the master copy before the
                    // drug arrays are rebuilt.
                    ResetDrugPanelsSelective();

                    // now set new values of current drugs
                    {
                        CurrentDrug[] refDataEntryCurrentDrugs = DataEntryCurrentDrugs;
                        // ResetCurrentDrugs must run before ExceptionLoop because the species
                        // breakpoint list it returns is passed on. ExceptionLoop then updates the
                        // current drugs again and fills DataEntryAdditionalBreakpoints.
                        List<AMR_Engine.Breakpoint> speciesBreakpoints = modDatabaseTools.ResetCurrentDrugs(_dataEntryOrg, DataEntryDrugs, ref refDataEntryCurrentDrugs, Globals.Laboratory.UseDynamicBreakpoints, Globals.Laboratory.AMR_EngineConfig);
                        DataEntryCurrentDrugs = refDataEntryCurrentDrugs;
                        CurrentDrug[] refDataEntryCurrentDrugs1 = DataEntryCurrentDrugs;
                        CurrentDrug[] refDataEntryAdditionalBreakpoints = DataEntryAdditionalBreakpoints;
                        modDatabaseTools.ExceptionLoop(_dataEntryOrg, DataEntryDrugs, ref refDataEntryCurrentDrugs1, DataEntrySpeciesBreakpoints, ref refDataEntryAdditionalBreakpoints, Globals.Laboratory.UseDynamicBreakpoints, Globals.Laboratory.AMR_EngineConfig, speciesBreakpoints);
                        DataEntryCurrentDrugs = refDataEntryCurrentDrugs1;
                        DataEntryAdditionalBreakpoints = refDataEntryAdditionalBreakpoints;
                    }

                    // A negative panel number leaves the combo selection untouched, since it is
                    // not a valid index.
                    if (CurrentPanelNumber >= 0)
                    {
                        AntibioticPanelsComboBox.SelectedIndex = CurrentPanelNumber;
                    }

                    bool resetDataEntryDrugPanelsSelective = false;
                    // Boxes are laid out for the new panel, and each drug's interpretation is
                    // recomputed afterwards.
                    PlaceAbxTextBoxes(ref resetDataEntryDrugPanelsSelective, false);
                    {
                        var withBlock = DataEntryCurrentDrugs;
                        int loopTo = Information.UBound(withBlock, 1);
                        // Starts at 1 because these drug arrays are used from index 1. Each raw
                        // interpretation is stored with a leading comma, and the last argument is
                        // true when the drug has an SDD range.
                        for (int antibioticCount = 1; antibioticCount <= loopTo; antibioticCount++)
                        {
                            ref var withBlock1 = ref withBlock[antibioticCount];
                            withBlock1.TestInterpretationRaw = "," + modAnalysisRoutines.GetRawInterpretation(ref withBlock1.TestResultValue, ref withBlock1.TestResultString, DataEntryDrugs[antibioticCount].TestMethod, ref withBlock1.LowBreakPoint, ref withBlock1.HighBreakPoint, withBlock1.BreakpointType,  !string.IsNullOrEmpty(withBlock1.SDD_Range));
                        }
                    }

                    int lbFromAntibioticInputFieldsScreen = 0;
                    // Runs last, so box backgrounds and interpretations reflect the recomputed
                    // values; the ref argument starts at 0.
                    AdjustAntibioticBackgroundAndInterpretation( ref lbFromAntibioticInputFieldsScreen, false);
                }
            }
        }

        /// <summary>
        /// Fills Globals.s_bactrackComment with one comment code per drug index, sized from
        /// DataEntryDrugs and using the interpretations in DataEntryCurrentDrugs and the lookup
        /// arrays in Globals. QC strains are judged against their QC ranges. Other isolates are
        /// judged by how often each drug was tested and how often it was susceptible. Entries that
        /// no rule reaches stay at the array default of 0.
        /// </summary>
        private void GetBacTrackComments()
        {
            Globals.s_bactrackComment = new int[Information.UBound(DataEntryDrugs, 1) + 1];

            // With no isolates in the organism lookup only slot 0 is set, and every per-drug slot
            // stays 0.
            if (Globals.s_numIsolatesByOrganismRISLookup == 0)
            {
                Globals.s_bactrackComment[0] = (int)CommentValue.BacTrack_No_bacTrack_comment_for_this_organism;
            }
            else
            {
                {
                    var withBlock = DataEntryCurrentDrugs; // this array starts at 1
                    int loopTo = Information.UBound(withBlock, 1);
                    for (int antibioticNum = 1; antibioticNum <= loopTo; antibioticNum++)
                    {
                        // For a QC strain only the QC range check applies, and the other rules are
                        // never tried.
                        if (QCStrainFound)
                        {
                            ref var withBlock1 = ref withBlock[antibioticNum];
                            // Needs a low bound of at least 0, a positive high bound and a
                            // positive result, and a drug missing any of these keeps 0. With a
                            // range of 16 to 22, a result of 15 or 23 flags a possible failure and
                            // 18 gets the no-comment value.
                            if (withBlock1.LowQCBreakpoint >= 0f && DataEntryCurrentDrugs[antibioticNum].HighQCBreakpoint > 0f && withBlock1.TestResultValue > 0f)
                            {
                                if (withBlock1.TestResultValue < withBlock1.LowQCBreakpoint || withBlock1.TestResultValue > withBlock1.HighQCBreakpoint)
                                {
                                    Globals.s_bactrackComment[antibioticNum] = (int)CommentValue.BacTrack_Possible_QC_failure;
                                }
                                else
                                {
                                    Globals.s_bactrackComment[antibioticNum] = (int)CommentValue.BacTrack_No_bacTrack_comment;
                                }
                            }
                        }
                        else if (Globals.s_numTestedByDrugLookup[antibioticNum] == 0 && !string.IsNullOrWhiteSpace(DataEntryCurrentDrugs[antibioticNum].TestResultString))
                        {
                            // Reached for a non-QC isolate whose drug had no tests in the lookup
                            // but has a non-blank result here.
                            Globals.s_bactrackComment[antibioticNum] = (int)CommentValue.BacTrack_Isolate_not_among_those_who_had_antibiotic_tested;
                        }
                        else
                        {
                            // The stored interpretation is compared as is, so it must be exactly
                            // one of these codes; anything else, such as a blank value, leaves the
                            // slot at 0.
                            string lsInterpRaw = DataEntryCurrentDrugs[antibioticNum].TestInterpretationRaw ?? "";
                            switch (lsInterpRaw)
                            {
                                case "I?":
                                case "NS":
                                case "R?":
                                case "SDD":
                                case "NS?":
                                case "SDD?":
                                case "I":
                                case "R":
                                    {
                                        // A resistant, intermediate or non-susceptible result is
                                        // flagged only when at least 90 percent were susceptible,
                                        // so at 89.9 nothing is set.
                                        if (Globals.s_bacTrackPerctSusceptibleLookup[antibioticNum] >= 90f)
                                            Globals.s_bactrackComment[antibioticNum] = (int)CommentValue.BacTrack_Resistance_expected__However_tell_us_about_this_due_to_its_possible_public_health_importance;
                                        break;
                                    }
                                case "S?":
                                case "S":
                                    {
                                        // A susceptible result is flagged only when 10 percent or
                                        // fewer were susceptible.
                                        if (Globals.s_bacTrackPerctSusceptibleLookup[antibioticNum] <= 10f)
                                            Globals.s_bactrackComment[antibioticNum] = (int)CommentValue.BacTrack_Susceptibility_not_expected__However_tell_us_about_this_due_to_its_possible_epidemiological_importance;
                                        break;
                                    }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Copies the whole master selection array over the current one, so the current array must
        /// be at least as long; also clears F9KeyOn.
        /// </summary>
        private void ResetDrugPanelsSelective()
        {
            // copy to current array
            Array.Copy(_dataEntryDrugPanelsSelective, _dataEntryDrugPanelsSelectiveCurrent, _dataEntryDrugPanelsSelective.Length);
            F9KeyOn = false;
        }

        /// <summary>
        /// Closes the form, first asking to save when DataIsModified is set. A failed save shows a
        /// warning and keeps the form open, and Cancel keeps it open too. No, and any other answer
        /// the box returns, goes straight to Close.
        /// </summary>
        private void ExitDataEntry()
        {
            if (DataIsModified)
            {
                switch (Interaction.MsgBox( TorroTec_Resources.Resources.DoYouWantToSaveThisIsolate, MsgBoxStyle.OkCancel | MsgBoxStyle.AbortRetryIgnore | MsgBoxStyle.Question))
                {
                    case MsgBoxResult.No:
                        {
                            break;
                        }

                    case MsgBoxResult.Yes:
                        {
                            // SaveData with ClearAll runs before Close, so on this path the form
                            // closes only after a successful save.
                            if (!SaveData( DataEntryInitMode.ClearAll))
                            {
                                modMiscellaneous.WarningMsg( TorroTec_Resources.Resources.TheDataWereNotSaved, "");
                                return;
                            }

                            break;
                        }

                    case MsgBoxResult.Cancel:
                        {
                            return;
                        }
                }
            }

            Close();
        }

        /// <summary>
        /// Lays out the ten field sections and their text boxes for the current DataEntryOrigin,
        /// then places the antibiotic boxes. For each section, a first pass decides which boxes are
        /// shown and counts them. The section is then hidden, or sized and stacked below the last
        /// shown one. A second pass positions the shown boxes, labels and description labels in one
        /// or two columns. The standard control arrays are shared by all sections, so indexCounter
        /// runs across them in section order.
        /// </summary>
        private void PlaceNormalTextBoxes()
        {
            int numberOfBoxesToPlace = 0;
            int columnCount = 0;
            bool[] columnDetail;
            int frameCounter;
            int frameCounterLastPlaced;
            int indexCounter = 0;

            // -1 means no section has been shown yet, so the next shown section is placed relative
            // to section 0.
            frameCounterLastPlaced = -1;
            for (int frameNumber = 0, loopTo = 9; frameNumber <= loopTo; frameNumber++)
            {
                // Index 0 is unused, because box numbers within a section run from 1.
                columnDetail = new bool[TextBoxesPerFrame[frameNumber] + 1];

                frameCounter = 0;
                int loopTo1 = TextBoxesPerFrame[frameNumber];
                for (int textboxNumber = 1; textboxNumber <= loopTo1; textboxNumber++)
                {
                    // In GLASS mode the last box of section 6 is always shown; it is the extra
                    // origin field that is placed separately below.
                    if (Globals.Laboratory.GlassMode == true && frameNumber == 6 && textboxNumber == TextBoxesPerFrame[frameNumber])
                    {
                        columnDetail[textboxNumber] = true;
                    }
                    else
                    {
                        int fieldNumber = _frameFieldNumbers[frameNumber, textboxNumber];

                        string lsLowerCase = DataEntryOrigin ?? "";
                        // h, a, f and e choose the Human, Animal, Food or Environment flag. A
                        // blank origin shows every field, and any other origin uses the Human
                        // flag.
                        switch (lsLowerCase)
                        {
                            case "h":
                                {
                                    columnDetail[textboxNumber] = DataEntryFields[fieldNumber].Human;
                                    break;
                                }

                            case "a":
                                {
                                    columnDetail[textboxNumber] = DataEntryFields[fieldNumber].Animal;
                                    break;
                                }

                            case "f":
                                {
                                    columnDetail[textboxNumber] = DataEntryFields[fieldNumber].Food;
                                    break;
                                }

                            case "e":
                                {
                                    columnDetail[textboxNumber] = DataEntryFields[fieldNumber].Environment;
                                    break;
                                }
                            default:
                                {
                                    if (lsLowerCase == "")
                                        columnDetail[textboxNumber] = true;
                                    else
                                        columnDetail[textboxNumber] = DataEntryFields[fieldNumber].Human;

                                    break;
                                }
                        }
                    }

                    if (columnDetail[textboxNumber])
                    {
                        frameCounter = frameCounter + 1;
                    }
                }

                // since adding columnCount = 2 when more than 1 frameCounter, some frames will fit fewer than 2 columns of textBoxes in a frame
                if (frameCounter == 0)
                {
                    _dataEntrySections[frameNumber].Visible = false;
                }
                else
                {
                    _dataEntrySections[frameNumber].Visible = true;
                    // Sections 0 to 6 with more than one shown box use two columns; later sections
                    // and single-box sections use one.
                    if (frameCounter > 1 && frameNumber <= 6)
                    {
                        columnCount = 2;
                    }
                    else
                    {
                        columnCount = 1;
                    }
                    // place additional rows as needed in frame[] - some frames may be shorter that others
                    numberOfBoxesToPlace = (frameCounter - 1) / columnCount + 1;

                    {
                        var withBlock2 = _dataEntrySections[frameNumber];
                        // Section 0 keeps its designed position. Each later shown section goes
                        // below the last shown one, offset by the origin combo's Top, so hidden
                        // sections leave no gap.
                        if (frameNumber > 0)
                        {
                            if (frameCounterLastPlaced >= 0)
                            {
                                withBlock2.Top = OriginTypeComboBox.Top + _dataEntrySections[frameCounterLastPlaced].Top + _dataEntrySections[frameCounterLastPlaced].Height;
                            }
                            else
                            {
                                withBlock2.Top = OriginTypeComboBox.Top + _dataEntrySections[0].Top;
                            }
                        }

                        // The height fits numberOfBoxesToPlace rows, computed as boxes per column
                        // rounded up, so 5 boxes in 2 columns give (5-1)/2+1 = 3 rows. The first
                        // box's Top is doubled to serve as both top and bottom margin.
                        withBlock2.Height = _standardTextBoxes[0].Top * 2 + _standardTextBoxes[0].Height * numberOfBoxesToPlace; // Add space below the textbox, and subtract space above.
                        frameCounterLastPlaced = frameNumber;
                    }
                }

                // add textBoxes but remove the fields that won't be used
                frameCounter = 0;
                int loopTo2 = TextBoxesPerFrame[frameNumber];
                for (int textboxNumber = 1; textboxNumber <= loopTo2; textboxNumber++)
                {
                    // Advances for every box, shown or not, so indexCounter-1 addresses this box's
                    // slot in the shared standard arrays.
                    indexCounter = indexCounter + 1;
                    int fieldNumberDemo = _frameFieldNumbers[frameNumber, textboxNumber];
                    if (!columnDetail[textboxNumber])
                    {
                        // A hidden box has its label and description label hidden too, so nothing
                        // from an earlier layout stays visible.
                        _standardTextBoxes[indexCounter - 1].Visible = false;
                        _standardTextBoxLabels[indexCounter - 1].Visible = false;
                        _codeDescriptionLabels[indexCounter - 1].Visible = false;
                    }
                    else
                    {
                        frameCounter = frameCounter + 1;
                        // Boxes fill the first column top to bottom, then the second. With 3 rows,
                        // boxes 1 to 3 go to column 0 and boxes 4 and 5 to column 1, and
                        // (frameCounter-1) % rows gives the row.
                        int column = (frameCounter - 1) / numberOfBoxesToPlace; // determine which column the textBox goes

                        // GLASS origin field
                        if (Globals.Laboratory.GlassMode && textboxNumber == TextBoxesPerFrame[frameNumber] && frameNumber == 6)
                        {
                            // The GLASS origin box and label are found by name in section 6 and
                            // positioned like a standard box; First throws if either control is
                            // absent.
                            TextBox newFillInTextBox = (TextBox)_dataEntrySections[6].Controls.Find(GlassOriginFieldControlName, false).First();
                            newFillInTextBox.Width = _standardTextBoxes[0].Width;
                            newFillInTextBox.Top = _standardTextBoxes[0].Top + _standardTextBoxes[0].Height * ((frameCounter - 1) % numberOfBoxesToPlace);
                            newFillInTextBox.Left = (int)Math.Round(_dataEntrySections[0].Width * (0.50d * column + 0.30d));

                            Label newFillInLabelBox = (Label)_dataEntrySections[6].Controls.Find(GlassOriginLabelControlName, false).First();
                            newFillInLabelBox.Top = newFillInTextBox.Top;
                            newFillInLabelBox.Left = (int)Math.Round(_dataEntrySections[0].Width * (0.50d * column + 0.02d));

                            // The GLASS field takes no slot in the standard arrays, so the index
                            // is taken back for the next box.
                            indexCounter = indexCounter - 1; // roll counter back
                        }
                        // everything else
                        else
                        {
                            {
                                var withBlock3 = _standardTextBoxes[indexCounter - 1];
                                withBlock3.Top = _standardTextBoxes[0].Top + _standardTextBoxes[0].Height * ((frameCounter - 1) % numberOfBoxesToPlace);
                                // Boxes sit at 30 percent of section 0's width in column 0 and at
                                // 80 percent in column 1, leaving the space to their left for the
                                // label.
                                withBlock3.Left = (int)Math.Round(_dataEntrySections[0].Width * (0.50d * column + 0.3d)); // leave room for label on left

                                {
                                    // Width is the rendered width of as many W's as the field
                                    // length, with at least two and a cap of 90, so a 40-character
                                    // field is held to 90.
                                    int xWidth = modMiscellaneous.TextWidth(new string('W', Math.Max(2, DataEntryFields[fieldNumberDemo].dbLength)), Control.DefaultFont);
                                    xWidth = Math.Min(xWidth, 90);
                                    withBlock3.Width = xWidth;
                                }

                                string lsLowerCase1 = DataEntryFields[fieldNumberDemo].dbType ?? "";
                                // Text and antibiotic fields take their database length as
                                // MaxLength and dates allow 20 characters; any other type is
                                // disabled.
                                if (lsLowerCase1 == FieldTypes.Text || lsLowerCase1 == FieldTypes.Antibiotic)
                                {
                                    withBlock3.MaxLength = DataEntryFields[fieldNumberDemo].dbLength;
                                }
                                else if (lsLowerCase1 == FieldTypes.Date_)
                                {
                                    withBlock3.MaxLength = 20;
                                }
                                else
                                {
                                    withBlock3.Enabled = false;
                                }

                                withBlock3.Visible = true;
                            }

                            {
                                var withBlock4 = _standardTextBoxLabels[indexCounter - 1];
                                withBlock4.Top = _standardTextBoxes[indexCounter - 1].Top;
                                withBlock4.Left = (int) Math.Round(_dataEntrySections[0].Width * (0.5d * column + 0.02d)); // leave enough room for text and padding
                                // The label starts at 2 or 52 percent of the section width and
                                // stretches up to its box's left edge.
                                withBlock4.Width = _standardTextBoxes[indexCounter - 1].Left - withBlock4.Left;

                                // Antibiotic fields show their database name. Other labels are
                                // translated descriptions, and GLASS mode replaces some of them
                                // with fixed wording.
                                if (Misc.IsAntibioticField(DataEntryFields[fieldNumberDemo].dbName))
                                {
                                    withBlock4.Text = DataEntryFields[fieldNumberDemo].dbName;
                                }
                                else if (Globals.Laboratory.GlassMode)
                                {
                                    string lsLowerCase = DataEntryFields[fieldNumberDemo].dbName.NullSafeUpperInvariant() ?? "";
                                    if (lsLowerCase == CommonFields.Hidden.Origin)
                                    {
                                        withBlock4.Text = DynamicTranslator.DataField("Sample origin");
                                    }
                                    else if (lsLowerCase == CommonFields.Microbiology.Organism)
                                    {
                                        withBlock4.Text = DynamicTranslator.DataField("Pathogen");
                                    }
                                    else if (lsLowerCase == CommonFields.Origin.Sex)
                                    {
                                        withBlock4.Text = DynamicTranslator.DataField("Gender");
                                    }
                                    else if (lsLowerCase == CommonFields.Origin.PatientID)
                                    {
                                        withBlock4.Text = DynamicTranslator.DataField("Unique patient ID");
                                    }
                                    else if (lsLowerCase == CommonFields.Location.Ward)
                                    {
                                        withBlock4.Text = DynamicTranslator.DataField("Location");
                                    }
                                    else if (lsLowerCase == CommonFields.Hidden.OrganismType)
                                    {
                                        withBlock4.Text = DynamicTranslator.DataField("Pathogen type");
                                    }
                                    else
                                    {
                                        withBlock4.Text = DynamicTranslator.DataField(DataEntryFields[fieldNumberDemo].Description);
                                    }
                                }
                                else
                                {
                                    withBlock4.Text = DynamicTranslator.DataField(DataEntryFields[fieldNumberDemo].Description);
                                }

                                withBlock4.Visible = true;
                            }

                            // Description labels fit only in one-column sections. They are centred
                            // vertically on the box, start one W's width to its right, and reach
                            // to 2 short of section 0's width.
                            if (columnCount == 1)
                            {
                                var withBlock5 = _codeDescriptionLabels[indexCounter - 1];
                                withBlock5.Top = _standardTextBoxes[indexCounter - 1].Top + (_standardTextBoxes[indexCounter - 1].Height - withBlock5.Height) / 2;
                                withBlock5.Left = _standardTextBoxes[indexCounter - 1].Right + modMiscellaneous.TextWidth(new string('W', 1), Control.DefaultFont);
                                withBlock5.Width = _dataEntrySections[0].Width - withBlock5.Left - 2;
                                withBlock5.Visible = true;
                            }
                            else
                            {
                                _codeDescriptionLabels[indexCounter - 1].Visible = false;
                            }
                        }
                    }
                }
            }

            // Antibiotic boxes are placed only after all sections are laid out; the first argument
            // is true only when no organism code is set.
            bool resetDataEntryDrugPanelsSelective = string.IsNullOrEmpty(_dataEntryOrg.Code);
            PlaceAbxTextBoxes(ref resetDataEntryDrugPanelsSelective, false);
            // The panel is kept 30 short of the form's height.
            DataEntryPanel.Height = Height - 30;
        }
    }
}
