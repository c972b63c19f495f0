/*
 * Shows a delimited export file in a read-only grid that can be narrowed by organism, specimen
 * type and animal species. On Load the form checks that the file exists and parses it into a
 * DataTable whose first record supplies the column names. It then fills each filter combo box with
 * the distinct values seen, and only after that binds the grid through a BindingSource. Each combo
 * box change rebuilds that BindingSource's row filter and refreshes the row-count label.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic.FileIO;
using TorroTec;

namespace CALNEVIO.TelviRen
{
	public partial class OutputDisplay : FormTemplate
	{

		public OutputDisplay(string outputFileName_)
		{
			InitializeComponent();
			this.OutputFileName = outputFileName_;
		}

		private string OutputFileName { get; set; }
		/// <summary>
		/// Stays false until the data is loaded. Setting the combo box data sources inside
		/// LoadDataFile raises SelectedValueChanged, and this flag stops ApplyFiltering from
		/// running while _validationBindingSource is still null.
		/// </summary>
		private bool Initialized { get; set; }
		/// <summary>
		/// Maps each header name to its column type and its field position, so each data row is
		/// read by index in header order.
		/// </summary>
		private Dictionary<string, Tuple<Type, int>> HeaderColumns { get; set; } = new Dictionary<string, Tuple<Type, int>>();

		public void LoadHandler(object s, EventArgs e)
		{
			if (!System.IO.File.Exists(this.OutputFileName))
			{
				MessageBox.Show(TorroTec.TorroTec_Resources.Resources.TheFileWasNotFound + "\t" + this.OutputFileName);
				this.Close();
				return;
			}
			ResizeRedraw = true;
			LoadDataFile();
			Initialized = true;
			_validationBindingSource = new BindingSource() { DataSource = _validationDataTable };
			OutputDisplayDataGrid.DataSource = _validationBindingSource;
			UpdateRowCount();
			WindowState = FormWindowState.Maximized;
		}

		protected override void ApplyTranslations()
		{
			this.Text = TorroTec.TorroTec_Resources.Resources.ExportedData;
			OrganismFilterLabel.Text = TorroTec.TorroTec_Resources.Resources.Organism;
			SpecimenFilterLabel.Text = TorroTec.TorroTec_Resources.Resources.SpecimenType;
			AnimalSpeciesFilterLabel.Text = DynamicTranslator.DataField("Animal species");
			RowCountLabel.Text = TorroTec.TorroTec_Resources.Resources.RowCount;
			CopyTableButton.Text = TorroTec.TorroTec_Resources.Resources.CopyTable;
			CloseFormButton.Text = TorroTec.TorroTec_Resources.Resources.Close1;
		}

		private void LoadDataFile()
		{
			var organisms = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);
			var specimens = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);
			var animalSpecies = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);
			using (var fieldParser = new TextFieldParser(OutputFileName) { TextFieldType = FieldType.Delimited, HasFieldsEnclosedInQuotes = true })
			{
				fieldParser.SetDelimiters(Constants.Delimiter.ToString());
				var headerLine = true;
				string[] currentFields = null;
				while (!fieldParser.EndOfData)
				{
					currentFields = fieldParser.ReadFields();
					if (headerLine)
					{
						headerLine = false;
						_validationDataTable = new System.Data.DataTable();
						for (int i = 0, loopTo = currentFields.Length - 1; i <= loopTo; i++)
						{
							var columnName = currentFields[i];
							var columnType = typeof(string);
							// Only SPECIMEN_DATE gets a DateTime column; every other column stays
							// a string.
							if ((columnName ?? "") == "SPECIMEN_DATE")
							{
								columnType = typeof(DateTime);
							}
							_validationDataTable.Columns.Add(columnName, columnType);
							HeaderColumns.Add(columnName, new Tuple<Type, int>(columnType, i));
						}
					}
					else
					{
						var newRow = _validationDataTable.NewRow();
						foreach (var kvp in HeaderColumns)
						{
							var currentValue = currentFields[kvp.Value.Item2];
							var valueType = kvp.Value.Item1;
							if (valueType == typeof(string))
							{
								newRow[kvp.Key] = currentValue;
								// Distinct filter values are gathered case-insensitively, so
								// "Cattle" and "cattle" give one entry, keeping the spelling met
								// first.
								if ((kvp.Key ?? "") == "MICROORG" && !organisms.Contains(currentValue))
								{
									organisms.Add(currentValue);
								}
								else if ((kvp.Key ?? "") == "SPECIMEN" && !specimens.Contains(currentValue))
								{
									specimens.Add(currentValue);
								}
								else if ((kvp.Key ?? "") == "SPECIES" && !animalSpecies.Contains(currentValue))
								{
									animalSpecies.Add(currentValue);
								}
							}
							else if (valueType == typeof(DateTime) && DateTime.TryParseExact(currentValue, Constants.DateFormatString, null, DateTimeStyles.None, out var outValue))
							{
								newRow[kvp.Key] = outValue;
							}
						}
						_validationDataTable.Rows.Add(newRow);
					}
				}
			}
			_validationDataTable.AcceptChanges();
			var organismsList = (from o in organisms
								 orderby o
								 select o).ToList();
			// The all-results entry is inserted after sorting so it sits first and is the initial
			// selection, which ApplyFiltering reads as no filter on that column.
			organismsList.Insert(0, TorroTec.TorroTec_Resources.Resources.AllResults);
			OrganismFilterComboBox.DataSource = organismsList;
			var specimensList = (from s in specimens
								 orderby s
								 select s).ToList();
			specimensList.Insert(0, TorroTec.TorroTec_Resources.Resources.AllResults);
			SpecimenFilterComboBox.DataSource = specimensList;
			var animalSpeciesList = (from a in animalSpecies
									 orderby a
									 select a).ToList();
			animalSpeciesList.Insert(0, TorroTec.TorroTec_Resources.Resources.AllResults);
			AnimalSpeciesFilterComboBox.DataSource = animalSpeciesList;
		}

		private void ApplyFiltering(object s, EventArgs e)
		{
			if (Initialized)
			{
				// Each selection becomes one comparison term, or an empty string when the
				// all-results entry is chosen. The value goes through EscapeRowFilterTerm before
				// being put in quotes.
				var organismFilterTerm = DatabaseHelper.NullSafeString(OrganismFilterComboBox.SelectedValue);
				if ((organismFilterTerm ?? "") == (TorroTec.TorroTec_Resources.Resources.AllResults ?? ""))
				{
					organismFilterTerm = string.Empty;
				}
				else
				{
					organismFilterTerm = string.Format("[{0}] = '{1}'", "MICROORG", organismFilterTerm.EscapeRowFilterTerm());
				}
				var specimenFilterTerm = DatabaseHelper.NullSafeString(SpecimenFilterComboBox.SelectedValue);
				if ((specimenFilterTerm ?? "") == (TorroTec.TorroTec_Resources.Resources.AllResults ?? ""))
				{
					specimenFilterTerm = string.Empty;
				}
				else
				{
					specimenFilterTerm = string.Format("[{0}] = '{1}'", "SPECIMEN", specimenFilterTerm.EscapeRowFilterTerm());
				}
				var animalSpeciesFilterTerm = DatabaseHelper.NullSafeString(AnimalSpeciesFilterComboBox.SelectedValue);
				if ((animalSpeciesFilterTerm ?? "") == (TorroTec.TorroTec_Resources.Resources.AllResults ?? ""))
				{
					animalSpeciesFilterTerm = string.Empty;
				}
				else
				{
					animalSpeciesFilterTerm = string.Format("[{0}] = '{1}'", "SPECIES", animalSpeciesFilterTerm.EscapeRowFilterTerm());
				}
				// Empty terms are dropped before joining. For example, organism "E. coli", all
				// specimens and species "Cattle" give [MICROORG] = 'E. coli' AND [SPECIES] =
				// 'Cattle'.
				var rowFilter = String.Join(" AND ", new[]{
					organismFilterTerm,
					specimenFilterTerm,
					animalSpeciesFilterTerm
				}.Where(f => !String.IsNullOrEmpty(f)));
				if (String.IsNullOrEmpty(rowFilter))
				{
					_validationBindingSource.RemoveFilter();
				}
				else
				{
					_validationBindingSource.Filter = rowFilter;
				}
				UpdateRowCount();
			}
		}

		#region CopyTable

		private void CopyTableButton_Click(object sender, EventArgs e)
		{
			// The grid is bound to the filtered BindingSource, so selecting all copies only the
			// rows now shown, with header text included by the grid's clipboard mode.
			this.OutputDisplayDataGrid.SelectAll();
			var clipboardContent = this.OutputDisplayDataGrid.GetClipboardContent();
			// GetClipboardContent returns null when no cells are selected, as with an empty
			// filtered view, and the clipboard is then left as it was.
			if (clipboardContent != null)
			{
				Clipboard.SetDataObject(clipboardContent);
			}
		}

		#endregion

		private void UpdateRowCount()
		{
			// BindingSource.Count counts rows after the current filter, so the label shows the
			// visible rows rather than the file total.
			this.RowCountLabel.Text = string.Format("{0} {1}", TorroTec.TorroTec_Resources.Resources.RowCount, _validationBindingSource.Count);
		}
	}
}
