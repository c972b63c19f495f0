/*
 * Shows analysis results as a DataGridView table and a chart, with menus and buttons to save,
 * print and copy each. ResetDatabaseFieldsDisplay freezes the fixed columns and decides which
 * columns are visible. It then calls AdjustColumnAppearance, which sizes, formats and aligns each
 * grid column and remembers widths in _columnWidths, kept separately for each state of the
 * show-hidden-columns checkbox. FormatAndEnableControls then collapses or expands the table, chart
 * and legend panels from _showTable, _showGraph and the study type, and enables the matching
 * controls. The field arrays are used from index 1, so field Index always maps to grid column
 * Index - 1.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using System.Drawing;
using System.Threading;
using TorroTec;
using TorroTec.TorroTec_Resources;
using System.Windows.Forms.DataVisualization.Charting;
using System.ComponentModel;
using Microsoft.VisualBasic.CompilerServices;
using OfficeOpenXml;

namespace CALNEVIO{
	internal partial class AnalysisOutput : FormTemplate
	{
		#region Inherited methods

		/// <summary>
		/// Replaces the captions of the menus, buttons and checkbox with localized resource
		/// strings.
		/// </summary>
		protected override void ApplyTranslations()
		{
			// Menus
			this.mnuFile.Text = Resources.File1;
			this.SaveTableMenuItem.Text = Resources.SaveTable1;
			this.SaveGraphMenuItem.Text = Resources.SaveGraph1;
			this.mnuGraphOptions.Text = Resources.GraphOptions1;
			this.PrintTableMenuItem.Text = Resources.PrintTable1;
			this.PrintGraphMenuItem.Text = Resources.PrintGraph;
			this.mnuPrinterSetup.Text = Resources.PrinterSetup1;
			this.mnuSelectLanguage.Text = Resources.SelectLanguage1;
			this.mnuContinue.Text = Resources.Continue1;
			this.mnuStopAnalysis.Text = Resources.StopAnalysis1;
			this.mnuEdit.Text = Resources.Edit1;
			this.CopyTableMenuItem.Text = Resources.CopyTable;
			this.CopyGraphMenuItem.Text = Resources.CopyGraph;
			
			// Buttons
			this.cmdContinue.Text = Resources.Continue1;
			this.SaveTableButton.Text = Resources.SaveTable1;
			this.SaveGraphButton.Text = Resources.SaveGraph1;
			this.CopyTableButton.Text = Resources.CopyTable;
			this.CopyGraphButton.Text = Resources.CopyGraph;
			
			// Checkbox
			this.chkShowHiddenColumns.Text = Resources.ShowHiddenColumns;
		}
		
		/// <summary>
		/// Label for blank chart data points: the localized blank word wrapped in parentheses.
		/// </summary>
		private string BlankDataPointLabel
		{
			get
			{
				return string.Format("({0})", Resources.Blank);
			}
		}

		/// <summary>
		/// Managed members (designer components and the output DataTable) are released only on an
		/// explicit Dispose, not from a finalizer; the base class always gets its call.
		/// </summary>
		protected override void Dispose(bool Disposing)
		{
			if (Disposing) {
				components?.Dispose();
				_outputDataTable?.Dispose();
			}

			base.Dispose(Disposing);
		}
		
		#endregion
		
		/// <summary>
		/// Only the selected cells are copied; setting Handled stops further processing of the
		/// keystroke.
		/// </summary>
		private void Control_C(object s, KeyEventArgs e)
		{
			// Handle Ctrl+C keypress over the output screen.
			
			if (e.Control && e.KeyCode == Keys.C) {
				dataGrid.CopySelectedDataToClipboard();
				e.Handled = true;
			}
		}

		// Within the DataGridView, changes the column settings that require
		// some math to compute:
		//     The column width default setting
		//     The number format
		private void AdjustColumnAppearance(bool displayHiddenColumns, ref DataField[] TheDatabaseFields, ref DataFieldOtherInfo[] TheDatabaseFieldsOtherInfo)
		{
			int ColumnWidth;
            // Monospace font at the screen font's size, used for profile columns so every
            // character takes the same width.
            Font columnFont = new Font(FontFamily.GenericMonospace, Globals.s_screenFont.Font.Size);

			if (dataGrid.Columns.Count > 0)
			{
				// UBound gives the highest index, and element 0 is skipped, so the loop covers
				// fields 1..UBound against grid columns 0..UBound-1.
				for (int Index = 1, loopTo = Information.UBound(TheDatabaseFields, 1); Index <= loopTo; Index++)
				{
                    var c = dataGrid.Columns[Index - 1];

					// Set the header text.  We might need to translate it so do that first.
					string ColumnHeader = DatabaseHelper.NullSafeString(TheDatabaseFields[Index].Description);
					// A blank description leaves the grid's existing header text, which is still
					// measured below.
					if (!string.IsNullOrWhiteSpace(ColumnHeader))
					{
						c.HeaderText = DynamicTranslator.DataField(ColumnHeader);
					}

					// This code calculates the screen width of the output column.
					// First, it's based on the measurement of its header
					SizeF CurrentSize = CreateGraphics().MeasureString(c.HeaderText, Globals.s_screenFont.Font);
					// The header width becomes a lower bound, so a column is never narrower than
					// its header unless the 36-character cap applies.
					int HiddenWidth = Convert.ToInt32(CurrentSize.Width);
					if (TheDatabaseFields[Index].dbName == CommonFields.ResistanceProfiles.Profile || TheDatabaseFields[Index].dbName == CommonFields.ResistanceProfiles.ProfileLong)
                    {
						// Profile cells must use the same monospace font that their width is
						// measured with further down.
						c.CellTemplate.Style.Font = columnFont;
                    }
					
					// The needed width of the column for non-string columns we just do manually.
					// It gets a little closer that way.
					if (TheDatabaseFields[Index].dbType == FieldTypes.Date_)
					{
						// Assume the widest possible date looks 11 characters wide ("08/22-08/2009")
						CurrentSize = CreateGraphics().MeasureString(new string('W', 11), Globals.s_screenFont.Font);
						ColumnWidth = Convert.ToInt32(CurrentSize.Width);
					}
					else if (TheDatabaseFields[Index].dbType == FieldTypes.Boolean_)
					{
						CurrentSize = CreateGraphics().MeasureString(new string('W', 8), Globals.s_screenFont.Font);
						ColumnWidth = Convert.ToInt32(CurrentSize.Width);
						// Only Boolean columns are switched to automatic sorting here.
						c.SortMode = DataGridViewColumnSortMode.Automatic;
					}
					else if (TheDatabaseFields[Index].dbType == FieldTypes.Antibiotic)
					{
						// Assume the widest antibiotic column looks 4 characters wide.
						CurrentSize = CreateGraphics().MeasureString(new string('W', 4), Globals.s_screenFont.Font);
						ColumnWidth = Convert.ToInt32(CurrentSize.Width);
					}
					// Special case for profile columns - these use a monospace font
					else if (TheDatabaseFields[Index].dbName == CommonFields.ResistanceProfiles.Profile || TheDatabaseFields[Index].dbName == CommonFields.ResistanceProfiles.ProfileLong)
					{
						// _longestStrings must hold an entry for every field name that reaches
						// this branch or the else branch. Spaces are replaced with 'W', one of the
						// widest letters, so each position is measured at full width.
						CurrentSize = CreateGraphics().MeasureString(_longestStrings[TheDatabaseFields[Index].dbName].Replace(" ", "W"), columnFont);
						ColumnWidth = Convert.ToInt32(CurrentSize.Width);
					}
					else
					{
						CurrentSize = CreateGraphics().MeasureString(_longestStrings[TheDatabaseFields[Index].dbName].Replace(" ", "W"), Globals.s_screenFont.Font);
						ColumnWidth = Convert.ToInt32(CurrentSize.Width);
					}

					// If decimal rounding is required, set the number format accordingly.
					if (TheDatabaseFieldsOtherInfo[Index].DecimalPoint > 0)
					{
                        // DecimalPoint 2 gives the format "0.##": 3.456 shows as 3.46 and 3.5 as
                        // 3.5, since '#' drops trailing zeros.
                        c.DefaultCellStyle.Format = "0." + new string('#', TheDatabaseFieldsOtherInfo[Index].DecimalPoint);
                    }
					
					// Give one more character so the screen shows some buffer.
					CurrentSize = CreateGraphics().MeasureString(new string('W', 1), Globals.s_screenFont.Font);
					// Example: if one W measures 10 px, three measure 28 and thirty-six measure
					// 340, then a header of 50 and data of 80 give max 80, plus 10 = 90, which
					// stays within 28..340, so the width is 90.
					int WSize = Convert.ToInt32(CurrentSize.Width);
					CurrentSize = CreateGraphics().MeasureString(new string('W', 3), Globals.s_screenFont.Font);
					int MinimumWidth = Convert.ToInt32(CurrentSize.Width);
					CurrentSize = CreateGraphics().MeasureString(new string('W', 36), Globals.s_screenFont.Font);
					int MaximumWidth = Convert.ToInt32(CurrentSize.Width);

					// Ensure that the width falls within reasonable bounds - between 3 and 36 characters.
					ColumnWidth = Math.Max(HiddenWidth, ColumnWidth);
					ColumnWidth += WSize;
					ColumnWidth = Math.Max(MinimumWidth, ColumnWidth);
					ColumnWidth = Math.Min(MaximumWidth, ColumnWidth);

                    if (
						c.HeaderText == "Antibiotic class" ||
						c.HeaderText == "Antibiotic subclass")
					{
						c.Width = this.dataGrid.Columns[1].Width;
					}

					// walk the array of changes and see if we've already adjusted it once before

					int displayFlagArrayOffset = 0;
					// Row 0 of _columnWidths holds widths for the normal view and row 1 for the
					// view with hidden columns shown.
					if (displayHiddenColumns)
					{
						displayFlagArrayOffset = 1;
					}

					// if this is initial draw, things will be empty
					if (_columnWidths[displayFlagArrayOffset, c.Index].OriginalWidth == 0)
					{
						ColumnWidth = ColumnWidth;
					}
					else if (_columnWidths[displayFlagArrayOffset, c.Index].NewWidth == 0)
					{
						ColumnWidth = _columnWidths[displayFlagArrayOffset, c.Index].OriginalWidth;
					}
					else
					{
						ColumnWidth = _columnWidths[displayFlagArrayOffset, c.Index].NewWidth;
					}

					c.Width = ColumnWidth;
					
					// The chosen width is stored and NewWidth is cleared, so the next call reuses
					// this width unless NewWidth is set again.
					_columnWidths[displayFlagArrayOffset, c.Index].OriginalWidth = ColumnWidth;
					_columnWidths[displayFlagArrayOffset, c.Index].NewWidth = 0;
					
					// Set the alignment for the column.
					switch (TheDatabaseFieldsOtherInfo[Index].DataAlignment ?? "")
					{
                        case "CENTER":
                            c.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                            break;
						case "LEFT":
                            c.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                            break;
                        case "RIGHT":
                            c.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                            break;
					}
					// Headers are always centred, whatever the data alignment.
					c.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
				}
			}
		}

		// Resets the available data fields based on whether to display all hidden columns 
		// or only the non-hidden columns.  Used on an Isolate Listing output only.  This
		// procedure is used by both the "show hidden columns" checkbox as well as the initial
		// setting of available data fields on this analysis.
		private void ResetDatabaseFieldsDisplay(bool displayHiddenColumns)
		{
			// calculate the *real* last fixed data column offset and freeze the columns up to it

			if (_databaseFieldsOtherInfo
                .Skip(1)
				.Any(c => (c.ColumnScreenStatus ?? "") == "FIXED"))
            {
				// Finds the last FIXED field after element 0 and freezes the grid column that
				// matches it. The DataGridView also freezes every column to its left, and the
				// wider divider marks the frozen edge.
				DataFieldOtherInfo finalFreewareColumn = _databaseFieldsOtherInfo
					.Skip(1)
					.Last(c => (c.ColumnScreenStatus ?? "") == "FIXED");
				int lastFreewareColumnOffset = _databaseFieldsOtherInfo.ToList().IndexOf(finalFreewareColumn);

				DataGridViewColumn column = this.dataGrid.Columns[lastFreewareColumnOffset - 1]; // grid columns are 0 indexed
				column.Frozen = true;
				column.DividerWidth = 3;
			}
            for (int Index = 1, loopTo = _databaseFields.Count() - 1; Index <= loopTo; Index++)
			{
                // Show every column when displaying hidden columns.  Otherwise show
                // antibiotic columns with data on an isolate listing and hidable columns
                // with data, and hide hidden columns and hidable columns without data.
                Boolean columnShouldBeShown = true;

                // In the normal view, antibiotic columns with data stay shown on an isolate
                // listing. Otherwise a HIDABLE column is shown only if it has data, a HIDDEN
                // column is hidden, and any other status, including null, is shown. For example, a
                // HIDABLE antibiotic column with no data is hidden.
                if (!displayHiddenColumns)
                {
                    if (Globals.Analysis.Study != AnalysisStudyTypes.IsolateListing ||
                            (_databaseFields[Index].dbType != FieldTypes.Antibiotic || !_columnHasData[Index]))
                    {
                        if (_databaseFieldsOtherInfo[Index].ColumnScreenStatus != "HIDABLE" || !_columnHasData[Index])
                        {
                            if (_databaseFieldsOtherInfo[Index].ColumnScreenStatus != "HIDABLE")
                            {
                                columnShouldBeShown = _databaseFieldsOtherInfo[Index].ColumnScreenStatus != "HIDDEN";
                            }
                            else
                                columnShouldBeShown = false;
                        }
                    }
                }

				this.dataGrid.Columns[Index - 1].Visible = columnShouldBeShown;
			}

			// Scatterplot studies skip this sizing and formatting, so their grid columns keep
			// their current widths.
			if (Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotSameTestMethod && Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotDifferentTestMethod)
			{
				AdjustColumnAppearance(displayHiddenColumns, ref _databaseFields, ref _databaseFieldsOtherInfo);

			}
		}
		private void ChkShowHiddenColumns_CheckedChanged(Object eventSender, EventArgs eventArgs)
		{
			this.Cursor = Cursors.WaitCursor;
			// Column visibility and widths must be set before the panels are laid out again.
			ResetDatabaseFieldsDisplay(((CheckBox)eventSender).Checked);
			FormatAndEnableControls();
			this.Cursor = Cursors.Arrow;
		}

		private void CmdContinue_Click(Object eventSender, EventArgs eventArgs)
		{
			// Hide the data output panel
			this.Visible = false;
			dataGrid.Visible = false;
			// Clearing _showTable before Close means any later layout pass keeps the table panel
			// collapsed.
			this._showTable = false;
			this.Close();
		}

		private void CmdCopy_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			this.CopyTable();
		}

		private void CopyTable()
		{
			dataGrid.CopyDataGridToClipboard();
		}

		private void CopyGraphButtonClick(object s, EventArgs e) => CopyGraph();

		private void CopyGraph()
		{
			// The chart is rendered on its own UI thread through Invoke, saved as a BMP into a
			// memory stream, and loaded back as a Bitmap.
			var bitMap = (Bitmap)GraphicalOutput.Invoke((Func<Bitmap>)(() =>
			{
				using (var stream = new System.IO.MemoryStream())
				{
					this.GraphicalOutput.SaveImage(stream, System.Windows.Forms.DataVisualization.Charting.ChartImageFormat.Bmp);
					using (var streamBitmap = new Bitmap(stream))
					{
						return new Bitmap(streamBitmap);
					}
				}
			}));

			// The clipboard needs a single-threaded apartment, so a dedicated STA thread sets the
			// image. Join blocks the caller until it finishes.
			var t = new Thread(() =>
			{
				Clipboard.Clear();
				if (bitMap != null)
				{
					Clipboard.SetImage(bitMap);
				}
			});

			t.SetApartmentState(ApartmentState.STA);
			t.Start();
			t.Join();
		}

		private void FormatAndEnableControls()
		{
			// Format the screen which controls data/graph/both is displayed.
			
			// First decide whether we're displaying the data or not.
			MainSplitterPanel.Panel1Collapsed = !_showTable;
			// Table actions need the table panel to be shown and at least one row; graph actions
			// depend only on _showGraph.
			SaveTableButton.Enabled = _showTable && dataGrid.RowCount > 0;
			PrintTableMenuItem.Enabled = _showTable && dataGrid.RowCount > 0;
			CopyTableButton.Enabled = _showTable && dataGrid.RowCount > 0;
			CopyTableMenuItem.Enabled = _showTable && dataGrid.RowCount > 0;
			SaveTableMenuItem.Enabled = _showTable && dataGrid.RowCount > 0;
			
			// Now decide if we're displaying the graph or not.
			MainSplitterPanel.Panel2Collapsed = !_showGraph;
			PrintGraphMenuItem.Enabled = _showGraph;
			CopyGraphButton.Enabled = _showGraph;
			SaveGraphButton.Enabled = _showGraph;
			CopyGraphMenuItem.Enabled = _showGraph;
			SaveGraphMenuItem.Enabled = _showGraph;
			
			// Now decide if to display the graph and data legends.
			if (Globals.Analysis.Study == AnalysisStudyTypes.ResistanceProfiles || (Globals.Analysis.Study == AnalysisStudyTypes.ScatterplotSameTestMethod || Globals.Analysis.Study == AnalysisStudyTypes.ScatterplotDifferentTestMethod) && Globals.s_analysisOptions.RegressionLine) {
				ButtonsAndLegendSplitterPanel.Panel2Collapsed = false;
				LegendSplitter.Panel1Collapsed = Globals.s_criteria.Count() <= 1 && !(Globals.s_drugCriteria.Count() > 1);
				LegendSplitter.Panel2Collapsed = !(Globals.Analysis.Study == AnalysisStudyTypes.ResistanceProfiles);
            }
			else if (Globals.s_criteria.Count() > 1 || Globals.s_drugCriteria.Count() > 1)
			{
				ButtonsAndLegendSplitterPanel.Panel2Collapsed = false;
				LegendSplitter.Panel1Collapsed = Globals.s_criteria.Count() <= 1 && !(Globals.s_drugCriteria.Count() > 1);
				LegendSplitter.Panel2Collapsed = true;
			}
			else
			{
				// With no legend, the container shrinks to the height of the buttons panel.
				int LegendHeight = ButtonsAndLegendSplitterPanel.Panel1.Height;
				ButtonsAndLegendSplitterPanel.Panel2Collapsed = true;
				ButtonsAndLegendSplitterPanel.Height = LegendHeight;
			}
			
			// The main area is placed 8 px below the buttons and legend, and its height is the
			// form height less that top edge and 40 px.
			MainSplitterPanel.Top = ButtonsAndLegendSplitterPanel.Bottom + 8;
			MainSplitterPanel.Height = Height - MainSplitterPanel.Top - 40;

			// A qualitative same-method scatterplot with at most one criterion collapses the
			// buttons, legend and table panels, leaving the chart.
			if (Globals.Analysis.Study == AnalysisStudyTypes.ScatterplotSameTestMethod && Globals.Analysis.ScatterPlotQualitative)
			{
				//hide the "main" panel to make room for the descriptive text at the top
				if (Globals.s_criteria.Count() <= 1)
				{
					ButtonsAndLegendSplitterPanel.Panel1Collapsed = true;
					ButtonsAndLegendSplitterPanel.Panel2Collapsed = true;
					MainSplitterPanel.Panel1Collapsed = true;
				}
			}
		}
	}
}
