/*
 * Fills the shared selectors of the analysis-selection form from global lab-data tables and
 * handles the events that several tabs share. Field, drug and profile lists are read from Globals
 * arrays starting at index 1, so combobox positions and array indexes differ by a fixed offset
 * that other handlers rely on. Sub-dialogs read the current Globals options and write their result
 * back only when they return OK. The OK button validates and saves only the active tab, then
 * stores the dynamic-breakpoint choice and closes. A shared counter,
 * BlockTestResultsOrInterpEvents, keeps three pairs of radio buttons in step without handling its
 * own nested events again.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using TorroTec;
using TorroTec.TorroTec_Resources;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace CALNEVIO
{
    public partial class AnalysisSelection : FormTemplate
    {
        /// <summary>
        /// Equals -1, the value ComboBox.SelectedIndex takes when nothing is selected; it can be
        /// read from anywhere but set only inside this class.
        /// </summary>
        public static int InvalidComboBoxIndex { get; private set; } = -1;

        /// <summary>
        /// Each checklist item is a tuple: Item1 is the shown label and Item2 the
        /// SusceptibilitySummaryTypes value, so a checked entry's value is read from the tuple and
        /// not from its text.
        /// </summary>
        private void InitializeSusceptibilityOptionCheckList(CheckedListBox checklist)
        {
            checklist.DisplayMember = "Item1";
            checklist.ValueMember = "Item2";

            // The capacity of 8 matches the eight options below, and their order here is the order
            // of the checklist, so a checked index maps to the option at the same position.
            var options = new List<Tuple<string, SusceptibilitySummaryTypes>>(8)
            {
                new Tuple<string, SusceptibilitySummaryTypes>(
                        "%" + Resources.Susceptible, 
                        SusceptibilitySummaryTypes.Susceptible),
                new Tuple<string, SusceptibilitySummaryTypes>(
                        "%" + Resources.Resistant, 
                        SusceptibilitySummaryTypes.Resistant),
                new Tuple<string, SusceptibilitySummaryTypes>(
                        "%" + Resources.NonResistant + string.Format(" ({0} + {1} + {2})", 
                        Resources.S, Resources.I, Resources.SDD), 
                        SusceptibilitySummaryTypes.NonResistant),
                new Tuple<string, SusceptibilitySummaryTypes>(
                        "%" + Resources.NonSusceptible + string.Format(" ({0} + {1} + {2} + {3})", Resources.R, 
                        Resources.NS, Resources.I, Resources.SDD), 
                        SusceptibilitySummaryTypes.NonSusceptible),
                new Tuple<string, SusceptibilitySummaryTypes>(
                        "%" + Resources.Intermediate, 
                        SusceptibilitySummaryTypes.Intermediate),
                new Tuple<string, SusceptibilitySummaryTypes>(
                        "%" + Resources.SusceptibleDoseDependent, 
                        SusceptibilitySummaryTypes.SusceptibleDoseDependent),
                new Tuple<string, SusceptibilitySummaryTypes>(
                        "%" + Resources.WildType,
                        SusceptibilitySummaryTypes.WildType),
                new Tuple<string, SusceptibilitySummaryTypes>(
                        "%" + Resources.NonWildType, 
                        SusceptibilitySummaryTypes.NonWildType)
            };

            // Items are added one by one in list order so that checklist positions 0..7 line up
            // with the list above.
            foreach (var option in options)
            {
                _ = checklist.Items.Add(option);
            }
        }

        //====================================================================
        // VOID        InitializeFieldListComboBox_DateFieldsOnly (ComboBox)
        //====================================================================
        // Add date datafields to combobox selector
        //====================================================================
        private void InitializeFieldListComboBox_DateFieldsOnly(ComboBox comboBox)
        {
            // Walks field indexes 1 through s_numLabDataFieldsWithoutAbx inclusive and lists only
            // fields whose dbType is Date_, so item n-1 of the combobox is the nth such field.
            for (int i = 1, loopTo = Globals.s_numLabDataFieldsWithoutAbx; i <= loopTo; i++)
            {
                // Appending an empty string makes both sides strings, so a null dbType compares as
                // an empty string instead of throwing.
                if (Globals.s_labDataFields[i].dbType + "" == FieldTypes.Date_ + "")
                {
                    // The shown text is the translated description, not the database name, so the
                    // combobox text can't be matched back to a field by name.
                    var resourceDescription = DynamicTranslator.DataField(Globals.s_labDataFields[i].Description);
                    _ = comboBox.Items.Add(resourceDescription);
                }
            }
        }

        /// <summary>
        /// Loads antibiotic name selector combobox int options menu form ANALYSES menu item
        /// </summary>
        /// <param name="comboBox"></param>
        private void InitializeAntibioticComboBox(ComboBox comboBox)
        {
            // UBound gives the upper bound of the first dimension and the loop starts at 1, so
            // combobox item k holds s_labDrugs[k + 1].
            for (int i = 1, loopTo = Information.UBound(Globals.s_labDrugs, 1); i <= loopTo; i++)
                _ = comboBox.Items.Add(Globals.s_labDrugs[i].DrugNameComplete);

        }

        /// <summary>
        /// Loads options in options menu form ANALYSES menu item
        /// </summary>
        /// <param name="comboBox"></param>
        private void InitializeSusceptibilityOptionsComboBox(ComboBox comboBox)
        {
            // These four fixed entries take SelectedIndex 0 to 3 in this order, so any code
            // reading that index depends on this order.
            _ = comboBox.Items.Add(Resources.ResistanceProfile);
            _ = comboBox.Items.Add(Resources.ResistanceClasses);
            _ = comboBox.Items.Add(Resources.NumberOfAntibiotics);
            _ = comboBox.Items.Add(Resources.NumberOfClasses);
        }

        /// <summary>
        /// Loads options form options menu form ANALYSES menu item
        /// </summary>
        /// <param name="comboBox"></param>
        private void InitializeResistanceProfileSelectionComboBox(ComboBox comboBox)
        {
            // Automatic takes position 0, which puts profile s_profileNames[i] at combobox
            // position i.
            _ = comboBox.Items.Add(Resources.Automatic);

            // Count minus one is the last valid index; index 0 is skipped.
            for (int i = 1, loopTo = Enumerable.Count(Globals.s_profileNames) - 1; i <= loopTo; i++)
            {
                // The list stops at the first null or empty name, so names after a gap are not
                // shown.
                if (String.IsNullOrEmpty(Globals.s_profileNames[i]))
                    break;

                // Only the shown text is translated; the position still identifies the profile.
                var translated = DynamicTranslator.Organism(Globals.s_profileNames[i]);
                _ = comboBox.Items.Add(translated);
            }
        }


        /// <summary>
        /// Loads the antibiotic list, shows the browser as a modal child and then calls
        /// RetrieveFormOptions whatever button closed it.
        /// </summary>
        private void LoadAbxSelectionForm()
        {
            using (var abxSelectionForm = new frmBrowseAntibiotics())
            {
                abxSelectionForm.p_BrowseAntibioticsReason = "ANALYSIS: HISTOGRAMS";
                abxSelectionForm.GetAntibiotics();

                _ = FormHelper.ShowModalChild(this, abxSelectionForm, childFormStartPosition: FormStartPosition.CenterParent);
                abxSelectionForm.RetrieveFormOptions();
            }
        }

        /// <summary>
        /// Opens the cluster-detection dialog with the three row-variable indexes and the current
        /// global options; on OK the global options are replaced. The method returned comes from
        /// the globals in both cases, so a cancelled dialog returns the method that was already
        /// set.
        /// </summary>
        private ClusterAnalysisMethod LoadClusterAlertsOptionsForm(AnalysisStudyTypes study,
                                                                   int rowVar1Index,
                                                                   int rowVar2Index,
                                                                   int rowVar3Index)
        {
            using (var form = new ClusterDetectionOptions(study, rowVar1Index, rowVar2Index, rowVar3Index, Globals.s_analysisClusterDetectionOptions))
            {
                if (FormHelper.ShowModalChild(this, form, childFormStartPosition: FormStartPosition.CenterParent)
                    == DialogResult.OK)
                {
                    Globals.s_analysisClusterDetectionOptions = form.RetrieveFormOptions();
                }
            }

            return Globals.s_analysisClusterDetectionOptions.AnalysisMethod;
        }

        /// <summary>
        /// Returns DataField array index for the specific column selected by user
        /// </summary>
        /// <param name="NthDateFieldNumber"></param>
        /// <returns></returns>
        private int FindNthDateField(int NthDateFieldNumber)
        {
            int ctrDateFields = 0;

            for (int fieldIndex = 1, loopTo = Globals.s_numLabDataFieldsWithoutAbx; fieldIndex <= loopTo; fieldIndex++)
            {
                // Dates include non-susceptibility fields: Specimen_Collection_Date, Isolate_Date(for old CALNEVIO databases)
                if ((Globals.s_labDataFields[fieldIndex].dbType ?? "") != (FieldTypes.Date_ ?? "")        // Sample_Date, Birthdate, CustomDate1..3
                    && (Globals.s_labDataFields[fieldIndex].dbName ?? "") != (CommonFields.Specimen.SpecimenDate ?? "")) //Isolate_Date - for backward compatibility
                    continue;

                // The counter is 1-based, so the first qualifying field is number 1.
                ctrDateFields += 1;
                if (NthDateFieldNumber == ctrDateFields)
                    return fieldIndex;
            }

            // Reached only when fewer than N fields qualify.
            throw new Exception(Resources.DateFieldCouldNotBeLocated);
        }

        /// <summary>
        /// Returns nth DataField column whose type/description is date from DataField array index position for the specific column selected by user
        /// </summary>
        /// <param name="fieldIndex"></param>
        /// <returns></returns>
        private int FindDateFieldNumberFromFieldIndex(int fieldIndex)
        {
            int ctrDateFields = 0;

            for (int fieldInd = 1, loopTo = Globals.s_numLabDataFieldsWithoutAbx; fieldInd <= loopTo; fieldInd++)
            {
                // Dates include non-susceptibility fields: Specimen_Collection_Date, Isolate_Date(for old CALNEVIO databases)
                if ((Globals.s_labDataFields[fieldInd].dbType ?? "") != (FieldTypes.Date_ ?? "")        // Sample_Date, Birthdate, CustomDate1..3
                    && (Globals.s_labDataFields[fieldInd].dbName ?? "") != (CommonFields.Specimen.SpecimenDate ?? "")) //Isolate_Date - for backward compatibility
                    continue;

                ctrDateFields += 1;
                // The check comes after the filter, so an index that isn't a date field is never
                // matched and ends in the throw.
                if (fieldIndex == fieldInd)
                    return ctrDateFields;
            }

            throw new Exception(Resources.DateFieldCouldNotBeLocated);
        }

        /// <summary>
        /// Event to dynamically update title bar text when tabs are changed on user mouse selection
        /// </summary>
        /// <param name="s"></param>
        /// <param name="e"></param>
        private void ChangeTitleBarOnTabSelection(object s, EventArgs e)
        {
            // Assumes the event comes from a TabControl; any other sender makes the cast throw.
            TabControl sourceTabControl = (TabControl)s;
            // The title reads as the form name, a dash, then the caption of the newly selected
            // tab.
            Text = string.Format("{0} - {1}", Resources.AnalysisSelection, sourceTabControl.SelectedTab.Text);
        }

        /// <summary>
        /// Alt+L, R, S, P, B and C select the matching tabs; keys without Alt and other letters
        /// pass through untouched.
        /// </summary>
        private void ToggleTabs(object s, KeyEventArgs e)
        {

            // Without Alt the key is left unhandled so ordinary typing in controls still works.
            if (!e.Alt)
                return;

            switch (e.KeyCode)
            {
                case Keys.L:
                    {
                        TabContainer.SelectTab(IsolateListingAndSummaryTab);
                        // Marking the key handled stops the focused control from also acting on
                        // it.
                        e.Handled = true;
                        break;
                    }

                case Keys.R:
                    {
                        TabContainer.SelectTab(RisTab);
                        e.Handled = true;
                        break;
                    }

                case Keys.S:
                    {
                        TabContainer.SelectTab(ScatterplotTab);
                        e.Handled = true;
                        break;
                    }

                case Keys.P:
                    {
                        TabContainer.SelectTab(ResistanceProfilesTab);
                        e.Handled = true;
                        break;
                    }

                case Keys.B:
                    {
                        TabContainer.SelectTab(BacTrack_IsolateAlertsTab);
                        e.Handled = true;
                        break;
                    }

                case Keys.C:
                    {
                        TabContainer.SelectTab(ClusterAlertsTab);
                        e.Handled = true;
                        break;
                    }
            }

        }

        /// <summary>
        /// Saves options into respective REG_NONUSER class variables
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OkButton_Click(object sender, EventArgs e)
        {
            // Tabs are told apart by Name; appending an empty string turns a null name into an
            // empty string for the comparisons.
            string activeTab = TabContainer.SelectedTab.Name + "";
            if (activeTab == IsolateListingAndSummaryTab.Name + "")
            {
                // A failed validation returns early, so the form stays open and nothing is saved.
                if (!ValidateIsolateListingAndSummary())
                    return;

                SaveIsolateListingAndSummaryOptions();
            }
            else if (activeTab == RisTab.Name + "")
            {
                if (!ValidateRis())
                    return;

                SaveRisAndTestSummary();
            }
            else if (activeTab == ScatterplotTab.Name + "")
            {
                // This tab is saved without a validation step.
                SaveScatterplot();
            }
            else if (activeTab == ResistanceProfilesTab.Name + "")
            {
                if (!ValidateResistanceProfiles())
                    return;

                SaveResistanceProfiles();
            }
            else if (activeTab == BacTrack_IsolateAlertsTab.Name + "")
            {
                if (!ValidateBacTrackIsolateAlerts())
                    return;

                SaveBacTrackIsolateAlerts();
            }
            else if (activeTab == ClusterAlertsTab.Name + "")
            {
                if (!ValidateClusterAlerts())
                    return;

                SaveClusterAlerts();
            }

            // Stored for every tab, even if the active tab matched none of the branches above.
            Globals.s_analysisOptions.UseDynamicBreakpoints = UseDynamicBreakpointsCheckbox.Checked;
            // Setting DialogResult before Close lets the caller see OK after the modal call
            // returns.
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Shows or hides the companion control named in the combobox's Tag, depending on whether
        /// the selected field is a date.
        /// </summary>
        private void CheckDropDownForDateField(object sender, EventArgs e)
        {
            ComboBox sourceComboBox = (ComboBox)sender;

            // This combobox is skipped and its companion is left as it is.
            if ((sourceComboBox.Name ?? "") == "Cluster_RF_Columns")
                return;

            // SelectedIndex is 0-based and lab-data fields are 1-based. Where the list starts with
            // a None entry, the decrement maps None to 0. Example: SelectedIndex 3 is field 3 with
            // None and field 4 without it.
            int labDataFieldIndex = sourceComboBox.SelectedIndex + 1;
            if (ComboBoxesWithNoneOption.Contains(sourceComboBox.Name))
                labDataFieldIndex--;

            // A positive index shows the companion only for date fields; 0 (None chosen, or no
            // selection in a list without None) hides it. A negative index, from no selection in a
            // list with None, changes nothing.
            if (labDataFieldIndex > 0)
            {
                DataField df = Globals.s_labDataFields[labDataFieldIndex];
                // Find searches every nested control under TabContainer, and [0] takes the first
                // match, so the Tag must name an existing control.
                if ((df.dbType ?? "") == (FieldTypes.Date_ ?? "") || (df.dbName ?? "") == (CommonFields.Specimen.SpecimenDate ?? ""))
                    TabContainer.Controls.Find(sourceComboBox.Tag.ToString(), true)[0].Visible = true;
                else
                    TabContainer.Controls.Find(sourceComboBox.Tag.ToString(), true)[0].Visible = false;
            }
            else if (labDataFieldIndex == 0)
                TabContainer.Controls.Find(sourceComboBox.Tag.ToString(), true)[0].Visible = false;


        }

        /// <summary>
        /// Displays bacTrack alert configuration form
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void DisplayIsolateAlertsForm(object sender, EventArgs e)
        {
            // The alert dialog's result is discarded; any saving happens inside that form.
            using (var alertConfigurationForm = new AlertConfigurationForm())
            {
                _ = FormHelper.ShowModalChild(this, alertConfigurationForm, childFormStartPosition: FormStartPosition.CenterParent);
            }
        }

        /// <summary>
        /// Opens expert rules configuration form
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ExpertRulesButton_Click(object sender, EventArgs e)
        {
            // The expert-rules dialog gets the current AMR engine config and the unsaved checkbox
            // state; its config replaces the global one only on OK.
            using (var expertRulesConfiguration = new ExpertRulesConfiguration(Globals.s_analysisOptions.AMR_EngineConfig, UseDynamicBreakpointsCheckbox.Checked))
            {
                if (FormHelper.ShowModalChild(this, expertRulesConfiguration, childFormStartPosition: FormStartPosition.CenterParent) == DialogResult.OK)
                {
                    Globals.s_analysisOptions.AMR_EngineConfig = expertRulesConfiguration.RetrieveFormOptions();
                }
            }
        }

        // Synchronize determination of whether TestResults or TestInterpretations datafield will be used in analysis
        private void SyncTestResultsOrInterpretationsSelection(object s, EventArgs e)
        { // Forces 3 radio buttons to have equal value to what was recently selected among them
          // ensuring that auto-tie only occurs when not tied because of selection of first radiobutton

            // Disable events on save - 3 radio controls will fire IsChecked event
            if (BlockTestResultsOrInterpEvents == 0)
            {
                // The counter is set to 2 before the buttons are changed below, so the next two
                // calls of this handler only decrement it and do not sync again; it reaches 0 only
                // after two such calls.
                BlockTestResultsOrInterpEvents = 2;

                RadioButton senderRadioButton = (RadioButton)s;
                // A checked sender copies Test Results to the other two tabs; an unchecked one
                // checks Test Interpretations on the other two.
                if (senderRadioButton.Checked)
                {
                    // The final else covers the cluster-alerts button and any other sender.
                    if (senderRadioButton == IsolateListing_O_TestResultsRadioButton)
                    {
                        ResistanceProfiles_Listing_TestResultsRadioButton.Checked = true;
                        ClusterAlerts_Listing_TestResultsRadioButton.Checked = true;
                    }
                    else if (senderRadioButton == ResistanceProfiles_Listing_TestResultsRadioButton)
                    {
                        IsolateListing_O_TestResultsRadioButton.Checked = true;
                        ClusterAlerts_Listing_TestResultsRadioButton.Checked = true;
                    }
                    else
                    {
                        IsolateListing_O_TestResultsRadioButton.Checked = true;
                        ResistanceProfiles_Listing_TestResultsRadioButton.Checked = true;
                    }
                }
                else
                {
                    if (senderRadioButton == IsolateListing_O_TestResultsRadioButton)
                    {
                        ResistanceProfiles_Listing_TestInterpretationsRadioButton.Checked = true;
                        ClusterAlerts_Listing_TestInterpretationsRadioButton.Checked = true;
                    }
                    else if (senderRadioButton == ResistanceProfiles_Listing_TestResultsRadioButton)
                    {
                        IsolateListing_O_TestInterpretationsRadioButton.Checked = true;
                        ClusterAlerts_Listing_TestInterpretationsRadioButton.Checked = true;
                    }
                    else
                    {
                        IsolateListing_O_TestInterpretationsRadioButton.Checked = true;
                        ResistanceProfiles_Listing_TestInterpretationsRadioButton.Checked = true;
                    }
                }

            }
            else
                BlockTestResultsOrInterpEvents -= 1;
        }

        /// <summary>
        /// The configure button follows the checkbox, so dynamic breakpoints can only be configured
        /// while they are turned on.
        /// </summary>
        private void UseDynamicBreakpointsCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox senderControl = (CheckBox)sender;

            ConfigureDynamicBreakpointsButton.Enabled = senderControl.Checked;
        }

        /// <summary>
        /// Same OK-only pattern as the expert rules: the edited AMR engine config replaces the
        /// global one only when the dialog returns OK.
        /// </summary>
        private void ConfigureDynamicBreakpointsButton_Click(object sender, EventArgs e)
        {
            using (var dynamicBreakpointConfigurator = new DynamicBreakpointConfiguration(Globals.s_analysisOptions.AMR_EngineConfig))
            {
                if (FormHelper.ShowModalChild(this, dynamicBreakpointConfigurator, childFormStartPosition: FormStartPosition.CenterParent) == DialogResult.OK)
                {
                    Globals.s_analysisOptions.AMR_EngineConfig = dynamicBreakpointConfigurator.RetrieveFormOptions();
                }
            }
        }

        private void Ris_Min_EnableMinimumNumberOfIsolatesCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox enableButton = (CheckBox)sender;
            // Unchecking only disables the numeric box; its value is kept.
            Ris_Min_MinimumNumberOfIsolatesNumericUpDown.Enabled = enableButton.Checked;
        }

        private void Ris_Min_EnableMinimumPercentageOfIsolatesCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox enableButton = (CheckBox)sender;
            // As with the isolate count, the percentage box can be edited only while its checkbox
            // is checked.
            Ris_Min_MinimumPercentageOfIsolatesNumericUpDown.Enabled = enableButton.Checked;
        }
    }
}
