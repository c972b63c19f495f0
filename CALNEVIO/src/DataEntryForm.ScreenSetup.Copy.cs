/*
 * Sets up the data-entry screen for one isolate data file and adapts expert interpretation rules
 * to the fields and drugs that file holds. CreateControls builds the section group boxes, origin
 * choices and default test method. It then loads every isolate row from an Access, SQLite or dBASE
 * file into IsolateDataTable, collects a sample long value for each text field, and hands these to
 * SetupGridDisplay to label, size and order the grid columns. AdjustExpertRulesForDataFile filters
 * the laboratory's expert rules and rewrites their field and drug indexes to point into the data
 * file's own field and drug arrays. All arrays here are 1-based: index 0 is left unused, and each
 * is sized UBound + 1.
 */
using AMRIE.Library;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Windows.Forms;
using TorroTec;
using static TorroTec.DatabaseHelper;
using static TorroTec.dBASE_Library;
using System.Data.SQLite;
using System.Linq;

namespace CALNEVIO
{
    internal partial class DataEntryForm : FormTemplate
    {
        /// <summary>
        /// Produces theExpertRulesAdjusted, which keeps only the rules that can apply to this file.
        /// In every kept rule, field and drug numbers are remapped from the laboratory lists
        /// (Globals.s_labDataFields, Globals.s_labDrugs) to positions in theDataFileFields and
        /// theDataFileDrugs. Matching compares dbName for fields and DrugCodeComplete for drugs,
        /// with null treated as an empty string. A rule is first judged on its field criteria and,
        /// if that does not decide it, on its drug criteria sets.
        /// </summary>
        private void AdjustExpertRulesForDataFile(ref ExpertRule[] theExpertRules, ref ExpertRule[] theExpertRulesAdjusted, ref DataField[] theDataFileFields, ref Drug[] theDataFileDrugs)
        {
            int ii = 0;
            // Allocated at full size because every rule might be kept. The final resize trims it
            // to the number of rules actually copied.
            theExpertRulesAdjusted = new ExpertRule[Information.UBound(theExpertRules, 1) + 1];
            // Starts at 1 because slot 0 of the rule array is unused.
            for (int i = 1, loopTo = Information.UBound(theExpertRules, 1); i <= loopTo; i++)
            {
                bool AddRule = true;
                bool CritFound = false;
                // AddRule starts as true, so a rule that no later branch rejects is kept. This
                // includes a rule whose drug sets all fail under the and-operator when its field
                // criteria were all found.
                var rule = theExpertRules[i];

                // For each field criterion, CritFound records whether its laboratory field name
                // exists in the data file. It is reset per criterion, so after the loop it holds
                // the result for the last criterion examined.
                for (int k = 1, loopTo1 = Information.UBound(rule.Criteria, 1); k <= loopTo1; k++)
                {
                    CritFound = false;
                    for (int j = 1, loopTo2 = Information.UBound(theDataFileFields, 1); j <= loopTo2; j++)
                    {
                        // VariableFieldNumber here still indexes the laboratory field list. It is
                        // translated to a data-file index only when the rule is copied below.
                        if ((Globals.s_labDataFields[rule.Criteria[k].VariableFieldNumber].dbName ?? "") == (theDataFileFields[j].dbName ?? ""))
                        {
                            CritFound = true;
                            // Under the or-operator, one match for this criterion is enough, so
                            // the field scan stops early.
                            if (rule.UseOrOperator)
                                break;
                        }
                    }

                    // if and-ing, need to stop at first criterion not found
                    if (!rule.UseOrOperator && !CritFound)
                        break;
                }

                // Three outcomes follow. An or-rule whose last checked criterion was found is kept
                // outright. An and-rule with at least one criterion that was not found is dropped.
                // Every other case goes on to the drug criteria sets: and-rules with all fields
                // present, rules with no field criteria, and or-rules whose last criterion was
                // missing.
                if ((rule.UseOrOperator & CritFound))
                {
                    AddRule = true;
                }
                else if ((!rule.UseOrOperator && Information.UBound(rule.Criteria, 1) > 0 && (!CritFound)))
                {
                    // An and-rule needs every field criterion, and the loop above broke at the
                    // first missing one.
                    AddRule = false;
                }
                else
                {
                    // UseRule2 records whether the current drug criterion can be evaluated in this
                    // file. It is reset for every criterion in every set.
                    bool UseRule2 = false;
                    for (int i4 = 1, loopTo3 = Information.UBound(rule.DrugCriteriaSets, 1); i4 <= loopTo3; i4++)
                    {
                        for (int j = 1, loopTo4 = Information.UBound(rule.DrugCriteriaSets[i4].DrugCriteria, 1); j <= loopTo4; j++)
                        {
                            UseRule2 = false;
                            for (int k = 1, loopTo5 = Information.UBound(theDataFileDrugs, 1); k <= loopTo5; k++)
                            {
                                // A negative AntibioticNumber needs no drug from the file and
                                // always counts as usable. This check sits inside the drug scan,
                                // so it only runs when theDataFileDrugs has at least one entry.
                                if (rule.DrugCriteriaSets[i4].DrugCriteria[j].AntibioticNumber < 0)
                                {
                                    UseRule2 = true;
                                    break;
                                }
                                else if ((Globals.s_labDrugs[rule.DrugCriteriaSets[i4].DrugCriteria[j].AntibioticNumber].DrugCodeComplete ?? "") == (theDataFileDrugs[k].DrugCodeComplete ?? ""))
                                {
                                    UseRule2 = true;
                                    if (!rule.UseOrOperator)
                                        break;
                                }
                            }

                            if (rule.UseOrOperator && !UseRule2) // Stop if using or, and last criterion was isolate criterion and check not found
                                break;
                        }


                        // A set with no drug criteria, or whose last examined criterion was
                        // usable, keeps the rule and ends the set scan. The rule is rejected here
                        // only for an and-rule with unmatched fields, which can only happen when
                        // it had no field criteria, since otherwise it was dropped above.
                        if (Information.UBound(rule.DrugCriteriaSets[i4].DrugCriteria, 1) == 0 | UseRule2)
                        {
                            AddRule = true;
                            break;
                        }
                        // if and-ing, need to stop at first criterion not found
                        else if (!rule.UseOrOperator && !CritFound)
                        {
                            // The remaining sets are not examined once the rule is rejected.
                            AddRule = false;
                            break;
                        }
                    }
                }


                // Copies the kept rule into the next compacted slot ii and renumbers it. For
                // example, keeping rules 1, 3 and 4 of four gives adjusted rules numbered 1, 2 and
                // 3.
                if (AddRule)
                {
                    ii += 1;
                    theExpertRulesAdjusted[ii] = theExpertRules[i];
                    theExpertRulesAdjusted[ii].RuleNumber = ii;
                    ref var ir = ref theExpertRules[i];
                    theExpertRulesAdjusted[ii].UseOrOperator = ir.UseOrOperator;
                    // Field criteria keep their original positions l and are not compacted. A
                    // criterion whose field is missing from the file stays as a default entry,
                    // with CriteriaFoundInFile left unset.
                    theExpertRulesAdjusted[ii].Criteria = new Criteria[Information.UBound(ir.Criteria, 1) + 1];

                    for (int l = 1, loopTo6 = Information.UBound(ir.Criteria, 1); l <= loopTo6; l++)
                    {
                        for (int j = 1, loopTo7 = Information.UBound(theDataFileFields, 1); j <= loopTo7; j++)
                        {
                            if ((Globals.s_labDataFields[ir.Criteria[l].VariableFieldNumber].dbName ?? "") == (theDataFileFields[j].dbName ?? ""))
                            {
                                theExpertRulesAdjusted[ii].Criteria[l] = ir.Criteria[l];
                                // From here on VariableFieldNumber indexes theDataFileFields, not
                                // the laboratory field list.
                                theExpertRulesAdjusted[ii].Criteria[l].VariableFieldNumber = j;
                                theExpertRulesAdjusted[ii].Criteria[l].CriteriaFoundInFile = true;
                                break;
                            }
                        }
                    }

                    // A fresh array of drug criteria sets is allocated for the adjusted rule. Each
                    // set's criteria are rebuilt and compacted below, with jj counting the
                    // criteria kept in the current set.
                    theExpertRulesAdjusted[ii].DrugCriteriaSets = new CriteriaSet[Information.UBound(ir.DrugCriteriaSets, 1) + 1];

                    for (int i4 = 1, loopTo8 = Information.UBound(ir.DrugCriteriaSets, 1); i4 <= loopTo8; i4++)
                    {
                        theExpertRulesAdjusted[ii].DrugCriteriaSets[i4].DrugCriteria = new Criteria[Information.UBound(ir.DrugCriteriaSets[i4].DrugCriteria, 1) + 1];
                        int jj = 0;

                        for (int j = 1, loopTo9 = Information.UBound(ir.DrugCriteriaSets[i4].DrugCriteria, 1); j <= loopTo9; j++)
                        {
                            for (int k = 1, loopTo10 = Information.UBound(theDataFileDrugs, 1); k <= loopTo10; k++)
                            {
                                // Zero or negative antibiotic numbers are copied unchanged.
                                // Positive ones that match a file drug are stored as the drug's
                                // position k in theDataFileDrugs.
                                if (ir.DrugCriteriaSets[i4].DrugCriteria[j].AntibioticNumber <= 0)
                                {
                                    jj += 1;
                                    theExpertRulesAdjusted[ii].DrugCriteriaSets[i4].DrugCriteria[jj] = ir.DrugCriteriaSets[i4].DrugCriteria[j];
                                    theExpertRulesAdjusted[ii].DrugCriteriaSets[i4].DrugCriteria[jj].AntibioticNumber = ir.DrugCriteriaSets[i4].DrugCriteria[j].AntibioticNumber;
                                    theExpertRulesAdjusted[ii].DrugCriteriaSets[i4].DrugCriteria[jj].CriteriaFoundInFile = true;
                                    break;
                                }
                                else if ((Globals.s_labDrugs[ir.DrugCriteriaSets[i4].DrugCriteria[j].AntibioticNumber].DrugCodeComplete ?? "") == (theDataFileDrugs[k].DrugCodeComplete ?? ""))
                                {
                                    jj += 1;
                                    theExpertRulesAdjusted[ii].DrugCriteriaSets[i4].DrugCriteria[jj] = ir.DrugCriteriaSets[i4].DrugCriteria[j];
                                    // Worked example: if a set holds lab drugs A, B and C and the
                                    // file has only A at position 2 and C at position 5, the
                                    // adjusted set holds two criteria, with AntibioticNumber 2 and
                                    // 5, at slots 1 and 2.
                                    theExpertRulesAdjusted[ii].DrugCriteriaSets[i4].DrugCriteria[jj].AntibioticNumber = k;
                                    theExpertRulesAdjusted[ii].DrugCriteriaSets[i4].DrugCriteria[jj].CriteriaFoundInFile = true;
                                    break;
                                }
                            }

                            int jjj = 0;

                            // The criterion's alternative drug list, AntibioticNumbers, is rebuilt
                            // the same way. jjj counts the kept entries, and positive entries are
                            // remapped to file drug positions.
                            for (int k = 1, loopTo11 = Information.UBound(ir.DrugCriteriaSets[i4].DrugCriteria[j].AntibioticNumbers, 1); k <= loopTo11; k++)
                            {
                                for (int kk = 1, loopTo12 = Information.UBound(theDataFileDrugs, 1); kk <= loopTo12; kk++)
                                {
                                    if (ir.DrugCriteriaSets[i4].DrugCriteria[j].AntibioticNumbers[k] <= 0)
                                    {
                                        jjj += 1;
                                        theExpertRulesAdjusted[ii].DrugCriteriaSets[i4].DrugCriteria[jj].AntibioticNumbers[jjj] = ir.DrugCriteriaSets[i4].DrugCriteria[j].AntibioticNumbers[k];
                                        break;
                                    }
                                    else if ((Globals.s_labDrugs[ir.DrugCriteriaSets[i4].DrugCriteria[j].AntibioticNumbers[k]].DrugCodeComplete ?? "") == (theDataFileDrugs[kk].DrugCodeComplete ?? ""))
                                    {
                                        jjj += 1;
                                        // The array is grown one slot at a time as matches are
                                        // found, so it never has to hold more entries than were
                                        // matched.
                                        Array.Resize(ref theExpertRulesAdjusted[ii].DrugCriteriaSets[i4].DrugCriteria[jj].AntibioticNumbers, jjj + 1);
                                        theExpertRulesAdjusted[ii].DrugCriteriaSets[i4].DrugCriteria[jj].AntibioticNumbers[jjj] = kk;
                                        break;
                                    }
                                }
                            }

                            // Trims the alternatives array to exactly the jjj entries written,
                            // plus the unused slot 0.
                            Array.Resize(ref theExpertRulesAdjusted[ii].DrugCriteriaSets[i4].DrugCriteria[jj].AntibioticNumbers, jjj + 1);
                        }

                        // Trims the set to the jj drug criteria that were found, which drops the
                        // trailing slots left by unmatched drugs.
                        Array.Resize(ref theExpertRulesAdjusted[ii].DrugCriteriaSets[i4].DrugCriteria, jj + 1);
                    }

                    int jj2 = 0;

                    // ABX_COMMENTS_FOR_INTERP comments for interpretation change
                    theExpertRulesAdjusted[ii].AbxChangeInterpretation = new int[Information.UBound(ir.AbxChangeInterpretation, 1) + 1];
                    // Positive values are laboratory drug indexes and are remapped to positions in
                    // theDataFileDrugs, while drugs missing from the file are dropped. Zero or
                    // negative values are copied unchanged on the first pass of the scan, so they
                    // are kept only if the file has at least one drug.
                    for (int j = 1, loopTo13 = Information.UBound(ir.AbxChangeInterpretation, 1); j <= loopTo13; j++)
                    {
                        for (int k = 1, loopTo14 = Information.UBound(theDataFileDrugs, 1); k <= loopTo14; k++)
                        {
                            if (ir.AbxChangeInterpretation[j] > 0)
                            {
                                if ((Globals.s_labDrugs[ir.AbxChangeInterpretation[j]].DrugCodeComplete ?? "") == (theDataFileDrugs[k].DrugCodeComplete ?? ""))
                                {
                                    jj2 += 1;
                                    theExpertRulesAdjusted[ii].AbxChangeInterpretation[jj2] = k;
                                    break;
                                }
                            }
                            else
                            {
                                jj2 += 1;
                                theExpertRulesAdjusted[ii].AbxChangeInterpretation[jj2] = ir.AbxChangeInterpretation[j];
                                break;
                            }
                        }
                    }
                    // Shrinks the interpretation-change list to the jj2 entries kept.
                    Array.Resize(ref theExpertRulesAdjusted[ii].AbxChangeInterpretation, jj2 + 1);

                    int jjj2 = 0;
                    theExpertRulesAdjusted[ii].AbxSelectiveReporting = new int[Information.UBound(ir.AbxSelectiveReporting, 1) + 1];
                    for (int j = 1, loopTo15 = Information.UBound(ir.AbxSelectiveReporting, 1); j <= loopTo15; j++)
                    {
                        // The values -2 and -1 are kept as they are. Any other value is treated as
                        // a laboratory drug index and kept only if that drug exists in the file,
                        // stored as its file position.
                        switch (ir.AbxSelectiveReporting[j])
                        {
                            // special selective reporting settings:  show all, et al.
                            case -2:
                            case -1:
                                {
                                    jjj2 += 1;
                                    theExpertRulesAdjusted[ii].AbxSelectiveReporting[jjj2] = ir.AbxSelectiveReporting[j];
                                    break;
                                }
                            default:
                                {
                                    for (int k = 1, loopTo16 = Information.UBound(theDataFileDrugs, 1); k <= loopTo16; k++)
                                    {
                                        if ((Globals.s_labDrugs[ir.AbxSelectiveReporting[j]].DrugCodeComplete ?? "") == (theDataFileDrugs[k].DrugCodeComplete ?? ""))
                                        {
                                            jjj2 += 1;
                                            theExpertRulesAdjusted[ii].AbxSelectiveReporting[jjj2] = k;
                                            break;
                                        }
                                    }

                                    break;
                                }
                        }
                    }

                    // Shrinks the selective-reporting list to the jjj2 entries kept.
                    Array.Resize(ref theExpertRulesAdjusted[ii].AbxSelectiveReporting, jjj2 + 1);
                }
            }

            // The result holds ii kept rules at slots 1 to ii.
            Array.Resize(ref theExpertRulesAdjusted, ii + 1);
        }

