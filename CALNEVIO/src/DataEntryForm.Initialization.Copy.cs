/*
 * Builds the form's working list of antibiotics from the data file's antibiotic fields, fills the
 * code list shown for the focused text box, and resets the form between records.
 * SetupAntibioticFields first takes each configured lab drug whose complete code matches a field.
 * It then builds entries for the remaining antibiotic fields, trims every per-drug array to the
 * final count, and keeps only the species breakpoints that point at those drugs. InitializeRecord
 * depends on that result: it sizes DataEntryCurrentDrugs from NumDrugsInFile, reads defaults from
 * DataEntryDrugs and restores the selective panels from _dataEntryDrugPanelsSelective. Once boxes
 * are cleared, LoadFieldValuesFromTextBoxes copies the visible and hidden values into
 * DataEntryFieldsOtherInfo.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using Strings = Microsoft.VisualBasic.Strings;
namespace CALNEVIO;
internal partial class DataEntryForm : FormTemplate
{
	/// <summary>
	/// Drug numbers here are 1-based. Slot 0 of every per-drug array is left unused, and L counts
	/// the drugs assigned so far.
	/// </summary>
	private void SetupAntibioticFields()
	{
		int foundDrugCount = 0;
		string UnincludedAntibiotics = string.Empty;
		int j;
		int L;
		int lForIndex;
		int panel_;
		int[] foundDrugOldRefNumbers = Array.Empty<int>();
		string[] foundDrugPreferredNames = Array.Empty<string>();
		string[] foundDrugPreferredNamesABR = Array.Empty<string>();
		string[] foundCalnevio4DrugIDs = Array.Empty<string>();
		string[] foundDrugSortOrder = Array.Empty<string>();
		string[] foundDrugPaperDiskPotenciesABR = Array.Empty<string>();

		// These arrays are sized to the file's drug count as an upper limit. Once the real count L
		// is known, they are trimmed to NumDrugsInFile + 1.
		DataEntryDrugs = new Drug[NumDrugsInFile + 1];
		DataEntryCurrentDrugs = new CurrentDrug[NumDrugsInFile + 1];
		Globals.s_bactrackComment = new int[DataEntryDrugs.GetUpperBound(0) + 1];
		DrugToField = new int[NumDrugsInFile + 1];
		// The panel tables are indexed [panel, drug number] and allow panels 1 to 20. The
		// selective copy and its "current" twin start out identical.
		_dataEntryDrugPanels = new int[20 + 1, NumDrugsInFile + 1];
		_dataEntryDrugPanelsSelective = new int[20 + 1, NumDrugsInFile + 1];
		_dataEntryDrugPanelsSelectiveCurrent = new int[20 + 1, NumDrugsInFile + 1];
		_drugNumberInPanelSequence = new int[2 + 1, NumDrugsInFile + 1];

		// Flags the fields already matched to a lab drug, so the second pass only builds entries
		// for the fields that are left.
		var foundLabDrugIndexForDataEntryField = new bool[DataEntryFields.GetUpperBound(0) + 1];

		L = 0;
		int labMax, fieldMax, panelMax;
		labMax = Globals.s_labDrugs.GetUpperBound(0);

		// The outer loop runs over lab drugs, so matched drugs are numbered in lab-configuration
		// order, not field order. The break stops at the first field whose name equals the lab
		// drug's complete code.
		for (lForIndex = 1; lForIndex <= labMax; lForIndex++)
		{
			fieldMax = DataEntryFields.GetUpperBound(0);
			for (j = 1; j <= fieldMax; j++)
			{
				if (DataEntryFields[j].dbType == FieldTypes.Antibiotic)
				{
					if (DataEntryFields[j].dbName == Globals.s_labDrugs[lForIndex].DrugCodeComplete)
					{
						foundLabDrugIndexForDataEntryField[j] = true;
						L += 1;
						// The ref local points straight at array slot L, so the assignment
						// replaces the stored entry with the lab drug's settings.
						ref var withBlock = ref DataEntryDrugs[L];
						withBlock = Globals.s_labDrugs[lForIndex];
						panelMax = Globals.s_numPanels;
						// Copies the lab drug's panel membership from its lab index column into
						// column L, so the panel tables use data-entry drug numbers.
						for (panel_ = 1; panel_ <= panelMax; panel_++)
						{
							_dataEntryDrugPanels[panel_, L] = Globals.s_drugPanels[panel_, lForIndex];
							_dataEntryDrugPanelsSelective[panel_, L] = Globals.s_drugPanelsSelective[panel_, lForIndex];
							_dataEntryDrugPanelsSelectiveCurrent[panel_, L] = Globals.s_drugPanelsSelective[panel_, lForIndex];
						}

						_dataEntryDrugPanels[0, L] = L;
						_dataEntryDrugPanels[0, L] = Conversions.ToInteger(true);
						// DrugToField maps a data-entry drug number back to the index of its field
						// in DataEntryFields.
						DrugToField[L] = j;
						break;
					}
				}
			}
		}

		// The list for the fields left over: one entry per row of the antibiotics table, so a
		// position below is the drug's place in that list. The display code comes from the column
		// of the laboratory's antibiotic code setting.
		foundDrugCount = Globals.s_antibioticsTable.Rows.Count;
		foundDrugOldRefNumbers = new int[foundDrugCount + 1];
		foundDrugPreferredNames = new string[foundDrugCount + 1];
		foundDrugPreferredNamesABR = new string[foundDrugCount + 1];
		foundCalnevio4DrugIDs = new string[foundDrugCount + 1];
		foundDrugSortOrder = new string[foundDrugCount + 1];
		foundDrugPaperDiskPotenciesABR = new string[foundDrugCount + 1];
		string displayCodeColumn = Globals.s_antibioticCodes switch { "CALNEVIO" => "CALNEVIO_ABX_CODE", "WHO" => "WHO_CODE", "DIN" => "DIN_CODE", "JSC" => "JAC_CODE", "USER" => "USER_CODE", _ => null };
		for (int position = 1; position <= foundDrugCount; position++)
		{
			var row = Globals.s_antibioticsTable.Rows[position - 1];
			foundDrugOldRefNumbers[position] = Convert.ToInt32(Conversion.Val(DatabaseHelper.NullSafeString(row["ABX_NUMBER"])));
			foundDrugPreferredNamesABR[position] = DatabaseHelper.NullSafeString(row["CALNEVIO_ABX_CODE"]);
			foundCalnevio4DrugIDs[position] = foundDrugPreferredNamesABR[position];
			foundDrugPaperDiskPotenciesABR[position] = displayCodeColumn == null ? string.Empty : DatabaseHelper.NullSafeString(row[displayCodeColumn]);
			foundDrugPreferredNames[position] = DatabaseHelper.NullSafeString(row["ANTIBIOTIC"]);
			foundDrugSortOrder[position] = DatabaseHelper.NullSafeString(row["POTENCY"]);
		}

		int OriginalRefNumber = 0;
		fieldMax = DataEntryFields.GetUpperBound(0);
		// Second pass: each antibiotic field that no lab drug claimed still gets an entry, so
		// every antibiotic column in the file has a drug number.
		for (j = 1; j <= fieldMax; j++)
		{
			if (DataEntryFields[j].dbType == FieldTypes.Antibiotic)
			{
				if (foundLabDrugIndexForDataEntryField[j] == false)
				{
					bool notFound = true;
					// Field names are read by position: characters 1–3 give the drug code, 5 the
					// guideline, 6 the test method and 7 onward the disk potency. For a name like
					// "ABC_ND10" this gives "ABC", "N", "D" and "10".
					string DrugCode = Strings.Left(DataEntryFields[j].dbName, 3);
					string guideline_ = Strings.Mid(DataEntryFields[j].dbName, 5, 1);
					string DiskPotencyCode;
					string testMethod_ = Strings.Mid(DataEntryFields[j].dbName, 6, 1);
					DiskPotencyCode = string.Empty;
					// The method letter is upper-cased before matching, and 0/1/2 are later cast
					// to Drug.TestCodes. OriginalRefNumber is declared outside the loop, so an
					// unrecognised letter keeps the value from the previous field.
					switch (testMethod_.NullSafeUpperInvariant())
					{
						case "D":
							{
								OriginalRefNumber = 0;
								DiskPotencyCode = Strings.Mid(DataEntryFields[j].dbName, 7);
								break;
							}

						case "M":
							{
								OriginalRefNumber = 1;
								break;
							}

						case "E":
							{
								OriginalRefNumber = 2;
								break;
							}
					}

					// A code starting with X gets a minimal entry: its code doubles as display
					// code and name, and list position and both default breakpoints are zero.
					switch (Strings.Left(DrugCode, 1))
					{
						case "X":
							{
								notFound = false;
								L += 1;
								ref var withBlock1 = ref DataEntryDrugs[L];
								withBlock1.DrugCode = DrugCode;
								withBlock1.DrugCodeCalnevio4 = withBlock1.DrugCode;
								withBlock1.DrugCodeDisplay = withBlock1.DrugCode;
								withBlock1.DiskPotency = DiskPotencyCode;
								withBlock1.TestMethod = (Drug.TestCodes)OriginalRefNumber;
								withBlock1.DrugCodeComplete = DataEntryFields[j].dbName;
								withBlock1.DrugCodeCompleteDisplay = withBlock1.DrugCodeComplete;
								withBlock1.WhoListPosition = 0;
								withBlock1.DrugNameEnglish = DrugCode;
								withBlock1.DrugName = DrugCode;
								withBlock1.OldNcclsNumber = 0;
								withBlock1.LowBreakpointDefault = 0;
								withBlock1.HighBreakpointDefault = 0;

								break;
							}

						default:
							{
								// includeDrug makes sure L advances only once for this field, even
								// when several list positions match. A later match overwrites the
								// same slot until the sort-order key equals the field's potency.
								bool includeDrug = true;
								int position = 0;
								for (position = 1; position <= foundDrugCount; position++)
								{
									if (DrugCode == foundDrugPreferredNamesABR[position])
									{
										notFound = false;
										if (includeDrug == true)
										{
											includeDrug = false;
											L += 1;
										}

										ref var withBlock2 = ref DataEntryDrugs[L];
										withBlock2.DrugCode = DrugCode;
										withBlock2.DrugCodeCalnevio4 = foundCalnevio4DrugIDs[position];
										if (!string.IsNullOrEmpty(foundDrugPaperDiskPotenciesABR[position]))
										{
											withBlock2.DrugCodeDisplay = foundDrugPaperDiskPotenciesABR[position];
										}
										else
										{
											withBlock2.DrugCodeDisplay = withBlock2.DrugCode;
										}

										withBlock2.DiskPotency = DiskPotencyCode;
										// GetGuidelines takes the guideline letter by ref, hence
										// the local copy taken from the field name.
										withBlock2.DrugGuideline = Drug.GetGuidelines(ref guideline_);
										withBlock2.TestMethod = (Drug.TestCodes)OriginalRefNumber;
										withBlock2.DrugCodeComplete = DataEntryFields[j].dbName;
										bool Abbreviated = false;
										// Abbreviated is false here, so the display code is built
										// in full form from the display code, guideline, method
										// and potency.
										withBlock2.DrugCodeCompleteDisplay = modConfigurationRoutines.MakeDrugCodeComplete(withBlock2.DrugCodeDisplay, withBlock2.DrugGuideline, withBlock2.TestMethod, withBlock2.DiskPotency, Abbreviated);
										withBlock2.WhoListPosition = position;
										withBlock2.DrugNameEnglish = modConfigurationRoutines.StripParenth(ref foundDrugPreferredNames[position]);
										withBlock2.DrugName = DynamicTranslator.Antibiotic(withBlock2.DrugNameEnglish);


										withBlock2.OldNcclsNumber = foundDrugOldRefNumbers[position];

										// For disk diffusion, default breakpoints of 1 (low) and
										// -1 (high) are reset to 0.
										if (withBlock2.TestMethod == Drug.TestCodes.DiskDiffusion)
										{
											if (withBlock2.LowBreakpointDefault == 1)
											{
												withBlock2.LowBreakpointDefault = 0;
											}

											if (withBlock2.HighBreakpointDefault == -1)
											{
												withBlock2.HighBreakpointDefault = 0;
											}
										}

										// Turns the list's sort order into the potency key
										// compared below. Values of 1000 or more keep their first
										// digit plus "g", so "1500" gives "1g". Zero gives an
										// empty key, and anything else keeps its first three
										// characters, so "250" stays "250".
										double sortValue = Conversion.Val(foundDrugSortOrder[position]);
										string sort3d = NumericExtensions.ToInvariant(sortValue, "").Trim();
										string sortString;
										if (sortValue >= 1000)
										{
											sortString = Strings.Left(sort3d, 1) + "g";
										}
										else if (sortValue == 0)
										{
											sortString = string.Empty;
										}
										else
										{
											sortString = Strings.Left(sort3d, 3);
										}

										// The key is passed through the same field-name validation
										// as the potency. Matching stops the scan at the first
										// list position whose key equals the field's potency.
										if (DiskPotencyCode == modDatabaseTools.ValidateDBaseFieldName(sortString))
										{
											break;
										}
									}
								}

								break;
							}
					}

					// No match anywhere: the field gets a placeholder drug built only from its own
					// name, and the name joins the comma-separated warning list. For example, two
					// such fields give "A, B".
					if (notFound)
					{
						L += 1;
						ref var withBlock3 = ref DataEntryDrugs[L];
						if (string.IsNullOrEmpty(UnincludedAntibiotics))
						{
							UnincludedAntibiotics = DataEntryFields[j].dbName;
						}
						else
						{
							UnincludedAntibiotics = UnincludedAntibiotics + ", " + DataEntryFields[j].dbName;
						}

						withBlock3.DrugCode = Strings.Left(DataEntryFields[j].dbName, 3);
						withBlock3.DrugCodeCalnevio4 = withBlock3.DrugCode;
						withBlock3.DrugCodeDisplay = withBlock3.DrugCode;
						string guidelineCode = Strings.Mid(DataEntryFields[j].dbName, 5, 1);
						withBlock3.DrugGuideline = Drug.GetGuidelines(ref guidelineCode);
						// Potency is everything from character 7 onward. It is empty when the name
						// is six characters or shorter.
						withBlock3.DiskPotency = Strings.Mid(DataEntryFields[j].dbName, 7);

						withBlock3.OldNcclsNumber = 0;
						withBlock3.WhoListPosition = 0;
						// This switch compares the raw letter, so a lower-case method letter
						// leaves TestMethod at whatever the new slot already held.
						switch (Strings.Mid(DataEntryFields[j].dbName, 6, 1))
						{
							case "D":
								{
									withBlock3.TestMethod = Drug.TestCodes.DiskDiffusion;
									break;
								}

							case "M":
								{
									withBlock3.TestMethod = Drug.TestCodes.Dilution;
									break;
								}

							case "E":
								{
									withBlock3.TestMethod = Drug.TestCodes.EtestAgar;
									break;
								}
						}

						withBlock3.LowBreakpointDefault = 0;
						withBlock3.HighBreakpointDefault = 0;

						bool Abbreviated = true;
						// The complete code is rebuilt in abbreviated form from the parsed parts.
						// It then serves as the English and localized name, because the
						// placeholder has no real drug name.
						withBlock3.DrugCodeComplete = modConfigurationRoutines.MakeDrugCodeComplete(withBlock3.DrugCode, withBlock3.DrugGuideline, withBlock3.TestMethod, withBlock3.DiskPotency, Abbreviated);
						withBlock3.DrugCodeCompleteDisplay = withBlock3.DrugCodeComplete;
						withBlock3.DrugNameEnglish = withBlock3.DrugCodeComplete;
						withBlock3.DrugName = withBlock3.DrugCodeComplete; // No translation possible for non-standard drugs
						// The placeholder name is wrapped in double quotes before the guideline,
						// method and potency text is added to make the full name.
						string drugNameEnglishToMake = "\"" + withBlock3.DrugNameEnglish + "\"";
						withBlock3.DrugNameCompleteEnglish = modConfigurationRoutines.MakeDrugNameComplete(ref drugNameEnglishToMake, ref withBlock3.DrugGuideline, ref withBlock3.TestMethod, ref withBlock3.DiskPotency);
						string drugNameLocalizedToMake = "\"" + withBlock3.DrugName + "\"";
						withBlock3.DrugNameComplete = modConfigurationRoutines.MakeDrugNameComplete(ref drugNameLocalizedToMake, ref withBlock3.DrugGuideline, ref withBlock3.TestMethod, ref withBlock3.DiskPotency);

					}
					else
					{
						// For X-codes and listed drugs, the full names come from the names set
						// above. The complete code is rebuilt in abbreviated form, replacing the
						// raw field name stored earlier.
						ref var withBlock4 = ref DataEntryDrugs[L];
						withBlock4.DrugNameCompleteEnglish = modConfigurationRoutines.MakeDrugNameComplete(ref withBlock4.DrugNameEnglish, ref withBlock4.DrugGuideline, ref withBlock4.TestMethod, ref withBlock4.DiskPotency);
						withBlock4.DrugNameComplete = modConfigurationRoutines.MakeDrugNameComplete(ref withBlock4.DrugName, ref withBlock4.DrugGuideline, ref withBlock4.TestMethod, ref withBlock4.DiskPotency);
						bool Abbreviated = true;
						withBlock4.DrugCodeComplete = modConfigurationRoutines.MakeDrugCodeComplete(withBlock4.DrugCode, withBlock4.DrugGuideline, withBlock4.TestMethod, withBlock4.DiskPotency, Abbreviated);
						DrugToField[L] = j;
					}

					DrugToField[L] = j;
				}
			}
		}

		// L is now the final drug count. Array.Resize takes its array by ref, so each array is
		// resized through a local and assigned back.
		NumDrugsInFile = L;
		Drug[] resizeWorkaround;
		resizeWorkaround = DataEntryDrugs;
		Array.Resize(ref resizeWorkaround, NumDrugsInFile + 1);
		DataEntryDrugs = resizeWorkaround;
		CurrentDrug[] resizeWorkaround2;
		resizeWorkaround2 = DataEntryCurrentDrugs;
		Array.Resize(ref resizeWorkaround2, NumDrugsInFile + 1);
		DataEntryCurrentDrugs = resizeWorkaround2;
		int[] integerWorkaround;
		integerWorkaround = DrugToField;
		Array.Resize(ref integerWorkaround, NumDrugsInFile + 1);
		DrugToField = integerWorkaround;

		// Array.Resize cannot resize a two-dimensional array, so the panel table is rebuilt. Each
		// old row is copied into the new row at the same offset, up to the narrower of the two
		// widths. For example, with widths 31 and 25, the first 25 cells of each row are kept.
		int[,] Workaround = _dataEntryDrugPanels;
		_dataEntryDrugPanels = new int[20 + 1, NumDrugsInFile + 1];
		if (Workaround != null)
			for (int i2 = 0; i2 <= Workaround.Length / Workaround.GetLength(1) - 1; i2++)
				Array.Copy(Workaround, i2 * Workaround.GetLength(1), _dataEntryDrugPanels, i2 * _dataEntryDrugPanels.GetLength(1), Math.Min(Workaround.GetLength(1), _dataEntryDrugPanels.GetLength(1)));
		// A panel with no drug flagged at all is filled with every drug number in order, so
		// choosing it shows all antibiotics.
		panelMax = Globals.s_numPanels;
		for (panel_ = 1; panel_ <= panelMax; panel_++)
		{
			bool foundDrugOnPanel = false;
			for (int drugIndex_ = 1; drugIndex_ <= DataEntryDrugs.GetUpperBound(0); drugIndex_++)
			{
				if (_dataEntryDrugPanels[panel_, drugIndex_] != 0)
				{
					foundDrugOnPanel = true;
					break;
				}
			}

			if (!foundDrugOnPanel)
			{
				for (int drugIndex_ = 1; drugIndex_ <= DataEntryDrugs.GetUpperBound(0); drugIndex_++)
				{
					_dataEntryDrugPanels[panel_, drugIndex_] = drugIndex_;
				}
			}
		}



		// Sized to the full configured list as an upper limit and trimmed to numberOfMatches
		// afterwards. A species breakpoint is kept when its lab drug's complete code equals a
		// data-entry drug's code, and its DrugNumber is re-pointed to that data-entry number.
		DataEntrySpeciesBreakpoints = new SpecialBreakpoint[Globals.s_configFileSpeciesSpecificBreakpoints.GetUpperBound(0) + 1];
		int numberOfMatches = 0;
		for (int specialBreakpointForIndex = 1; specialBreakpointForIndex <= Globals.s_configFileSpeciesSpecificBreakpoints.GetUpperBound(0); specialBreakpointForIndex++)
		{
			for (int dataEntryDrugForIndex = 1; dataEntryDrugForIndex <= DataEntryDrugs.GetUpperBound(0); dataEntryDrugForIndex++)
			{
				if (DataEntryDrugs[dataEntryDrugForIndex].DrugCodeComplete == Globals.s_labDrugs[Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointForIndex].DrugNumber].DrugCodeComplete)
				{
					numberOfMatches += 1;
					ref var withBlock5 = ref DataEntrySpeciesBreakpoints[numberOfMatches];
					withBlock5.OrganismCode = Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointForIndex].OrganismCode;
					withBlock5.DrugCodeComplete = Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointForIndex].DrugCodeComplete;
					withBlock5.DrugNumber = dataEntryDrugForIndex;
					withBlock5.LowSpecial = Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointForIndex].LowSpecial;
					withBlock5.HighSpecial = Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointForIndex].HighSpecial;
					withBlock5.SiteOfInfection = Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointForIndex].SiteOfInfection;
					withBlock5.Host = Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointForIndex].Host;
					withBlock5.BreakpointType = Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointForIndex].BreakpointType;
					withBlock5.IntermediateRange = Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointForIndex].IntermediateRange;
					withBlock5.SDD_Range = Globals.s_configFileSpeciesSpecificBreakpoints[specialBreakpointForIndex].SDD_Range;
				}
			}
		}

		SpecialBreakpoint[] resizeWorkaround3;
		resizeWorkaround3 = DataEntrySpeciesBreakpoints;
		Array.Resize(ref resizeWorkaround3, numberOfMatches + 1);
		DataEntrySpeciesBreakpoints = resizeWorkaround3;


		// Unmatched field names are reported once, in a single warning, after all fields are
		// processed.
		if (!string.IsNullOrEmpty(UnincludedAntibiotics))
		{
			modMiscellaneous.WarningMsg(TorroTec_Resources.Resources.CodedefinitionsNotfoundAntibiotics + ":\r\n\r\n" + UnincludedAntibiotics, "");
		}

	}

	/// <summary>
	/// Runs when a field gains focus. Anything other than a text box leaves the code list panels as
	/// they are.
	/// </summary>
	private void TextBoxGotFocus()
	{
		if (!(ActiveControl is TextBox))
		{
			return;
		}

		List<string> overrideList;
		bool shouldMakeVisible;
		bool standardTextBox = false;

		// The box's Tag holds its field index. A non-numeric Tag reads as 0 through Val.
		CurrentDataEntryField = (int)Math.Round(Conversion.Val(ActiveControl.Tag));
		CurrentTextBoxNumber = FieldTextBoxNumber[(int)Math.Round(Conversion.Val(ActiveControl.Tag))];
		// Caps the entry panel's height to the form before the code list is refreshed.
		AdjustDataEntryPosition();

		ref var updatedDataField = ref DataEntryFields[CurrentDataEntryField];
		overrideList = AddEARSNetCAESAR_StandardTextBoxLabels(updatedDataField.dbName);
		// BlockCodeListSelection stays true while the list is rebuilt. It is cleared only when the
		// grid path below is taken.
		BlockCodeListSelection = true;
		CodeValueListBox.Visible = false;
		CodeDataGridView.Visible = false;
		// UpdateValueList takes most arguments by ref, so form members are copied into locals for
		// the call and written back afterwards.
		int currentField = CurrentDataEntryField;
		DataField[] dataFields = DataEntryFields;
		string translatedDescription = DynamicTranslator.DataField(updatedDataField.Description);
		string originType = OriginType;
		string organismCode = _dataEntryOrg.Code;
		DoubleBufferedDataGridView codeGrid = CodeDataGridView;
		shouldMakeVisible = modConfigurationRoutines.UpdateValueList(ref currentField, ref dataFields, ref updatedDataField.dbName, ref updatedDataField.dbType, ref translatedDescription, CodeValueListBox, Conversions.ToString(ListLengthBox.SelectedItem), ref updatedDataField.dbLength, ref originType, ref standardTextBox, ref organismCode, overrideList, ref codeGrid, false);
		CurrentDataEntryField = currentField;
		DataEntryFields = dataFields;
		OriginType = originType;
		_dataEntryOrg.Code = organismCode;
		CodeDataGridView = codeGrid;
		// A true result means the codes went into the grid, so the grid is shown. Otherwise the
		// plain list box is shown.
		if (shouldMakeVisible)
		{
			CodeDataGridView.Visible = true;
			CodeDataGridView.ClearSelection();
			// The serotype grid shows codes only, across the full usable width.
			if (updatedDataField.dbName == TorroTec.CommonFields.Microbiology.Serotype)
			{
				// The entire column width for serotype to fit these long codes
				CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Code].Width = CodeDataGridView.GetUsableGridWidth();
				CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Description].Visible = false;
			}
			else
			{
				// In a two-column grid the code column is fixed at 100 and the description column
				// takes the rest. For a usable width of 400, that gives 100 and 300.
				if (CodeDataGridView.ColumnCount == 2)
				{
					CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Description].Visible = true;
					CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Code].Width = 100;
					CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Description].Width = CodeDataGridView.GetUsableGridWidth() - CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Code].Width;
				}
				else
				{
					CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Description].Visible = true;
				}
			}

			BlockCodeListSelection = false;
		}
		else
		{
			CodeValueListBox.Visible = true;
		}

		// Antibiotic fields swap the search panel for the selective reporting box. Other fields
		// show the search panel only when the grid was filled.
		if (TorroTec.Misc.IsAntibioticField(DataEntryFields[CurrentDataEntryField].dbName))
		{
			SearchPanel.Visible = false;
			SelectiveAntibioticReportingGroupBox.Visible = true;
		}
		else
		{
			SelectiveAntibioticReportingGroupBox.Visible = false;
			SearchPanel.Visible = shouldMakeVisible;
		}

		string focusedFieldName = DataEntryFields[CurrentDataEntryField].dbName ?? "";
		// The list-length selector appears only for organism, specimen type and animal species.
		if (focusedFieldName == (TorroTec.CommonFields.Microbiology.Organism ?? "") || focusedFieldName == (TorroTec.CommonFields.Specimen.SpecimenType ?? "") || focusedFieldName == (TorroTec.VetFields.AnimalSpecies ?? ""))
		{
			ListLengthBox.Visible = true;
		}
		else
		{
			ListLengthBox.Visible = false;
		}
	}

	/// <summary>
	/// With no field selected nothing changes. Otherwise the entry panel is capped at the form
	/// height minus 30 pixels.
	/// </summary>
	private void AdjustDataEntryPosition()
	{
		if (CurrentDataEntryField == 0)
		{
			return;
		}

		if (DataEntryPanel.Height > Height - 30)
		{
			DataEntryPanel.Height = Height - 30;
		}
	}





	/// <summary>
	/// ClearAll and Editing rebuild the per-field state and clear every grouping. The Continue
	/// modes keep the state and protect group boxes by their Tag. For example, ContinuePatient
	/// keeps Origin and Location and clears the rest.
	/// </summary>
	private void InitializeRecord(DataEntryInitMode InitMode)
	{
		HashSet<string> excludedPanels = new HashSet<string>();
		switch (InitMode)
		{
			case DataEntryInitMode.ClearAll:
			case DataEntryInitMode.Editing:
				{
					DataEntryFieldsOtherInfo = new DataFieldOtherInfo[DataEntryFields.GetUpperBound(0) + 1];
					// Count() - 1 is the upper bound, so slot 0 is skipped and every real field is
					// marked as found in the file.
					int countBasedIndexLimit = DataEntryFieldsOtherInfo.Count() - 1;
					for (int countBasedIndex = 1; countBasedIndex <= countBasedIndexLimit; countBasedIndex++)
					{
						DataEntryFieldsOtherInfo[countBasedIndex].FieldFoundInFile = true;
					}

					break;
				}
			case DataEntryInitMode.ContinueSpecimen:
				{
					excludedPanels.Add("Origin");
					excludedPanels.Add("Location");
					excludedPanels.Add("Specimen");
					break;
				}

			case DataEntryInitMode.ContinuePatient:
				{
					excludedPanels.Add("Origin");
					excludedPanels.Add("Location");
					break;
				}

			case DataEntryInitMode.ContinueLocation:
				{
					excludedPanels.Add("Location");
					break;
				}
		}

		// First throws InvalidOperationException if no top-level panel has the container name.
		Panel panelContainerObject = Controls.OfType<Panel>().First(thisPanel => (thisPanel.Name ?? "") == DataEntryContainerLabel);
		List<GroupBox> enableDataEntryGroupingContainers = panelContainerObject.Controls.OfType<GroupBox>().Where(gb => !excludedPanels.Contains(Conversions.ToString(gb.Tag))).ToList();

		enableDataEntryGroupingContainers.ForEach(grouping =>
		{
			var allTextBoxesInGrouping = grouping.Controls.OfType<TextBox>().ToList();
			allTextBoxesInGrouping.ForEach(input =>
			{
				// The glass origin box is never cleared here, whatever the mode.
				if ((input.Name ?? "") != GlassOriginFieldControlName)
				{
					input.Clear();
				}
			});
		});

		// Description labels, antibiotic boxes and interpretation labels are cleared in every
		// mode, including the Continue modes.
		foreach (var foundLabel in _codeDescriptionLabels)
		{
			foundLabel.Text = string.Empty;
		}

		foreach (var foundBox in _antibioticTextBoxes)
		{
			foundBox.Clear();
		}

		foreach (var foundLabel in _antibioticInterpretationLabels)
		{
			foundLabel.Text = string.Empty;
		}

		// The numeric specimen code survives only when the same specimen is continued.
		if (InitMode != DataEntryInitMode.ContinueSpecimen)
		{
			DataEntrySpecimenCodeNumber = string.Empty;
		}

		_dataEntryOrg.Code = string.Empty;
		_dataEntryOrg.GenusCode = string.Empty;
		_dataEntryOrg.SetGroups(new HashSet<string>());
		CurrentPanelNumber = 0;
		_dataEntryOrg.TypeString = string.Empty;
		// Country and laboratory codes are reset from the configured laboratory, and the entry
		// date is reset to DateTime.MinValue.
		DataEntryCountryCode = Globals.Laboratory.CountryCode;
		DataEntryLaboratoryCode = Globals.Laboratory.LaboratoryCode;
		DataEntryEntryDate = DateTime.MinValue;

		// Runs after the clears and resets so that DataEntryFieldsOtherInfo reflects the kept text
		// and the fresh hidden values.
		LoadFieldValuesFromTextBoxes();

		DataEntryHiddenFieldValue = new object[Information.UBound(DataEntryFields, 1) + 1];
		// Per-drug results are rebuilt from each drug's default breakpoints, with no organism and
		// organism type -1. This requires DataEntryDrugs to hold at least NumDrugsInFile + 1
		// entries.
		DataEntryCurrentDrugs = new CurrentDrug[NumDrugsInFile + 1];
		DataEntryAdditionalBreakpoints = new CurrentDrug[1];
		for (int foundIndexForCurrentDrugs = 1; foundIndexForCurrentDrugs <= DataEntryCurrentDrugs.Count() - 1; foundIndexForCurrentDrugs++)
		{
			ref var withBlock = ref DataEntryCurrentDrugs[foundIndexForCurrentDrugs];
			withBlock.LowBreakPoint = DataEntryDrugs[foundIndexForCurrentDrugs].LowBreakpointDefault;
			withBlock.HighBreakPoint = DataEntryDrugs[foundIndexForCurrentDrugs].HighBreakpointDefault;
			withBlock.CurrentOrganism = string.Empty;
			withBlock.CurrentOrganismType = -1;
			withBlock.ProxyTestMethodsFound = string.Empty;
			withBlock.TestResultString = string.Empty;
		}

		Globals.s_bactrackComment = new int[DataEntryDrugs.GetUpperBound(0) + 1];

		_testMethodOptions[DefaultTestMethod].Checked = true;

		F9KeyOn = false;
		// Restores the selective panel table from its configured copy, undoing changes made for
		// the previous record. Length is the total cell count of the two-dimensional array.
		Array.Copy(_dataEntryDrugPanelsSelective, _dataEntryDrugPanelsSelectiveCurrent, _dataEntryDrugPanelsSelective.Length);
		Globals.s_bactrackComment = new int[DataEntryDrugs.GetUpperBound(0) + 1];
		CurrentPanelNumber = 0;
		// Setting SelectedIndex on an empty combo box would throw, so panel 0 is selected only
		// when items exist.
		if (AntibioticPanelsComboBox.Items.Count > 0)
		{
			AntibioticPanelsComboBox.SelectedIndex = CurrentPanelNumber;
		}

		QCStrainFound = false;

		// One high-priority alert flag per combined expert-rule alert, all false for the new
		// record.
		HighPriorityAlert = new bool[Globals.s_expertRulesAlertCombinedDataEntry.GetUpperBound(0) + 1];

		int Index = 0;
		// Index 0 is passed by ref together with true to refresh the antibiotic backgrounds and
		// interpretations after the clears.
		AdjustAntibioticBackgroundAndInterpretation(ref Index, true);

		// Set last, so the new record starts unmodified after all the changes above.
		DataIsModified = false;
	}

	///<summary>Load the values in the field text boxes of this Data Entry form to run the rest of the Data Entry code</summary>
	private void LoadFieldValuesFromTextBoxes()
	{
		// First, the fields that are edited in the display
		foreach (Control foundControl in GetAllDescendantControls(Controls))
		{
			// Every control on the form is read, including those nested inside panels and
			// group boxes.
			if (foundControl is TextBox)
			{
				// A text box is read only when its parent's string form equals the text of section
				// 0, 4, 6, 7, 8 or 9.
				if ((foundControl.Parent.Text ?? "") != (_dataEntrySections[0].Text ?? "") && (foundControl.Parent.Text ?? "") != (_dataEntrySections[4].Text ?? "") && (foundControl.Parent.Text ?? "") != (_dataEntrySections[6].Text ?? "") && (foundControl.Parent.Text ?? "") != (_dataEntrySections[7].Text ?? "") && (foundControl.Parent.Text ?? "") != (_dataEntrySections[8].Text ?? "") && (foundControl.Parent.Text ?? "") != (_dataEntrySections[9].Text ?? ""))
					continue;
				// A Tag that is non-numeric or non-positive gives index 0 or less, and the box is
				// skipped.
				int currentIndex = (int)Math.Round(Conversion.Val(foundControl.Tag));
				// Check to make sure the index is not out of bounds
				if (currentIndex <= 0)
					continue;

				// Only Text and Date_ fields are copied. Text that is not a valid date is stored
				// as DateTime.MinValue.
				string fieldType = DataEntryFields[currentIndex].dbType ?? "";
				if (fieldType == (TorroTec.FieldTypes.Text ?? ""))
				{
					DataEntryFieldsOtherInfo[currentIndex].CurrentText = foundControl.Text;
				}
				else if (fieldType == (TorroTec.FieldTypes.Date_ ?? ""))
				{
					DataEntryFieldsOtherInfo[currentIndex].CurrentDate = Information.IsDate(foundControl.Text) ? Conversions.ToDate(foundControl.Text) : DateTime.MinValue;
				}
			}
		}

		// Fields not included in the edit window
		int upperBoundIndex = DataEntryFields.GetUpperBound(0);
		// Hidden fields take their values from form state rather than boxes. Each is written into
		// its fixed DataFileFieldNumber slot, not into hiddenIndex.
		for (int hiddenIndex = 1; hiddenIndex <= upperBoundIndex; hiddenIndex++)
		{
			if ((DataEntryFields[hiddenIndex].Category ?? "") == (TorroTec.DataFieldSections.Hidden ?? ""))
			{
				string hiddenFieldName = DataEntryFields[hiddenIndex].dbName ?? "";
				if (hiddenFieldName == (TorroTec.CommonFields.Hidden.Country_A ?? ""))
				{
					DataEntryFieldsOtherInfo[DataFileFieldNumber.Country].CurrentText = DataEntryCountryCode;
				}
				else if (hiddenFieldName == (TorroTec.CommonFields.Hidden.Laboratory ?? ""))
				{
					DataEntryFieldsOtherInfo[DataFileFieldNumber.Laboratory].CurrentText = DataEntryLaboratoryCode;
				}
				else if (hiddenFieldName == (TorroTec.CommonFields.Hidden.DateOfDataEntry ?? ""))
				{
					DataEntryFieldsOtherInfo[DataFileFieldNumber.DateDataEntry].CurrentDate = DataEntryEntryDate;
				}
				else if (hiddenFieldName == (TorroTec.CommonFields.Hidden.SpecimenTypeNumeric ?? ""))
				{
					DataEntryFieldsOtherInfo[DataFileFieldNumber.SpecimenTypeNumber].CurrentText = DataEntrySpecimenCodeNumber;
				}
				else if (hiddenFieldName == (TorroTec.CommonFields.Hidden.OrganismType ?? ""))
				{
					DataEntryFieldsOtherInfo[DataFileFieldNumber.OrganismType].CurrentText = _dataEntryOrg.TypeString;
				}
				else if (hiddenFieldName == (TorroTec.CommonFields.Hidden.Origin ?? ""))
				{
					DataEntryFieldsOtherInfo[DataFileFieldNumber.Origin].CurrentText = DataEntryOrigin;
				}
			}
		}
	}

	private static IEnumerable<Control> GetAllDescendantControls(Control.ControlCollection controls)
	{
		foreach (Control child in controls)
		{
			yield return child;
			foreach (Control descendant in GetAllDescendantControls(child.Controls))
			{
				yield return descendant;
			}
		}
	}
}
