/*
 * Fills the entry form once a code is picked from a lookup list, switches between the entry form
 * and a read-only grid of isolates, shows the panel for the chosen test method, and writes caliper
 * readings into the focused box. Choosing an organism does the most work: it sets the organism's
 * type, chooses an antibiotic panel, resets the drug panels and rebuilds the current drug and
 * breakpoint arrays. The form's fields are reached through TextBoxFieldNumber indexes, and a
 * negative index means that field is not on the form.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace CALNEVIO
{
    internal partial class DataEntryForm : TorroTec.FormTemplate
    {
        // ====================================================================
        // AUTOCOMPLETE HANDLER
        // ====================================================================
        private void UpdateFieldWithSelection(string listCode, string listDescription)
        {
            TorroTec.DataField[] df = DataEntryFields;
            // The current box's Tag holds an index into DataEntryFields. Val reads it as a number,
            // so a Tag of 3 selects DataEntryFields[3]. Antibiotic fields return here with their
            // text unchanged.
            TorroTec.DataField curField = df[(int)Math.Round(Conversion.Val(DataEntryFieldList[CurrentTextBoxNumber].Tag))];
            if ((curField.dbType ?? "") == (TorroTec.FieldTypes.Antibiotic ?? ""))
                return;

            // The chosen code goes into the box before the switch, so the organism branch reads
            // the new code back from the box.
            DataEntryFieldList[CurrentTextBoxNumber].Text = listCode;
            int num;
            switch (curField.dbName ?? "")
            {
                case string s when s == (TorroTec.CommonFields.Specimen.SpecimenType ?? ""):
                    if (TextBoxFieldNumber.SpecimenType >= 0)
                    {
                        TextBox txt = _standardTextBoxes[TextBoxFieldNumber.SpecimenType];
                        bool tmp = false;
                        // The box and the description are passed by ref, so both are read again
                        // after the call rather than taken from before it.
                        CheckValidTextBoxEntry(ref txt, ref listDescription, ref tmp);
                        _standardTextBoxes[TextBoxFieldNumber.SpecimenType] = txt;
                        _codeDescriptionLabels[TextBoxFieldNumber.SpecimenType].Text = listDescription;
                        int val = (int)Math.Round(Conversion.Val(DataEntryFieldList[CurrentTextBoxNumber].Tag));
                        TextBoxValueChanged(ref val);
                    }
                    break;
                case string s when s == (TorroTec.CommonFields.Microbiology.Organism ?? ""):
                    if (TextBoxFieldNumber.Organism >= 0)
                    {
                        TextBox txt = _standardTextBoxes[TextBoxFieldNumber.Organism];
                        bool tmp = false;
                        CheckValidTextBoxEntry(ref txt, ref listDescription, ref tmp);
                        _standardTextBoxes[TextBoxFieldNumber.Organism] = txt;

                        // Pads the code with spaces and cuts it to exactly three characters, so
                        // "ec" becomes "ec " and "abcd" becomes "abc".
                        _dataEntryOrg.Code = Strings.Left(_standardTextBoxes[TextBoxFieldNumber.Organism].Text.Trim() + Strings.Space(3), 3);
                        _dataEntryOrg.Name = TorroTec.DynamicTranslator.Organism(listDescription);
                        _codeDescriptionLabels[TextBoxFieldNumber.Organism].Text = _dataEntryOrg.Name;

                        // InStr returns 1 only when the description starts with "Salmonella",
                        // using a case-sensitive compare.
                        if (Strings.InStr(listDescription, "Salmonella", Microsoft.VisualBasic.CompareMethod.Binary) == 1)
                            CheckSalmonella(ref listDescription);

                        int TmpNum = 0; string TypeString = _dataEntryOrg.TypeString;
                        TorroTec.CodeLookup.GetOrganismType(ref TmpNum, ref TypeString);
                        _dataEntryOrg.TypeString = TypeString; _dataEntryOrg.TypeValue = TmpNum;

                        // GetPanel can change both the panel number and the specimen code. They
                        // are copied to locals because properties cannot be passed by ref, then
                        // written back.
                        int cp = this.CurrentPanelNumber; string specCode = this.DataEntrySpecimenCodeNumber;
                        modDatabaseTools.GetPanel(ref cp, ref _dataEntryOrg, ref specCode);
                        this.CurrentPanelNumber = cp; this.DataEntrySpecimenCodeNumber = specCode;

                        // Panels are reset before the drug arrays are rebuilt for the new
                        // organism.
                        ResetDrugPanelsSelective();

                        {
                            CurrentDrug[] cdTmp = DataEntryCurrentDrugs;
                            // The value returned by ResetCurrentDrugs is passed to ExceptionLoop,
                            // so the two calls must stay in this order. Each ref array is copied
                            // back to its property once its call is done.
                            var oldLimits2 = modDatabaseTools.ResetCurrentDrugs(_dataEntryOrg, DataEntryDrugs, ref cdTmp,
                                Globals.Laboratory.UseDynamicBreakpoints, Globals.Laboratory.AMR_EngineConfig);
                            DataEntryCurrentDrugs = cdTmp;

                            CurrentDrug[] cdTmpCtx = DataEntryCurrentDrugs;
                            CurrentDrug[] abTmp2 = DataEntryAdditionalBreakpoints;
                            modDatabaseTools.ExceptionLoop(_dataEntryOrg, DataEntryDrugs, ref cdTmpCtx,
                                DataEntrySpeciesBreakpoints, ref abTmp2, Globals.Laboratory.UseDynamicBreakpoints,
                                Globals.Laboratory.AMR_EngineConfig, oldLimits2);
                            DataEntryCurrentDrugs = cdTmpCtx;
                            DataEntryAdditionalBreakpoints = abTmp2;
                        }

                        // Shows the panel that GetPanel chose. WinForms raises
                        // SelectedIndexChanged only when the index actually changes.
                        AntibioticPanelsComboBox.SelectedIndex = CurrentPanelNumber;
                    }
                    break;
                case string s when s == (TorroTec.CommonFields.Location.Ward ?? ""):
                    if (TextBoxFieldNumber.Location >= 0)
                    {
                        {
                            var arrayTmp = _standardTextBoxes; int idx = TextBoxFieldNumber.Location; var textBoxTmp = arrayTmp[idx]; bool boolTmp = false; CheckValidTextBoxEntry(ref textBoxTmp, ref listDescription, ref boolTmp); arrayTmp[idx] = textBoxTmp;
                        }
                        // After a ward is picked, the institution, department and location type
                        // boxes are filled from the form's values, but only for boxes present on
                        // the form.
                        if (TextBoxFieldNumber.Institution >= 0)
                            _standardTextBoxes[TextBoxFieldNumber.Institution].Text = DataEntryInstitution;
                        if (TextBoxFieldNumber.Department >= 0)
                            _standardTextBoxes[TextBoxFieldNumber.Department].Text = DataEntryDepartment;
                        if (TextBoxFieldNumber.LocationType >= 0)
                            _standardTextBoxes[TextBoxFieldNumber.LocationType].Text = DataEntryLocationType;
                    }
                    break;
                default:
                    // Any other field just shows the description in the label beside the current
                    // box.
                    _codeDescriptionLabels[CurrentTextBoxIndex].Text = listDescription;
                    break;
            }

            // ToInteger reads the Tag a second time. Only positive values update the stored value,
            // so a field whose Tag is 0 is skipped here.
            num = Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(DataEntryFieldList[CurrentTextBoxNumber].Tag);
            if (num > 0)
                UpdateTextBoxCurrentValue(ref num, ref listCode);

            // When expert rules are on, antibiotic backgrounds and interpretations are worked out
            // again after every pick.
            if (Globals.s_ifUseExpertRulesDataEntry)
            {
                int tmp = 0;
                AdjustAntibioticBackgroundAndInterpretation(ref tmp, false);
            }
        }

        // ====================================================================
        // GUI CORE
        // ====================================================================
        private void DataEntryFormView()
        {
            // Button panel 0 belongs to the entry form and panel 1 to the table view. The two
            // views swap which of them is visible.
            _buttonPanels[0].Visible = true;
            DataEntryPanel.Visible = true;
            ValidEntriesGroupBox.Visible = true;
            _buttonPanels[1].Visible = false;
            IsolateDisplayGrid.Visible = false;
            if (TextBoxFieldNumber.PatientNumber >= 0)
            {
                TextBox txt = _standardTextBoxes[TextBoxFieldNumber.PatientNumber];
                // Focus moves to the patient number box only if it can take focus.
                if (txt.Visible && txt.Enabled) txt.Focus();
            }
        }

        private void DataEntryTableView()
        {
            try
            {
                TorroTec.DoubleBufferedDataGridView dgrid = IsolateDisplayGrid;
                dgrid.DataSource = IsolateDataTable;
                dgrid.Refresh();
                // The grid sits 8 px below the command panel, with 8 px margins. For a client area
                // 800 wide, Width is 784.
                dgrid.Top = DataEntryCommandsPanel_1.Bottom + 8;
                dgrid.Left = 8;
                dgrid.Height = ClientRectangle.Height - dgrid.Top - 8;
                dgrid.Width = ClientRectangle.Width - 16;
                dgrid.Visible = true;
                dgrid.ReadOnly = true;
                dgrid.AllowUserToDeleteRows = false;
                dgrid.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;

                NumberOfRecordsLabel.Text = string.Format("{0} = {1}", TorroTec.TorroTec_Resources.Resources.NumberOfRecords, IsolateDisplayGrid.Rows.Count);
                NumberOfRecordsLabel.Visible = true;

                // The edit, delete and find buttons need at least one row. Replace stays disabled
                // in both cases.
                if (IsolateDisplayGrid.Rows.Count >= 1)
                {
                    EditIsolateButton.Enabled = true; EditTableButton.Enabled = true; DeleteIsolateButton.Enabled = true; FindButton.Enabled = true; ReplaceButton.Enabled = false;
                }
                else
                {
                    EditIsolateButton.Enabled = false; EditTableButton.Enabled = false; DeleteIsolateButton.Enabled = false; FindButton.Enabled = false; ReplaceButton.Enabled = false;
                }

                _buttonPanels[1].Visible = true; _buttonPanels[0].Visible = false; DataEntryPanel.Visible = false; ValidEntriesGroupBox.Visible = false;
            }
            catch (Exception ex)
            {
                bool tmp = false;
                // Errors are passed to SystemErrorHandler along with this method's name instead of
                // being thrown to the caller.
                modMiscellaneous.SystemErrorHandler(ex, "DataEntryTableView", ModuleName, false, ref tmp, false);
            }
        }

        private void TestMethodOptions_CheckedChanged(object eventSender, EventArgs eventArgs)
        {
            // CheckedChanged fires for the button that turns off as well as the one that turns on,
            // so only the newly checked button does the work.
            if (Convert.ToBoolean(((dynamic)eventSender).Checked))
            {
                RadioButton btn = (RadioButton)eventSender;
                // The button's position, 0 to 2, is used both as the panel index and as the
                // TestMethod value for drugs.
                int Index = _testMethodOptions.IndexOf(btn);
                int FirstDrug = 0, PanelDrug = 0;

                for (int i = 0; i <= 2; i++)
                {
                    if (i != Index) _testMethodPanels[i].Visible = false;
                    else
                    {
                        _testMethodPanels[i].Visible = true;
                        // The results section is sized to fit the shown panel plus 10 px, and
                        // section 9 is moved 10 px below it.
                        _dataEntrySections[ResultsFrame].Height = _testMethodPanels[Index].Bottom + 10;
                    }
                }
                _dataEntrySections[9].Top = _dataEntrySections[ResultsFrame].Bottom + 10;

                if (base.Visible)
                {
                    // DataEntryDrugs is read from index 1, while the antibiotic boxes start at 0,
                    // hence PanelDrug - 1 below. The search stops at the first drug with this
                    // method in the current panel. If none is found, it uses the first drug with
                    // this method at all. Example: if drugs 2 and 5 use the method and only 5 is
                    // in the panel, box 4 gets focus.
                    for (int i = 1, u = Information.UBound(DataEntryDrugs, 1); i <= u; i++)
                    {
                        if (FirstDrug == 0 && (int)DataEntryDrugs[i].TestMethod == Index) FirstDrug = i;
                        if (_dataEntryDrugPanels[CurrentPanelNumber, i] != 0 && (int)DataEntryDrugs[i].TestMethod == Index)
                        { PanelDrug = i; break; }
                    }
                    if (PanelDrug == 0) PanelDrug = FirstDrug;
                    // FirstDrug is set no later than PanelDrug, so it is zero only when no drug
                    // uses this method, and then nothing gets focus.
                    if (FirstDrug != 0)
                    {
                        TextBox txt = _antibioticTextBoxes[PanelDrug - 1];
                        if (txt.Visible && txt.Enabled) txt.Focus();
                    }
                }
            }
        }

        /// <summary>
        /// Any typing in an antibiotic box marks the record as changed.
        /// </summary>
        private void AntibioticsTextBox_TextChanged(object eventSender, EventArgs eventArgs) => DataIsModified = true;

        private void ReadCaliper(object s, EventArgs e)
        {
            try
            {
                decimal newValue;
                // Reads one line from the serial port. Any failure here or later is swallowed,
                // leaving the field as it was.
                string rawData = CommPort.ReadLine();
                string cleanedData = rawData.Trim();

                if (!string.IsNullOrEmpty(CALNEVIO.Properties.Settings.Default.CaliperStrippedCharacters))
                {
                    string strippedChars = CALNEVIO.Properties.Settings.Default.CaliperStrippedCharacters;
                    // Removes every character listed in the setting from anywhere in the reading,
                    // not only from its ends.
                    foreach (char c in strippedChars)
                        cleanedData = cleanedData.Replace(c.ToString(), string.Empty);
                    cleanedData.Trim();
                }

                if (decimal.TryParse(cleanedData, out newValue))
                {
                    // Invoke runs these updates on the control's UI thread. The "0" format rounds
                    // to a whole number, so 18.6 becomes "19". Focus then moves forward to the
                    // next tab stop, wrapping around at the end.
                    ActiveControl.Invoke((Action)(() => { ActiveControl.Text = newValue.ToString("0"); }));
                    ActiveControl.Invoke((Action)(() => { ActiveControl.Parent.SelectNextControl(ActiveControl, true, true, true, true); }));
                }
            }
            catch (Exception) { }
        }
    }
}
