/*
 * Checks one value typed in data entry (a text box or a cell of the table view) against its data
 * field. Callers: DataEntryForm.Validation.cs (CheckValidTextBoxEntry), DataEntryForm.RecordEditing.cs (table edit);
 * the VB twins frmDataEntry.Validation.vb and frmDataEntry.IsolateFields.vb call it the same way.
 */
using System;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        /// <summary>
        /// Checks theEntry for the field theDataFields[theFieldNumber] and returns true when it can
        /// be stored. A blank entry is valid. Dates and numbers must parse (a date is rewritten in
        /// the short date form, and a date after today sets outOfRange); an organism code must be
        /// known, and then fills the organism and its name into dataDescription; a ward fills its
        /// name, institution, department and location type; institution, department and location
        /// type are kept in their by-ref values, and a specimen type gives its name and type number.
        /// Other coded fields take their description from the code grid. An invalid entry is
        /// reported in a message box when showMessage is set. The two dates and the list box are
        /// passed on by the callers and not needed here.
        /// </summary>
        public static bool CheckValidEntry(ref string theEntry, ref int theFieldNumber, ref bool showMessage, ref string dataDescription, ref bool outOfRange, ref DataField[] theDataFields, ref string dataEntryInstitution, ref string dataEntryDepartment, ref string dataEntryLocationType, ref string dataEntrySpecimenCodeNumber, ref Organism dataEntryOrganism, DateTime startDate, DateTime endDate, ref ListBox codeValueListBox, ref DoubleBufferedDataGridView codeDataGridView)
        {
            string entry = (theEntry ?? string.Empty).Trim();
            DataField field = theDataFields[theFieldNumber];
            string fieldType = field.dbType ?? string.Empty;
            bool valid = true;
            string message = TorroTec.TorroTec_Resources.Resources.InvalidEntry;
            outOfRange = false;

            if (entry.Length == 0)
            {
                theEntry = entry;
                return true;
            }

            if (fieldType == FieldTypes.Date_)
            {
                if (DateTime.TryParse(entry, CultureInfo.CurrentCulture, DateTimeStyles.None, out DateTime date))
                {
                    entry = date.ToShortDateString();
                    outOfRange = date.Date > DateTime.Today;
                    valid = !outOfRange;
                }
                else
                {
                    valid = false;
                }
                message = TorroTec.TorroTec_Resources.Resources.InvalidDate;
            }
            else if (fieldType == FieldTypes.Integer_ || fieldType == FieldTypes.Long_ || fieldType == FieldTypes.Byte_)
            {
                valid = long.TryParse(entry, NumberStyles.Integer, CultureInfo.CurrentCulture, out _);
            }
            else if (fieldType == FieldTypes.Numeric || fieldType == FieldTypes.Single_ || fieldType == FieldTypes.Double_ || fieldType == FieldTypes.Currency)
            {
                valid = double.TryParse(entry, NumberStyles.Float, CultureInfo.CurrentCulture, out _);
            }
            else
            {
                switch (field.dbName ?? string.Empty)
                {
                    case CommonFields.Microbiology.Organism:
                        {
                            Organism organism = dataEntryOrganism;
                            organism.Code = entry.ToLowerInvariant();
                            valid = CodeLookup.MatchOrganism(ref organism, Globals.s_allOrganismsTable);
                            if (valid)
                            {
                                entry = organism.Code;
                                dataEntryOrganism = organism;
                                dataDescription = organism.Name;
                            }
                            break;
                        }

                    case CommonFields.Location.Ward:
                        {
                            // A known ward also gives its institution, department and location type.
                            string code = entry;
                            Location location = (Globals.s_locations ?? new Location[0]).Skip(1).FirstOrDefault(l => string.Equals(l.LocationCode, code, StringComparison.OrdinalIgnoreCase));
                            if (!string.IsNullOrEmpty(location.LocationCode))
                            {
                                dataDescription = location.LocationName;
                                dataEntryInstitution = location.LocationInstitution;
                                dataEntryDepartment = location.PatientDepartment;
                                dataEntryLocationType = location.LocationType;
                            }
                            break;
                        }

                    case CommonFields.Location.Institution:
                        dataEntryInstitution = entry;
                        break;

                    case CommonFields.Location.Department:
                        dataEntryDepartment = entry;
                        break;

                    case CommonFields.Location.WardType:
                        dataEntryLocationType = entry;
                        break;

                    case CommonFields.Specimen.SpecimenType:
                        {
                            string code = entry;
                            Specimen specimen = (Globals.s_specimens ?? new Specimen[0]).FirstOrDefault(s => string.Equals(s.SpecimenCode, code, StringComparison.OrdinalIgnoreCase));
                            dataEntrySpecimenCodeNumber = specimen.SpecimenTypeNumber ?? string.Empty;
                            if (!string.IsNullOrEmpty(specimen.SpecimenName))
                            {
                                dataDescription = specimen.SpecimenName;
                            }
                            break;
                        }

                    default:
                        {
                            // A coded field shows its codes in the code grid (CODE, DESCRIPTION); a
                            // code found there gives its description.
                            if (codeDataGridView?.DataSource is System.Data.DataTable codes && codes.Columns.Contains("CODE") && codes.Columns.Contains("DESCRIPTION"))
                            {
                                string code = entry;
                                System.Data.DataRow row = codes.Rows.Cast<System.Data.DataRow>().FirstOrDefault(r => string.Equals(Convert.ToString(r["CODE"]), code, StringComparison.OrdinalIgnoreCase));
                                if (row != null)
                                {
                                    dataDescription = Convert.ToString(row["DESCRIPTION"]);
                                }
                            }
                            break;
                        }
                }

                // Text longer than the field is cut to its length.
                if (valid && field.dbLength > 0 && entry.Length > field.dbLength)
                {
                    entry = entry.Substring(0, field.dbLength);
                }
            }

            if (!valid)
            {
                if (showMessage)
                {
                    _ = Interaction.MsgBox(message + ": " + entry + "\r\r" + TorroTec.TorroTec_Resources.Resources.PleaseReEnter, MsgBoxStyle.OkOnly);
                }
                return false;
            }

            theEntry = entry;
            return true;
        }
    }
}
