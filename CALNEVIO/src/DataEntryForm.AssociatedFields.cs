/*
 * Keeps related columns of the current isolate grid row in step when one field is edited, and
 * handles cell entry, list length changes and data errors for the isolate grid.
 * UpdateAssociatedFields chooses a branch by the database name of the edited field and writes
 * derived values into other cells, in most branches only when the target column was found in the
 * data file. These include the entry date, organism type, specimen code or number, institution,
 * department and ward type, age, QC strain defaults and the two ESBL forms. Code lists are rebuilt
 * through modConfigurationRoutines.UpdateValueList: form fields are copied into locals, passed by
 * ref, then written back. Once BindInfectionOriginEvents has wired the specimen date, admission
 * date and location type boxes, any change to them recomputes a GLASS infection origin.
 */
using System.Text.RegularExpressions;

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Data.SQLite;
using System.IO.Compression;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic.Devices;
using Microsoft.VisualBasic.FileIO;
using System.Security.Cryptography;
using System.Drawing.Printing;
using System.Windows.Forms.DataVisualization.Charting;
using TorroTec;
using static CALNEVIO.DataEntryForm;
using TorroTec.GLASS.Library;
using TorroTec.TorroTec_Resources;
namespace CALNEVIO
{
	partial class DataEntryForm : FormTemplate
	{
		/// <summary>
		/// Names of the code list length choices, held as plain string constants.
		/// </summary>
		public class ListLengths
		{

			public const string Short_ = "Short";

			public const string Standard = "Standard";

			public const string Extended = "Extended";

			public const string GLASS = "GLASS";

		} // ListLengths

		/// <summary>
		/// Section tag strings; "Risk factors" contains a space, so any comparison against it must
		/// use the exact text.
		/// </summary>
		public class FrameTags
		{
			public const string Origin = "Origin";

			public const string Disease = "Disease";

			public const string Treatment = "Treatment";

			public const string RiskFactors = "Risk factors";

			public const string Location = "Location";

			public const string Farm = "Farm";

			public const string Specimen = "Specimen";

			public const string Microscopy = "Microscopy";

			public const string Microbiology = "Microbiology";

			public const string Other = "Other";

		} // FrameTags

