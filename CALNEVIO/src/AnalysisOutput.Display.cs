/*
 * Handles the display side of the analysis output form. It sets translated captions, sizes,
 * formats and aligns the result grid's columns, decides which columns are visible, and enables or
 * collapses the table, graph and legend areas. Toggling the hidden-columns checkbox runs
 * ResetDatabaseFieldsDisplay, which freezes columns, sets visibility and, except for scatterplots,
 * calls AdjustColumnAppearance. FormatAndEnableControls then refreshes the layout. Column widths
 * are remembered in _columnWidths, with a separate row for each checkbox state, so each view keeps
 * its own widths. The copy commands put the table, the selected cells or a bitmap of the chart on
 * the clipboard.
 */
using System;
using System.IO;
using System.Data.SQLite;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using TorroTec;
using Exception = System.Exception;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    partial class AnalysisOutput : FormTemplate
    {
        #region data members

        /// <summary>
        /// Wraps the translated resource text in parentheses; if the resource reads Blank, the
        /// label is "(Blank)".
        /// </summary>
        private string BlankDataPointLabel => $"({Resources.Blank})";
        #endregion data members

        #region public methods

        /// <summary>
        /// Assigns every menu, button and checkbox caption from the current Resources. The Continue
        /// text goes to both the menu item and the button, and the save and copy texts are shared
        /// by their menu and button pairs.
        /// </summary>
        protected override void ApplyTranslations()
        {
            mnuFile.Text = Resources.File1;
            SaveTableMenuItem.Text = Resources.SaveTable1;
            SaveGraphMenuItem.Text = Resources.SaveGraph1;
            mnuGraphOptions.Text = Resources.GraphOptions1;
            PrintTableMenuItem.Text = Resources.PrintTable1;
            PrintGraphMenuItem.Text = Resources.PrintGraph;
            mnuPrinterSetup.Text = Resources.PrinterSetup1;
            mnuSelectLanguage.Text = Resources.SelectLanguage1;
            mnuContinue.Text = Resources.Continue1;
            mnuStopAnalysis.Text = Resources.StopAnalysis1;
            mnuEdit.Text = Resources.Edit1;
            CopyTableMenuItem.Text = Resources.CopyTable;
            CopyGraphMenuItem.Text = Resources.CopyGraph;
            cmdContinue.Text = Resources.Continue1;
            SaveTableButton.Text = Resources.SaveTable1;
            SaveGraphButton.Text = Resources.SaveGraph1;
            CopyTableButton.Text = Resources.CopyTable;
            CopyGraphButton.Text = Resources.CopyGraph;
            chkShowHiddenColumns.Text = Resources.ShowHiddenColumns;
        }

        /// <summary>
        /// Managed resources, the designer container and the output data table, are released only
        /// when Disposing is true; the base call runs in both cases.
        /// </summary>
        protected override void Dispose(bool Disposing)
        {
            if (Disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }

                // The table may never have been created, so a null reference is skipped rather
                // than dereferenced.
                _outputDataTable?.Dispose();
            }
            base.Dispose(Disposing);
        }

        /// <summary>
        /// Ctrl+C copies only the selected cells, unlike CopyTable, which copies the whole grid.
        /// Marking the key as handled keeps it from being processed further.
        /// </summary>
        private void Control_C(object  s, KeyEventArgs e)
        {
            if (e.Control && e.KeyCode == Keys.C)
            {
            	dataGrid.CopySelectedDataToClipboard();
            	e.Handled = true;
            }
        }
        #endregion public methods

        #region methods
        /// <summary>
        /// Fields are 1-based, and field i drives grid column i-1. A column's width starts as the
        /// larger of its header width and a type-based width. One 'W' of padding is added, and the
        /// result is clamped between the widths of 3 and 36 'W's. A remembered width in
        /// _columnWidths then overrides this. Example: a header 60 px wide on a date column
        /// measured at 80 px, with 'W' at 12 px, gives 80 + 12 = 92, which lies inside the clamp.
        /// </summary>
        private void AdjustColumnAppearance(bool displayHiddenColumns, ref DataField[] TheDatabaseFields, ref DataFieldOtherInfo[] TheDatabaseFieldsOtherInfo)
        {
            int windowsWidth;
            int actualWidth;
            string holdString;
            int ipadwidth;
            int fourSpaceWidth;
            int fortyWidth;

            // Built at the screen font's size, so profile cells and their width measurement use
            // the same monospace metrics.
            var monoFont = new Font(FontFamily.GenericMonospace, Globals.s_screenFont.Font.Size);

            if (dataGrid.Columns.Count > 0)
            {
                // UBound returns the highest index of the array, and index 0 is skipped, so the
                // loop covers fields 1 to UBound.
                for (int i = 1, loopTo = Microsoft.VisualBasic.Information.UBound(TheDatabaseFields, 1); i <= loopTo; i++)
                {
                    DataGridViewColumn thisDataGridViewColumn = dataGrid.Columns[i - 1];
                    holdString = DatabaseHelper.NullSafeString(TheDatabaseFields[i].Description);
                    // A blank description leaves the grid's existing header text in place.
                    if (!string.IsNullOrWhiteSpace(holdString)) thisDataGridViewColumn.HeaderText = DynamicTranslator.DataField(holdString);

                    // Screen header width
                    SizeF adjustedSize = CreateGraphics().MeasureString(thisDataGridViewColumn.HeaderText, Globals.s_screenFont.Font);
                    // Holds the measured header text width, which later acts as the lower bound
                    // for the column width.
                    fourSpaceWidth = Convert.ToInt32(adjustedSize.Width);
                    // Screen profile width, use monospace
                    if ((TheDatabaseFields[i].dbName ?? "") == (CommonFields.ResistanceProfiles.Profile ?? "") ||
                        (TheDatabaseFields[i].dbName ?? "") == (CommonFields.ResistanceProfiles.ProfileLong ?? ""))
                    {
                        thisDataGridViewColumn.CellTemplate.Style.Font = monoFont;
                    }

                    // Fixed-type columns reserve a set number of 'W's: 11 for dates, 8 for
                    // booleans and 4 for antibiotics. Boolean columns also get automatic sorting.
                    switch (TheDatabaseFields[i].dbType ?? "")
                    {
                        case var @case when @case == (FieldTypes.Date_ ?? ""):
                            {
                                adjustedSize = CreateGraphics().MeasureString(new string('W', 11), Globals.s_screenFont.Font);
                                windowsWidth = Convert.ToInt32(adjustedSize.Width);
                                break;
                            }

                        case var case1 when case1 == (FieldTypes.Boolean_ ?? ""):
                            {
                                adjustedSize = CreateGraphics().MeasureString(new string('W', 8), Globals.s_screenFont.Font);
                                windowsWidth = Convert.ToInt32(adjustedSize.Width);
                                thisDataGridViewColumn.SortMode = DataGridViewColumnSortMode.Automatic;
                                break;
                            }

                        case var case2 when case2 == (FieldTypes.Antibiotic ?? ""):
                            {
                                adjustedSize = CreateGraphics().MeasureString(new string('W', 4), Globals.s_screenFont.Font);
                                windowsWidth = Convert.ToInt32(adjustedSize.Width);
                                break;
                            }

                        default:
                            {
                                // Screen profile size, check monospace once more
                                if ((TheDatabaseFields[i].dbName ?? "") == (CommonFields.ResistanceProfiles.Profile ?? "") || (TheDatabaseFields[i].dbName ?? "") == (CommonFields.ResistanceProfiles.ProfileLong ?? ""))
                                {
                                    adjustedSize = CreateGraphics().MeasureString(_longestStrings[TheDatabaseFields[i].dbName].Replace(" ", "W"), monoFont);
                                    windowsWidth = Convert.ToInt32(adjustedSize.Width);
                                }
                                else
                                {
                                    adjustedSize = CreateGraphics().MeasureString(_longestStrings[TheDatabaseFields[i].dbName].Replace(" ", "W"), Globals.s_screenFont.Font);
                                    windowsWidth = Convert.ToInt32(adjustedSize.Width);
                                }

                                break;
                            }
                    }

                    // A DecimalPoint of 2 gives the format "0.##", which shows up to two decimals
                    // and drops trailing zeros. A value of 0 or less leaves the format unchanged.
                    if (TheDatabaseFieldsOtherInfo[i].DecimalPoint > 0)
                    {
                        thisDataGridViewColumn.DefaultCellStyle.Format = "0." + new string('#', TheDatabaseFieldsOtherInfo[i].DecimalPoint);
                    }

                    adjustedSize = CreateGraphics().MeasureString(new string('W', 1), Globals.s_screenFont.Font);
                    ipadwidth = Convert.ToInt32(adjustedSize.Width);

                    adjustedSize = CreateGraphics().MeasureString(new string('W', 3), Globals.s_screenFont.Font);
                    fortyWidth = Convert.ToInt32(adjustedSize.Width);  // make sure column not too narrow

                    adjustedSize = CreateGraphics().MeasureString(new string('W', 36), Globals.s_screenFont.Font);
                    int maximumWidth = Convert.ToInt32(adjustedSize.Width);

                    // Takes the larger of header and content width, adds padding, then applies the
                    // 3-W minimum and 36-W maximum in that order, so the maximum wins.
                    windowsWidth = Math.Max(fourSpaceWidth, windowsWidth);
                    windowsWidth += ipadwidth;   // must have spacing
                    windowsWidth = Math.Max(fortyWidth, windowsWidth);
                    windowsWidth = Math.Min(maximumWidth, windowsWidth);

                    if (thisDataGridViewColumn.HeaderText == "Antibiotic class" ||
                        thisDataGridViewColumn.HeaderText == "Antibiotic subclass")
                    {
                        thisDataGridViewColumn.Width = dataGrid.Columns[1].Width;
                    }


                    // Row 0 of _columnWidths holds widths for the view without hidden columns and
                    // row 1 for the view with them.
                    int index = 0;
                    if (displayHiddenColumns) index = 1;

                    // Precedence: NewWidth if it is nonzero, else OriginalWidth if it is nonzero,
                    // else the computed width. An OriginalWidth of 0 means the column has not been
                    // sized yet in this view.
                    if (_columnWidths[index, thisDataGridViewColumn.Index].OriginalWidth == 0)
                    {
                        actualWidth = windowsWidth;
                    }
                    else
                    {
                        if (_columnWidths[index, thisDataGridViewColumn.Index].NewWidth == 0)
                        {
                            actualWidth = _columnWidths[index, thisDataGridViewColumn.Index].OriginalWidth;
                        }
                        else
                        {
                            actualWidth = _columnWidths[index, thisDataGridViewColumn.Index].NewWidth;
                        }
                    }

                    thisDataGridViewColumn.Width = actualWidth;
                    // The applied width is stored as the remembered width and NewWidth is cleared,
                    // so the next call reuses this width unless NewWidth is set again.
                    _columnWidths[index, thisDataGridViewColumn.Index].OriginalWidth = actualWidth;
                    _columnWidths[index, thisDataGridViewColumn.Index].NewWidth = 0;

                    // Only CENTER, LEFT and RIGHT are matched; any other value, or null, leaves
                    // the cell alignment unchanged.
                    switch (TheDatabaseFieldsOtherInfo[i].DataAlignment ?? "")
                    {
                        case "CENTER":
                            {
                                thisDataGridViewColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                                break;
                            }

                        case "LEFT":
                            {
                                thisDataGridViewColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                                break;
                            }

                        case "RIGHT":
                            {
                                thisDataGridViewColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                                break;
                            }
                    }

                    thisDataGridViewColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                }
            }
        }

        /// <summary>
        /// Columns are frozen first, then visibility is set, and then widths and alignment are
        /// applied for non-scatterplot studies.
        /// </summary>
        private void ResetDatabaseFieldsDisplay(bool displayHiddenColumns)
        {
            // first, set the location of the fixed column dividers
            if (_databaseFieldsOtherInfo.Skip(1).Any(c => c.ColumnScreenStatus == "FIXED"))
            {
                var lastFixed = _databaseFieldsOtherInfo.Skip(1).Last(c => c.ColumnScreenStatus == "FIXED");
                var indexOfcolumn = _databaseFieldsOtherInfo.ToList().IndexOf(lastFixed);
                DataGridViewColumn thisDataGridViewColumn;
                thisDataGridViewColumn = dataGrid.Columns[indexOfcolumn - 1];
                thisDataGridViewColumn.Frozen = true;
                thisDataGridViewColumn.DividerWidth = 3;
            }

            // A column is visible if hidden columns are requested, or if it is neither HIDABLE nor
            // HIDDEN. A HIDABLE column is also visible when it has data, and so is an antibiotic
            // column in an isolate listing. A HIDDEN column with no special case therefore appears
            // only when the checkbox is ticked.
            for (int i = 1, loopTo = _databaseFields.Count() - 1; i <= loopTo; i++)
                dataGrid.Columns[i - 1].Visible = displayHiddenColumns || (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing && (_databaseFields[i].dbType ?? "") == (FieldTypes.Antibiotic ?? "") && _columnHasData[i]) || ((_databaseFieldsOtherInfo[i].ColumnScreenStatus ?? "") == "HIDABLE" && _columnHasData[i]) || ((_databaseFieldsOtherInfo[i].ColumnScreenStatus ?? "") != "HIDABLE" && (_databaseFieldsOtherInfo[i].ColumnScreenStatus ?? "") != "HIDDEN");

            if (Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotSameTestMethod && Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotDifferentTestMethod)
            { // moved columns already adjusted
                AdjustColumnAppearance(displayHiddenColumns, ref _databaseFields, ref _databaseFieldsOtherInfo);
            }
        }

        private void ChkShowHiddenColumns_CheckedChanged(object eventSender, EventArgs eventArgs)
        {
            // The sender is cast to CheckBox, so this handler must only be wired to a checkbox.
            var cb = (CheckBox)eventSender;
            bool displayHiddenColumns = cb.Checked;
            // A wait cursor is shown while the columns are re-measured, then restored to the
            // arrow.
            this.Cursor = Cursors.WaitCursor;
            ResetDatabaseFieldsDisplay(displayHiddenColumns);
            FormatAndEnableControls();
            this.Cursor = Cursors.Arrow;
        }

        private void CmdContinue_Click(object eventSender, EventArgs eventArgs)
        {
            // Clearing _showTable before Close records that the table is no longer being shown.
            Visible = false;
            dataGrid.Visible = false;
            _showTable = false;
            Close();
        }

        private void CmdCopy_Click(object eventSender, EventArgs eventArgs)
        {
            CopyTable();
        }

        private void CopyTable()
        {
            dataGrid.CopyDataGridToClipboard();
        }

        private void CopyGraphButtonClick(object s, EventArgs e)
        {
            CopyGraph();
        }

        /// <summary>
        /// Renders the chart to a BMP in memory on the chart's own thread through Invoke. The
        /// bitmap is copied because a GDI+ Bitmap built from a stream needs that stream to stay
        /// open, and this one is disposed right away.
        /// </summary>
        private void CopyGraph()
        {
            var bitMap = (Bitmap)GraphicalOutput.Invoke(new Func<Bitmap>(() =>
            {
                using (var ms = new MemoryStream())
                {
                    GraphicalOutput.SaveImage(ms, ChartImageFormat.Bmp);
                    using (var streamBitmap = new Bitmap(ms))
                    {
                        return new Bitmap(streamBitmap);
                    }
                }
            }));

            // Clipboard calls need a single-threaded apartment, so they run on a dedicated STA
            // thread. Join blocks until the image is placed, and only then is the bitmap disposed.
            var thread = new System.Threading.Thread(() =>
            {
                Clipboard.Clear();
                if (bitMap != null)
                {
                    Clipboard.SetImage(bitMap);
                }
            });
            
            thread.SetApartmentState(System.Threading.ApartmentState.STA);
            thread.Start();
            thread.Join();
            bitMap?.Dispose();
        }

        /// <summary>
        /// Table commands need both _showTable and at least one grid row; graph commands follow
        /// _showGraph only. Each flag also collapses its half of the main splitter.
        /// </summary>
        private void FormatAndEnableControls()
        {
            MainSplitterPanel.Panel1Collapsed = !_showTable;
            SaveTableButton.Enabled = _showTable && dataGrid.RowCount > 0;
            PrintTableMenuItem.Enabled = _showTable && dataGrid.RowCount > 0;
            CopyTableButton.Enabled = _showTable && dataGrid.RowCount > 0;
            CopyTableMenuItem.Enabled = _showTable && dataGrid.RowCount > 0;
            SaveTableMenuItem.Enabled = _showTable && dataGrid.RowCount > 0;
            MainSplitterPanel.Panel2Collapsed = !_showGraph;
            PrintGraphMenuItem.Enabled = _showGraph;
            CopyGraphButton.Enabled = _showGraph;
            SaveGraphButton.Enabled = _showGraph;
            CopyGraphMenuItem.Enabled = _showGraph;
            SaveGraphMenuItem.Enabled = _showGraph;
            // && binds tighter than ||, so the RegressionLine option applies only to the two
            // scatterplot types. Resistance profiles always show the legend area.
            if (Globals.Analysis.Study == AnalysisStudyTypes.ResistanceProfiles || (Globals.Analysis.Study == AnalysisStudyTypes.ScatterplotSameTestMethod || Globals.Analysis.Study == AnalysisStudyTypes.ScatterplotDifferentTestMethod) && Globals.s_analysisOptions.RegressionLine)
            {
                ButtonsAndLegendSplitterPanel.Panel2Collapsed = false;
                // The criteria legend stays collapsed unless there is more than one criterion or
                // more than one drug criterion. The second legend pane is shown only for
                // resistance profiles.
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
                // hide splitter
                int currentHeight = ButtonsAndLegendSplitterPanel.Panel1.Height;
                ButtonsAndLegendSplitterPanel.Panel2Collapsed = true;
                ButtonsAndLegendSplitterPanel.Height = currentHeight;
            }

            // Places the main area 8 pixels below the buttons and legend and leaves 40 pixels of
            // the form's height below it.
            MainSplitterPanel.Top = ButtonsAndLegendSplitterPanel.Bottom + 8;
            MainSplitterPanel.Height = Height - MainSplitterPanel.Top - 40;

            // special case if we only have one qualitative antibiotic
            if (Globals.Analysis.Study == AnalysisStudyTypes.ScatterplotSameTestMethod && Globals.Analysis.ScatterPlotQualitative && Globals.s_criteria.Count() <= 1)
            {
                // we only want to diplay table
                ButtonsAndLegendSplitterPanel.Panel1Collapsed = true;
                ButtonsAndLegendSplitterPanel.Panel2Collapsed = true;
                MainSplitterPanel.Panel1Collapsed = true;
            }
        }
        #endregion methods

    }
}
