/*
 * Prints the results grid page by page and writes the results table or the on-screen chart to a
 * file the user picks. It also draws histograms when an item is picked in one of the two graph
 * list boxes, batch-exports preset charts, and edits the chart's options. PD_PrintPage runs once
 * per printed page and walks _pages, keeping its position in _pdPrintPageStartPage between calls.
 * The selection handlers and CreateExportGraphs turn a list-box position into a statistics index
 * through _currentRisStatsIndexFromList or _statsIndexSelected, refresh the shared _perct*
 * percentages where needed, and pass everything to GraphHistogram. CreateExportGraphs draws
 * through CreateSingleChart, which renders to an off-screen Chart and saves it in the format
 * GetChartImageFormat derives from the file extension.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics.CodeAnalysis;
using System.Windows.Forms.DataVisualization.Charting;
using System.IO;
using System.Linq;
using System.Drawing.Printing;
using TorroTec;

namespace CALNEVIO
{
    partial class AnalysisOutput : FormTemplate
    {

        #region Page printing and exporting
        /// <summary>
        /// Print-page handler for _printDocument, raised once per physical sheet. Each call draws
        /// the title, then one entry of _pages: a shaded corner cell, that page's row headers, its
        /// column headers, and the cell grid. It then stores where the next call must resume.
        /// _pages must already hold, for each sheet, startRow/rows and startCol/columns ranges that
        /// are valid indexes into dataGrid.
        /// </summary>
        private void PD_PrintPage(object sender, PrintPageEventArgs e)
        {
            // Print the title centered at the top.
            Rectangle page_area = new Rectangle(20, 20, (int)Math.Round(_printDocument.DefaultPageSettings.PrintableArea.Width), Label1.Height);

            // Centered on both axes for the title; horizontal alignment is changed to Near right
            // after the title is drawn.
            StringFormat string_format = new StringFormat()
            {
                Alignment = StringAlignment.Center,
                LineAlignment = StringAlignment.Center
            };

            // The title band starts 20 pixels from the top-left, spans the printable width and is
            // as tall as Label1, so the grid begins at page_area.Bottom, i.e. 20 + Label1.Height.
            e.Graphics.DrawString("Analysis results", Label1.Font, Brushes.Black, page_area, string_format);
            // From here on, header and cell text is left-aligned but still vertically centered,
            // because LineAlignment stays Center.
            string_format.Alignment = StringAlignment.Near;

            // Start printing just below the title.
            int x = 50;
            // The grid uses a 50-pixel left margin, wider than the title's 20.
            int y = page_area.Bottom;

            // Print these pages.
            for (int page_num = _pdPrintPageStartPage; page_num <= _pages.Count - 1; page_num++)
            {
                // Print the row and column headers
                // Upper left corner.
                Rectangle area = new Rectangle(x, y, dataGrid.RowHeadersWidth, dataGrid.ColumnHeadersHeight);
                // The corner cell covers the row-header column and the column-header band so the
                // printout mirrors the on-screen grid layout.
                e.Graphics.FillRectangle(new SolidBrush(SystemColors.ControlLight), area);
                e.Graphics.DrawRectangle(Pens.Black, area);

                // Column headers.
                y += dataGrid.ColumnHeadersHeight;
                // Row headers.
                for (int row = _pages[page_num].startRow; row <= _pages[page_num].startRow + _pages[page_num].rows - 1; row++)
                {
                    // Each printed row header is as tall as its grid row, so printed rows match
                    // screen heights. For startRow 40 and rows 20 the loop covers rows 40 to 59.
                    area = new Rectangle(x, y, dataGrid.RowHeadersWidth, dataGrid.Rows[row].Height);
                    e.Graphics.FillRectangle(new SolidBrush(SystemColors.ControlLight), area);
                    e.Graphics.DrawRectangle(Pens.Black, area);

                    // Text row headers.
                    if (dataGrid.Rows[row].HeaderCell.Value != null)
                    {
                        // A null header value leaves an empty shaded box rather than printing
                        // text.
                        e.Graphics.DrawString(dataGrid.Rows[row].HeaderCell.Value.ToString(), dataGrid.Font, Brushes.Black, area, string_format);
                    }

                    // Stacks the next row header directly below this one.
                    y += dataGrid.Rows[row].Height;
                }

                // X for the columns.
                x += area.Width;
                // Y for the columns
                y = page_area.Bottom;

                // Text column headers.
                for (int col = _pages[page_num].startCol; col <= _pages[page_num].startCol + _pages[page_num].columns - 1; col++)
                {
                    // The column headers start right of the row-header column: area still has the
                    // row-header width, so x is 50 + RowHeadersWidth. y was reset to the title
                    // bottom so they share the corner cell's band.
                    area = new Rectangle(x, y, dataGrid.Columns[col].Width, dataGrid.ColumnHeadersHeight);
                    e.Graphics.FillRectangle(new SolidBrush(SystemColors.ControlLight), area);
                    e.Graphics.DrawRectangle(Pens.Black, area);

                    // Text.
                    if (dataGrid.Columns[col].HeaderCell.Value != null)
                    {
                        // Header text is laid out inside the header rectangle, so long text wraps
                        // and is clipped to that box.
                        e.Graphics.DrawString(dataGrid.Columns[col].HeaderCell.Value.ToString(), dataGrid.Font, Brushes.Black, area, string_format);
                    }

                    // X for the next column.
                    x += dataGrid.Columns[col].Width;
                }

                // Print the page's cells.
                y = page_area.Bottom + dataGrid.ColumnHeadersHeight;
                // Cell rows start one column-header height below the title band, lining up with
                // the row headers drawn above.
                for (int row = _pages[page_num].startRow; row <= _pages[page_num].startRow + _pages[page_num].rows - 1; row++)
                {
                    // Each row restarts at the left margin plus the row-header width so cells sit
                    // under their column headers.
                    x = 50 + dataGrid.RowHeadersWidth;
                    // Uses the same column range as the headers, so each cell aligns with the
                    // header drawn for it.
                    for (int col = _pages[page_num].startCol; col <= _pages[page_num].startCol + _pages[page_num].columns - 1; col++)
                    {
                        area = new Rectangle(x, y, dataGrid.Columns[col].Width, dataGrid.Rows[row].Height);
                        e.Graphics.DrawRectangle(Pens.Black, area);
                        // Draws the cell's value as text inside its rectangle, where it wraps and
                        // clips like the headers.
                        e.Graphics.DrawString(dataGrid[col, row].Value.ToString(), dataGrid.Font, Brushes.Black, area, string_format);

                        // Moves right by this column's width to the next cell.
                        x += dataGrid.Columns[col].Width;
                    }
                    // Moves down by this row's height to the next row of cells.
                    y += dataGrid.Rows[row].Height;
                }

                // Move to the next page.
                if (page_num != _pages.Count - 1)
                {
                    // Remembers the next page so the following PrintPage call resumes there; the
                    // print document raises the event again because HasMorePages is true.
                    _pdPrintPageStartPage = page_num + 1;
                    e.HasMorePages = true;
                    // Returning here limits each call to one page; without it the next page would
                    // be drawn onto the same sheet's Graphics.
                    return;
                }
                // Reached only on the last page; resetting to 0 makes the next print job or
                // preview start from the first page again.
                _pdPrintPageStartPage = 0;
            }

        }
        #endregion

        #region Save Table To File
        /// <summary>
        /// Button handler; all of the work is in SaveTableToFile.
        /// </summary>
        private void SaveTableButton_Click(object sender, EventArgs e)
        {
            SaveTableToFile();
        }
        /// <summary>
        /// Resolves the names of the analysis's row, table and column variables and asks the user
        /// for a destination and format. It then streams the whole current results table from the
        /// session SQLite database into modDatabaseTools.SaveRecordsetToFile, together with the
        /// form's field metadata and statistics. Any exception is passed to the non-fatal error
        /// handler.
        /// </summary>
        private void SaveTableToFile()
        {
            try
            {
                String tableVariable1 = string.Empty;
                String tableVariable2 = string.Empty;
                String rowVariable = string.Empty;
                String columnVariable = string.Empty;
                string fileName = string.Empty;
                string stratifiedByVariable = string.Empty;
                // The dialog starts in the current output folder and may change path through the
                // ref argument.
                string path = Globals.s_applicationOutputPathCurrent;
                string outputFileFormat = string.Empty;

                // A positive value indexes s_labDataFields and yields that field's database name;
                // -1 selects the resistance-profile column; 0 or any other negative value leaves
                // the name empty.
                if (Globals.Analysis.ClusterAlertsRowVariable1 > 0)
                {
                    rowVariable = Globals.s_labDataFields[Globals.Analysis.ClusterAlertsRowVariable1].dbName;
                }
                else if (Globals.Analysis.ClusterAlertsRowVariable1 == -1)
                {
                    rowVariable = CommonFields.ResistanceProfiles.Profile;
                }

                // Same mapping for the second row variable, stored as tableVariable1.
                if (Globals.Analysis.ClusterAlertsRowVariable2 > 0)
                {
                    tableVariable1 = Globals.s_labDataFields[Globals.Analysis.ClusterAlertsRowVariable2].dbName;
                }
                else if (Globals.Analysis.ClusterAlertsRowVariable2 == -1)
                {
                    tableVariable1 = CommonFields.ResistanceProfiles.Profile;
                }

                // Same mapping for the third row variable, stored as columnVariable.
                if (Globals.Analysis.ClusterAlertsRowVariable3 > 0)
                {
                    columnVariable = Globals.s_labDataFields[Globals.Analysis.ClusterAlertsRowVariable3].dbName;
                }
                else if (Globals.Analysis.ClusterAlertsRowVariable3 == -1)
                {
                    columnVariable = CommonFields.ResistanceProfiles.Profile;
                }

                // Same mapping for the column variable.
                string clusterColumnVariable = string.Empty;
                if (Globals.Analysis.ClusterAlertsColumnVariable > 0)
                {
                    clusterColumnVariable = Globals.s_labDataFields[Globals.Analysis.ClusterAlertsColumnVariable].dbName;
                }
                else if (Globals.Analysis.ClusterAlertsColumnVariable == -1)
                {
                    clusterColumnVariable = CommonFields.ResistanceProfiles.Profile;
                }

                // "TABLE" tells the shared dialog which export formats to offer; it is passed by
                // ref like the other dialog arguments.
                string exportDialogProperties = "TABLE";
                // Continues only when the user confirms; path, fileName and outputFileFormat are
                // then filled in by the dialog.
                if (NewCALNEVIOFileDialog.GetFileName(ref path, ref fileName, ref exportDialogProperties, ref outputFileFormat) == true)
                {
                    // Wait cursor while the table is read and written; it is set back to the arrow
                    // once the export block completes.
                    Cursor = Cursors.WaitCursor;
                    // Opens the per-session SQLite file kept in the temporary files folder, where
                    // the current results table was written.
                    using (var connection = new System.Data.SQLite.SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, false)))
                    {

                        connection.Open();

                        // The table name is quoted as an SQLite identifier with embedded double
                        // quotes doubled; for example a name my"tab becomes "my""tab" in the
                        // query.
                        using (var command = new System.Data.SQLite.SQLiteCommand(string.Format("SELECT * FROM \"{0}\"", (_currentResultsTable ?? string.Empty).Replace("\"", "\"\"")), connection))
                        {
                            using (var rdr = command.ExecuteReader())
                            {
                                // Data
                                // Print table output to a file
                                bool printColumnHeaders = true;

                                // Hands over the open connection and reader, the destination and
                                // format, and the form's field arrays and statistics by ref. The
                                // printColumnHeaders flag set just above asks for a header line.
                                // The last variable name is mapped from
                                // ClusterAlertsColumnVariable like the row variables.
                                modDatabaseTools.SaveRecordsetToFile(connection, rdr, ref _currentResultsTable, ref path, ref fileName, ref outputFileFormat, true, ref _databaseFields, ref _databaseFieldsOtherInfo,
                                                     ref _columnHasData, ref _printPart, ref _analysisOrganismText, ref _perctRes, ref _perctInt,
                                                     ref _perctSDD, ref _perctSusc, ref _perctUnk, ref _perctNonSusc, ref _profileAbxHeadings, ref _numIsolates,
                                                     ref _graphTot, ref _regressTot, ref _regressionLineYIntercept, ref _regressionLineSlope, ref _regressionR,
                                                     ref rowVariable, ref tableVariable1, ref columnVariable, ref clusterColumnVariable, ref printColumnHeaders);
                            }
                        }
                    }
                    // Reached after the writer returns.
                    Cursor = Cursors.Arrow;
                }
            }
            catch (Exception excep)
            {
                // Errors here are reported as non-fatal; the handler receives the batch-mode flag
                // and may set fatalerror through the ref argument.
                bool fatalerror = false;
                modMiscellaneous.SystemErrorHandler(excep, "SaveTableToFile", "AnalysisOutput", false, ref fatalerror, Globals.s_batchMode);
            }

        }
        #endregion

        #region Save Graph To File
        /// <summary>
        /// Button handler; all of the work is in SaveGraphToFile.
        /// </summary>
        private void SaveGraphButton_Click(object sender, EventArgs e)
        {
            SaveGraphToFile();
        }
        /// <summary>
        /// Asks for a destination in graph mode, maps the chosen format to a ChartImageFormat, and
        /// saves the on-screen GraphicalOutput chart there. Errors go to the same non-fatal handler
        /// as the table export.
        /// </summary>
        private void SaveGraphToFile()
        {
            // Specify file type options
            try
            {
                String tableVariable1 = string.Empty;
                String rowVariable = string.Empty;
                String columnVariable = string.Empty;
                string fileName = string.Empty;
                string stratifiedByVariable = string.Empty;
                string stratifiedNotByVariable = string.Empty;
                string path = Globals.s_applicationOutputPathCurrent;
                string outputFileFormat = string.Empty;

                // "GRAPH" makes the shared dialog offer image formats instead of table formats.
                string exportDialogProperties = "GRAPH";
                if (NewCALNEVIOFileDialog.GetFileName(ref path, ref fileName, ref exportDialogProperties, ref outputFileFormat) == true)
                {
                    // Any format other than BMP, GIF, PNG or EMF is saved as JPEG.
                    var chartOut = GetChartImageFormat(outputFileFormat);
                    // Path and file name are joined by plain concatenation, so the path returned
                    // by the dialog must end with a directory separator.
                    GraphicalOutput.SaveImage(path + fileName, chartOut);
                }

            }
            catch (Exception excep)
            {
                bool fatalerror = false;
                modMiscellaneous.SystemErrorHandler(excep, "SaveGraphToFile", "AnalysisOutput", false, ref fatalerror, Globals.s_batchMode);
            }

        }

        /// <summary>
        /// Maps a format name, compared in upper case, to a chart image format. "png" gives Png,
        /// and "bmp", "gif" and "emf" map likewise. Every other value, such as "jpg" or "tif",
        /// falls through to the Jpeg default. CreateSingleChart calls it with the output file's
        /// extension.
        /// </summary>
        public static ChartImageFormat GetChartImageFormat(string outputFileFormat)
        {
            ChartImageFormat chartOut = ChartImageFormat.Jpeg;
            switch (outputFileFormat.NullSafeUpperInvariant())
            {
                case "BMP":
                    chartOut = ChartImageFormat.Bmp;
                    break;

                case "GIF":
                    chartOut = ChartImageFormat.Gif;
                    break;

                case "PNG":
                    chartOut = ChartImageFormat.Png;
                    break;

                case "EMF":
                    chartOut = ChartImageFormat.Emf;
                    break;
            }

            return chartOut;
        }
        #endregion

        /// <summary>
        /// Shared selection handler for the two graph list boxes. A selection in the RIS list
        /// clears the test list, and a selection in any other list box clears the RIS list, so only
        /// one list holds a selection at a time. The sender must be a ListBox or the cast throws.
        /// The cleared list's SelectedIndexChanged handler does nothing because it only acts when
        /// items are selected.
        /// </summary>
        private void HideSelectionOnOpposingListBox(object s, EventArgs e)
        {
            var currentControlName = (ListBox)s;
            if (currentControlName == GraphSelectionRIS)
            {
                GraphSelectionTestMeasurements.ClearSelected();
            }
            else
            {
                GraphSelectionRIS.ClearSelected();
            }
        }

        /// <summary>
        /// Turns the selected RIS-list row into a statistics index and graph type for the current
        /// study type, then draws the histogram on the on-screen chart. Nothing happens when the
        /// selection is empty.
        /// </summary>
        private void GraphSelectionRIS_SelectedIndexChanged(System.Object sender, System.EventArgs e)
        {
            if (GraphSelectionRIS.SelectedItems.Count > 0)
            {
                // Set the data source with the selected row of the ris dataview
                int GraphSelectIndex;
                int statsIndexSelected = 0;
                int intGraphTypeSelected = 0;


                string graphDescription = GraphSelectionRIS.Text;
                GraphSelectIndex = GraphSelectionRIS.SelectedIndex;

                switch (Globals.Analysis.Study)
                {
                    case AnalysisStudyTypes.RIS:
                        // Statistics indexes are one-based, so list position 0 maps to statistics
                        // entry 1.
                        statsIndexSelected = GraphSelectIndex + 1;
                        _graphType = "RIS STATS";
                        break;
                    case AnalysisStudyTypes.SusceptibilitySummary:
                        _graphType = "RIS SUMMARY ROWS";
                        // In a susceptibility summary the list repeats each row once per summary
                        // column variable. Integer division gives the row and the remainder gives
                        // the column variable. With 3 column variables, position 7 gives
                        // statistics index 7 / 3 + 1 = 3 and graph type 7 % 3 = 1.
                        statsIndexSelected = GraphSelectIndex / Globals.Analysis.RisSummaryColumnVariables.Count + 1;
                        intGraphTypeSelected = GraphSelectIndex % Globals.Analysis.RisSummaryColumnVariables.Count;
                        break;
                    case AnalysisStudyTypes.IsolateListing:
                    case AnalysisStudyTypes.IsolateListingSummary:
                        statsIndexSelected = GraphSelectIndex + 1;
                        _graphType = "ISOLATE SUMMARY ROWS";
                        break;
                    case AnalysisStudyTypes.ResistanceProfiles:
                        _graphType = "PROFILE SUMMARY ROWS";
                        statsIndexSelected = GraphSelectIndex + 1;
                        break;
                    case AnalysisStudyTypes.ClusterAlerts:
                        _graphType = "ISOLATE SUMMARY ROWS";
                        statsIndexSelected = GraphSelectIndex + 1;
                        break;
                    // For these study types _graphType keeps its value from the previous selection
                    // and the statistics index stays 0.
                    case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                        break;
                    case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                        break;
                    case AnalysisStudyTypes.MultiFileRisAndDistributions:
                        break;
                }

                // Draw the graph
                GraphHistogram(graphDescription, ref _graphType, ref statsIndexSelected, GraphicalOutput, intGraphTypeSelected);
            }

        }

        /// <summary>
        /// Turns the selected test-list entry into a statistics index and graph type for the
        /// current study type, then draws the histogram on the on-screen chart. List positions are
        /// translated through lookup arrays because the list order need not match the statistics
        /// order.
        /// </summary>
        private void GraphSelectionTestMeasurements_SelectedIndexChanged(System.Object sender, System.EventArgs e)
        {
            if (GraphSelectionTestMeasurements.SelectedItems.Count > 0)
            {
                int GraphSelectIndex;
                // Set the data source with the selected row of the ris dataview
                int statsIndexSelected = 0;
                int intGraphTypeSelected = 0;
                GraphSelectIndex = GraphSelectionTestMeasurements.SelectedIndex;

                string graphDescription = GraphSelectionTestMeasurements.Text;

                switch (Globals.Analysis.Study)
                {
                    case AnalysisStudyTypes.RIS:
                        _graphType = "TEST MEASUREMENTS";
                        // For RIS studies the zero-based list position is mapped through
                        // _currentRisStatsIndexFromList to an index into _risStats.
                        statsIndexSelected = _currentRisStatsIndexFromList[GraphSelectionTestMeasurements.SelectedIndex];
                        Type_RisStats gr = _risStats[statsIndexSelected];

                        // Refreshes the shared percentage fields from the selected entry before
                        // the histogram is drawn; the table export also receives these fields.
                        _perctRes = gr.RR;
                        _perctInt = gr.II;
                        _perctSDD = gr.SSDD;
                        _perctSusc = gr.SS;
                        _perctUnk = gr.Unk;
                        _perctNonSusc = gr.NonSusc;
                        intGraphTypeSelected = 0;
                        break;
                    case AnalysisStudyTypes.SusceptibilitySummary:
                        _graphType = "RIS SUMMARY COLUMNS";
                        // _statsIndexSelected and _graphTypeSelected are read from index 1 upward,
                        // so list position 0 reads element 1.
                        statsIndexSelected = _statsIndexSelected[GraphSelectIndex + 1];
                        intGraphTypeSelected = _graphTypeSelected[GraphSelectIndex + 1];
                        break;
                    case AnalysisStudyTypes.IsolateListing:
                    case AnalysisStudyTypes.IsolateListingSummary:
                        // Isolate-listing studies use only the statistics index; the graph subtype
                        // stays 0.
                        statsIndexSelected = _statsIndexSelected[GraphSelectIndex + 1];
                        _graphType = "ISOLATE SUMMARY COLUMNS";
                        break;
                    case AnalysisStudyTypes.ResistanceProfiles:
                        statsIndexSelected = _statsIndexSelected[GraphSelectIndex + 1];
                        _graphType = "PROFILE SUMMARY COLUMNS";
                        break;
                    case AnalysisStudyTypes.ClusterAlerts:
                        statsIndexSelected = _statsIndexSelected[GraphSelectIndex + 1];
                        _graphType = "ISOLATE SUMMARY COLUMNS";
                        break;
                    case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                        break;
                    case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                        break;
                    case AnalysisStudyTypes.MultiFileRisAndDistributions:
                        break;
                }

                // Draw the graph
                GraphHistogram(graphDescription, ref _graphType, ref statsIndexSelected, GraphicalOutput, intGraphTypeSelected);
            }
        }

        /// <summary>
        /// Writes one image per preset in Globals.Analysis.ExportedGraphs. A "COLUMN" preset names
        /// an entry of the test list; a "ROW" preset names an entry of the RIS list, or "*" for
        /// every entry. Each preset's variable is resolved, matched case-insensitively against the
        /// list items, and given a title with organism names formatted, then CreateSingleChart is
        /// called. Presets with any other GraphType are skipped. The list boxes must already be
        /// filled for matches to be found.
        /// </summary>
        private void CreateExportGraphs()
        {
            var analysis = Globals.Analysis;
            foreach (GraphExportInfo graphInfo in analysis.ExportedGraphs)
            {
                int GraphSelectIndex;
                int statsIndexSelected = 0;
                string graphType = string.Empty;
                string graphDescription = graphInfo.GraphDescription;

                // Populate the graph type with the correct 
                switch (graphInfo.GraphType ?? "")
                {
                    // Column presets normally name a test entry; only the {NUMBERTESTED}
                    // placeholder is looked up in the RIS list instead.
                    case "COLUMN":
                        bool graphStaticVariable = false;
                        string chartVariable1 = graphInfo.GraphVariableValue;

                        // Laboratory placeholders become the current laboratory's country or
                        // laboratory code, and {NUMBERTESTED} becomes the localized number-tested
                        // label, so matching uses the text shown in the lists. The comparison is
                        // in upper case, so placeholder case does not matter.
                        switch ((chartVariable1.ToUpperInvariant()) ?? "")
                        {
                            case "LABORATORY.COUNTRYCODE":
                                chartVariable1 = Globals.Laboratory.CountryCode;
                                break;
                            case "LABORATORY.LABORATORYCODE":
                                chartVariable1 = Globals.Laboratory.LaboratoryCode;
                                break;
                            case "{NUMBERTESTED}":
                                chartVariable1 = TorroTec.TorroTec_Resources.Resources.NumberTested;
                                graphStaticVariable = true;
                                break;
                        }
                        // With no description in the preset, the resolved variable text becomes
                        // the chart title.
                        if (string.IsNullOrEmpty(graphDescription))
                        {
                            graphDescription = chartVariable1;
                        }
                        switch (analysis.Study)
                        {
                            case AnalysisStudyTypes.RIS:
                                if (graphStaticVariable)
                                {
                                    graphType = "RIS STATS";
                                    // Scans for the first RIS item equal to the variable, ignoring
                                    // case; that position + 1 is the statistics index.
                                    for (GraphSelectIndex = 0; GraphSelectIndex <= GraphSelectionRIS.Items.Count - 1; GraphSelectIndex++)
                                    {
                                        if ((DatabaseHelper.NullSafeString(GraphSelectionRIS.Items[GraphSelectIndex]).ToUpperInvariant() ?? "") == (chartVariable1.ToUpperInvariant() ?? ""))
                                        {
                                            statsIndexSelected = GraphSelectIndex + 1;
                                            string graphDescriptionPart1 = graphDescription;
                                            CreateSingleChart(graphInfo.OutputFileName, statsIndexSelected, graphDescriptionPart1, graphType, graphInfo.ChartHeight, graphInfo.ChartWidth, graphInfo.TitleFontSize);

                                            // Only the first matching item is exported.
                                            break;
                                        }
                                    }
                                }
                                else
                                {
                                    // Any other column variable in a RIS study is matched against
                                    // the test list.
                                    graphType = "TEST MEASUREMENTS";

                                    for (GraphSelectIndex = 0; GraphSelectIndex <= GraphSelectionTestMeasurements.Items.Count - 1; GraphSelectIndex++)
                                    {
                                        if ((DatabaseHelper.NullSafeString(GraphSelectionTestMeasurements.Items[GraphSelectIndex]).ToUpperInvariant() ?? "") == (chartVariable1.ToUpperInvariant() ?? ""))
                                        {
                                            // Same zero-based mapping through
                                            // _currentRisStatsIndexFromList as the interactive
                                            // test-list handler.
                                            statsIndexSelected = _currentRisStatsIndexFromList[GraphSelectIndex];
                                            Type_RisStats graphStats = _risStats[statsIndexSelected];

                                            // The percentages must be refreshed before the chart
                                            // is drawn, exactly as in the interactive handler.
                                            _perctRes = graphStats.RR;
                                            _perctInt = graphStats.II;
                                            _perctSDD = graphStats.SSDD;
                                            _perctSusc = graphStats.SS;
                                            _perctUnk = graphStats.Unk;
                                            _perctNonSusc = graphStats.NonSusc;

                                            // When the description contains this token, the title
                                            // is rebuilt around a formatted organism name.
                                            const string organismReplacementKey = "{OrganismName}";
                                            string graphDescriptionPart1 = graphDescription;
                                            if (graphDescriptionPart1.Contains(organismReplacementKey))
                                            {
                                                // Check to see if there may be multiple tokens that need to be replaced for the organism abbreviation
                                                if (graphDescriptionPart1.Replace(organismReplacementKey, string.Empty).Contains("{"))
                                                {
                                                    // After the organism token is removed, characters 1
                                                    // to 3 of the remaining text are the organism code.
                                                    // For "{OrganismName}{sau}" the rest is "{sau}" and
                                                    // the code is "sau". The title becomes the formatted
                                                    // name, " - ", and the variable. The remaining text
                                                    // must be at least four characters long.
                                                    string fieldAbbreviationValue = graphDescriptionPart1.Replace(organismReplacementKey, string.Empty).Substring(1, 3);
                                                    graphDescriptionPart1 = String.Format("{0} - {1}", Misc.FormatOrganismName(Misc.LookupOrganismDescription(fieldAbbreviationValue, Globals.s_currentOrganismsTable)), chartVariable1);
                                                }
                                                else
                                                {
                                                    if (!string.IsNullOrEmpty(chartVariable1))
                                                    {
                                                        // Otherwise the first three characters of the
                                                        // variable are the organism code and text from the
                                                        // fifth character on is appended unchanged. For
                                                        // "abc-xyz" the code is "abc", the fourth character
                                                        // "-" is dropped and "xyz" follows the name
                                                        // directly. A three-character variable gets no
                                                        // suffix; the variable must be at least three
                                                        // characters long.
                                                        string testFieldValue = chartVariable1.Substring(0, 3);
                                                        string organismValuePlusQualifiers = string.Empty;
                                                        if (chartVariable1.Length > 3)
                                                        {
                                                            organismValuePlusQualifiers = chartVariable1.Substring(4);
                                                        }
                                                        graphDescriptionPart1 = Misc.FormatOrganismName(Misc.LookupOrganismDescription(testFieldValue, Globals.s_currentOrganismsTable)) + organismValuePlusQualifiers;
                                                    }
                                                    else
                                                    {
                                                        // An empty variable gives the localized "None"
                                                        // title.
                                                        graphDescriptionPart1 = TorroTec.TorroTec_Resources.Resources.None;
                                                    }
                                                }

                                            }
                                            // The chart is written and the scan stops at the first
                                            // match.
                                            CreateSingleChart(graphInfo.OutputFileName, statsIndexSelected, graphDescriptionPart1, graphType, graphInfo.ChartHeight, graphInfo.ChartWidth, graphInfo.TitleFontSize);
                                            break;
                                        }
                                    }
                                }
                                break;
                            // For the remaining study types only the graph type is chosen here;
                            // the matching happens in the shared loop below.
                            case AnalysisStudyTypes.SusceptibilitySummary:
                                graphType = "RIS SUMMARY COLUMNS";
                                break;
                            case AnalysisStudyTypes.IsolateListing:
                            case AnalysisStudyTypes.IsolateListingSummary:
                                graphType = "ISOLATE SUMMARY COLUMNS";
                                break;
                            case AnalysisStudyTypes.ResistanceProfiles:
                                graphType = "PROFILE SUMMARY COLUMNS";
                                break;
                            case AnalysisStudyTypes.ClusterAlerts:
                                graphType = "ISOLATE SUMMARY COLUMNS";
                                break;
                            case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                                break;
                            case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                                break;
                            case AnalysisStudyTypes.MultiFileRisAndDistributions:
                                break;
                        }
                        // Every study except RIS matches column presets against the test list and
                        // reads the statistics index from _statsIndexSelected at position + 1. The
                        // graph subtype from _graphTypeSelected is not used here.
                        if (analysis.Study != AnalysisStudyTypes.RIS)
                        {
                            for (GraphSelectIndex = 0; GraphSelectIndex <= GraphSelectionTestMeasurements.Items.Count - 1; GraphSelectIndex++)
                            {
                                if ((DatabaseHelper.NullSafeString(GraphSelectionTestMeasurements.Items[GraphSelectIndex]).ToUpperInvariant() ?? "") == (chartVariable1.ToUpperInvariant() ?? ""))
                                {
                                    // Same one-based lookup as the interactive test-list handler.
                                    statsIndexSelected = _statsIndexSelected[GraphSelectIndex + 1];
                                    string graphDescriptionPart1 = graphDescription;
                                    const string organismReplacementKey = "{OrganismName}";
                                    if (graphDescriptionPart1.Contains(organismReplacementKey))
                                    {
                                        // Check to see if there may be multiple tokens that need to be replaced for the organism abbreviation
                                        if (graphDescriptionPart1.Replace(organismReplacementKey, string.Empty).Contains("{"))
                                        {
                                            // Same organism-code extraction as for RIS: characters
                                            // 1 to 3 of the description once the organism token is
                                            // removed.
                                            string fieldAbbreviationValue = graphDescriptionPart1.Replace(organismReplacementKey, string.Empty).Substring(1, 3);
                                            graphDescriptionPart1 = String.Format("{0} - {1}", Misc.FormatOrganismName(Misc.LookupOrganismDescription(fieldAbbreviationValue, Globals.s_currentOrganismsTable)), chartVariable1);
                                        }
                                        else
                                        {
                                            if (!string.IsNullOrEmpty(chartVariable1))
                                            {
                                                // The first three characters of the variable are the
                                                // organism code; text from the fifth character on
                                                // follows the formatted name unchanged.
                                                string testFieldValue = chartVariable1.Substring(0, 3);
                                                string organismValuePlusQualifiers = string.Empty;
                                                if (chartVariable1.Length > 3)
                                                {
                                                    organismValuePlusQualifiers = chartVariable1.Substring(4);
                                                }
                                                graphDescriptionPart1 = Misc.FormatOrganismName(Misc.LookupOrganismDescription(testFieldValue, Globals.s_currentOrganismsTable)) + organismValuePlusQualifiers;
                                            }
                                            else
                                            {
                                                // An empty variable gives the localized "None"
                                                // title.
                                                graphDescriptionPart1 = TorroTec.TorroTec_Resources.Resources.None;
                                            }
                                        }

                                    }
                                    // Writes the chart for the first matching test entry.
                                    CreateSingleChart(graphInfo.OutputFileName, statsIndexSelected, graphDescriptionPart1, graphType, graphInfo.ChartHeight, graphInfo.ChartWidth, graphInfo.TitleFontSize);


                                    // Stops after the first match.
                                    break;
                                }
                            }
                        }
                        break;

                    // Row presets name an entry of the RIS list; "*" exports every entry, each to
                    // a file named from the entry.
                    case "ROW":
                        bool rowVariable = false;
                        // The row key is the token replaced in the output file name and searched
                        // for in the description.
                        string rowReplacementKey = string.Format("{0}", RowVariableReplacementKey);
                        string rowVariableName = graphInfo.GraphVariableValue;
                        switch ((rowVariableName.ToUpperInvariant()) ?? "")
                        {
                            case "LABORATORY.COUNTRYCODE":
                                rowVariableName = Globals.Laboratory.CountryCode;
                                break;
                            case "LABORATORY.LABORATORYCODE":
                                rowVariableName = Globals.Laboratory.LaboratoryCode;
                                break;
                            // "*" clears the name and sets the all-rows flag, so every RIS item
                            // matches below.
                            case "*":
                                rowVariableName = string.Empty;
                                rowVariable = true;
                                break;
                        }


                        // With "*" and no description the fallback title is empty, so
                        // CreateSingleChart keeps whatever title GraphHistogram set.
                        if (string.IsNullOrEmpty(graphDescription))
                        {
                            graphDescription = rowVariableName;
                        }


                        // Row presets use the row-oriented graph type for each study.
                        switch (analysis.Study)
                        {
                            case AnalysisStudyTypes.RIS:
                                graphType = "RIS STATS";

                                break;
                            case AnalysisStudyTypes.SusceptibilitySummary:
                                graphType = "RIS SUMMARY ROWS";
                                break;
                            case AnalysisStudyTypes.IsolateListing:
                            case AnalysisStudyTypes.IsolateListingSummary:
                                graphType = "ISOLATE SUMMARY ROWS";
                                break;
                            case AnalysisStudyTypes.ResistanceProfiles:
                                graphType = "PROFILE SUMMARY ROWS";
                                break;
                            case AnalysisStudyTypes.ClusterAlerts:
                                graphType = "ISOLATE SUMMARY ROWS";
                                break;
                            case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                                break;
                            case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                                break;
                            case AnalysisStudyTypes.MultiFileRisAndDistributions:
                                break;
                        }

                        // Match the current organism group to an index from the GraphSelectionRIS Listbox
                        for (GraphSelectIndex = 0; GraphSelectIndex <= GraphSelectionRIS.Items.Count - 1; GraphSelectIndex++)
                        {
                            // With the all-rows flag every item matches; otherwise an item matches
                            // when it equals the row name, ignoring case.
                            if (rowVariable || (DatabaseHelper.NullSafeString(GraphSelectionRIS.Items[GraphSelectIndex]).ToUpperInvariant() ?? "") == (rowVariableName.ToUpperInvariant() ?? ""))
                            {
                                // One-based statistics index, as in the interactive RIS-list
                                // handler.
                                statsIndexSelected = GraphSelectIndex + 1;
                                string chartOutputFileName = graphInfo.OutputFileName;
                                if (rowVariable == true)
                                {
                                    // In all-rows mode the item's own text becomes the row name
                                    // and replaces the row key in the file name, with colons
                                    // turned into hyphens because Windows file names cannot
                                    // contain colons. Item "A:B" gives "A-B" in the file name.
                                    rowVariableName = DatabaseHelper.NullSafeString(GraphSelectionRIS.Items[GraphSelectIndex]);
                                    chartOutputFileName = chartOutputFileName.Replace(rowReplacementKey, rowVariableName.Replace(":", "-"));
                                }
                                string graphDescriptionPart1 = graphDescription;
                                const string organismReplacementKey = "{OrganismName}";
                                // Only the form with a second brace token is rewritten here; a
                                // description holding just the organism token is used as written.
                                if (graphDescriptionPart1.Contains(organismReplacementKey))
                                {
                                    // Check to see if there may be multiple tokens that need to be replaced for the organism abbreviation
                                    if (graphDescriptionPart1.Replace(organismReplacementKey, string.Empty).Contains("{"))
                                    {
                                        // Characters 1 to 3 of the description, once the organism
                                        // token is removed, are taken as the organism code, and
                                        // the row name follows after " - ".
                                        string fieldAbbreviationValue = graphDescriptionPart1.Replace(organismReplacementKey, string.Empty).Substring(1, 3);
                                        graphDescriptionPart1 = String.Format("{0} - {1}", Misc.FormatOrganismName(Misc.LookupOrganismDescription(fieldAbbreviationValue, Globals.s_currentOrganismsTable)), rowVariableName);
                                    }
                                }
                                else
                                {
                                    // A description containing the row key is replaced entirely by
                                    // the row name, whose parts are separated by colons, one per
                                    // summary row variable.
                                    if (graphDescriptionPart1.Contains(rowReplacementKey))
                                    {
                                        graphDescriptionPart1 = rowVariableName;
                                        if (!string.IsNullOrEmpty(graphDescriptionPart1))
                                        {
                                            var organismPosition = -1;
                                            // Finds which of the three summary row variables, if
                                            // any, is the organism field. The first positive index
                                            // whose field name equals the organism field gives the
                                            // part position 0, 1 or 2; -1 means none.
                                            if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable1 > 0 &&
                                                (Globals.s_labDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable1].dbName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
                                            {
                                                organismPosition = 0;
                                            }
                                            else if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable2 > 0 &&
                                                (Globals.s_labDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable2].dbName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
                                            {
                                                organismPosition = 1;
                                            }
                                            else if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable3 > 0 &&
                                                (Globals.s_labDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable3].dbName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
                                            {
                                                organismPosition = 2;
                                            }

                                            if (organismPosition != -1)
                                            {
                                                // The organism part is replaced by its formatted
                                                // name and the parts are rejoined with " - ". With
                                                // row variables Organism and Laboratory, item
                                                // "abc:LAB1" becomes "<formatted abc> - LAB1". The
                                                // item must have at least organismPosition + 1
                                                // parts. Without an organism variable the name keeps
                                                // its colons.
                                                string[] splitGraphDescription = graphDescriptionPart1.Split(':');
                                                var currentOrganism = splitGraphDescription[organismPosition];
                                                string formattedOrganismName = Misc.FormatOrganismName(Misc.LookupOrganismDescription(currentOrganism, Globals.s_currentOrganismsTable));
                                                splitGraphDescription[organismPosition] = formattedOrganismName;
                                                graphDescriptionPart1 = string.Join(" - ", splitGraphDescription);

                                            }

                                        }
                                        else
                                        {
                                            // An empty row name gives the localized "None" title.
                                            graphDescriptionPart1 = TorroTec.TorroTec_Resources.Resources.None;
                                        }

                                    }
                                }


                                // In all-rows mode this runs once per item, each with its own file
                                // name.
                                CreateSingleChart(chartOutputFileName, statsIndexSelected, graphDescriptionPart1, graphType, graphInfo.ChartHeight, graphInfo.ChartWidth, graphInfo.TitleFontSize);

                                // A named row stops at its first match; "*" continues through
                                // every item.
                                if (!rowVariable)
                                {
                                    break;
                                }

                            }
                        }

                        break;
                }
            }

        }

        /// <summary>
        /// Renders one histogram to a file without touching the on-screen chart. It does nothing
        /// when graphNumber is 0, which callers leave when no list item matched. Otherwise
        /// GraphHistogram draws into a temporary chart of the requested size, always with graph
        /// subtype 0. The title is then adjusted, the format is picked from the file extension, and
        /// the chart is disposed once saved. GraphHistogram must leave at least one title on the
        /// chart.
        /// </summary>
        private void CreateSingleChart(string outputFileName, int graphNumber, string graphDescription, string analysisType, int chartHeight, int chartWidth, float titleFontSize)
        {
            if (Convert.ToBoolean(graphNumber > 0))
            {
                using (var _gChart = new Chart())
                {
                    _gChart.Height = chartHeight;
                    _gChart.Width = chartWidth;

                    GraphHistogram(graphDescription, ref analysisType, ref graphNumber, _gChart, 0);

                    // An empty description keeps the title GraphHistogram produced.
                    if (!string.IsNullOrEmpty(graphDescription))
                    {
                        _gChart.Titles[0].Text = graphDescription;
                    }
                    // Keeps the title's font family but replaces its size with the preset's size.
                    _gChart.Titles[0].Font = new Font(_gChart.Titles[0].Font.FontFamily, titleFontSize);

                    // The extension picks the format: "chart.PNG" gives ".PNG", then "PNG", then
                    // Png. A file with no extension gives an empty name, which maps to Jpeg.
                    var chartOut = GetChartImageFormat(Path.GetExtension(outputFileName).Replace(".", string.Empty).ToUpperInvariant());
                    _gChart.SaveImage(outputFileName, chartOut);
                }
            }

        }

        /// <summary>
        /// Menu handler; copying is done by CopyTable.
        /// </summary>
        private void MnuCopyTable_Click(object sender, EventArgs e)
        {
            CopyTable();
        }

        /// <summary>
        /// Menu handler; copying is done by CopyGraph.
        /// </summary>
        private void MnuCopyGraph_Click(object sender, EventArgs e)
        {
            CopyGraph();
        }

        /// <summary>
        /// Opens the chart options dialog seeded from the on-screen chart and applies the user's
        /// choices only when the dialog returns OK. It expects at least one series and one chart
        /// area; the title is optional.
        /// </summary>
        private void MnuGraphOptions_Click(object sender, EventArgs e)
        {
            // Only arguments whose exact type is MouseEventArgs are checked, and a left-button
            // click returns without opening the dialog; other buttons and non-mouse invocations
            // continue.
            if (e.GetType() == typeof(MouseEventArgs))
            {
                MouseEventArgs currentLocation = (MouseEventArgs)e;
                if (currentLocation.Button == MouseButtons.Left) return;
            }

            // Nothing to edit while the graph is hidden.
            if (!_showGraph) return;

            var gOptions = new GraphOptions();
            gOptions.CurrentAnalysis = Globals.Analysis.Study;

            // Without a title the dialog's title is left unset.
            if (GraphicalOutput.Titles.Count > 0)
            {
                gOptions.GraphTitle = GraphicalOutput.Titles[0].Text;
            }
            gOptions.GraphColor = GraphicalOutput.Series[0].Color;
            gOptions.X_AxisTitle = GraphicalOutput.ChartAreas[0].AxisX.Title;
            gOptions.Y_AxisTitle = GraphicalOutput.ChartAreas[0].AxisY.Title;
            // The axis limits are doubles on the chart but decimals in the options object.
            gOptions.Y_AxisMin = Convert.ToDecimal(GraphicalOutput.ChartAreas[0].AxisY.Minimum);
            gOptions.Y_AxisMax = Convert.ToDecimal(GraphicalOutput.ChartAreas[0].AxisY.Maximum);
            gOptions.ThreeDimensionalGraph = GraphicalOutput.ChartAreas[0].Area3DStyle.Enable3D;

            // Change the graph properties
            using (var frmOptions = new GraphOptionsForm(gOptions))
            {
                // Shown modally and centered on this form; any result other than OK discards the
                // edits.
                if (FormHelper.ShowModalChild(this, frmOptions, false, FormStartPosition.CenterParent) == DialogResult.OK)
                {
                    var r = frmOptions.RetrieveFormOptions();

                    // An existing title is always overwritten, even with blank text; a new title
                    // is added only when the entered text is not blank.
                    if (GraphicalOutput.Titles.Count > 0)
                    {
                        GraphicalOutput.Titles[0].Text = r.GraphTitle;
                    }
                    else if (!string.IsNullOrWhiteSpace(r.GraphTitle))
                    {
                        GraphicalOutput.Titles.Add(r.GraphTitle);
                    }

                    GraphicalOutput.Series[0].Color = r.GraphColor;
                    GraphicalOutput.ChartAreas[0].AxisX.Title = r.X_AxisTitle;
                    GraphicalOutput.ChartAreas[0].AxisY.Title = r.Y_AxisTitle;
                    // Decimal limits from the dialog are converted back to doubles for the axis.
                    GraphicalOutput.ChartAreas[0].AxisY.Minimum = (double)r.Y_AxisMin;
                    GraphicalOutput.ChartAreas[0].AxisY.Maximum = (double)r.Y_AxisMax;
                    GraphicalOutput.ChartAreas[0].Area3DStyle.Enable3D = r.ThreeDimensionalGraph;
                }
            }
        }
    }
}