        /// <summary>
        /// Builds the screen and loads the data. The order matters: sections, text boxes and a
        /// cleared record come first. Then the test method and origin are chosen. Then the whole
        /// isolate table is read and the longest text values collected, because SetupGridDisplay
        /// needs both to label and size the columns.
        /// </summary>
        private void CreateControls()
        {
            KeyPreview = true;
            Text = $"{TorroTec_Resources.Resources.DataEntry}:  {Globals.s_dataEntryFileInfo.FilePath}{Globals.s_dataEntryFileInfo.FileName}";

            // Slot 0 is the designer's group box, and each further section is created in code. The
            // DataEntryDataSection values are used directly as list indexes, so the enum order
            // must match this list.
            _dataEntrySections = new List<GroupBox>(1) { DataEntryGroupBox_0 };
            // Each new box copies width and left edge from the box before it, so every section
            // lines up in one column inside DataEntryPanel.
            for (int i = 1; i <= (int)DataEntryDataSection.SectionCount - 1; i++)
            {
                _dataEntrySections.Add(new GroupBox());
                _dataEntrySections[i].Width = _dataEntrySections[i-1].Width;
                _dataEntrySections[i].Left = _dataEntrySections[i-1].Left;
                _dataEntrySections[i].Parent = DataEntryPanel;
            }

            // The origin section gets no caption here, only a Tag below. Its caption comes from
            // the designer group box at slot 0.
            _dataEntrySections[(int)DataEntryDataSection.SectionDisease].Text = TorroTec_Resources.Resources.Disease;
            _dataEntrySections[(int)DataEntryDataSection.SectionTreatment].Text = TorroTec_Resources.Resources.Treatment;
            _dataEntrySections[(int)DataEntryDataSection.SectionRiskFactors].Text = TorroTec_Resources.Resources.RiskFactors;
            _dataEntrySections[(int)DataEntryDataSection.SectionLocation].Text = TorroTec_Resources.Resources.Location;
            _dataEntrySections[(int)DataEntryDataSection.SectionFarm].Text = TorroTec_Resources.Resources.Farm;
            _dataEntrySections[(int)DataEntryDataSection.SectionSpecimen].Text = TorroTec_Resources.Resources.Specimen;
            _dataEntrySections[(int)DataEntryDataSection.SectionMicroscopy].Text = TorroTec_Resources.Resources.Microscopy;
            _dataEntrySections[(int)DataEntryDataSection.SectionMicrobiology].Text = TorroTec_Resources.Resources.Microbiology;
            // ResultsFrame records which section holds the microbiology results.
            ResultsFrame = (int)DataEntryDataSection.SectionMicrobiology;
            _dataEntrySections[(int)DataEntryDataSection.SectionOther].Text = TorroTec_Resources.Resources.Other;

            // Tags hold fixed English section names that do not change with the translated
            // captions.
            _dataEntrySections[(int)DataEntryDataSection.SectionOrigin].Tag = "Origin";
            _dataEntrySections[(int)DataEntryDataSection.SectionDisease].Tag = "Disease";
            _dataEntrySections[(int)DataEntryDataSection.SectionTreatment].Tag = "Treatment";
            _dataEntrySections[(int)DataEntryDataSection.SectionRiskFactors].Tag = "Risk factors";
            _dataEntrySections[(int)DataEntryDataSection.SectionLocation].Tag = "Location";
            _dataEntrySections[(int)DataEntryDataSection.SectionFarm].Tag = "Farm";
            _dataEntrySections[(int)DataEntryDataSection.SectionSpecimen].Tag = "Specimen";
            _dataEntrySections[(int)DataEntryDataSection.SectionMicroscopy].Tag = "Microscopy";
            _dataEntrySections[(int)DataEntryDataSection.SectionMicrobiology].Tag = "Microbiology";
            _dataEntrySections[(int)DataEntryDataSection.SectionOther].Tag = "Other";

            var ctrl = SelectiveAntibioticReportingGroupBox;
            ctrl.Parent = SearchPanel.Parent;
            // BoundsSpecified.Location means only the position is applied. The zero width and
            // height are ignored, so the box keeps its designed size while sitting exactly over
            // the search panel.
            ctrl.SetBounds(SearchPanel.Left, SearchPanel.Top, 0, 0, BoundsSpecified.Location);

            SetupTextBoxes();
            // The infection-origin handlers are attached when GlassMode is on or when the
            // PAHO_InfectionOrigin text box field number is positive.
            if (Globals.Laboratory.GlassMode || (int)TextBoxFieldNumber.PAHO_InfectionOrigin > 0)
                BindInfectionOriginEvents();

            // Clears the record and resets the shared analysis settings in Globals before any data
            // is loaded.
            InitializeRecord(DataEntryInitMode.ClearAll);
            modAnalysisRoutines.InitializeAnalysisParameters(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts,
                ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);

            _buttonPanels = new List<Panel>(2) { DataEntryCommandsPanel_0, DataEntryCommandsPanel_1 };
            _buttonPanels[1].Top = 0;
            _buttonPanels[1].Left = 8;

            DataEntryPanel.Top = 3;
            // Leaves 30 pixels of client height below the data-entry panel.
            DataEntryPanel.Height = ClientRectangle.Height - 30;

            // Check for existence of tests by method
            bool[] hasMethodTests = new bool[3];

            // The loop index is cast straight to TestMethod, so slot i of hasMethodTests stands
            // for the enum value i. Disk is taken as 0, with three methods up to E. DataEntryDrugs
            // is scanned from 1.
            for (int i = 0, loopTo = (int)(TestMethod.E - TestMethod.Disk); i <= loopTo; i++)
            {
                hasMethodTests[i] = false;
                for (int j = 1, loopTo1 = Information.UBound(DataEntryDrugs, 1); j <= loopTo1; j++)
                {
                    if (DataEntryDrugs[j].TestMethod == (TestMethod)i)
                    {
                        hasMethodTests[i] = true;
                        break;
                    }
                }
            }

            // The laboratory's default test method is used only if some drug on this form is
            // tested that way. Otherwise the first method that has tests is used, and if no drug
            // has any method, DefaultTestMethod keeps its current value.
            if (hasMethodTests[(int)Globals.Laboratory.DefaultTestMethod])
            {
                DefaultTestMethod = (int)Globals.Laboratory.DefaultTestMethod;
            }
            else
            {
                for (int k = 0, loopTo2 = (int)(TestMethod.E - TestMethod.Disk); k <= loopTo2; k++)
                {
                    if (hasMethodTests[k])
                    {
                        DefaultTestMethod = k;
                        break;
                    }
                }
            }

            // origin
            var cb = OriginTypeComboBox;
            // Origin choices are added in a fixed order (human, animal, food, environment), and
            // only for the kinds of work the laboratory does.
            if (Globals.Laboratory.HumanLab)
                cb.Items.Add(TorroTec_Resources.Resources.Human);
            if (Globals.Laboratory.AnimalLab)
                cb.Items.Add(TorroTec_Resources.Resources.Animal);
            if (Globals.Laboratory.FoodLab)
                cb.Items.Add(TorroTec_Resources.Resources.Food);
            if (Globals.Laboratory.EnvironmentalLab)
                cb.Items.Add(TorroTec_Resources.Resources.Environment);

            // The origin saved from the last session is restored through SetOriginType. With
            // nothing saved, the first listed origin is selected.
            if (CALNEVIO.Properties.Settings.Default.LastDataEntryOriginSelection is object && !string.IsNullOrEmpty(CALNEVIO.Properties.Settings.Default.LastDataEntryOriginSelection))
            {
                DataEntryOrigin = CALNEVIO.Properties.Settings.Default.LastDataEntryOriginSelection;
                SetOriginType();
            }
            else
                cb.SelectedIndex = 0;

            // remove origin
            if (Globals.Laboratory.GlassMode)
                OriginPanel.Visible = false;
            
            // The flag is cleared after all setup values have been assigned, so the form starts
            // out unmodified.
            DataIsModified = false;
            DataEntryFormView();

            // Get longest text value for string fields (for column width)
            var textFields = DataEntryFields.Skip(1).Where(x => x.dbType == FieldTypes.Text);
            // Maps each text field's dbName to a sample long value, which SetupGridDisplay
            // measures to size that column.
            Dictionary<string, string> stringFieldsLongestValues = new Dictionary<string, string>();
            if (String_Ext.IsAccess(Globals.s_dataEntryFileInfo.FileName))
            {
                // All three branches fill the same IsolateDataTable with every row of the isolates
                // table.
                using (var data_conn = new OleDbConnection(GetConnectionString(Globals.s_dataEntryFileInfo.FullPath, false)))
                {
                    data_conn.Open();

                    using (var oleDbDataAdapter = new OleDbDataAdapter($"SELECT * FROM [{IsolatesTableName}]", data_conn))
                    {
                        // Rows are marked Unchanged as they are filled, so only later edits show
                        // up as modifications.
                        oleDbDataAdapter.AcceptChangesDuringFill = true;
                        oleDbDataAdapter.Fill(IsolateDataTable);
                    }

                    using (var adapter = new OleDbCommand() { Connection = data_conn })
                    {
                        foreach (var f in textFields)
                        {
                            // Sorting by LEN in descending order and taking TOP 1 returns a value
                            // of the greatest length in the field.
                            adapter.CommandText = $"SELECT TOP 1 [{f.dbName}] FROM [{IsolatesTableName}] ORDER BY LEN([{f.dbName}]) DESC";
                            // NullSafeString turns an empty column or a database null into a
                            // string that can be measured.
                            stringFieldsLongestValues.Add(f.dbName, NullSafeString(adapter.ExecuteScalar()));
                        }
                    }
                }
            }

            else if (String_Ext.IsSQLite(Globals.s_dataEntryFileInfo.FileName))
            {
                // The SQLite path follows the Access path: the full table is filled with rows
                // marked Unchanged, and then the text-field values are read.
                using (var data_conn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.s_dataEntryFileInfo.FullPath, false)))
                {
                    data_conn.Open();
                    using (var adapter = new SQLiteDataAdapter($"SELECT * FROM [{IsolatesTableName}]", data_conn))
                    {
                        adapter.AcceptChangesDuringFill = true;
                        adapter.Fill(IsolateDataTable);
                    }

                    string _sql = $"SELECT {string.Join(", ", textFields.Select(x => $"MAX({x.dbName}) AS {x.dbName}"))} FROM [{IsolatesTableName}]";
                    using (var dbCommand = new SQLiteCommand(_sql, data_conn))
                    using (var rdr = dbCommand.ExecuteReader())
                    {
                        // Entries are added only if the query returns a row.
                        if (rdr.Read())
                        {
                            foreach (var f in textFields)
                                stringFieldsLongestValues.Add(f.dbName, NullSafeString(rdr[f.dbName]));
                        }
                    }
                }
            }