		/// <summary>
		/// gridText is the new text of the edited cell and dataFieldNumber indexes DataEntryFields.
		/// Most derived writes first check that the target's DataFileFieldNumber is positive and
		/// that FieldFoundInFile is true. Where a cell is compared first, it is written only when
		/// it holds DBNull or text that differs from the new value. A null Value (as distinct from
		/// DBNull) is left alone.
		/// </summary>
		void UpdateAssociatedFields(string gridText, int dataFieldNumber)
		{
			string fieldName;
			string otherValue = string.Empty;

			// Each case below matches with a when guard against this name, treating null as empty.
			fieldName = DataEntryFields[dataFieldNumber].dbName;

			DataGridViewRow current_row = IsolateDisplayGrid.CurrentRow;

            // Stamp date of data entry
            if (DataFileFieldNumber.DateDataEntry > 0)
			{
				if (DataEntryFieldsOtherInfo[DataFileFieldNumber.DateDataEntry].FieldFoundInFile == true)
				{
					// Stamped on every edit, whichever field changed, and only the date part is
					// stored.
					current_row.Cells[CommonFields.Hidden.DateOfDataEntry].Value = DateTime.Now.Date;
				}
			}

			switch ((fieldName ?? ""))
			{
				case var _ when (fieldName ?? "") == (CommonFields.Microbiology.Organism ?? ""):
					{
						if (DataFileFieldNumber.OrganismType > 0)
						{
							if (DataEntryFieldsOtherInfo[DataFileFieldNumber.OrganismType].FieldFoundInFile == true)
							{
								// Takes the type from _dataEntryOrg, so that object must already
								// describe the newly entered organism when this runs.
								current_row.Cells[CommonFields.Hidden.OrganismType].Value = _dataEntryOrg.TypeString;
							}
						}

						break;
					}

				case var _ when (fieldName ?? "") == (CommonFields.Specimen.SpecimenType ?? ""):
					{
						if (DataFileFieldNumber.SpecimenTypeNumber > 0)
						{
							if (DataEntryFieldsOtherInfo[DataFileFieldNumber.SpecimenTypeNumber].FieldFoundInFile == true)
							{
								DataGridViewCell cell = current_row.Cells[CommonFields.Hidden.SpecimenTypeNumeric];

								// gridText is lowercased but SpecimenCode is compared as stored,
								// so a code matches only if it is held in lowercase, e.g. typed
								// "URI" looks for "uri".
								Specimen specimen = Globals.s_specimens.FirstOrDefault(s => (gridText.NullSafeLowerInvariant() ?? "") == (s.SpecimenCode ?? ""));

								int intANTType = -1;

								// Stamp correct numeric specimen type
								if (int.TryParse(specimen.SpecimenTypeNumber, out intANTType))
								{
									// If the specimen's number text parses, e.g. "5", the hidden
									// cell becomes the integer 5 unless its text is already "5".
									if (cell.Value != null && (cell.Value is DBNull || (cell.Value.ToString() ?? "") != (intANTType.ToString() ?? "")))
									{
										cell.Value = intANTType;
									}
								}
								else
								{
									// A number that does not parse clears the hidden column to
									// DBNull.
									if (!(cell.Value is DBNull))
									{
										cell.Value = DBNull.Value;
									}
								}
							}
						}

						break;
					}

				// Reverse direction: editing the numeric type finds the specimen whose
				// SpecimenTypeNumber equals the lowercased text and writes its code into the
				// visible column.
				case var _ when (fieldName ?? "") == (CommonFields.Hidden.SpecimenTypeNumeric ?? ""):
					{
						DataGridViewCell cell = current_row.Cells[CommonFields.Specimen.SpecimenType];

						Specimen specimen = Globals.s_specimens.FirstOrDefault(s => (gridText.NullSafeLowerInvariant() ?? "") == (s.SpecimenTypeNumber ?? ""));

						// Stamp correct text specimen type code
						if (!string.IsNullOrEmpty(specimen.SpecimenTypeNumber) && DataFileFieldNumber.SpecimenType > 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.SpecimenType].FieldFoundInFile == true)
						{
							if (cell.Value != null && (cell.Value is DBNull || (cell.Value.ToString() ?? "") != (specimen.SpecimenCode ?? "")))
							{
								cell.Value = specimen.SpecimenCode;
							}
						}
						else
						{
							// Reached when the specimen has no number or the text column is
							// absent; the text column is then cleared to DBNull.
							if ((cell.Value is DBNull) == false)
							{
								cell.Value = DBNull.Value;
							}
						}

						break;
					}
				// Location
				case var _ when (fieldName ?? "") == (CommonFields.Location.Ward ?? ""):
					{
						// Editing the ward copies the form-level institution, department and
						// location type into their columns; these three guards accept field number
						// 0, unlike the > 0 checks elsewhere.
						if (DataFileFieldNumber.Institution >= 0)
						{
							if (DataEntryFieldsOtherInfo[DataFileFieldNumber.Institution].FieldFoundInFile == true)
							{
								var cell = current_row.Cells[CommonFields.Location.Institution];

								if (cell.Value != null)
								{
									if ((cell.Value is DBNull || (cell.Value.ToString() ?? "") != (DataEntryInstitution ?? "")))
									{
										cell.Value = DataEntryInstitution;
									}
								}
							}
						}

						if (DataFileFieldNumber.Department >= 0)
						{
							if (DataEntryFieldsOtherInfo[DataFileFieldNumber.Department].FieldFoundInFile == true)
							{
								var cell = current_row.Cells[CommonFields.Location.Department];

								if (cell.Value != null)
								{
									if ((cell.Value is DBNull || (cell.Value.ToString() ?? "") != (DataEntryDepartment ?? "")))
									{
										cell.Value = DataEntryDepartment;
									}
								}
							}
						}

						if (DataFileFieldNumber.LocationType >= 0)
						{
							if (DataEntryFieldsOtherInfo[DataFileFieldNumber.LocationType].FieldFoundInFile == true)
							{
								DataGridViewCell cell = current_row.Cells[CommonFields.Location.WardType];

								if (cell.Value != null && (cell.Value is DBNull || (cell.Value.ToString() ?? "") != (DataEntryLocationType ?? "")))
								{
									cell.Value = DataEntryLocationType;
								}
							}
						}

						break;
					}
				case var _ when (fieldName ?? "") == (CommonFields.Specimen.SpecimenDate ?? ""):
					{
						// Age
						if (DataFileFieldNumber.Age > 0)
						{
							if (DataEntryFieldsOtherInfo[DataFileFieldNumber.Age].FieldFoundInFile == true)
							{
								// Date of birth
								if (DataFileFieldNumber.DateOfBirth > 0)
								{
									if (DataEntryFieldsOtherInfo[DataFileFieldNumber.DateOfBirth].FieldFoundInFile == true)
									{
										// Age is recomputed only when both the new specimen date
										// and the stored date of birth read as dates, and the
										// result replaces the Age cell without comparison.
										if (Information.IsDate(gridText) && Information.IsDate(current_row.Cells[CommonFields.Origin.DateOfBirth].Value))
										{
											current_row.Cells[CommonFields.Origin.Age].Value = modDatabaseTools.CalculateAge(Conversions.ToDate(current_row.Cells[CommonFields.Origin.DateOfBirth].Value), Conversions.ToDate(gridText), true);
										}
									}
								}
							}
						}

						break;
					}
				case var _ when (fieldName ?? "") == (CommonFields.Origin.DateOfBirth ?? ""):
					{
						if (DataFileFieldNumber.Age > 0)
						{
							if (DataEntryFieldsOtherInfo[DataFileFieldNumber.Age].FieldFoundInFile == true)
							{
								// Specimen date
								if (DataFileFieldNumber.SpecimenDate > 0)
								{
									if (DataEntryFieldsOtherInfo[DataFileFieldNumber.SpecimenDate].FieldFoundInFile == true)
									{
										// Editing the date of birth recomputes age against the
										// row's specimen date, or against today when that cell is
										// not a date.
										if (Information.IsDate(gridText))
										{
											var age = current_row.Cells[CommonFields.Origin.Age];
											var specimenDate = current_row.Cells[CommonFields.Specimen.SpecimenDate];

											if (Information.IsDate(specimenDate.Value))
											{
												if (string.IsNullOrEmpty(gridText))
												{
													// Don't do if the date of birth is not valid
												}
												else
												{
													string newAge = modDatabaseTools.CalculateAge(Conversions.ToDate(gridText), Conversions.ToDate(specimenDate.Value), true);

													if (age.Value != null && (age.Value is DBNull || (age.Value.ToString() ?? "") != (newAge ?? "")))
													{
														age.Value = newAge;
													}
												}
											}
											else
											{
												// The specimen date is blank so use the current date
												string newAge = modDatabaseTools.CalculateAge(Conversions.ToDate(gridText), DateTime.Today.Date, true);

												if (age.Value != null && (age.Value is DBNull || (age.Value.ToString() ?? "") != (newAge ?? "")))
												{
													age.Value = newAge;
												}
											}
										}
									}
								}
							}
						}

						break;
					}
				case var _ when (fieldName ?? "") == (CommonFields.Origin.PatientID ?? ""):
				case var _ when (fieldName ?? "") == (CommonFields.Origin.FirstName ?? ""):
				case var _ when (fieldName ?? "") == (CommonFields.Origin.LastName ?? ""):
					{
						// For a QC strain the identity fields are mirrored into each other and the
						// organism and specimen columns are reset to fixed defaults.
						if (QCStrainFound)
						{
							switch ((fieldName ?? ""))
							{
								// A patient ID edit runs the first name, last name and full name
								// blocks in turn, writing the same text to all three; the break
								// inside the last block ends this case.
								case var _ when (fieldName ?? "") == (CommonFields.Origin.PatientID ?? ""):
									if (DataFileFieldNumber.FirstName > 0)
									{
										if (DataEntryFieldsOtherInfo[DataFileFieldNumber.FirstName].FieldFoundInFile == true)
										{
											current_row.Cells[CommonFields.Origin.FirstName].Value = gridText;
										}
									}
									{
										if (DataFileFieldNumber.LastName > 0)
										{
											if (DataEntryFieldsOtherInfo[DataFileFieldNumber.LastName].FieldFoundInFile == true)
											{
												current_row.Cells[CommonFields.Origin.LastName].Value = gridText;
											}
										}
										{
											if (DataFileFieldNumber.FullName > 0)
											{
												if (DataEntryFieldsOtherInfo[DataFileFieldNumber.FullName].FieldFoundInFile == true)
												{
													current_row.Cells["FULL_NAME"].Value = gridText;
												}
											}

											break;
										}
									}
								case var _ when (fieldName ?? "") == (CommonFields.Origin.FirstName ?? ""):
									{
										if (DataFileFieldNumber.LastName > 0)
										{
											if (DataEntryFieldsOtherInfo[DataFileFieldNumber.LastName].FieldFoundInFile == true)
											{
												current_row.Cells[CommonFields.Origin.LastName].Value = gridText;
											}
										}

										break;
									}
								case var _ when (fieldName ?? "") == (CommonFields.Origin.LastName ?? ""):
									{
										if (DataFileFieldNumber.FirstName > 0)
										{
											if (DataEntryFieldsOtherInfo[DataFileFieldNumber.FirstName].FieldFoundInFile == true)
											{
												current_row.Cells[CommonFields.Origin.FirstName].Value = gridText;
											}
										}

										break;
									}
								case var _ when (fieldName ?? "") == (CommonFields.Origin.FullName ?? ""):
									if (DataFileFieldNumber.FullName > 0)
									{
										if (DataEntryFieldsOtherInfo[DataFileFieldNumber.FullName].FieldFoundInFile == true)
										{
											current_row.Cells[CommonFields.Origin.FullName].Value = gridText;
										}
									}

									break;
							}

							// The organism code comes from _dataEntryOrg, matching the organism
							// type written just below.
							if (DataFileFieldNumber.Organism >= 0)
							{
								if (DataEntryFieldsOtherInfo[DataFileFieldNumber.Organism].FieldFoundInFile == true)
								{
									current_row.Cells[CommonFields.Microbiology.Organism].Value = _dataEntryOrg.Code;
								}
							}

							if (DataFileFieldNumber.OrganismType > 0)
							{
								if (DataEntryFieldsOtherInfo[DataFileFieldNumber.OrganismType].FieldFoundInFile == true)
								{
									current_row.Cells[CommonFields.Hidden.OrganismType].Value = _dataEntryOrg.TypeString;
								}
							}

							if (DataFileFieldNumber.SpecimenType > 0)
							{
								if (DataEntryFieldsOtherInfo[DataFileFieldNumber.SpecimenType].FieldFoundInFile == true)
								{
									// Default to Other
									current_row.Cells[CommonFields.Specimen.SpecimenType].Value = Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[99]].SpecimenCode;
								}
							}

							if (DataFileFieldNumber.SpecimenTypeNumber >= 0)
							{
								if (DataEntryFieldsOtherInfo[DataFileFieldNumber.SpecimenTypeNumber].FieldFoundInFile == true)
								{
									// Default to Other
									current_row.Cells[CommonFields.Hidden.SpecimenTypeNumeric].Value = "99";
								}
							}

							// Only for laboratories with country code ARG, the current panel
							// number is reset to 0.
							if (Globals.Laboratory.CountryCode == "ARG")
							{
								CurrentPanelNumber = 0;
							}
						}

						break;
					}
				// ARG ESBL 
				case var _ when (fieldName ?? "") == (CommonFields.Microbiology.ESBL ?? ""):
					// Cleared first, so any text other than "+", "-" or empty leaves the letter
					// form empty. Example: "+" gives "P", "-" gives "N".
					DataEntryElretiaEsbl = string.Empty;

