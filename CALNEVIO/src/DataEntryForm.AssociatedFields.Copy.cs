/*
 * Keeps the data entry form consistent as a user edits isolates. UpdateAssociatedFields runs after
 * a grid cell changes and writes dependent cells of the current row: the numeric and text specimen
 * type, location details, age, QC-strain defaults and the two ESBL flags. Grid cell entry and
 * list-length changes rebuild the code list through modConfigurationRoutines.UpdateValueList,
 * copying form state into locals and back around that call. BindInfectionOriginEvents hooks the
 * specimen date, admission date and ward type text boxes to CalculateGlassInfectionOrigin, which
 * writes a hospital, community or unknown origin. Small helpers wrap file path lookup, dictionary
 * and dBASE file checks, and urine detection.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using System.Text.RegularExpressions;

namespace CALNEVIO
{
    partial class DataEntryForm : FormTemplate
    {
        /// <summary>
        /// String constants for the choices of the list length selector; ListLengthChanged passes
        /// the selected item's text on to UpdateValueList.
        /// </summary>
        public class ListLengths
        {
            public const string Short_ = "Short";
            public const string Standard = "Standard";
            public const string Extended = "Extended";
            public const string GLASS = "GLASS";
        }

        /// <summary>
        /// String constants naming the sections of the data entry form.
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
        }

        /// <summary>
        /// Names of two hidden fields, Country_A and Laboratory, kept in a set for fast membership
        /// checks.
        /// </summary>
        private static readonly HashSet<string> s_excludedHiddenFields = new HashSet<string>
        {
            CommonFields.Hidden.Country_A,
            CommonFields.Hidden.Laboratory
        };

        /// <summary>
        /// Matches a string that is exactly one decimal digit, such as "7"; "12" and "" do not
        /// match.
        /// </summary>
        private static readonly Regex s_decimalDigitRegex = new Regex(@"^\d$", RegexOptions.Compiled);

        /// <summary>
        /// Static, so one flag is shared by every instance of the form.
        /// </summary>
        private static bool s_blockCellCheck = false;

        // ************ Methods ***********
        private void UpdateAssociatedFields(string gridText, int dataFieldNumber)
        {
            // Used as the loop index in both ESBL branches; each loop starts at 1 and runs up to
            // the upper bound of DataEntryFields.
            int i;
            string targetColumn = string.Empty;
            // Stays empty unless the X_BLEE branch maps "P" or "N", so any other X_BLEE value
            // clears the ESBL cell.
            string associatedValue = string.Empty;

            // The database column name of the edited field chooses which dependent cells are
            // refreshed below.
            targetColumn = DataEntryFields[dataFieldNumber].dbName;

            DataGridViewRow currentRow = IsolateDisplayGrid.CurrentRow;
            
            // Any edit stamps the hidden data-entry date with today's date, but only when the file
            // really has that field.
            if (DataFileFieldNumber.DateDataEntry > 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.DateDataEntry].FieldFoundInFile)
                currentRow.Cells[CommonFields.Hidden.DateOfDataEntry].Value = DateTime.Now.Date;

            switch (targetColumn ?? "")
            {
            case CommonFields.Microbiology.Organism:
                // Copies the type of the organism currently held by the form into the hidden
                // organism-type column.
                if (DataFileFieldNumber.OrganismType > 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.OrganismType].FieldFoundInFile)
                    currentRow.Cells[CommonFields.Hidden.OrganismType].Value = _dataEntryOrg.TypeString;
                break;
            // Specimen type
            case CommonFields.Specimen.SpecimenType:
                // Looks up the typed specimen code, compared in lower case, and writes its numeric
                // specimen type. A numeric value that does not parse clears the hidden cell to
                // DBNull.
                if (DataFileFieldNumber.SpecimenTypeNumber > 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.SpecimenTypeNumber].FieldFoundInFile)
                {
                    DataGridViewCell c = currentRow.Cells[CommonFields.Hidden.SpecimenTypeNumeric];
                    Specimen specimen = Globals.s_specimens.FirstOrDefault(s => gridText.NullSafeLowerInvariant() == s.SpecimenCode);
                    int specimenCodeNum = -1;
                    if (int.TryParse(specimen.SpecimenTypeNumber, out specimenCodeNum))
                    {
                        // Cells whose value is null, not DBNull, are left alone; the value is
                        // written only when it is missing or differs, so an unchanged value is
                        // never rewritten.
                        if (c.Value != null && (c.Value is DBNull || c.Value.ToString() != specimenCodeNum.ToString()))
                            c.Value = specimenCodeNum;
                    }
                    else if (!(c.Value is DBNull))
                        c.Value = DBNull.Value;
                }
                break;
            // The reverse of the case above: a numeric specimen type is mapped back to its
            // specimen code.
            case CommonFields.Hidden.SpecimenTypeNumeric:
                {
                    DataGridViewCell c = currentRow.Cells[CommonFields.Specimen.SpecimenType];
                    Specimen specNum = Globals.s_specimens.FirstOrDefault(s => gridText.NullSafeLowerInvariant() == s.SpecimenTypeNumber);
                    // The code is written only when the lookup found a number and the file has the
                    // specimen type field; otherwise a non-DBNull cell is cleared.
                    if (!string.IsNullOrEmpty(specNum.SpecimenTypeNumber) && DataFileFieldNumber.SpecimenType > 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.SpecimenType].FieldFoundInFile)
                    {
                        if (c.Value != null && (c.Value is DBNull || c.Value.ToString() != specNum.SpecimenCode))
                            c.Value = specNum.SpecimenCode;
                    }
                    else if (!(c.Value is DBNull))
                        c.Value = DBNull.Value;
                }
                break;
            // A ward edit copies the form's current institution, department and location type into
            // the row, so all location columns stay in step with the ward.
            case CommonFields.Location.Ward:
                if (DataFileFieldNumber.Institution >= 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.Institution].FieldFoundInFile)
                {
                    DataGridViewCell c = currentRow.Cells[CommonFields.Location.Institution];
                    if (c.Value != null)
                    {
                        // ConditionalCompareObjectNotEqual with false compares case-sensitively,
                        // so "ICU" and "icu" count as different and the cell is overwritten.
                        if (c.Value is DBNull || Conversions.ToBoolean(Operators.ConditionalCompareObjectNotEqual(c.Value, DataEntryInstitution, false)))
                            c.Value = DataEntryInstitution;
                    }
                }
                if (DataFileFieldNumber.Department >= 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.Department].FieldFoundInFile)
                {
                    DataGridViewCell c = currentRow.Cells[CommonFields.Location.Department];
                    if (c.Value != null)
                    {
                        if (c.Value is DBNull || Conversions.ToBoolean(Operators.ConditionalCompareObjectNotEqual(c.Value, DataEntryDepartment, false)))
                            c.Value = DataEntryDepartment;
                    }
                }
                if (DataFileFieldNumber.LocationType >= 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.LocationType].FieldFoundInFile)
                {
                    DataGridViewCell c = currentRow.Cells[CommonFields.Location.WardType];
                    if (c.Value != null)
                    {
                        if (c.Value is DBNull || Conversions.ToBoolean(Operators.ConditionalCompareObjectNotEqual(c.Value, DataEntryLocationType, false)))
                            c.Value = DataEntryLocationType;
                    }
                }
                break;
            case CommonFields.Specimen.SpecimenDate:
                // Needs both the age and birth-date columns in the file and both dates parseable;
                // age is then recalculated from the birth date to the new specimen date.
                if (DataFileFieldNumber.Age > 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.Age].FieldFoundInFile && DataFileFieldNumber.DateOfBirth > 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.DateOfBirth].FieldFoundInFile && Information.IsDate(gridText) && Information.IsDate(currentRow.Cells[CommonFields.Origin.DateOfBirth].Value))
                    currentRow.Cells[CommonFields.Origin.Age].Value = modDatabaseTools.CalculateAge(Conversions.ToDate(currentRow.Cells[CommonFields.Origin.DateOfBirth].Value), Conversions.ToDate(gridText), true);
                break;
            case CommonFields.Origin.DateOfBirth:
                // Only runs when the file has both age and specimen date columns and the new birth
                // date parses.
                if (DataFileFieldNumber.Age > 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.Age].FieldFoundInFile && DataFileFieldNumber.SpecimenDate > 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.SpecimenDate].FieldFoundInFile && Information.IsDate(gridText))
                {
                    DataGridViewCell c1 = currentRow.Cells[CommonFields.Origin.Age];
                    DataGridViewCell c2 = currentRow.Cells[CommonFields.Specimen.SpecimenDate];
                    // A valid specimen date gives the age at collection; with no usable specimen
                    // date the age is measured against today, as in the else branch.
                    if (Information.IsDate(c2.Value))
                    {
                        if (!string.IsNullOrEmpty(gridText))
                        {
                            string age = modDatabaseTools.CalculateAge(Conversions.ToDate(gridText), Conversions.ToDate(c2.Value), true);
                            if (c1.Value != null && (c1.Value is DBNull || Conversions.ToBoolean(Operators.ConditionalCompareObjectNotEqual(c1.Value, age, false))))
                                c1.Value = age;
                        }
                    }
                    else
                    {
                        string age = modDatabaseTools.CalculateAge(Conversions.ToDate(gridText), DateTime.Today.Date, true);
                        if (c1.Value != null && (c1.Value is DBNull || Conversions.ToBoolean(Operators.ConditionalCompareObjectNotEqual(c1.Value, age, false))))
                            c1.Value = age;
                    }
                }
                break;
            case CommonFields.Origin.PatientID:
            case CommonFields.Origin.FirstName:
            case CommonFields.Origin.LastName:
                // For a QC strain, whatever is typed in the patient ID or a name field is copied
                // into the other identity fields, and the organism and specimen fields are filled
                // with fixed values.
                if (QCStrainFound)
                {
                    switch (targetColumn)
                    {
                    case CommonFields.Origin.PatientID:
                        // Editing PatientID fills first name, last name and the FULL_NAME column
                        // with the same text.
                        if (DataFileFieldNumber.FirstName > 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.FirstName].FieldFoundInFile)
                            currentRow.Cells[CommonFields.Origin.FirstName].Value = gridText;
                        if (DataFileFieldNumber.LastName > 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.LastName].FieldFoundInFile)
                            currentRow.Cells[CommonFields.Origin.LastName].Value = gridText;
                        if (DataFileFieldNumber.FullName > 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.FullName].FieldFoundInFile)
                            currentRow.Cells["FULL_NAME"].Value = gridText;
                        break;
                    case CommonFields.Origin.FirstName:
                        if (DataFileFieldNumber.LastName > 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.LastName].FieldFoundInFile)
                            currentRow.Cells[CommonFields.Origin.LastName].Value = gridText;
                        break;
                    case CommonFields.Origin.LastName:
                        if (DataFileFieldNumber.FirstName > 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.FirstName].FieldFoundInFile)
                            currentRow.Cells[CommonFields.Origin.FirstName].Value = gridText;
                        break;
                    }

                    switch (targetColumn ?? "")
                    {
                    case CommonFields.Origin.FullName:
                        if (DataFileFieldNumber.FullName > 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.FullName].FieldFoundInFile)
                            currentRow.Cells[CommonFields.Origin.FullName].Value = gridText;
                        break;
                    }

                    // Organism code and type come from the form's current organism rather than
                    // from the grid text.
                    if (DataFileFieldNumber.Organism >= 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.Organism].FieldFoundInFile)
                        currentRow.Cells[CommonFields.Microbiology.Organism].Value = _dataEntryOrg.Code;
                    if (DataFileFieldNumber.OrganismType > 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.OrganismType].FieldFoundInFile)
                        currentRow.Cells[CommonFields.Hidden.OrganismType].Value = _dataEntryOrg.TypeString;
                    // Specimen type is taken from the specimen at list position 99 in
                    // s_specimenTypeNumberListPositions, and the hidden numeric type below is set
                    // to the matching "99".
                    if (DataFileFieldNumber.SpecimenType > 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.SpecimenType].FieldFoundInFile)
                        currentRow.Cells[CommonFields.Specimen.SpecimenType].Value = Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[99]].SpecimenCode;
                    if (DataFileFieldNumber.SpecimenTypeNumber >= 0 && DataEntryFieldsOtherInfo[DataFileFieldNumber.SpecimenTypeNumber].FieldFoundInFile)
                        currentRow.Cells[CommonFields.Hidden.SpecimenTypeNumeric].Value = "99";
                    // Resets the current panel to 0 when the laboratory's country code is "ARG".
                    if (Globals.Laboratory.CountryCode == "ARG")
                        CurrentPanelNumber = 0;
                }
                break;
            default:
                switch (targetColumn ?? "")
                {
                // An ESBL edit is mirrored into the X_BLEE column: "+" becomes "P", "-" becomes
                // "N", and "" or any other text leaves the empty string set just above.
                case CommonFields.Microbiology.ESBL:
                    DataEntryElretiaEsbl = string.Empty;
                    int ub = Information.UBound(DataEntryFields, 1);
                    // Scans the fields for an X_BLEE entry and stops at the first match; if no
                    // field has that name, the row is left untouched.
                    for (i = 1; i <= ub; i++)
                    {
                        bool found = false;
                        switch (DataEntryFields[i].dbName ?? "")
                        {
                        case "X_BLEE":
                            switch (gridText ?? "")
                            {
                            case "+":
                                DataEntryElretiaEsbl = "P";
                                break;
                            case "-":
                                DataEntryElretiaEsbl = "N";
                                break;
                            default:
                                if (gridText == "")
                                    DataEntryElretiaEsbl = string.Empty;
                                break;
                            }
                            currentRow.Cells["X_BLEE"].Value = DataEntryElretiaEsbl;
                            found = true;
                            break;
                        }
                        if (found)
                            break;
                    }

                    break;
                // The reverse mapping: X_BLEE "p" or "P" (compared in upper case) gives "+", "N"
                // gives "-", and anything else clears the ESBL cell.
                case "X_BLEE":
                    DataEntryElretiaEsbl = gridText;
                    int ub2 = Information.UBound(DataEntryFields, 1);
                    // The same scan as above, here stopping at the first field named ESBL.
                    for (i = 1; i <= ub2; i++)
                    {
                        bool found = false;
                        switch (DataEntryFields[i].dbName ?? "")
                        {
                        case CommonFields.Microbiology.ESBL:
                            switch (gridText.NullSafeUpperInvariant() ?? "")
                            {
                            case "P":
                                associatedValue = "+";
                                break;
                            case "N":
                                associatedValue = "-";
                                break;
                            default:
                                if (gridText == "")
                                    associatedValue = string.Empty;
                                break;
                            }
                            currentRow.Cells[CommonFields.Microbiology.ESBL].Value = associatedValue;
                            found = true;
                            break;
                        }
                        if (found)
                            break;
                    }

                    break;
                }

                break;
            } // End switch on DataEntryfields dbName

        } // Method UpdateAssociatedFields

        /// <summary>
        /// When a cell is entered in edit mode, rebuilds the code list for that column's field and
        /// starts editing, remembering the old value.
        /// </summary>
        private void IsolateDisplayGrid_CellEnter(object sender, DataGridViewCellEventArgs e)
        {
            if (EditTable)
            {
                // A ref local into the DataEntryFields element, so UpdateValueList's writes to
                // dbName, dbType and dbLength land directly in that array element.
                ref var dataField = ref DataEntryFields[GridColumnsFieldNumber[e.ColumnIndex]];
                    
                // Gives the GLASS codes to highlight for this field; they are passed on to
                // UpdateValueList.
                var glassCodesToHighlight = AddEARSNetCAESAR_StandardTextBoxLabels(dataField.dbName);

                // These values are copied into locals, passed by reference, then written back
                // below, so any changes UpdateValueList makes reach the form's own state.
                int tempCurrentDataEntryField = CurrentDataEntryField;
                DataField[] tempDataEntryFields = DataEntryFields;
                string translatedDescription = DynamicTranslator.DataField(dataField.Description);
                string tempOriginType = OriginType;
                bool hideCodeGrid = false;
                string tempOrgCode = _dataEntryOrg.Code;
                DoubleBufferedDataGridView tempCodeDataGridView = null;

                modConfigurationRoutines.UpdateValueList(
                    ref tempCurrentDataEntryField,
                    ref tempDataEntryFields,
                    ref dataField.dbName,
                    ref dataField.dbType,
                    ref translatedDescription,
                    CodeValueListBox,
                    Conversions.ToString(ListLengthBox.SelectedItem),
                    ref dataField.dbLength,
                    ref tempOriginType,
                    ref hideCodeGrid,
                    ref tempOrgCode,
                    glassCodesToHighlight,
                    ref tempCodeDataGridView,
                    false
                    );

                // Update fields
                CurrentDataEntryField = tempCurrentDataEntryField;
                DataEntryFields = tempDataEntryFields;
                OriginType = tempOriginType;
                _dataEntryOrg.Code = tempOrgCode;

                // Editing starts with the whole cell text selected. OldCellValue keeps the text as
                // it was on entry, so later code can compare against it.
                IsolateDisplayGrid.BeginEdit(true);
                OldCellValue = IsolateDisplayGrid[e.ColumnIndex, e.RowIndex].Value.ToString();
            }
        }

        /// <summary>
        /// Rebuilds the code list for the current field when the list length selector changes, then
        /// shows either the code grid or the plain list box.
        /// </summary>
        private void ListLengthChanged(object s, EventArgs e)
        {
            ComboBox comboBox = (ComboBox)s;

            int tempCurrentDataEntryField = CurrentDataEntryField;
            // Raised before the rebuild and lowered again only on the path that shows the code
            // grid.
            BlockCodeListSelection = true;
            // A field number of 0 or less means no field is current, so nothing is rebuilt.
            if (tempCurrentDataEntryField > 0)
            {
                // Both code views are hidden while the list is rebuilt; exactly one is shown again
                // afterwards.
                CodeValueListBox.Visible = false;
                CodeDataGridView.Visible = false;
                
                DataField[] tempDataEntryFields = DataEntryFields;
                string tempDataEntryDescription = DynamicTranslator.DataField(DataEntryFields[CurrentDataEntryField].Description);
                string tempOriginType = OriginType;
                bool tempHideGrid = false;
                string glassCodesToHighlight = "";
                DoubleBufferedDataGridView tempCodeDataGridView = CodeDataGridView;

                // The return value says whether the result should appear in the code grid (true)
                // or in the list box (false).
                bool showDataGrid = modConfigurationRoutines.UpdateValueList(
                    ref tempCurrentDataEntryField,
                    ref tempDataEntryFields,
                    ref DataEntryFields[CurrentDataEntryField].dbName,
                    ref DataEntryFields[CurrentDataEntryField].dbType,
                    ref tempDataEntryDescription,
                    CodeValueListBox,
                    Conversions.ToString(comboBox.SelectedItem),
                    ref DataEntryFields[CurrentDataEntryField].dbLength,
                    ref tempOriginType,
                    ref tempHideGrid,
                    ref glassCodesToHighlight,
                    null,
                    ref tempCodeDataGridView,
                    false
                    );

                // Update fields
                DataEntryFields = tempDataEntryFields;
                OriginType = tempOriginType;
                CodeDataGridView = tempCodeDataGridView;
                
                if (showDataGrid)
                {
                    CodeDataGridView.Visible = true;
                    CodeDataGridView.ClearSelection();
                    
                    // With a code and description column, the code column is fixed at 100 and the
                    // description fills the rest; for example a usable width of 400 gives a
                    // description width of 300.
                    if (CodeDataGridView.ColumnCount == 2)
                    {
                        CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Code].Width = 100;
                        CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Description].Width = CodeDataGridView.GetUsableGridWidth() - CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Code].Width;
                    }
                        
                    BlockCodeListSelection = false;
                }
                else
                    CodeValueListBox.Visible = true;
            }
        }

        /// <summary>
        /// Handles grid data errors: a bad date entry shows a prompt titled with the column header,
        /// and any other error is handled with no message.
        /// </summary>
        private void IsolateDisplayGrid_DataErrorHandler(object s, DataGridViewDataErrorEventArgs e) 
        {
            if (IsolateDisplayGrid[e.ColumnIndex, e.RowIndex].ValueType == typeof(DateTime))
                MessageBox.Show(TorroTec_Resources.Resources.PleaseEnterAValidDate, IsolateDisplayGrid.Columns[e.ColumnIndex].HeaderText);
        }
        #region GLASS Calculation


        /// <summary>
        /// Hooks infection-origin recalculation to the text boxes for specimen date, admission date
        /// and ward type, and warns if any of them is missing from the layout.
        /// </summary>
        private void BindInfectionOriginEvents()
        {
            HashSet<string> requiredFields = new HashSet<string>(new[]
            {
                CommonFields.Specimen.SpecimenDate,
                CommonFields.Location.DateOfAdmission,
                CommonFields.Location.WardType
            });
            Dictionary<string, TextBox> dynamicCandidates = new Dictionary<string, TextBox>();

            foreach (TextBox textBox in _standardTextBoxes)
            {
                // Each standard text box carries its field number in Tag; boxes whose tag is not
                // an integer are skipped.
                if (!int.TryParse(textBox.Tag.ToString(), out int fieldNumber)) continue;

                string dbName = DataEntryFields[fieldNumber].dbName;
                if (!requiredFields.Contains(dbName)) continue;
                // Only the first text box found for each required field is hooked, so no field
                // triggers the calculation twice.
                if (!dynamicCandidates.ContainsKey(dbName)) dynamicCandidates.Add(dbName, textBox);
            }
            foreach (TextBox txt in dynamicCandidates.Values) txt.TextChanged += CalculateGlassInfectionOrigin;

            // Lists the required field names that have no text box, so the user knows why the
            // origin cannot be calculated.
            if (dynamicCandidates.Count != requiredFields.Count)
            {
                var missing = requiredFields.Except(dynamicCandidates.Keys);
                string missingList = string.Join(", ", missing);
                string msg = $"{TorroTec_Resources.Resources.TheFollowingRequiredGlassFieldsAreMissingFromYourConfiguration}: {missingList}";
                MessageBox.Show(msg, TorroTec_Resources.Resources.ConfigurationProblem, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Recalculates hospital or community origin whenever one of the three hooked text boxes
        /// changes and writes the result into the origin control.
        /// </summary>
        private void CalculateGlassInfectionOrigin(object s, EventArgs e)
        {
            TextBox specDate = null;
            TextBox admDate = null;
            TextBox wardType = null;

            // A field number of 0 or less means the field is not on the form, and the matching box
            // stays null.
            if (TextBoxFieldNumber.SpecimenDate > 0) specDate = _standardTextBoxes[TextBoxFieldNumber.SpecimenDate];
            if (TextBoxFieldNumber.DateOfAdmission > 0) admDate = _standardTextBoxes[TextBoxFieldNumber.DateOfAdmission];
            if (TextBoxFieldNumber.LocationType > 0) wardType = _standardTextBoxes[TextBoxFieldNumber.LocationType];

            // The result defaults to unknown: the GLASS stratifier code when the PAHO origin field
            // exists, otherwise the localized word.
            string calcResult = TorroTec_Resources.Resources.Unknown;
            if (TextBoxFieldNumber.PAHO_InfectionOrigin > 0)
                calcResult = GLASS.Library.StratifierCodes.UNKNOWN;

            string ward = string.Empty;
            // Ward type is compared in lower case, so "ICU" and "icu" take the same branch.
            if (wardType != null) ward = wardType.Text.NullSafeLowerInvariant();

            // Relevant locations
            if (!string.IsNullOrEmpty(ward))
            {
                switch (ward ?? "")
                {
                // For the ward codes in, inx, icu, int and i, the origin depends on both dates; if
                // either date is missing or does not parse, the result stays unknown.
                case "in":
                case "inx":
                case "icu":
                case "int":
                case "i":
                    if (specDate != null && admDate != null && 
                        DateTime.TryParse(specDate.Text, out DateTime specDateValue) && 
                        DateTime.TryParse(admDate.Text, out DateTime admDateValue))
                    {
                        // The origin is worked out from the admission date, specimen date and
                        // ward; any return other than the hospital or community code leaves the
                        // result unknown.
                        string origin = modAnalysisRoutines.CalculateGLASSInfectionOrigin(admDateValue, specDateValue, ward, "");
                        switch (origin ?? "")
                        {
                        case GLASS.Library.StratifierCodes.Origin.Hospital:
                            if (TextBoxFieldNumber.PAHO_InfectionOrigin > 0)
                                calcResult = GLASS.Library.StratifierCodes.Origin.Hospital;
                            else 
                                calcResult = GLASS.Library.StratifierCodes.Origin.HospitalDesc;
                            break;
                        case GLASS.Library.StratifierCodes.Origin.Community:
                            if (TextBoxFieldNumber.PAHO_InfectionOrigin > 0)
                                calcResult = GLASS.Library.StratifierCodes.Origin.Community;
                            else
                                calcResult = GLASS.Library.StratifierCodes.Origin.CommunityDesc;
                            break;
                        }
                    }
                    break;
                // Ward codes out, com, eme, nur and o are always community. For example, ward
                // "OUT" lower-cases to "out" and gives the community code when the PAHO field
                // exists, otherwise the community description.
                case "out":
                case "com":
                case "eme":
                case "nur":
                case "o":
                    if (TextBoxFieldNumber.PAHO_InfectionOrigin > 0)
                        calcResult = GLASS.Library.StratifierCodes.Origin.Community;
                    else
                        calcResult = GLASS.Library.StratifierCodes.Origin.CommunityDesc;
                    break;
                }
            }

            // We need to identify and use the appropriate control because CALNEVIO 6 and 7 data entry are different, even though both parse text
            if (TextBoxFieldNumber.PAHO_InfectionOrigin > 0)
                _standardTextBoxes[TextBoxFieldNumber.PAHO_InfectionOrigin].Text = calcResult;
            else
                _dataEntrySections[6].Controls.Find(GlassOriginFieldControlName, false)[0].Text = calcResult; 
        }

        #endregion

        /// <summary>
        /// Resolves the full path of the BacTrack file, searching from the application path.
        /// </summary>
        internal static string FindBacTrackFilePath()
        {
            string applicationPath = Globals.ApplicationPath;
            string bacTrackFileName = modAnalysisRoutines.BacTrackFileName;
            // Copies are passed because FindFilePath takes both arguments by reference; any
            // changes it makes to them are discarded here.
            string filePath = CALNEVIO_Main.FindFilePath(ref applicationPath, ref bacTrackFileName);
            return filePath;
        }

        /// <summary>
        /// Checks the BacTrack dictionary at the application path against the form's fields and
        /// drugs, writing back any arrays the check replaces.
        /// </summary>
        private bool IsValidBacTrackDictionary()
        {
            DataField[] tempDataEntryFields = DataEntryFields;
            Drug[] tempDataEntryDrugs = DataEntryDrugs;
            CurrentDrug[] tempDataEntryCurrentDrugs = DataEntryCurrentDrugs;
            bool isValid = modAnalysisRoutines.BacTrackRoutines.CheckValidBacTrackDictionary(Globals.ApplicationPath + modAnalysisRoutines.BacTrackFileName, ref tempDataEntryFields, ref tempDataEntryDrugs, ref tempDataEntryCurrentDrugs);
            DataEntryFields = tempDataEntryFields;
            DataEntryDrugs = tempDataEntryDrugs;
            DataEntryCurrentDrugs = tempDataEntryCurrentDrugs;
            return isValid;
        }

        /// <summary>
        /// Reports whether the current data entry file is a valid dBASE file. The field list filled
        /// by the check is discarded, so only the status is returned.
        /// </summary>
        internal static dBASE_Library.dBASE_FileStatus CheckDataEntryFileStatus()
        {
            DataField[] fileFields = Array.Empty<DataField>();
            dBASE_Library.dBASE_FileStatus status = dBASE_Library.IsValid_dBASE(Globals.s_dataEntryFileInfo.FullPath, ref fileFields, false);
            return status;
        }

        /// <summary>
        /// Tells whether the current specimen code number counts as urine, keeping any change
        /// IsUrine makes to that number.
        /// </summary>
        private bool SpecimenIsUrine()
        {
            string specimenCodeNumber = DataEntrySpecimenCodeNumber;
            bool isUrine = modDatabaseTools.IsUrine(ref specimenCodeNumber);
            DataEntrySpecimenCodeNumber = specimenCodeNumber;
            return isUrine;
        }

        /// <summary>
        /// Same steps as SpecimenIsUrine: copy the specimen code number, test it, write it back and
        /// return the result.
        /// </summary>
        private bool IsUrineSpecimen()
        {
            string specimenCodeNumber = DataEntrySpecimenCodeNumber;
            bool isUrine = modDatabaseTools.IsUrine(ref specimenCodeNumber);
            DataEntrySpecimenCodeNumber = specimenCodeNumber;
            return isUrine;
        }
    }
}
