/*
 * Sets up the data entry screen and fits the laboratory's expert rules to the open isolate data
 * file. AdjustExpertRulesForDataFile keeps only the rules whose field and drug criteria can be met
 * by the file, and renumbers their references from lab-wide table positions to positions in the
 * file's own field and drug arrays. CreateControls builds the section group boxes, picks the
 * default test method, fills the origin type list and loads every isolate row from an Access,
 * SQLite or dBASE file into IsolateDataTable. While loading, it also gathers a sample string per
 * column, which SetupGridDisplay then uses to title, size and order the grid columns.
 * SetTabIndicies numbers the tab order from the section list that CreateControls builds, so it
 * relies on that list existing.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.OleDb;
using System.Data.SQLite;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;

using CALNEVIO.Properties;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;


namespace CALNEVIO
{
	internal partial class DataEntryForm : FormTemplate
	{
		/// <summary>
		/// All four arrays are 1-based, with slot 0 unused. Field criteria are matched on dbName
		/// and drug references on DrugCodeComplete, both looked up through the lab-wide tables
		/// Globals.s_labDataFields and Globals.s_labDrugs. The result goes to
		/// theExpertRulesAdjusted, which is replaced on each call.
		/// </summary>
		private void AdjustExpertRulesForDataFile(ref ExpertRule[] theExpertRules, ref ExpertRule[] theExpertRulesAdjusted, ref DataField[] theDataFileFields, ref Drug[] theDataFileDrugs)
		{
			int NewRuleNumber = 0;
			// Sized for the case where every rule survives; the final resize trims it to the
			// number actually kept.
			theExpertRulesAdjusted = new ExpertRule[Information.UBound(theExpertRules, 1) + 1];
			for (int i = 1; i <= Information.UBound(theExpertRules, 1); i++)
			{
				bool AddInterpretationRule = true;
				bool CriteriaFoundInFile = false;
				ExpertRule Rule = theExpertRules[i];
				// An OR rule stops at its first criterion whose field is in the file, and an AND
				// rule stops at its first criterion whose field is missing. CriteriaFoundInFile is
				// left holding the outcome of the last criterion checked.
				for (int j = 1; j <= Information.UBound(Rule.Criteria, 1); j++)
				{
					CriteriaFoundInFile = false;
					for (int k = 1; k <= Information.UBound(theDataFileFields, 1); k++)
					{
						if ((Globals.s_labDataFields[Rule.Criteria[j].VariableFieldNumber].dbName ?? "") == (theDataFileFields[k].dbName ?? ""))
						{
							CriteriaFoundInFile = true;
							if (Rule.UseOrOperator)
							{
								break;
							}
						}
					}
					if (!Rule.UseOrOperator && !CriteriaFoundInFile)
					{
						break;
					}
					if (Rule.UseOrOperator && CriteriaFoundInFile)
					{
						break;
					}
				}
				// An OR rule with one field found is kept outright, and an AND rule with a missing
				// field is dropped. Every other case, including rules with no field criteria, goes
				// on to the drug criteria sets.
				if (Rule.UseOrOperator & CriteriaFoundInFile)
				{
					AddInterpretationRule = true;
				} else if (!Rule.UseOrOperator && Information.UBound(Rule.Criteria, 1) > 0 && !CriteriaFoundInFile)
				{
					AddInterpretationRule = false;
				}
				else
				{
					// The sets are scanned in order. The first set that has no drug criteria, or
					// whose drug test passes, keeps the rule.
					bool foundDrug = false;
					for (int DrugCriteriaSet = 1; DrugCriteriaSet <= Information.UBound(Rule.DrugCriteriaSets, 1); DrugCriteriaSet++)
					{
						for (int DrugCriterion = 1; DrugCriterion <= Information.UBound(Rule.DrugCriteriaSets[DrugCriteriaSet].DrugCriteria, 1); DrugCriterion++)
						{
							foundDrug = false;
							for (int d = 1; d <= Information.UBound(theDataFileDrugs, 1); d++)
							{
								// A negative AntibioticNumber stands for any drug. Because the
								// test sits inside the loop over file drugs, it only passes when
								// the file has at least one drug.
								bool anyDrug = Rule.DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[DrugCriterion].AntibioticNumber < 0;
								if (anyDrug)
								{
									foundDrug = true;
									break;
								}
								if ((Globals.s_labDrugs[Rule.DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[DrugCriterion].AntibioticNumber].DrugCodeComplete ?? "") == (theDataFileDrugs[d].DrugCodeComplete ?? ""))
								{
									foundDrug = true;
									if (!Rule.UseOrOperator)
									{
										break;
									}
								}
							}
							// An OR set stops at its first drug found in the file, an AND set at
							// its first drug missing from it.
							if (Rule.UseOrOperator ? foundDrug : !foundDrug)
							{
								break;
							}
						}
						// For an AND rule whose field check failed (which can only happen here
						// when it has no field criteria), the rule is dropped at the first set
						// that neither is empty nor matches a drug.
						if (Information.UBound(Rule.DrugCriteriaSets[DrugCriteriaSet].DrugCriteria, 1) == 0 | foundDrug)
						{
							AddInterpretationRule = true;
							break;
						}
						if (!Rule.UseOrOperator && !CriteriaFoundInFile)
						{
							AddInterpretationRule = false;
							break;
						}
					}
				}
				if (AddInterpretationRule)
				{
					// Kept rules are packed from slot 1 and renumbered. For example, if rules 1, 2
					// and 3 come in and rule 2 is dropped, rule 3 is stored in slot 2 with
					// RuleNumber 2.
					NewRuleNumber++;
					theExpertRulesAdjusted[NewRuleNumber] = theExpertRules[i];
					theExpertRulesAdjusted[NewRuleNumber].RuleNumber = NewRuleNumber;
					ExpertRule oldRule = theExpertRules[i];
					theExpertRulesAdjusted[NewRuleNumber].UseOrOperator = oldRule.UseOrOperator;
					// Criteria keep their original positions. A criterion whose field is not in
					// the file leaves its slot at the default value.
					theExpertRulesAdjusted[NewRuleNumber].Criteria = new Criteria[Information.UBound(oldRule.Criteria, 1) + 1];
					for (int j = 1; j <= Information.UBound(oldRule.Criteria, 1); j++)
					{
						for (int k = 1; k <= Information.UBound(theDataFileFields, 1); k++)
						{
							if ((Globals.s_labDataFields[oldRule.Criteria[j].VariableFieldNumber].dbName ?? "") == (theDataFileFields[k].dbName ?? ""))
							{
								theExpertRulesAdjusted[NewRuleNumber].Criteria[j] = oldRule.Criteria[j];
								// From here on, VariableFieldNumber indexes theDataFileFields
								// instead of the lab-wide field table.
								theExpertRulesAdjusted[NewRuleNumber].Criteria[j].VariableFieldNumber = k;
								theExpertRulesAdjusted[NewRuleNumber].Criteria[j].CriteriaFoundInFile = true;
								break;
							}
						}
					}
					// Drug criteria, unlike field criteria, are compacted. newDrugCriterion counts
					// only the criteria that are kept, and the array is trimmed to that count
					// after the inner loop.
					theExpertRulesAdjusted[NewRuleNumber].DrugCriteriaSets = new CriteriaSet[Information.UBound(oldRule.DrugCriteriaSets, 1) + 1];
					for (int DrugCriteriaSet = 1; DrugCriteriaSet <= Information.UBound(oldRule.DrugCriteriaSets, 1); DrugCriteriaSet++)
					{
						theExpertRulesAdjusted[NewRuleNumber].DrugCriteriaSets[DrugCriteriaSet].DrugCriteria = new Criteria[Information.UBound(oldRule.DrugCriteriaSets[DrugCriteriaSet].DrugCriteria, 1) + 1];
						int newDrugCriterion = 0;
						for (int DrugCriterion = 1; DrugCriterion <= Information.UBound(oldRule.DrugCriteriaSets[DrugCriteriaSet].DrugCriteria, 1); DrugCriterion++)
						{
							for (int d = 1; d <= Information.UBound(theDataFileDrugs, 1); d++)
							{
								// Non-positive antibiotic numbers are copied unchanged on the
								// first pass, so they survive only when the file has at least one
								// drug.
								if (oldRule.DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[DrugCriterion].AntibioticNumber <= 0)
								{
									newDrugCriterion++;
									theExpertRulesAdjusted[NewRuleNumber].DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[newDrugCriterion] = oldRule.DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[DrugCriterion];
									theExpertRulesAdjusted[NewRuleNumber].DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[newDrugCriterion].AntibioticNumber = oldRule.DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[DrugCriterion].AntibioticNumber;
									theExpertRulesAdjusted[NewRuleNumber].DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[newDrugCriterion].CriteriaFoundInFile = true;
									break;
								}
								if ((Globals.s_labDrugs[oldRule.DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[DrugCriterion].AntibioticNumber].DrugCodeComplete ?? "") == (theDataFileDrugs[d].DrugCodeComplete ?? ""))
								{
									newDrugCriterion++;
									theExpertRulesAdjusted[NewRuleNumber].DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[newDrugCriterion] = oldRule.DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[DrugCriterion];
									// A matched drug is re-pointed at its position d in
									// theDataFileDrugs.
									theExpertRulesAdjusted[NewRuleNumber].DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[newDrugCriterion].AntibioticNumber = d;
									theExpertRulesAdjusted[NewRuleNumber].DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[newDrugCriterion].CriteriaFoundInFile = true;
									break;
								}
							}
							// Each kept criterion's AntibioticNumbers list is rebuilt the same
							// way. Non-positive entries are kept as they are, matched entries are
							// replaced by their file position, and entries not in the file are
							// dropped.
							int newRuleDrugNumber = 0;
							for (int j = 1; j <= Information.UBound(oldRule.DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[DrugCriterion].AntibioticNumbers, 1); j++)
							{
								for (int d = 1; d <= Information.UBound(theDataFileDrugs, 1); d++)
								{
									if (oldRule.DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[DrugCriterion].AntibioticNumbers[j] <= 0)
									{
										newRuleDrugNumber++;
										theExpertRulesAdjusted[NewRuleNumber].DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[newDrugCriterion].AntibioticNumbers[newRuleDrugNumber] = oldRule.DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[DrugCriterion].AntibioticNumbers[j];
										break;
									}
									if ((Globals.s_labDrugs[oldRule.DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[DrugCriterion].AntibioticNumbers[j]].DrugCodeComplete ?? "") == (theDataFileDrugs[d].DrugCodeComplete ?? ""))
									{
										newRuleDrugNumber++;
										Array.Resize(ref theExpertRulesAdjusted[NewRuleNumber].DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[newDrugCriterion].AntibioticNumbers, newRuleDrugNumber + 1);
										theExpertRulesAdjusted[NewRuleNumber].DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[newDrugCriterion].AntibioticNumbers[newRuleDrugNumber] = d;
										break;
									}
								}
							}
							// Trims the list to the entries kept, so a criterion with none left
							// ends up with only slot 0.
							Array.Resize(ref theExpertRulesAdjusted[NewRuleNumber].DrugCriteriaSets[DrugCriteriaSet].DrugCriteria[newDrugCriterion].AntibioticNumbers, newRuleDrugNumber + 1);
						}
						// For example, three drug criteria with one drug absent from the file
						// leave an array of length 3, holding the two kept criteria in slots 1 and
						// 2.
						Array.Resize(ref theExpertRulesAdjusted[NewRuleNumber].DrugCriteriaSets[DrugCriteriaSet].DrugCriteria, newDrugCriterion + 1);
					}
					// Drugs whose interpretation the rule changes are remapped to file positions.
					// Positive entries not found in the file are dropped.
					int newInterpretationAntibioticCount = 0;
					theExpertRulesAdjusted[NewRuleNumber].AbxChangeInterpretation = new int[Information.UBound(oldRule.AbxChangeInterpretation, 1) + 1];
					for (int changeInterpretation = 1; changeInterpretation <= Information.UBound(oldRule.AbxChangeInterpretation, 1); changeInterpretation++)
					{
						for (int k = 1; k <= Information.UBound(theDataFileDrugs, 1); k++)
						{
							// Positive entries are searched across the file drugs. Non-positive
							// entries skip the comparison and are stored on the first pass of the
							// loop, which again needs at least one file drug.
							if (oldRule.AbxChangeInterpretation[changeInterpretation] > 0)
							{
								if (!((Globals.s_labDrugs[oldRule.AbxChangeInterpretation[changeInterpretation]].DrugCodeComplete ?? "") == (theDataFileDrugs[k].DrugCodeComplete ?? "")))
								{
									continue;
								}

								newInterpretationAntibioticCount++;
								theExpertRulesAdjusted[NewRuleNumber].AbxChangeInterpretation[newInterpretationAntibioticCount] = k;
								break;
							}

							newInterpretationAntibioticCount++;
							theExpertRulesAdjusted[NewRuleNumber].AbxChangeInterpretation[newInterpretationAntibioticCount] = oldRule.AbxChangeInterpretation[changeInterpretation];
							break;
						}
					}
					Array.Resize(ref theExpertRulesAdjusted[NewRuleNumber].AbxChangeInterpretation, newInterpretationAntibioticCount + 1);
					// Selective reporting entries of -1 and -2 are kept even when the file has no
					// drugs; every other entry is looked up by drug code.
					int newAbxSelectiveReportingCount = 0;
					theExpertRulesAdjusted[NewRuleNumber].AbxSelectiveReporting = new int[Information.UBound(oldRule.AbxSelectiveReporting, 1) + 1];
					for (int SelectiveReporting = 1; SelectiveReporting <= Information.UBound(oldRule.AbxSelectiveReporting, 1); SelectiveReporting++)
					{
						int selectiveReportingDrug = oldRule.AbxSelectiveReporting[SelectiveReporting];
						if (selectiveReportingDrug == -2 || selectiveReportingDrug == -1)
						{
							newAbxSelectiveReportingCount++;
							theExpertRulesAdjusted[NewRuleNumber].AbxSelectiveReporting[newAbxSelectiveReportingCount] = oldRule.AbxSelectiveReporting[SelectiveReporting];
						}
						else
						{
							for (int d = 1; d <= Information.UBound(theDataFileDrugs, 1); d++)
							{
								if ((Globals.s_labDrugs[oldRule.AbxSelectiveReporting[SelectiveReporting]].DrugCodeComplete ?? "") == (theDataFileDrugs[d].DrugCodeComplete ?? ""))
								{
									newAbxSelectiveReportingCount++;
									theExpertRulesAdjusted[NewRuleNumber].AbxSelectiveReporting[newAbxSelectiveReportingCount] = d;
									break;
								}
							}
						}
					}
					// For example, the entries 5, -1, 9, where lab drug 5 is file drug 3 and drug
					// 9 is not in the file, become 3, -1 in an array of length 3.
					Array.Resize(ref theExpertRulesAdjusted[NewRuleNumber].AbxSelectiveReporting, newAbxSelectiveReportingCount + 1);
				}
			}
			// Shrinks the rule array so that its upper bound equals the number of rules kept.
			Array.Resize(ref theExpertRulesAdjusted, NewRuleNumber + 1);
		}

		/// <summary>
		/// Builds the form's sections and loads the isolate table. Its order matters: the table
		/// must be filled and the sample strings collected before SetupGridDisplay runs, and
		/// _dataEntrySections must exist before SetTabIndicies is called.
		/// </summary>
		private void CreateControls()
		{
			KeyPreview = true;
            // FilePath is concatenated directly with FileName, so the title shows a full path only
            // when FilePath ends with a separator.
            Text = TorroTec_Resources.Resources.DataEntry + ":  " + Globals.s_dataEntryFileInfo.FilePath + Globals.s_dataEntryFileInfo.FileName;

            // Index 0 is the designer's origin group box. Sections 1 to 9 are created here, each
            // taking its width and left edge from the one before, so all ten line up in
            // DataEntryPanel.
            _dataEntrySections = new List<GroupBox>(1) { DataEntryGroupBox_0 };
            for (int i = 1; i <= 9; i++)
            {
                _dataEntrySections.Add(new GroupBox());
                _dataEntrySections[i].Width = _dataEntrySections[i - 1].Width;
                _dataEntrySections[i].Left = _dataEntrySections[i - 1].Left;
                _dataEntrySections[i].Parent = DataEntryPanel;
            }
            _dataEntrySections[1].Text = TorroTec_Resources.Resources.Disease;
            _dataEntrySections[2].Text = TorroTec_Resources.Resources.Treatment;
            _dataEntrySections[3].Text = TorroTec_Resources.Resources.RiskFactors;
            _dataEntrySections[4].Text = TorroTec_Resources.Resources.Location;
            _dataEntrySections[5].Text = TorroTec_Resources.Resources.Farm;
            _dataEntrySections[6].Text = TorroTec_Resources.Resources.Specimen;
            _dataEntrySections[7].Text = TorroTec_Resources.Resources.Microscopy;
            _dataEntrySections[8].Text = TorroTec_Resources.Resources.Microbiology;
            // Marks section 8, Microbiology, as the results section.
            ResultsFrame = 8;
            _dataEntrySections[9].Text = TorroTec_Resources.Resources.Other;

            // Tags are fixed English keys, unlike the translated Text captions, so code matching
            // on Tag works the same in every language.
            _dataEntrySections[0].Tag = "Origin";
            _dataEntrySections[1].Tag = "Disease";
            _dataEntrySections[2].Tag = "Treatment";
            _dataEntrySections[3].Tag = "Risk factors";
            _dataEntrySections[4].Tag = "Location";
            _dataEntrySections[5].Tag = "Farm";
            _dataEntrySections[6].Tag = "Specimen";
            _dataEntrySections[7].Tag = "Microscopy";
            _dataEntrySections[8].Tag = "Microbiology";
            _dataEntrySections[9].Tag = "Other";

            var selectiveAntibioticReportingGroupBoxContainer = SelectiveAntibioticReportingGroupBox;
            selectiveAntibioticReportingGroupBoxContainer.Parent = SearchPanel.Parent;
            // With BoundsSpecified.Location, only the position changes; the zero width and height
            // are ignored. The box is placed over SearchPanel in the same parent.
            selectiveAntibioticReportingGroupBoxContainer.SetBounds(SearchPanel.Left, SearchPanel.Top, 0, 0, BoundsSpecified.Location);

            SetupTextBoxes();

            // Infection origin handlers are bound in glass mode, or when the infection origin
            // field is present in the current layout.
            if (Globals.Laboratory.GlassMode || TextBoxFieldNumber.SOLVORA_InfectionOrigin > 0)
            {
                BindInfectionOriginEvents();
            }

            // The record must be cleared and the analysis parameters reset before any data is
            // loaded into the grid.
            InitializeRecord(DataEntryInitMode.ClearAll);
            modAnalysisRoutines.InitializeAnalysisParameters(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);

            _buttonPanels = new List<Panel> { DataEntryCommandsPanel_0, DataEntryCommandsPanel_1 };
            _buttonPanels[1].Top = 0;
            _buttonPanels[1].Left = 8;

            DataEntryPanel.Top = 3;
            DataEntryPanel.Height = ClientRectangle.Height - 30;

            // testing[m] records whether any data entry drug uses test method m. Methods 0 to 2
            // are checked, and DataEntryDrugs is 1-based.
            var testing = new bool[3];
            for (int i = 0; i <= 2; i++)
            {
                testing[i] = false;
                for (int j = 1; j <= Information.UBound(DataEntryDrugs, 1); j++)
                {
                    if ((int)DataEntryDrugs[j].TestMethod == i)
                    {
                        testing[i] = true;
                        break;
                    }
                }
            }

            // The laboratory's default test method is used as an index into testing, so it must
            // lie between 0 and 2. It is chosen only if some drug actually uses it.
            if (testing[Globals.Laboratory.DefaultTestMethod])
            {
                DefaultTestMethod = Globals.Laboratory.DefaultTestMethod;
            }
            else
            {
                // Otherwise the lowest method in use is chosen. If no drug uses any method,
                // DefaultTestMethod keeps its previous value.
                for (int i = 0; i <= 2; i++)
                {
                    if (testing[i])
                    {
                        DefaultTestMethod = i;
                        break;
                    }
                }
            }

            // Origin types are added in the fixed order human, animal, food, environment, and only
            // those the laboratory handles are included, so an item's index depends on the lab's
            // settings.
            var originType = OriginTypeComboBox;
            
            if (Globals.Laboratory.HumanLab)
            {
                originType.Items.Add(TorroTec_Resources.Resources.Human);
            }
            if (Globals.Laboratory.AnimalLab)
            {
                originType.Items.Add(TorroTec_Resources.Resources.Animal);
            }
            if (Globals.Laboratory.FoodLab)
            {
                originType.Items.Add(TorroTec_Resources.Resources.Food);
            }
            if (Globals.Laboratory.EnvironmentalLab)
            {
                originType.Items.Add(TorroTec_Resources.Resources.Environment);
            }

            // The last origin chosen is restored through SetOriginType; otherwise the first
            // available origin type is selected.
            if (!string.IsNullOrEmpty(Settings.Default.LastDataEntryOriginSelection))
            {
                DataEntryOrigin = Settings.Default.LastDataEntryOriginSelection;
                SetOriginType();
            }
            else
            {
                originType.SelectedIndex = 0;
            }

            if (Globals.Laboratory.GlassMode)
            {
                OriginPanel.Visible = false;
            }

            // The flag is cleared after the origin selection, so that the setup steps above do not
            // count as a user edit.
            DataIsModified = false;
            DataEntryFormView();

            // Slot 0 of DataEntryFields is skipped because the array is 1-based. The query is lazy
            // and is re-run each time it is enumerated below.
            var headers = DataEntryFields.Skip(1).Where(df => df.dbType == FieldTypes.Text || df.dbType == FieldTypes.Antibiotic || df.dbType == FieldTypes.Date_ || df.dbType == FieldTypes.Boolean_);
            // Maps each text, antibiotic, date or boolean field's dbName to a sample string used
            // to size its grid column. Add throws if two of those fields share a dbName.
            var longestStrings = new Dictionary<string, string>();

            if (String_Ext.IsAccess(Globals.s_dataEntryFileInfo.FileName))
            {
                using (var connection = new OleDbConnection(DatabaseHelper.GetConnectionString(Globals.s_dataEntryFileInfo.FullPath, false)))
                {
                    connection.Open();

                    // With AcceptChangesDuringFill, loaded rows are marked Unchanged, so only
                    // later edits count as changes in the table.
                    using (var oleDbIsolateAdapter = new OleDbDataAdapter($"SELECT * FROM [{DatabaseHelper.IsolatesTableName}]", connection)
                    {
                        AcceptChangesDuringFill = true
                    })
                    {
                        oleDbIsolateAdapter.Fill(IsolateDataTable);
                    }

                    using (var command = new OleDbCommand
                    {
                        Connection = connection
                    })
                    {
                        foreach (var header in headers)
                        {
                            // One query per field finds its longest value by LEN. A null or empty
                            // table gives an empty string through NullSafeString.
                            command.CommandText = $"SELECT TOP 1 [{header.dbName}] FROM [{DatabaseHelper.IsolatesTableName}] ORDER BY LEN([{header.dbName}]) DESC";
                            longestStrings.Add(header.dbName, DatabaseHelper.NullSafeString(command.ExecuteScalar()));
                        }
                    }
                }
            }
            else if (String_Ext.IsSQLite(Globals.s_dataEntryFileInfo.FileName))
            {
                using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.s_dataEntryFileInfo.FullPath, false)))
                {
                    connection.Open();

                    using (var dataAdapter = new SQLiteDataAdapter($"SELECT * FROM [{DatabaseHelper.IsolatesTableName}]", connection)
                    {
                        AcceptChangesDuringFill = true,
                    })
                    {
                        dataAdapter.Fill(IsolateDataTable);
                    }

                    // Builds a single SELECT in which each column is aliased to a field name and
                    // holds that name as a string literal. Those strings become the samples for
                    // SQLite files.
                    using (var command = new SQLiteCommand($"SELECT {string.Join(", ", headers.Select(h => $"'{h.dbName}' AS [{h.dbName}]"))}", connection))
                    {
                        using (var reader = command.ExecuteReader())
                        {
                            if (reader.Read())
                            {
                                foreach (var header in headers)
                                {
                                    longestStrings.Add(header.dbName, DatabaseHelper.NullSafeString(reader[header.dbName]));
                                }
                            }
                        }
                    }
                }
            }
            else if (ModuleOWC.CheckFileStatusReadOnly(Globals.s_dataEntryFileInfo.FullPath) == dBASE_Library.dBASE_FileStatus.NoError)
            {
                // dBASE files are read with the Windows OEM encoding chosen for the laboratory's
                // country code.
                using (var IsolatesDatabaseReader = new dBASE_Library.Reader(Globals.s_dataEntryFileInfo.FullPath, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                {
                    IsolateDataTable = IsolatesDatabaseReader.GetDataTable(true);
                }
                // Marks the loaded rows Unchanged, matching what AcceptChangesDuringFill does for
                // the database paths.
                IsolateDataTable.AcceptChanges();

                foreach (var header in headers)
                {
                    // Takes the longest distinct value, with nulls counted as empty strings. A
                    // column with no values yields null.
                    var colMax = dBASE_Library.GetColumnDistinctValues(Globals.s_dataEntryFileInfo.FullPath, header.dbName).Select(v => v ?? "").OrderByDescending(v => v.Length).FirstOrDefault();
                    longestStrings.Add(header.dbName, colMax);
                }
            }
            else
            {
                // A file that is neither Access nor SQLite and that fails the dBASE status check
                // cannot be opened here.
                throw new NotSupportedException();
            }

            // Keying the table on the row index column lets rows be located by that value through
            // the table's key lookup.
            IsolateDataTable.PrimaryKey = new DataColumn[] { IsolateDataTable.Columns[DatabaseHelper.RowIndexColumnName] };

            GridColumnsFieldNumber = new int[Information.UBound(DataEntryFields, 1) + 1];
            // GridColumnsFieldNumber is allocated again inside SetupGridDisplay.
            SetupGridDisplay(longestStrings);
            IsolateDisplayGrid.Visible = false;

            // The code list and code grid share one position, 2 pixels below the search panel.
            CodeValueListBox.Top = SearchPanel.Bottom + 2;
            CodeDataGridView.Top = CodeValueListBox.Top;
            _standardTextBoxes[0].Focus();
        }

        /// <summary>
        /// Binds IsolateDataTable to the grid, then maps each column to its data entry field and
        /// sets its header, shading, width, input limit and display order. Text fields must have an
        /// entry in longestStrings, or the lookup throws.
        /// </summary>
        private void SetupGridDisplay(Dictionary<string, string> longestStrings)
		{
            // The loop below reads grid column i at the same position as table column i, so it
            // relies on the grid's columns matching the table's columns one to one.
            IsolateDisplayGrid.DataSource = IsolateDataTable;

			GridColumnsFieldNumber = new int[Information.UBound(DataEntryFields, 1) + 1];
            // The row index column serves only as the table's key and is hidden from view.
            IsolateDisplayGrid.Columns[DatabaseHelper.RowIndexColumnName].Visible = false;

            for (int i = 0; i <= IsolateDataTable.Columns.Count - 1; i++)
			{
                IsolateDisplayGrid.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft;
				// The first field whose dbName equals the column name is taken, and the inner loop
				// breaks there.
				for (int j = 1; j <= Information.UBound(DataEntryFields, 1); j++)
				{
					if ((IsolateDataTable.Columns[i].ColumnName ?? "") == (DataEntryFields[j].dbName ?? ""))
					{
						// Maps grid column i to field j. Columns with no matching field keep 0 and
						// their generated header.
						GridColumnsFieldNumber[i] = j;
						string dbType = DataEntryFields[j].dbType ?? "";
						if (dbType == (FieldTypes.Antibiotic ?? ""))
						{
							string drugClass = "";
							string drugSet = "";
							string heading = "";
							// Antibiotic columns get a display code built from the stored drug
							// code. The class, set and heading outputs are not used.
							IsolateDisplayGrid.Columns[i].HeaderText = modConfigurationRoutines.GetDrugCodeCompleteDisplayFromCalnevioCodeComplete(ref DataEntryFields[j].dbName, ref drugClass, ref drugSet, ref heading);
						}
						else if (dbType == (FieldTypes.Text ?? "") || dbType == (FieldTypes.Antibiotic ?? "") || dbType == (FieldTypes.Date_ ?? ""))
						{
							// In glass mode, some fields are titled with alternative names.
							// Headers are translated through DynamicTranslator in both modes.
							if (Globals.Laboratory.GlassMode)
							{
								if ((DataEntryFields[j].dbName ?? "") == (CommonFields.Hidden.Origin ?? ""))
								{
									IsolateDisplayGrid.Columns[i].HeaderText = DynamicTranslator.DataField("Sample origin");
								} 
								else if ((DataEntryFields[j].dbName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
								{
									IsolateDisplayGrid.Columns[i].HeaderText = DynamicTranslator.DataField("Pathogen");
								} 
								else if ((DataEntryFields[j].dbName ?? "") == (CommonFields.Origin.Sex ?? ""))
								{
									IsolateDisplayGrid.Columns[i].HeaderText = DynamicTranslator.DataField("Gender");
								} 
								else if ((DataEntryFields[j].dbName ?? "") == (CommonFields.Origin.PatientID ?? ""))
								{
									IsolateDisplayGrid.Columns[i].HeaderText = DynamicTranslator.DataField("Unique patient ID");
								} 
								else if ((DataEntryFields[j].dbName ?? "") == (CommonFields.Location.Ward ?? ""))
								{
									IsolateDisplayGrid.Columns[i].HeaderText = DynamicTranslator.DataField("Location");
								} 
								else if ((DataEntryFields[j].dbName ?? "") == (CommonFields.Hidden.OrganismType ?? ""))
								{
									IsolateDisplayGrid.Columns[i].HeaderText = DynamicTranslator.DataField("Pathogen type");
								}
								else
								{
									IsolateDisplayGrid.Columns[i].HeaderText = DynamicTranslator.DataField(DataEntryFields[j].Description);
								}
							}
							else
							{
                                IsolateDisplayGrid.Columns[i].HeaderText = DynamicTranslator.DataField(DataEntryFields[j].Description);
							}
						}
						else
						{
                            // Field types other than text, antibiotic and date keep their
                            // generated header and get a light gray background.
                            IsolateDisplayGrid.Columns[i].DefaultCellStyle.BackColor = SystemColors.ControlLight;
						}

						//* Set column width *//
						var size = CreateGraphics().MeasureString(IsolateDisplayGrid.Columns[i].HeaderText, Globals.s_screenFont.Font);
						int headerWidth = Convert.ToInt32(size.Width);

						// baseWidth estimates the content width: ten digits for a date, eight W's
						// for a boolean, four digits for an antibiotic result, the sample string
						// for text, and 0 for any other type.
						int baseWidth;
						string fieldType = DataEntryFields[j].dbType ?? "";
						if (fieldType == (FieldTypes.Date_ ?? ""))
						{
							size = CreateGraphics().MeasureString(new string('0', 10), Globals.s_screenFont.Font);
							baseWidth = Convert.ToInt32(size.Width);
						}
						else if (fieldType == (FieldTypes.Boolean_ ?? ""))
						{
							size = CreateGraphics().MeasureString(new string('W', 8), Globals.s_screenFont.Font);
							baseWidth = Convert.ToInt32(size.Width);
						}
						else if (fieldType == (FieldTypes.Antibiotic ?? ""))
						{
							size = CreateGraphics().MeasureString(new string('0', 4), Globals.s_screenFont.Font);
							baseWidth = Convert.ToInt32(size.Width);
						}
						else if (fieldType == (FieldTypes.Text ?? ""))
						{
							size = CreateGraphics().MeasureString(longestStrings[DataEntryFields[j].dbName], Globals.s_screenFont.Font);
							baseWidth = Convert.ToInt32(size.Width);
						}
						else
						{
							baseWidth = 0;
						}

						// For DecimalPoint 2 the format is "0.##", which shows up to two decimals
						// and drops trailing zeros.
						if (DataEntryFieldsOtherInfo[j].DecimalPoint > 0)
						{
                            IsolateDisplayGrid.Columns[i].DefaultCellStyle.Format = "0." + new string('#', DataEntryFieldsOtherInfo[j].DecimalPoint);
						}

						size = CreateGraphics().MeasureString(new string('W', 1), Globals.s_screenFont.Font);
						int columnPadding = Convert.ToInt32(size.Width);
						size = CreateGraphics().MeasureString(new string('W', 3), Globals.s_screenFont.Font);
						int columnMinimum = Convert.ToInt32(size.Width);
						size = CreateGraphics().MeasureString(new string('W', 36), Globals.s_screenFont.Font);
						int columnMaximum = Convert.ToInt32(size.Width);

						// The width is the larger of header and content, plus one W of padding,
						// kept between 3 W's and 36 W's. For example, with a 60 px header, a 40 px
						// sample and W at 12 px, the result is 60 + 12 = 72 px, inside the range
						// 36 to 432.
						baseWidth = Math.Max(headerWidth, baseWidth);
						baseWidth += columnPadding;
						baseWidth = Math.Max(columnMinimum, baseWidth);
						baseWidth = Math.Min(columnMaximum, baseWidth);

                        IsolateDisplayGrid.Columns[i].Width = baseWidth;

						// Input length is capped only for text box columns that have a declared
						// length. Dates are capped at 10 characters whatever their declared
						// length.
						if (IsolateDisplayGrid.Columns[i].GetType() == typeof(DataGridViewTextBoxColumn) && DataEntryFields[j].dbLength > 0)
						{
							var dataGridViewColumn = (DataGridViewTextBoxColumn)IsolateDisplayGrid.Columns[i];
							if ((DataEntryFields[j].dbType ?? "") == (FieldTypes.Date_ ?? ""))
							{
								dataGridViewColumn.MaxInputLength = 10;
							}
							else
							{
								dataGridViewColumn.MaxInputLength = DataEntryFields[j].dbLength;
							}
						}

						break;
					}
				}

				// Columns are reordered by their translated header text: identification number
				// first and frozen, specimen number second, organism third. A column renamed above
				// no longer matches its original label.
				string headerText = IsolateDisplayGrid.Columns[i].HeaderText ?? "";
				if (headerText == (DynamicTranslator.DataField("Identification number") ?? ""))
				{
                    IsolateDisplayGrid.Columns[i].DisplayIndex = 0;
                    IsolateDisplayGrid.Columns[i].Frozen = true;
                }
				else if (headerText == (DynamicTranslator.DataField("Specimen number") ?? ""))
				{
                    IsolateDisplayGrid.Columns[i].DisplayIndex = 1;
                }
				else if (headerText == (DynamicTranslator.DataField("Organism") ?? ""))
				{
                    IsolateDisplayGrid.Columns[i].DisplayIndex = 2;
                }
            }
		}

		/// <summary>
		/// Puts the origin type combo box first, then the sections in list order. Inside each
		/// section, controls are numbered in the order of its Controls collection, starting from 0.
		/// </summary>
		private void SetTabIndicies()
		{
            OriginTypeComboBox.TabIndex = 0;
            for (int i = 0; i <= _dataEntrySections.Count - 1; i++)
			{
                _dataEntrySections[i].TabIndex = i + 1;
				for (int j = 0; j <= _dataEntrySections[i].Controls.Count - 1; j++)
				{
                    _dataEntrySections[i].Controls[j].TabIndex = j;
                }
			}
		}
	}
}