					int fieldsToScanForBlee = Information.UBound(DataEntryFields, 1);
					// Scans from index 1 to the upper bound for a configured X_BLEE field, writes
					// the letter into that column and stops at the first match; if none is
					// configured nothing is written.
					for (int countx = 1; countx <= fieldsToScanForBlee; countx++)
					{
						bool ForceExit = false;
						switch ((DataEntryFields[countx].dbName ?? ""))
						{
							case "X_BLEE":
								{
									switch ((gridText ?? ""))
									{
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
												if ((gridText ?? "") == (string.Empty ?? ""))
												{
													DataEntryElretiaEsbl = string.Empty;
												}

												break;
											}
									}

									current_row.Cells["X_BLEE"].Value = DataEntryElretiaEsbl;

									ForceExit = true;
									break;
								}
						} // fieldName
						if (ForceExit)
						{
							break;
						}
					}

					break;
				case "X_BLEE":
					// The raw text is kept, then uppercased to convert back: "p" or "P" gives "+",
					// "N" gives "-", and any other letter leaves otherValue at its initial empty
					// string.
					DataEntryElretiaEsbl = gridText;

					int fieldsToScanForEsbl = Information.UBound(DataEntryFields, 1);
					// Same scan as above, looking for the ESBL field so the sign is written only
					// when that column is configured.
					for (int countx = 1; countx <= fieldsToScanForEsbl; countx++)
					{
						bool ForceExit = false;
						switch ((DataEntryFields[countx].dbName ?? ""))
						{
							case var _ when (DataEntryFields[countx].dbName ?? "") == (CommonFields.Microbiology.ESBL ?? ""):
								{
									{
										var withBlock11 = gridText.NullSafeUpperInvariant();

										switch ((withBlock11 ?? ""))
										{
											case "P":
												{
													otherValue = "+";
													break;
												}
											case "N":
												{
													otherValue = "-";
													break;
												}
											default:
												{
													if ((withBlock11 ?? "") == (string.Empty ?? ""))
													{
														otherValue = string.Empty;
													}

													break;
												}
										}
									} // withBlock11

									current_row.Cells[CommonFields.Microbiology.ESBL].Value = otherValue;

									ForceExit = true;
									break;
								}
						} // fieldName
						if (ForceExit)
						{
							break;
						}
					}