            else if (DataEntryFiledBASEStatus() == dBASE_FileStatus.Valid)
            {
                // Get the pertinent data
                using (var dbfReader = new Reader(Globals.s_dataEntryFileInfo.FullPath, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode), null, false, false, null))
                    IsolateDataTable = dbfReader.GetDataTable(true);

                // Marks the dBASE rows Unchanged, matching the effect of AcceptChangesDuringFill
                // in the other two branches.
                IsolateDataTable.AcceptChanges();

                foreach (var f in textFields)
                {
                    // Takes the longest of the field's distinct values. FirstOrDefault yields null
                    // when the column has no values.
                    var longestText = GetColumnDistinctValues(Globals.s_dataEntryFileInfo.FullPath, f.dbName).Select(x => x.ToString()).OrderByDescending(s => s.Length).FirstOrDefault();
                    stringFieldsLongestValues.Add(f.dbName, longestText);
                }
            }
            else
                throw new NotImplementedException();

            // Makes the row-index column the key, so rows can be found by it. The column must then
            // hold unique, non-null values.
            IsolateDataTable.PrimaryKey = new DataColumn[] { IsolateDataTable.Columns[RowIndexColumnName] };

            // Maps each grid column position to its 1-based DataEntryFields index.
            // SetupGridDisplay fills it in.
            GridColumnsFieldNumber = new int[((Information.UBound(DataEntryFields, 1)) + 1)];

            SetupGridDisplay(stringFieldsLongestValues);

            IsolateDisplayGrid.Visible = false;

            // The code list and code grid share one spot just below the search panel.
            CodeValueListBox.Top = SearchPanel.Bottom + 2;

            CodeDataGridView.Top = CodeValueListBox.Top;

            // put cursor in first textbox
            _standardTextBoxes[(int)TextBoxFieldOrder.IdentificationNumber].Focus();
        }

        /// <summary>
        /// Binds the isolate table to the grid and, for each column that matches a data-entry
        /// field, records the field number and sets the header, width, number format and input
        /// limit. Then it moves the key columns to the front. Width is the larger of the header
        /// width and a sample value width, plus one W, clamped to between 3 and 36 Ws. For example,
        /// with a W of 10 px, a 40 px header and a 120 px value give 130 px, while a 500 px value
        /// is cut to 360 px. A DecimalPoint of 2 gives the format "0.##".
        /// </summary>
        private void SetupGridDisplay(Dictionary<string, string> longestStrings)
        {
            // Binding creates the grid columns in the same order as the table columns. This is why
            // column i of the grid and column i of the table are treated as the same field below.
            IsolateDisplayGrid.DataSource = IsolateDataTable;
            GridColumnsFieldNumber = new int[((Information.UBound(DataEntryFields, 1)) + 1)];

            // Remove row index column, will be set to visible false later
            IsolateDisplayGrid.Columns[RowIndexColumnName].Visible = false;

            // go through columns, set these headers
            for (int i = 0, loopTo = IsolateDataTable.Columns.Count - 1; i <= loopTo; i++)
            {
                // Every header, matched or not, is left-aligned.
                IsolateDisplayGrid.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft;

                // get the corresponding field number
                for (int j = 1, loopTo1 = Information.UBound(DataEntryFields, 1); j <= loopTo1; j++)
                {
                    // Table columns with no matching field keep field number 0 and the default
                    // header and width.
                    if ((IsolateDataTable.Columns[i].ColumnName ?? "") == (DataEntryFields[j].dbName ?? ""))
                    {
                        GridColumnsFieldNumber[i] = j;
                        string dB = DataEntryFields[j].dbType;
                        switch (dB ?? "")
                        {
                            // Antibiotic columns show the drug code for display that is derived
                            // from the stored code. The method, breakpoint and notes outputs are
                            // not used here.
                            case var @case when @case == (FieldTypes.Antibiotic ?? ""):
                                {
                                    {
                                        var withBlock = IsolateDisplayGrid.Columns[i];
                                        string methodDisp = "", breakpointDisp = "", notesDisp = "";
                                        withBlock.HeaderText = modConfigurationRoutines.GetDrugCodeCompleteDisplayFromCalnevioCodeComplete(ref DataEntryFields[j].dbName, ref methodDisp, ref breakpointDisp, ref notesDisp);
                                    }

                                    break;
                                }

                            case var case1 when case1 == (FieldTypes.Text ?? ""):
                            case var case3 when case3 == (FieldTypes.Date_ ?? ""):
                                {
                                    // In GlassMode, six fields are shown under alternative
                                    // translated names. All other text and date fields show their
                                    // translated Description.
                                    if (Globals.Laboratory.GlassMode && (DataEntryFields[j].dbName ?? "") == (CommonFields.Hidden.Origin ?? ""))
                                        IsolateDisplayGrid.Columns[i].HeaderText = DynamicTranslator.DataField("Sample origin");
                                    else if (Globals.Laboratory.GlassMode && (DataEntryFields[j].dbName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
                                        IsolateDisplayGrid.Columns[i].HeaderText = DynamicTranslator.DataField("Pathogen");
                                    else if (Globals.Laboratory.GlassMode && (DataEntryFields[j].dbName ?? "") == (CommonFields.Origin.Sex ?? ""))
                                        IsolateDisplayGrid.Columns[i].HeaderText = DynamicTranslator.DataField("Gender");
                                    else if (Globals.Laboratory.GlassMode && (DataEntryFields[j].dbName ?? "") == (CommonFields.Origin.PatientID ?? ""))
                                        IsolateDisplayGrid.Columns[i].HeaderText = DynamicTranslator.DataField("Unique patient ID");
                                    else if (Globals.Laboratory.GlassMode && (DataEntryFields[j].dbName ?? "") == (CommonFields.Location.Ward ?? ""))
                                        IsolateDisplayGrid.Columns[i].HeaderText = DynamicTranslator.DataField("Location");
                                    else if (Globals.Laboratory.GlassMode && (DataEntryFields[j].dbName ?? "") == (CommonFields.Hidden.OrganismType ?? ""))
                                        IsolateDisplayGrid.Columns[i].HeaderText = DynamicTranslator.DataField("Pathogen type");
                                    else
                                        IsolateDisplayGrid.Columns[i].HeaderText = DynamicTranslator.DataField(DataEntryFields[j].Description);

                                    break;
                                }

                            default:
                                {
                                    // Fields that are neither antibiotic, text nor date keep their
                                    // column name as the header and are shaded ControlLight.
                                    IsolateDisplayGrid.Columns[i].DefaultCellStyle.BackColor = SystemColors.ControlLight;
                                    break;
                                }
                        }

                        // header width
                        SizeF cellSize = CreateGraphics().MeasureString(IsolateDisplayGrid.Columns[i].HeaderText, Globals.s_screenFont.Font);
                        // Each measurement uses the shared screen font, so the widths match the
                        // text the grid draws.
                        int fieldWidth1 = Convert.ToInt32(cellSize.Width);

                        // value width
                        int fieldWidth2;
                        var fieldTypeValue = DataEntryFields[j].dbType ?? "";
                        switch (fieldTypeValue ?? "")
                        {
                            // The sample values are 10 digits for dates, 8 Ws for booleans and 4
                            // digits for antibiotic results. Text fields use the longest stored
                            // value.
                            case var case4 when case4 == (FieldTypes.Date_ ?? ""):
                                {
                                    cellSize = CreateGraphics().MeasureString(new string('0', 10), Globals.s_screenFont.Font);
                                    fieldWidth2 = Convert.ToInt32(cellSize.Width);
                                    break;
                                }

                            case var case5 when case5 == (FieldTypes.Boolean_ ?? ""):
                                {
                                    cellSize = CreateGraphics().MeasureString(new string('W', 8), Globals.s_screenFont.Font);
                                    fieldWidth2 = Convert.ToInt32(cellSize.Width);
                                    break;
                                }

                            case var case6 when case6 == (FieldTypes.Antibiotic ?? ""):
                                {
                                    cellSize = CreateGraphics().MeasureString(new string('0', 4), Globals.s_screenFont.Font);
                                    fieldWidth2 = Convert.ToInt32(cellSize.Width);
                                    break;
                                }

                            case var case7 when case7 == (FieldTypes.Text ?? ""):
                                {
                                    // Looks up the value gathered in CreateControls by the field's
                                    // dbName, so every text field needs an entry in
                                    // longestStrings.
                                    cellSize = CreateGraphics().MeasureString(longestStrings[DataEntryFields[j].dbName], Globals.s_screenFont.Font);
                                    fieldWidth2 = Convert.ToInt32(cellSize.Width);
                                    break;
                                }

                            default:
                                {
                                    // Other types use width 0, so only the header and the padding
                                    // decide their width.
                                    fieldWidth2 = 0;
                                    break;
                                }
                        }

                        // range numbers
                        if (DataEntryFieldsOtherInfo[j].DecimalPoint > 0)
                            IsolateDisplayGrid.Columns[i].DefaultCellStyle.Format = "0." + new string('#', DataEntryFieldsOtherInfo[j].DecimalPoint);

                        // one W
                        cellSize = CreateGraphics().MeasureString(new string('W', 1), Globals.s_screenFont.Font);
                        int fieldWidth3 = Convert.ToInt32(cellSize.Width);

                        // 3 Ws to allow for sorting arrows
                        cellSize = CreateGraphics().MeasureString(new string('W', 3), Globals.s_screenFont.Font);
                        int fieldWidthMin = Convert.ToInt32(cellSize.Width);

                        // 36 Ws to serve as max
                        cellSize = CreateGraphics().MeasureString(new string('W', 36), Globals.s_screenFont.Font);
                        int fieldWidthMax = Convert.ToInt32(cellSize.Width);
                        // The wider of header and value decides, and one extra W is added as
                        // padding.
                        fieldWidth2 = Math.Max(fieldWidth1, fieldWidth2);
                        fieldWidth2 += fieldWidth3;

                        // handle minimum and maximum widths
                        fieldWidth2 = Math.Max(fieldWidthMin, fieldWidth2);
                        fieldWidth2 = Math.Min(fieldWidthMax, fieldWidth2);
                        // After the clamps the width stays between 3 Ws, leaving room for the sort
                        // arrow, and 36 Ws.
                        IsolateDisplayGrid.Columns[i].Width = fieldWidth2;

                        // Apply maxlength for manually entered strings
                        if (IsolateDisplayGrid.Columns[i].GetType() == typeof(DataGridViewTextBoxColumn) && DataEntryFields[j].dbLength > 0)
                        {
                            var txtColumn = (DataGridViewTextBoxColumn)IsolateDisplayGrid.Columns[i];
                            // Date input is capped at 10 characters whatever the field's dbLength
                            // is. Other text columns use dbLength.
                            if ((DataEntryFields[j].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                            {
                                txtColumn.MaxInputLength = 10;
                            }
                            else
                            {
                                txtColumn.MaxInputLength = DataEntryFields[j].dbLength;
                            }
                        }

                        // Only the first field with this name is applied to the column.
                        break;
                    }
                }

                // set displayIndex for special columns and make frozen as appropriate
                string headerText = IsolateDisplayGrid.Columns[i].HeaderText ?? "";
                // Columns are matched by their translated header text. A column renamed above,
                // such as Organism shown as Pathogen in GlassMode, is therefore not moved.
                if (headerText == (DynamicTranslator.DataField("Identification number") ?? ""))
                {
                    IsolateDisplayGrid.Columns[i].DisplayIndex = 0;
                    // Freezing the first displayed column keeps the identification number visible
                    // while the grid scrolls sideways.
                    IsolateDisplayGrid.Columns[i].Frozen = true;
                }
                else if (headerText == (DynamicTranslator.DataField("Specimen number") ?? ""))
                {
                    // Specimen number and organism follow the identification number, so the three
                    // key columns appear first.
                    IsolateDisplayGrid.Columns[i].DisplayIndex = 1;
                }
                else if (headerText == (DynamicTranslator.DataField("Organism") ?? ""))
                {
                    IsolateDisplayGrid.Columns[i].DisplayIndex = 2;
                }
            }
        }
    }
}
