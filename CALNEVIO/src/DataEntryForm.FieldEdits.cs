/*
 * Handles the isolate data entry form's field edits and record saving. When a field loses focus,
 * the text box is validated and then, depending on its database field, dates are cross-checked,
 * the age is recomputed, location details are filled in, or the organism drives panel selection,
 * breakpoint loading and interpretation of any results already entered. Changing the specimen type
 * reselects the antibiotic panel, and in Elretia it can also set the diagnosis field. Saving
 * copies the form into a DataTable row, fills the hidden fields, and writes the row to an Access,
 * SQLite or dBASE file, or to a caller-supplied SQLite connection.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    partial class DataEntryForm : FormTemplate
    {
        /// <summary>
        /// Runs when a data entry text box loses focus. The field's database name picks which
        /// dependent fields or drug data to refresh. Afterwards the field's stored current value is
        /// updated and, if enabled, expert rules are applied to the antibiotic display.
        /// </summary>
        private void DataEntryTextBox_Leave(object eventSender, EventArgs eventArgs)
        {
            TextBox label = (TextBox)eventSender;
            // Position of this box in _standardTextBoxes, which is also the index of its code
            // description label.
            int indexOfLabel = _standardTextBoxes.IndexOf(label);
            bool cancel = false;
            bool processedStandardTextbox;
            string text = string.Empty;
            // Validation may rewrite the box and its description text, or set cancel; a cancelled
            // entry returns before any dependent field or stored value is touched.
            CheckValidTextBoxEntry(ref label, ref text, ref cancel);
            if (cancel)
                return;
            // make sure the start of the string is visible
            label.SelectionStart = 0;
            // The field number comes from the Tag through Conversion.Val, so a Tag of "12" gives
            // 12 and a non-numeric Tag gives 0. It indexes DataEntryFields and
            // DataEntryFieldsOtherInfo.
            int theFieldNumber = (int)System.Math.Round(Conversion.Val(label.Tag));
            string newText;
            switch (DataEntryFields[theFieldNumber].dbName ?? "")
            {
                case CommonFields.Origin.DateOfBirth:
                case CommonFields.Specimen.SpecimenDate:
                case CommonFields.Location.DateOfAdmission:
                    {
                        // A negative TextBoxFieldNumber means that field is not on the form, so
                        // each index is checked before it is used. The warning fires only when
                        // both dates parse, neither is DateTime.MinValue, and the specimen date is
                        // earlier. It is advisory and does not cancel the entry.
                        if (TextBoxFieldNumber.DateOfAdmission >= 0 && TextBoxFieldNumber.SpecimenDate >= 0 && !string.IsNullOrEmpty(_standardTextBoxes[TextBoxFieldNumber.DateOfAdmission].Text) && DateTime.TryParse(_standardTextBoxes[TextBoxFieldNumber.DateOfAdmission].Text, out var doa) && !string.IsNullOrEmpty(_standardTextBoxes[TextBoxFieldNumber.SpecimenDate].Text) && DateTime.TryParse(_standardTextBoxes[TextBoxFieldNumber.SpecimenDate].Text, out var sd) && doa != DateTime.MinValue && sd != DateTime.MinValue && sd < doa)
                            MessageBox.Show(TorroTec.TorroTec_Resources.Resources.SpecimenDatePrecedesAdmissionDate, TorroTec.TorroTec_Resources.Resources.Warning, MessageBoxButtons.OK);

                        // Age is recomputed only when a date of birth is present and valid;
                        // otherwise the Age box is left as typed.
                        if (TextBoxFieldNumber.SpecimenDate >= 0 && TextBoxFieldNumber.DateOfBirth >= 0 && TextBoxFieldNumber.Age >= 0 && !string.IsNullOrEmpty(_standardTextBoxes[TextBoxFieldNumber.DateOfBirth].Text) && Information.IsDate(_standardTextBoxes[TextBoxFieldNumber.DateOfBirth].Text))
                        {
                            // The age is measured to the specimen date when that date is valid and
                            // to today otherwise. The last argument tells CalculateAge which of
                            // the two cases applies.
                            if (Information.IsDate(_standardTextBoxes[TextBoxFieldNumber.SpecimenDate].Text))
                            {
                                _standardTextBoxes[TextBoxFieldNumber.Age].Text = modDatabaseTools.CalculateAge(Conversions.ToDate(_standardTextBoxes[TextBoxFieldNumber.DateOfBirth].Text), Conversions.ToDate(_standardTextBoxes[TextBoxFieldNumber.SpecimenDate].Text), true);
                            }
                            else
                            {
                                _standardTextBoxes[TextBoxFieldNumber.Age].Text = modDatabaseTools.CalculateAge(Conversions.ToDate(_standardTextBoxes[TextBoxFieldNumber.DateOfBirth].Text), DateTime.Now.Date, false);
                            }
                            // The age category is refreshed after every recalculation so it never
                            // lags behind the Age box.
                            UpdateAgeCategory();
                        }

                        break;
                    }
                case CommonFields.Origin.Age:
                    {
                        // Only human-origin records have an age category to update.
                        if (OriginType == "HUMAN")
                            UpdateAgeCategory();
                        break;
                    }

                // The panel and diagnosis logic for specimen types lives in TextBoxValueChanged,
                // which works from the field number.
                case CommonFields.Specimen.SpecimenType:
                    {
                        TextBoxValueChanged(ref theFieldNumber);
                        break;
                    }

                case CommonFields.Location.Ward:
                    {
                        // Leaving the ward box always overwrites institution, department and
                        // location type with the current DataEntry values, whatever ward was
                        // typed.
                        if (TextBoxFieldNumber.Institution >= 0)
                            _standardTextBoxes[TextBoxFieldNumber.Institution].Text = DataEntryInstitution;
                        if (TextBoxFieldNumber.Department >= 0)
                            _standardTextBoxes[TextBoxFieldNumber.Department].Text = DataEntryDepartment;
                        if (TextBoxFieldNumber.LocationType >= 0)
                            _standardTextBoxes[TextBoxFieldNumber.LocationType].Text = DataEntryLocationType;

                        break;
                    }

                case CommonFields.Microbiology.Organism:
                    {
                        // Properties cannot be passed by ref, so each value is copied into a
                        // local, passed by ref, and written back. The same pattern is used for the
                        // panel number, specimen code and drug arrays below.
                        int val1 = _dataEntryOrg.TypeValue;
                        string val2 = _dataEntryOrg.TypeString;
                        CodeLookup.GetOrganismType(ref val1, ref val2);
                        _dataEntryOrg.TypeValue = val1;
                        _dataEntryOrg.TypeString = val2;
                        int panelNumber = CurrentPanelNumber;
                        string specimenCodeNumber = DataEntrySpecimenCodeNumber;
                        // GetPanel can change both the panel number and the specimen code, and
                        // both are stored back for later specimen-type handling.
                        modDatabaseTools.GetPanel(ref panelNumber, ref _dataEntryOrg, ref specimenCodeNumber);
                        CurrentPanelNumber = panelNumber;
                        DataEntrySpecimenCodeNumber = specimenCodeNumber;

                        // Sets the description label text to the organism name in the display
                        // language. It is written to the label after the switch.
                        text = DynamicTranslator.Organism(_dataEntryOrg.Name);

                        ResetDrugPanelsSelective();

                        var bp = DataEntryCurrentDrugs;
                        // ResetCurrentDrugs reloads the current drug entries for the new organism
                        // and returns a breakpoint list. ExceptionLoop needs that list, so the two
                        // calls must stay in this order. ExceptionLoop then adjusts the current
                        // drugs and fills DataEntryAdditionalBreakpoints.
                        var bpList = modDatabaseTools.ResetCurrentDrugs(_dataEntryOrg, DataEntryDrugs, ref bp, Globals.Laboratory.UseDynamicBreakpoints, Globals.Laboratory.AMR_EngineConfig);
                        DataEntryCurrentDrugs = bp;
                        var ct = DataEntryCurrentDrugs;
                        var dra = DataEntryAdditionalBreakpoints;
                        modDatabaseTools.ExceptionLoop(_dataEntryOrg, DataEntryDrugs, ref ct, DataEntrySpeciesBreakpoints, ref dra, Globals.Laboratory.UseDynamicBreakpoints, Globals.Laboratory.AMR_EngineConfig, bpList);
                        DataEntryCurrentDrugs = ct;
                        DataEntryAdditionalBreakpoints = dra;

                        // InStr returns 1 only when the type string starts with "Salmonella". The
                        // comparison is binary, so it is case-sensitive.
                        if (Strings.InStr(_dataEntryOrg.TypeString, "Salmonella", CompareMethod.Binary) == 1)
                        {
                            var val6 = _dataEntryOrg.TypeString;
                            CheckSalmonella(ref val6);
                            _dataEntryOrg.TypeString = val6;
                        }

                        // The global profile number is derived from the panel with remaps. Values
                        // below 1 become 1, 8 becomes 7 and 6 becomes 1, so panel 8 gives profile
                        // 7 and panel 0 gives profile 1.
                        Globals.s_currentProfileNumber = CurrentPanelNumber;
                        if (Globals.s_currentProfileNumber < 1)
                            Globals.s_currentProfileNumber = 1;
                        if (Globals.s_currentProfileNumber == 8)
                            Globals.s_currentProfileNumber = 7;
                        if (Globals.s_currentProfileNumber == 6)
                            Globals.s_currentProfileNumber = 1;
                        // The combo box is moved only when it has an item at that index, which
                        // avoids an out-of-range SelectedIndex.
                        if (AntibioticPanelsComboBox.Items.Count > CurrentPanelNumber)
                            AntibioticPanelsComboBox.SelectedIndex = CurrentPanelNumber;

                        // Drug arrays are 1-based, so the loop runs from 1 to UBound. A drug whose
                        // result value is 0 has no entry and keeps its existing interpretation.
                        for (int ii = 1; ii <= Information.UBound(DataEntryCurrentDrugs, 1); ii++)
                        {
                            // resultBp refers to the array element itself, so assignments through resultBp and
                            // through DataEntryCurrentDrugs[ii] change the same entry.
                            ref var resultBp = ref DataEntryCurrentDrugs[ii];
                            if (resultBp.TestResultValue != 0f)
                            {
                                // For human origin, only breakpoints of type Human are evaluated,
                                // both the drug's own and any additional ones. Other origins
                                // evaluate every breakpoint.
                                if (DataEntryOrigin == "h")
                                {
                                    // use other method to get raw interpretation when appropriate and when available 
                                    if (resultBp.BreakpointType.Equals("Human", StringComparison.InvariantCultureIgnoreCase))
                                        resultBp.TestInterpretationRaw = modAnalysisRoutines.GetRawInterpretation(ref resultBp.TestResultValue, ref resultBp.TestResultString, DataEntryDrugs[ii].TestMethod, ref resultBp.LowBreakPoint, ref resultBp.HighBreakPoint, resultBp.BreakpointType, !string.IsNullOrEmpty(resultBp.SDD_Range));
                                    for (int jj = 1; jj <= Information.UBound(DataEntryAdditionalBreakpoints, 1); jj++)
                                    {
                                        // Each additional breakpoint for this drug adds its result
                                        // to the raw interpretation after a comma. A base result A
                                        // plus one extra breakpoint result B gives "A,B".
                                        if (DataEntryAdditionalBreakpoints[jj].BreakpointType.Equals("Human", StringComparison.InvariantCultureIgnoreCase) && DataEntryAdditionalBreakpoints[jj].DrugNumber == ii)
                                            DataEntryCurrentDrugs[ii].TestInterpretationRaw = $"{DataEntryCurrentDrugs[ii].TestInterpretationRaw},{modAnalysisRoutines.GetRawInterpretation(ref resultBp.TestResultValue, ref resultBp.TestResultString, DataEntryDrugs[ii].TestMethod, ref DataEntryAdditionalBreakpoints[jj].LowBreakPoint, ref DataEntryAdditionalBreakpoints[jj].HighBreakPoint, resultBp.BreakpointType, !string.IsNullOrEmpty(DataEntryAdditionalBreakpoints[jj].SDD_Range))}";
                                    }
                                }
                                else
                                {
                                    resultBp.TestInterpretationRaw = modAnalysisRoutines.GetRawInterpretation(ref resultBp.TestResultValue, ref resultBp.TestResultString, DataEntryDrugs[ii].TestMethod, ref resultBp.LowBreakPoint, ref resultBp.HighBreakPoint, resultBp.BreakpointType, !string.IsNullOrEmpty(resultBp.SDD_Range));

                                    for (int jj = 1; jj <= Information.UBound(DataEntryAdditionalBreakpoints, 1); jj++)
                                    {
                                        // Additional breakpoints are matched on DrugNumber, which
                                        // uses the same 1-based index as the current drug array.
                                        if (DataEntryAdditionalBreakpoints[jj].DrugNumber == ii)
                                            DataEntryCurrentDrugs[ii].TestInterpretationRaw = $"{DataEntryCurrentDrugs[ii].TestInterpretationRaw},{modAnalysisRoutines.GetRawInterpretation(ref resultBp.TestResultValue, ref resultBp.TestResultString, DataEntryDrugs[ii].TestMethod, ref DataEntryAdditionalBreakpoints[jj].LowBreakPoint, ref DataEntryAdditionalBreakpoints[jj].HighBreakPoint, resultBp.BreakpointType, !string.IsNullOrEmpty(DataEntryAdditionalBreakpoints[jj].SDD_Range))}";
                                    }
                                }
                            }
                        }

                        // When BacTrack is active, RIS values are looked up for the organism and
                        // its comments are refreshed after the interpretations are recomputed.
                        if (UsingBacTrack)
                        {
                            modAnalysisRoutines.BacTrackRoutines.DictRisLookup(_dataEntryOrg.Code, DataEntryCurrentDrugs);
                            GetBacTrackComments();
                        }

                        break;
                    }
            }

            processedStandardTextbox = true;
            if (processedStandardTextbox)
            {
                // The description label shows whatever text holds at this point: the translated
                // organism name, or the value set by CheckValidTextBoxEntry.
                _codeDescriptionLabels[indexOfLabel].Text = text;
            }

            newText = label.Text;
            // Stores the field's value in DataEntryFieldsOtherInfo. Date fields are normalised
            // there.
            UpdateTextBoxCurrentValue(ref theFieldNumber, ref newText);
            label.Text = newText;

            if (Globals.s_ifUseExpertRulesDataEntry)
            {
                // 0 is passed as the current antibiotic index, with false as the second argument.
                int argCurrentAbx = 0;
                AdjustAntibioticBackgroundAndInterpretation(ref argCurrentAbx, false);
            }
        }

        /// <summary>
        /// Acts only when the field is the specimen type. It re-derives the antibiotic panel, and
        /// for Elretia it may also set the X_DIAG field, then places the antibiotic boxes to
        /// match the panel.
        /// </summary>
        private void TextBoxValueChanged(ref int theTextBoxIndex)
        {

            // maintain profile's original antibiotics for urine

            bool localIsUrine() { var specimenCode = DataEntrySpecimenCodeNumber; var ret = modDatabaseTools.IsUrine(ref specimenCode); DataEntrySpecimenCodeNumber = specimenCode; return ret; }
            int fieldIndex;
            int jj;
            bool pnlCtr;
            bool matchFound;
            string diagnosticInterpretation = string.Empty;

            string theFieldValue = DataEntryFields[theTextBoxIndex].dbName ?? "";

            if (theFieldValue == (CommonFields.Specimen.SpecimenType ?? ""))
            {
                // Elretia labs get extra specimen handling. Specimen code "99" clears the panel
                // to 0; any other code recomputes the panel from organism and specimen in the same
                // way as the organism branch of the leave handler.
                if (Globals.Laboratory.CountryCode == "ARG")
                {
                    if (DataEntrySpecimenCodeNumber == "99")
                    {
                        CurrentPanelNumber = 0;
                    }
                    else
                    {
                        int val1 = _dataEntryOrg.TypeValue;
                        string val2 = _dataEntryOrg.TypeString;
                        CodeLookup.GetOrganismType(ref val1, ref val2);
                        _dataEntryOrg.TypeValue = val1;
                        _dataEntryOrg.TypeString = val2;
                        int panelNumber = CurrentPanelNumber;
                        string specimenCodeNumber = DataEntrySpecimenCodeNumber;
                        modDatabaseTools.GetPanel(ref panelNumber, ref _dataEntryOrg, ref specimenCodeNumber);
                        CurrentPanelNumber = panelNumber;
                        DataEntrySpecimenCodeNumber = specimenCodeNumber;
                    }

                    // Only the specimen codes listed here set a diagnosis value. Each group maps
                    // to the fixed string assigned below.
                    switch (DataEntrySpecimenCodeNumber ?? "")
                    {
                        case "2":
                        case "41":
                        case "132":
                        case "130":
                        case "10":
                        case "131":
                            {
                                switch (DataEntrySpecimenCodeNumber ?? "")
                                {
                                    case "132":
                                    case "130":
                                    case "10":
                                    case "131":
                                        {
                                            diagnosticInterpretation = "IU";
                                            break;
                                        }
                                    case "41":
                                        {
                                            diagnosticInterpretation = "DIA";
                                            break;
                                        }
                                    case "2":
                                        {
                                            diagnosticInterpretation = "FA";
                                            break;
                                        }
                                }

                                jj = 0;
                                matchFound = false;
                                // Looks for the field whose database name is X_DIAG. jj counts the
                                // boxes visited, so after the break jj - 1 is the 0-based position
                                // of that box.
                                foreach (TextBox currTextBox in DataEntryFieldList)
                                {
                                    fieldIndex = (int)System.Math.Round(Conversion.Val(currTextBox.Tag));
                                    jj = jj + 1;
                                    var processed = false;
                                    switch (DataEntryFields[fieldIndex].dbName ?? "")
                                    {
                                        case "X_DIAG":
                                            {
                                                matchFound = true;
                                                processed = true;
                                                break;
                                            }
                                    }

                                    if (processed)
                                    {
                                        break;
                                    }
                                }

                                if (matchFound)
                                {
                                    // The box at position jj - 1 in _standardTextBoxes receives
                                    // the diagnosis value. This relies on DataEntryFieldList and
                                    // _standardTextBoxes listing the boxes in the same order.
                                    _standardTextBoxes[jj - 1].Text = diagnosticInterpretation;
                                }

                                break;
                            }
                    }

                    pnlCtr = false;
                    // The antibiotic boxes are placed again because the panel may have changed
                    // above.
                    PlaceAbxTextBoxes(ref pnlCtr, false);
                }

                // Panels 1 and 6, and panels 7 and 8, are urine and non-urine pairs. A urine
                // specimen moves panel 1 to 6 or panel 7 to 8, and a non-urine specimen moves it
                // back. Any other panel number is left as it is.
                switch (CurrentPanelNumber)
                {
                    case 1:
                    case 6:
                        {
                            if (localIsUrine())
                            {
                                CurrentPanelNumber = 6;
                            }
                            else
                            {
                                CurrentPanelNumber = 1;
                            }

                            pnlCtr = false;
                            PlaceAbxTextBoxes(ref pnlCtr, false);

                            break;
                        }
                    case 7:
                    case 8:
                        {
                            if (localIsUrine())
                            {
                                CurrentPanelNumber = 8;
                            }
                            else
                            {
                                CurrentPanelNumber = 7;
                            }
                            pnlCtr = false;
                            PlaceAbxTextBoxes(ref pnlCtr, false);

                            break;
                        }
                }

                // Profile 8 is folded to 7, matching the remap done after an organism change.
                if (Globals.s_currentProfileNumber == 8)
                {
                    Globals.s_currentProfileNumber = 7;
                }
            }
        }

        /// <summary>
        /// Only Text and Date fields are recorded; other field types leave DataEntryFieldsOtherInfo
        /// unchanged. The text argument is read and never modified here.
        /// </summary>
        private void UpdateTextBoxCurrentValue(ref int theFieldNumber, ref string theTextBoxText)
        {
            switch (DataEntryFields[theFieldNumber].dbType ?? "")
            {
                case var t1 when t1 == FieldTypes.Text:
                    {
                        DataEntryFieldsOtherInfo[theFieldNumber].CurrentText = theTextBoxText;
                        break;
                    }
                case var t2 when t2 == FieldTypes.Date_:
                    {
                        // A valid date is stored both as a normalised string and as a DateTime.
                        // Invalid or empty input stores an empty string and DateTime.MinValue,
                        // which callers treat as no date.
                        if (Information.IsDate(theTextBoxText))
                        {
                            DataEntryFieldsOtherInfo[theFieldNumber].CurrentText = Conversions.ToString(Conversions.ToDate(theTextBoxText));
                            DataEntryFieldsOtherInfo[theFieldNumber].CurrentDate = Conversions.ToDate(theTextBoxText);
                        }
                        else
                        {
                            DataEntryFieldsOtherInfo[theFieldNumber].CurrentText = string.Empty;
                            DataEntryFieldsOtherInfo[theFieldNumber].CurrentDate = DateTime.MinValue;
                        }

                        break;
                    }
            }
        }

        /// <summary>
        /// Refreshes the code list as the user types in the search box. Field numbers start at 1,
        /// so 0 means no field is active and nothing happens.
        /// </summary>
        private void SearchValueTextBox_TextChanged(object eventSender, EventArgs eventArgs)
        {
            if (CurrentDataEntryField > 0)
            {
                ref var currentField = ref DataEntryFields[CurrentDataEntryField];
                // Organism searches use the Extended list, specimen types use the Standard list,
                // and animal species use the All list. The selection is set only when it differs.
                switch (currentField.dbName ?? "")
                {
                    case CommonFields.Microbiology.Organism:
                        if (Conversions.ToBoolean(Operators.ConditionalCompareObjectNotEqual(ListLengthBox.SelectedItem, "Extended", false)))
                            ListLengthBox.SelectedItem = "Extended";
                        break;

                    case CommonFields.Specimen.SpecimenType:
                        if (Conversions.ToBoolean(Operators.ConditionalCompareObjectNotEqual(ListLengthBox.SelectedItem, "Standard", false)))
                            ListLengthBox.SelectedItem = "Standard";
                        break;

                    case var t3 when t3 == VetFields.AnimalSpecies:
                        if (Conversions.ToBoolean(Operators.ConditionalCompareObjectNotEqual(ListLengthBox.SelectedItem, TorroTec.TorroTec_Resources.Resources.All, false)))
                            ListLengthBox.SelectedItem = TorroTec.TorroTec_Resources.Resources.All;
                        break;
                }

                // The block flag is raised and the grid hidden while SearchValueList refills the
                // list and grid. Both are restored afterwards, and the last search text is kept
                // for the next search.
                BlockCodeListSelection = true;
                CodeDataGridView.Visible = false;
                string previousSearchText = PreviousSearchText;
                modDatabaseTools.SearchValueList(ref previousSearchText, ref SearchValueTextBox, ref CodeValueListBox, ref CodeDataGridView);
                PreviousSearchText = previousSearchText;
                CodeDataGridView.Visible = true;
                BlockCodeListSelection = false;
            }
        }


        //Save/Update the current record
        private bool SaveData(DataEntryInitMode InitMode)
        {
            // Edits the selected isolate or adds a new one, then resets the form for the given
            // mode. It returns true whenever the save completes; an exception from saving skips
            // the reset and propagates.
            bool SaveData = false;
            {
                if (EditingIsolate)
                {
                    // When editing, the selected grid row must exist. Its row-index cell gives the
                    // primary key used to find the DataTable row.
                    int rowPrimaryKey = Conversions.ToInteger(IsolateDisplayGrid.SelectedRows[0].Cells[DatabaseHelper.RowIndexColumnName].Value);
                    SetIsolateFields(rowPrimaryKey, true, false, IsolateDataTable, Globals.s_dataEntryFileInfo);
                }
                else
                {
                    SetIsolateFields(-1, false, false, IsolateDataTable, Globals.s_dataEntryFileInfo);
                }

                // The form is reset only after the row has been written, so the form values are
                // still available while copying.
                InitializeRecord(InitMode);

                SaveData = true;
                // The form is marked unmodified so the reset record is not reported as having
                // unsaved changes.
                DataIsModified = false;
            }
            return SaveData;
        }

        /// <summary>
        /// Builds or finds the isolate row, fills it from the form and hidden values unless
        /// tableEditMode is set, then writes it out. A non-null memoryConnection is always written
        /// through SQLite. Otherwise the file name picks Access, SQLite or the dBASE writer. An
        /// update needs a primary key of 0 or more; update with a negative key throws.
        /// </summary>
        private void SetIsolateFields(int rowPrimaryKey, bool update, bool tableEditMode, DataTable isolateDataTable, FileNameInfo fileToUpdate, System.Data.SQLite.SQLiteConnection memoryConnection = null)
        {
            DataRow thisRow;
            if (update && rowPrimaryKey >= 0)
            {
                thisRow = isolateDataTable.Rows.Find(rowPrimaryKey);
            }
            else if (!update)
            {
                thisRow = isolateDataTable.NewRow();
            }
            else
            {
                throw new ArgumentException($"Invalid arguments: {rowPrimaryKey},{update}");
            }

            if (!tableEditMode)
            {
                CopyFormDataToTable(thisRow);

                // perform cleanup for certain fields instead of jamming them with the textbox code
                for (int ctr = 0, loopTo = isolateDataTable.Columns.Count - 1; ctr <= loopTo; ctr++)
                {
                    if (DataEntryFields[ctr + 1].Category == (DataFieldSections.Hidden ?? ""))
                    {
                        switch (DataEntryFields[ctr + 1].dbName ?? "")
                        {
                            case "X_BLEE":
                                {
                                    thisRow["X_BLEE"] = DataEntryElretiaEsbl;
                                    break;
                                }
                            default:
                                {
                                    switch (DataEntryFields[ctr + 1].dbName ?? "")
                                    {
                                        case CommonFields.Hidden.Country_A:
                                            {
                                                thisRow[CommonFields.Hidden.Country_A] = DataEntryCountryCode;
                                                break;
                                            }
                                        case CommonFields.Hidden.Laboratory:
                                            {
                                                thisRow[CommonFields.Hidden.Laboratory] = DataEntryLaboratoryCode;
                                                break;
                                            }
                                        case CommonFields.Hidden.DateOfDataEntry:
                                            {
                                                // The entry date is stamped with today's date each
                                                // time the row is saved, including on update.
                                                thisRow[CommonFields.Hidden.DateOfDataEntry] = DateTime.Now.Date;
                                                break;
                                            }
                                        case CommonFields.Hidden.SpecimenTypeNumeric:
                                            {
                                                if (tableEditMode)
                                                {
                                                    break;
                                                }

                                                thisRow[CommonFields.Hidden.SpecimenTypeNumeric] = DataEntrySpecimenCodeNumber;
                                                break;
                                            }
                                        case CommonFields.Hidden.OrganismType:
                                            {
                                                Organism currentOrg;
                                                currentOrg = default;
                                                currentOrg.Initialize();
                                                // The organism type is looked up from the organism
                                                // code already copied into the row. An unmatched
                                                // code stores an empty string rather than leaving
                                                // the old value.
                                                currentOrg.Code = DatabaseHelper.NullSafeString(thisRow[CommonFields.Microbiology.Organism]);
                                                if (CodeLookup.MatchOrganism(ref currentOrg, Globals.s_allOrganismsTable))
                                                {
                                                    thisRow[CommonFields.Hidden.OrganismType] = currentOrg.TypeString;
                                                }
                                                else
                                                {
                                                    thisRow[CommonFields.Hidden.OrganismType] = string.Empty;
                                                }
                                                break;
                                            }
                                        case CommonFields.Hidden.Origin:
                                            {
                                                thisRow[CommonFields.Hidden.Origin] = DataEntryOrigin;
                                                break;
                                            }

                                        default:
                                            {
                                                switch (DataEntryFields[ctr + 1].dbName ?? "")
                                                {
                                                    case var t4 when t4 == DatabaseHelper.RowIndexColumnName:
                                                        // don't do anything here
                                                        break;
                                                    default:
                                                        {
                                                            switch (DataEntryFields[ctr + 1].dbType ?? "")
                                                            {
                                                                case var t5 when t5 == FieldTypes.Text:
                                                                case var t6 when t6 == FieldTypes.Antibiotic:
                                                                    {
                                                                        // A null hidden value stores DBNull. Longer text is
                                                                        // cut to the field's dbLength, so a 12-character
                                                                        // value with dbLength 10 keeps its first 10
                                                                        // characters.
                                                                        if (DataEntryHiddenFieldValue[ctr] == null)
                                                                            thisRow[DataEntryFields[ctr + 1].dbName] = DBNull.Value;
                                                                        else
                                                                        {
                                                                            string fieldValue = DataEntryHiddenFieldValue[ctr].ToString();
                                                                            int fieldSize = DataEntryFields[ctr + 1].dbLength;
                                                                            if (fieldValue.Length > fieldSize)
                                                                                fieldValue = fieldValue.Substring(0, fieldSize);
                                                                            thisRow[DataEntryFields[ctr + 1].dbName] = fieldValue;
                                                                        }

                                                                        break;
                                                                    }
                                                                case var t7 when t7 == FieldTypes.Date_:
                                                                    {
                                                                        // A hidden date is stored only if it is non-null,
                                                                        // parses as a date and is not DateTime.MinValue;
                                                                        // otherwise the column gets DBNull.
                                                                        if (DataEntryHiddenFieldValue[ctr] != null && Information.IsDate(DataEntryHiddenFieldValue[ctr]) && Conversions.ToBoolean(Operators.ConditionalCompareObjectNotEqual(DataEntryHiddenFieldValue[ctr], DateTime.MinValue, false)))
                                                                        {
                                                                            thisRow[DataEntryFields[ctr + 1].dbName] = DataEntryHiddenFieldValue[ctr];
                                                                        }
                                                                        else
                                                                        {
                                                                            thisRow[DataEntryFields[ctr + 1].dbName] = DBNull.Value;
                                                                        }

                                                                        break;
                                                                    }

                                                                default:
                                                                    {
                                                                        thisRow[DataEntryFields[ctr + 1].dbName] = DataEntryHiddenFieldValue[ctr];
                                                                        break;
                                                                    }
                                                            }

                                                            break;
                                                        }
                                                }

                                                break;
                                            }
                                    }

                                    break;
                                }
                        }
                    }
                }
            }

            if (memoryConnection is null)
            {
                // For Access, a new row goes in with a placeholder key of -1. It is inserted
                // through a command-built adapter, and then gets its real key from
                // GetLastInsertID.
                if (String_Ext.IsAccess(fileToUpdate.FileName))
                {
                    if (!update)
                    {
                        thisRow[DatabaseHelper.RowIndexColumnName] = -1;
                        isolateDataTable.Rows.Add(thisRow);
                    }

                    using (System.Data.OleDb.OleDbConnection cn = new System.Data.OleDb.OleDbConnection(DatabaseHelper.GetConnectionString(fileToUpdate.FullPath)))
                    {
                        cn.Open();

                        if (update)
                        {
                            // Existing Access rows are written by MultiStageUpdate using the
                            // primary key instead of the adapter.
                            MultiStageUpdate(cn, rowPrimaryKey, thisRow);
                        }
                        else
                        {
                            using (var da = new System.Data.OleDb.OleDbDataAdapter($"SELECT * FROM [{DatabaseHelper.IsolatesTableName}]", cn))
                            {
                                using (var cb = new System.Data.OleDb.OleDbCommandBuilder(da))
                                {
                                    da.InsertCommand = cb.GetInsertCommand();
                                    // Update sends every added row in the table. The new key is
                                    // copied in afterwards, and AcceptChanges marks the row
                                    // unchanged so a later Update does not insert it again.
                                    da.Update(isolateDataTable);
                                    thisRow[DatabaseHelper.RowIndexColumnName] = DatabaseHelper.GetLastInsertID(cn, -1);
                                    thisRow.AcceptChanges();
                                }
                            }
                        }
                    }
                }
                else if (String_Ext.IsSQLite(fileToUpdate.FileName))
                {
                    // The SQLite file path uses the same placeholder key of -1 and the same
                    // adapter flow as the in-memory connection branch.
                    if (!update)
                    {
                        thisRow[DatabaseHelper.RowIndexColumnName] = -1;
                        isolateDataTable.Rows.Add(thisRow);
                    }

                    using (System.Data.SQLite.SQLiteConnection cn = new System.Data.SQLite.SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(fileToUpdate.FullPath)))
                    {
                        cn.Open();
                        UpdateSQLiteTable(cn, isolateDataTable, update, thisRow);
                    }
                }
                else
                {

                    // GENERIC file based databases
                    if (!update)
                    {
                        // assign a new rowid value
                        if (isolateDataTable.Rows.Count > 0)
                        {
                            // A new dBASE row gets the last row's index plus 1, or 0 in an empty
                            // table; a last index of 41 gives 42. The row is accepted right away
                            // because the file is written by the dBASE writer, not by an adapter.
                            DataRow lastRow = isolateDataTable.Rows[isolateDataTable.Rows.Count - 1];
                            thisRow[DatabaseHelper.RowIndexColumnName] = Operators.AddObject(lastRow[DatabaseHelper.RowIndexColumnName], (object)1);
                        }
                        else
                        {
                            thisRow[DatabaseHelper.RowIndexColumnName] = 0;
                        }

                        isolateDataTable.Rows.Add(thisRow);
                        thisRow.AcceptChanges();
                    }
                    // Every column value of the row goes into a name-to-value dictionary that the
                    // dBASE writer uses.
                    var args = new Dictionary<string, object>();
                    foreach (DataColumn currCol in isolateDataTable.Columns)
                        args.Add(currCol.ColumnName, thisRow[currCol]);
                    int recordCount = 0;
                    ushort fieldCount = 0;
                    // The file's own schema is read and converted so the writer uses the file's
                    // field layout.
                    TorroTec.DataField[] fields = dBASE_Library.GetSchema(fileToUpdate.FullPath, ref recordCount, ref fieldCount);
                    var tableFields = TorroTec.DataManipulation.ManipulationLibrary.ConvertDataFieldRepresentation(fields);
                    if (update)
                    {
                        int rowid = Convert.ToInt32(thisRow[DatabaseHelper.RowIndexColumnName]);
                        // The stored row index is located in the file using the lab country's OEM
                        // encoding. An offset of -1 means the row was not found, and nothing is
                        // written.
                        int offset = dBASE_Library.FindTargetRowOffset(fileToUpdate.FullPath, rowid, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode));
                        if (offset != -1)
                        {
                            using (var writer = new dBASE_Library.Writer(fileToUpdate.FullPath, tableFields, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                                writer.EditRecord(offset, args);
                        }
                    }
                    else
                    {
                        using (var writer = new dBASE_Library.Writer(fileToUpdate.FullPath, tableFields, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                            writer.UpdateOrAppendRecord(true, args);
                    }
                }
            }
            else
            {
                if (!update)
                {
                    thisRow[DatabaseHelper.RowIndexColumnName] = -1;
                    isolateDataTable.Rows.Add(thisRow);
                }

                UpdateSQLiteTable(memoryConnection, isolateDataTable, update, thisRow);
            }
        }

        /// <summary>
        /// Writes pending changes in the table through a SQLite adapter whose commands are
        /// generated from the isolates table. It builds an update command when editing and an
        /// insert command when adding.
        /// </summary>
        private void UpdateSQLiteTable(System.Data.SQLite.SQLiteConnection connection, DataTable isolateDataTable, bool update, DataRow thisRow)
        {
            using (System.Data.SQLite.SQLiteDataAdapter da = new System.Data.SQLite.SQLiteDataAdapter($"SELECT * FROM [{DatabaseHelper.IsolatesTableName}]", connection))
            {
                using (System.Data.SQLite.SQLiteCommandBuilder cb = new System.Data.SQLite.SQLiteCommandBuilder(da))
                {
                    if (update)
                    {
                        // AcceptChangesDuringUpdate marks each updated row unchanged once it is
                        // written.
                        da.AcceptChangesDuringUpdate = true;
                        da.UpdateCommand = cb.GetUpdateCommand();
                    }
                    else
                    {
                        da.InsertCommand = cb.GetInsertCommand();
                    }

                    da.Update(isolateDataTable);
                    if (!update)
                    {
                        // After an insert, the placeholder key is replaced by the key SQLite
                        // assigned, and the row is accepted so it is not inserted again.
                        thisRow[DatabaseHelper.RowIndexColumnName] = SQLite_Database.GetLastInsertID(connection, -1);
                        thisRow.AcceptChanges();
                    }
                }
            }
        }
    }
}