					break;
			}
		}

		#region "Variables and functions used in IsolateDisplayGrid_CellEnter"

		/// <summary>
		/// Runs only while EditTable is true. GridColumnsFieldNumber maps the entered column to a
		/// field number. The field is taken by ref so UpdateValueList can change its name, type and
		/// length in place. The list is built for CodeValueListBox at the length chosen in
		/// ListLengthBox, with no code grid.
		/// </summary>
		private void IsolateDisplayGrid_CellEnter(object sender, DataGridViewCellEventArgs e)
		{
			if (EditTable)
			{
				ref DataField field = ref DataEntryFields[GridColumnsFieldNumber[e.ColumnIndex]];

				List<string> standardTextBoxLabels = AddEARSNetCAESAR_StandardTextBoxLabels(field.dbName);

				// Get the codes and descriptions only
				int _CurrentDataEntryField = CurrentDataEntryField;
				DataField[] _DataEntryFields = DataEntryFields;
				string _Description = DynamicTranslator.DataField(field.Description);
				string originType = OriginType;
				bool _forMakingGlassResCode = false;
				string OrgCode = _dataEntryOrg.Code;
				DoubleBufferedDataGridView dummyGridView = null;

				modConfigurationRoutines.UpdateValueList(
					ref _CurrentDataEntryField,
					ref _DataEntryFields,
					ref field.dbName,
					ref field.dbType,
					ref _Description,
					CodeValueListBox,
					Conversions.ToString(ListLengthBox.SelectedItem),
					ref field.dbLength,
					ref originType,
					ref _forMakingGlassResCode,
					ref OrgCode,
					standardTextBoxLabels,
					ref dummyGridView,
					false);

				// Copies the possibly changed values back into form state; OrgCode is written to
				// the shared organism object.
				CurrentDataEntryField = _CurrentDataEntryField;
				DataEntryFields = _DataEntryFields;
				OriginType = originType;
				_dataEntryOrg.Code = OrgCode;

				// Starts editing with the cell's text selected, and records the value at entry
				// (null for an empty cell) for later comparison.
				IsolateDisplayGrid.BeginEdit(true);
				OldCellValue = IsolateDisplayGrid[e.ColumnIndex, e.RowIndex].Value?.ToString();
			}
		}

		/// <summary>
		/// The sender must be a ComboBox, or the cast throws. BlockCodeListSelection is set before
		/// anything else and is cleared only when the grid-based list is built. It stays set when
		/// no field is current or the list box is used instead. Example: for a two-column code
		/// table on a 500 pixel usable width, the code column gets 100 and the description 400.
		/// </summary>
		void ListLengthChanged(object s, EventArgs e)
		{
			ComboBox lengthCombo = (ComboBox)s;
			int _gridCurrentFieldNumber = CurrentDataEntryField;

			BlockCodeListSelection = true;

			if (_gridCurrentFieldNumber > 0)
			{
				// Both list views are hidden first, so exactly one is shown again depending on
				// whether the grid was built.
				CodeValueListBox.Visible = false;
				CodeDataGridView.Visible = false;

				DataField[] _DataEntryFields = DataEntryFields;
				string _Description = DynamicTranslator.DataField(DataEntryFields[CurrentDataEntryField].Description);
				string origType = OriginType;
				bool _forMakingGlassResCode = false;
				string orgCod = "";
				DoubleBufferedDataGridView tempTBC = CodeDataGridView;
				bool res = modConfigurationRoutines.UpdateValueList(ref _gridCurrentFieldNumber,
							 ref _DataEntryFields,
							ref DataEntryFields[CurrentDataEntryField].dbName,
							ref DataEntryFields[CurrentDataEntryField].dbType,
							ref _Description,
							 CodeValueListBox,
							 Conversions.ToString(lengthCombo.SelectedItem),
							ref DataEntryFields[CurrentDataEntryField].dbLength,
							ref origType,
							ref _forMakingGlassResCode,
							ref orgCod,
							null,
							ref tempTBC,
							false);

				DataEntryFields = _DataEntryFields;
				OriginType = origType;
				CodeDataGridView = tempTBC;

				if (res)
				{
					CodeDataGridView.Visible = true;
					CodeDataGridView.ClearSelection();

					if (CodeDataGridView.ColumnCount == 2)
					{
						CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Code].Width = 100;
						CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Description].Width = CodeDataGridView.GetUsableGridWidth() - CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Code].Width;
					}

					BlockCodeListSelection = false;
				}
				else
				{
					CodeValueListBox.Visible = true;
				}
			}
		}

		#endregion

		/// <summary>
		/// Shows a message only for DateTime cells, titled with the column header; other data
		/// errors pass without a message.
		/// </summary>
		void IsolateDisplayGrid_DataErrorHandler(object s, DataGridViewDataErrorEventArgs e)
		{
			if (IsolateDisplayGrid[e.ColumnIndex, e.RowIndex].ValueType == typeof(DateTime))
			{
				MessageBox.Show(Resources.PleaseEnterAValidDate, IsolateDisplayGrid.Columns[e.ColumnIndex].HeaderText);
			}
		}

		/// <summary>
		/// Parses each standard text box's Tag as a field number and keeps the first box whose
		/// field is one of the three required names. Each box kept gets the TextChanged handler, so
		/// calling this again would attach it twice. Example: if no box carries the ward type
		/// field, the warning lists only that name.
		/// </summary>
		void BindInfectionOriginEvents()
		{
			HashSet<string> requiredFields = new HashSet<string>(new string[] { CommonFields.Specimen.SpecimenDate, CommonFields.Location.DateOfAdmission, CommonFields.Location.WardType });
			Dictionary<string, TextBox> foundTextBoxes = new Dictionary<string, TextBox>();

			foreach (TextBox textBox in _standardTextBoxes)
			{
				int fieldNumber;

				if (int.TryParse(textBox.Tag.ToString(), out fieldNumber))
				{
					string dbName = DataEntryFields[fieldNumber].dbName;

					if (requiredFields.Contains(dbName) && !foundTextBoxes.ContainsKey(dbName))
					{
						foundTextBoxes.Add(dbName, textBox);
					}
				}
			}

			foreach (TextBox textBox in foundTextBoxes.Values)
			{
				textBox.TextChanged += CalculateGlassInfectionOrigin;
			}

			if (foundTextBoxes.Count != requiredFields.Count)
			{
				string missingFields = string.Join(", ", requiredFields.Except(foundTextBoxes.Keys));

				MessageBox.Show(string.Format("{0}: {1}", Resources.TheFollowingRequiredGlassFieldsAreMissingFromYourConfiguration, missingFields), Resources.ConfigurationProblem, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}

		/// <summary>
		/// Boxes are located through TextBoxFieldNumber and are skipped when that number is 0 or
		/// less. When a separate infection origin box exists, results are written as codes;
		/// otherwise as descriptions. The location type is lowercased before matching.
		/// </summary>
		void CalculateGlassInfectionOrigin(object s, EventArgs e)
		{
			TextBox specimenDateBox = null;
			if (TextBoxFieldNumber.SpecimenDate > 0)
			{
				specimenDateBox = _standardTextBoxes[TextBoxFieldNumber.SpecimenDate];
			}

			TextBox admissionDateBox = null;
			if (TextBoxFieldNumber.DateOfAdmission > 0)
			{
				admissionDateBox = _standardTextBoxes[TextBoxFieldNumber.DateOfAdmission];
			}

			TextBox locationTypeBox = null;
			if (TextBoxFieldNumber.LocationType > 0)
			{
				locationTypeBox = _standardTextBoxes[TextBoxFieldNumber.LocationType];
			}

			string infectionOrigin;
			if (TextBoxFieldNumber.SOLVORA_InfectionOrigin > 0)
			{
				infectionOrigin = StratifierCodes.UNKNOWN;
			}
			else
			{
				infectionOrigin = Resources.Unknown;
			}

			string locationType = string.Empty;
			if (locationTypeBox != null)
			{
				locationType = locationTypeBox.Text.NullSafeLowerInvariant();
			}

			if (!string.IsNullOrEmpty(locationType))
			{
				switch ((locationType ?? ""))
				{
					case "in":
					case "inx":
					case "icu":
					case "int":
					// These types need both dates to parse; the origin then comes from
					// CalculateGLASSInfectionOrigin, and any result other than hospital or
					// community leaves the unknown value.
					case "i":
						{
							DateTime specimenDate;
							DateTime admissionDate;

							if (specimenDateBox != null && admissionDateBox != null && DateTime.TryParse(specimenDateBox.Text, out specimenDate) && DateTime.TryParse(admissionDateBox.Text, out admissionDate))
							{
								string calculatedOrigin = modAnalysisRoutines.CalculateGLASSInfectionOrigin(admissionDate, specimenDate, locationType, "") ?? "";

								if (calculatedOrigin == (StratifierCodes.Origin.Hospital ?? ""))
								{
									if (TextBoxFieldNumber.SOLVORA_InfectionOrigin > 0)
									{
										infectionOrigin = StratifierCodes.Origin.Hospital;
									}
									else
									{
										infectionOrigin = StratifierCodes.Origin.HospitalDesc;
									}
								}
								else if (calculatedOrigin == (StratifierCodes.Origin.Community ?? ""))
								{
									if (TextBoxFieldNumber.SOLVORA_InfectionOrigin > 0)
									{
										infectionOrigin = StratifierCodes.Origin.Community;
									}
									else
									{
										infectionOrigin = StratifierCodes.Origin.CommunityDesc;
									}
								}
							}

							break;
						}
					case "out":
					case "com":
					case "eme":
					case "nur":
					// These types are always community, whatever the dates.
					case "o":
						{
							if (TextBoxFieldNumber.SOLVORA_InfectionOrigin > 0)
							{
								infectionOrigin = StratifierCodes.Origin.Community;
							}
							else
							{
								infectionOrigin = StratifierCodes.Origin.CommunityDesc;
							}

							break;
						}
				}
			}

			if (TextBoxFieldNumber.SOLVORA_InfectionOrigin > 0)
			{
				_standardTextBoxes[TextBoxFieldNumber.SOLVORA_InfectionOrigin].Text = infectionOrigin;
			}
			else
			{
				// Searches only the direct children of section 6 for the named control and writes
				// to the first hit, so that control must exist there.
				_dataEntrySections[6].Controls.Find(GlassOriginFieldControlName, false)[0].Text = infectionOrigin;
			}
		}

		/// <summary>
		/// Hidden field names held in a set for quick membership tests.
		/// </summary>
		private static readonly HashSet<string> s_excludedHiddenFields = new HashSet<string>() { CommonFields.Hidden.Country_A, CommonFields.Hidden.Laboratory };
		/// <summary>
		/// Matches exactly one character; in .NET \d accepts any Unicode decimal digit, not only 0
		/// to 9.
		/// </summary>
		private static readonly Regex s_decimalDigitRegex = new Regex(@"^\d$", RegexOptions.Compiled);
		/// <summary>
		/// Static, so the flag is shared by every instance of the form.
		/// </summary>
		private static bool s_blockCellCheck = false;

		#region "Static help functions"

		/// <summary>
		/// Copies of the application path and BacTrack file name are passed by ref, leaving the
		/// globals untouched.
		/// </summary>
		internal static string FindBacTrackFilePath()
		{
			var path = Globals.ApplicationPath;
			var fileName = modAnalysisRoutines.BacTrackFileName;
			return CALNEVIO_Main.FindFilePath(ref path, ref fileName);
		}

		bool IsValidBacTrackDictionary()
		{
			DataField[] _DataEntryFields = DataEntryFields;
			Drug[] _DataEntryDrugs = DataEntryDrugs;
			CurrentDrug[] _DataEntryCurrentDrugs = DataEntryCurrentDrugs;

			// Path and file name are joined by plain concatenation with no separator added. The
			// three arrays are copied out and written back so any replacement made by the check
			// reaches the form.
			bool valid = modAnalysisRoutines.BacTrackRoutines.CheckValidBacTrackDictionary(Globals.ApplicationPath + modAnalysisRoutines.BacTrackFileName, ref _DataEntryFields, ref _DataEntryDrugs, ref _DataEntryCurrentDrugs);

			DataEntryFields = _DataEntryFields;
			DataEntryDrugs = _DataEntryDrugs;
			DataEntryCurrentDrugs = _DataEntryCurrentDrugs;

			return valid;
		}

		internal static TorroTec.dBASE_Library.dBASE_FileStatus GetDataEntryFileStatus()
		{
			// An empty field array is passed by ref; whatever the check fills in is discarded and
			// only the status is returned.
			DataField[] gDataField = new DataField[] { };

			return TorroTec.dBASE_Library.IsValid_dBASE(Globals.s_dataEntryFileInfo.FullPath, ref gDataField);
		}

		bool IsDataEntrySpecimenUrine()
		{
			// The specimen code number is passed by ref, and any change the urine check makes is
			// written back to the form.
			var _DataEntrySpecimenCodeNumber = DataEntrySpecimenCodeNumber;

			bool isUrine = modDatabaseTools.IsUrine(ref _DataEntrySpecimenCodeNumber);

			DataEntrySpecimenCodeNumber = _DataEntrySpecimenCodeNumber;

			return isUrine;
		}


		bool DataEntrySpecimenIsUrine()
		{
			// Same steps as IsDataEntrySpecimenUrine, including the write-back of the specimen
			// code number.
			var _DataEntrySpecimenCodeNumber = DataEntrySpecimenCodeNumber;

			bool isUrine = modDatabaseTools.IsUrine(ref _DataEntrySpecimenCodeNumber);

			DataEntrySpecimenCodeNumber = _DataEntrySpecimenCodeNumber;

			return isUrine;
		}

		#endregion
	}




}
