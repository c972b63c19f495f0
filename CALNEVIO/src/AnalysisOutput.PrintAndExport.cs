/*
 * Prints the results grid, saves the results table and the current chart to files, writes the
 * batch export charts, and turns list-box selections into charts for the analysis output form.
 * Printing runs one page per PrintPage event: the block of rows and columns for that page comes
 * from _pages, and _pdPrintPageStartPage carries the next page from one event to the next. Table
 * export reads the current results table from the session SQLite database and hands it to
 * SaveRecordsetToFile along with the form's statistics fields. The two graph-selection list boxes
 * and CreateExportGraphs all feed a row or column index and a graph type string into
 * GraphHistogram. Graph-type strings such as "RIS STATS" and "ISOLATE SUMMARY COLUMNS" are chosen
 * from Globals.Analysis.Study in parallel switches, so a new study type has to be added to every
 * switch. The RIS column path also copies the selected _risStats percentages into the shared
 * _perct* fields before it graphs.
 */
using System;
using System.Data.SQLite;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Printing;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using static TorroTec.DatabaseHelper;
using static CALNEVIO.modDatabaseTools;
using static CALNEVIO.modAnalysisRoutines;
using static CALNEVIO.modMiscellaneous;
using static TorroTec.Misc;
using static TorroTec.PrintLibrary;
using static CALNEVIO.Globals;
using static TorroTec.SQLite_Database;
using static TorroTec.NewCALNEVIOFileDialog;
using TorroTec;
namespace CALNEVIO
{
    partial class AnalysisOutput : FormTemplate
    {
        /// <summary>
        /// Draws one page of the grid per call, then returns with HasMorePages set if more pages
        /// remain. The loop header starts at _pdPrintPageStartPage, but each pass either returns or
        /// reaches the last page, so a single call draws only one page. Each page has a title, a
        /// blank corner cell, then row headers down the left, column headers across the top, and
        /// the data cells. Each _pages entry gives the first row and row count, and the first
        /// column and column count, for that page.
        /// </summary>
        private void PD_PrintPage(object sender, PrintPageEventArgs e)
        {

            // defines page layout
            Rectangle titleRectangle = new Rectangle(20, 20, (int)Math.Round(_printDocument.DefaultPageSettings.PrintableArea.Width), Label1.Height);
            // Centred for the title; switched to Near below, so headers and cells are left-aligned
            // but still vertically centred in their rectangles.
            var myFormat = new System.Drawing.StringFormat() { Alignment = System.Drawing.StringAlignment.Center, LineAlignment = System.Drawing.StringAlignment.Center };
            e.Graphics.DrawString("Analysis results", Label1.Font, System.Drawing.Brushes.Black, titleRectangle, myFormat);
            myFormat.Alignment = System.Drawing.StringAlignment.Near;
            // The grid's left edge is fixed at 50 pixels. Row headers and data cells are later
            // placed relative to this same 50, so the two must stay in step.
            int x = 50;
            int y = titleRectangle.Bottom;
            for (int pageNo = _pdPrintPageStartPage, loopTo = _pages.Count - 1; pageNo <= loopTo; pageNo++)
            {
                // The top-left corner cell sits above the row headers. It is only filled and
                // outlined, with no text.
                var dataGridHeadingSectionRectangle = new Rectangle(x, y, dataGrid.RowHeadersWidth, dataGrid.ColumnHeadersHeight);

                e.Graphics.FillRectangle(new System.Drawing.SolidBrush(System.Drawing.SystemColors.ControlLight), dataGridHeadingSectionRectangle);
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, dataGridHeadingSectionRectangle);
                // Row headers start one column-header height down, so they line up under the
                // corner cell.
                y = y + dataGrid.ColumnHeadersHeight;
                for (int rowIndex = _pages[pageNo].startRow, loopTo1 = _pages[pageNo].startRow + _pages[pageNo].rows - 1; rowIndex <= loopTo1; rowIndex++)
                {
                    dataGridHeadingSectionRectangle = new Rectangle(x, y, dataGrid.RowHeadersWidth, dataGrid.Rows[rowIndex].Height);
                    e.Graphics.FillRectangle(new System.Drawing.SolidBrush(System.Drawing.SystemColors.ControlLight), dataGridHeadingSectionRectangle);
                    e.Graphics.DrawRectangle(System.Drawing.Pens.Black, dataGridHeadingSectionRectangle);
                    if (dataGrid.Rows[rowIndex].HeaderCell.Value is object)
                    {
                        e.Graphics.DrawString(dataGrid.Rows[rowIndex].HeaderCell.Value.ToString(), dataGrid.Font, Brushes.Black, dataGridHeadingSectionRectangle, myFormat);
                    }

                    y = y + dataGrid.Rows[rowIndex].Height;
                }

                // The width here is RowHeadersWidth, taken from the last rectangle drawn, so the
                // column headers start just right of the row-header strip.
                x = x + dataGridHeadingSectionRectangle.Width;
                // Resets y to the top of the grid so the column headers share the corner cell's
                // row.
                y = titleRectangle.Bottom;
                for (int columnIndex = _pages[pageNo].startCol, loopTo2 = _pages[pageNo].startCol + _pages[pageNo].columns - 1; columnIndex <= loopTo2; columnIndex++)
                {
                    dataGridHeadingSectionRectangle = new Rectangle(x, y, dataGrid.Columns[columnIndex].Width, dataGrid.ColumnHeadersHeight);
                    e.Graphics.FillRectangle(new System.Drawing.SolidBrush(System.Drawing.SystemColors.ControlLight), dataGridHeadingSectionRectangle);
                    e.Graphics.DrawRectangle(System.Drawing.Pens.Black, dataGridHeadingSectionRectangle);
                    if (dataGrid.Columns[columnIndex].HeaderCell.Value is object)
                    {
                        e.Graphics.DrawString(dataGrid.Columns[columnIndex].HeaderCell.Value.ToString(), dataGrid.Font, Brushes.Black, dataGridHeadingSectionRectangle, myFormat);
                    }

                    x = x + dataGrid.Columns[columnIndex].Width;
                }

                // Data cells start below the column headers. Each row restarts at the left edge at
                // 50 + RowHeadersWidth, which matches the x where the column headers began.
                y = titleRectangle.Bottom + dataGrid.ColumnHeadersHeight;
                for (int rowIndex = _pages[pageNo].startRow, loopTo3 = _pages[pageNo].startRow + _pages[pageNo].rows - 1; rowIndex <= loopTo3; rowIndex++)
                {
                    x = 50 + dataGrid.RowHeadersWidth;
                    for (int columnIndex = _pages[pageNo].startCol, loopTo4 = _pages[pageNo].startCol + _pages[pageNo].columns - 1; columnIndex <= loopTo4; columnIndex++)
                    {
                        var myRect = new Rectangle(x, y, dataGrid.Columns[columnIndex].Width, dataGrid.Rows[rowIndex].Height);
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, myRect);
                        // The cell text is drawn clipped to the cell rectangle using the grid's
                        // own font. Column widths and row heights are copied from the on-screen
                        // grid in pixels.
                        e.Graphics.DrawString(dataGrid[columnIndex, rowIndex].Value.ToString(), dataGrid.Font, System.Drawing.Brushes.Black, myRect, myFormat);
                        x = x + dataGrid.Columns[columnIndex].Width;
                    }

                    y = y + dataGrid.Rows[rowIndex].Height;
                }

                // If this is not the last page, the next call should start at the following page.
                // So the index is saved, HasMorePages asks the print system for another PrintPage
                // event, and the method stops drawing here.
                if (pageNo != _pages.Count - 1)
                {
                    _pdPrintPageStartPage = pageNo + 1;

                    e.HasMorePages = true;
                    return;
                }
                else
                {
                    // Reset after the last page so the next print job starts from the first page
                    // again.
                    _pdPrintPageStartPage = 0;
                }
            }
        }

        private void SaveTableButton_Click(object sender, EventArgs e)
        {
            SaveTableToFile();
        }

        /// <summary>
        /// Exports the current results table to a file the user chooses. It works out up to three
        /// group-by field names from the cluster-alert row variables, then reads every row of
        /// _currentResultsTable from the session database. The reader, the connection and the
        /// form's statistics fields are all passed by reference to SaveRecordsetToFile. The cursor
        /// is reset to Arrow on both the success and the exception paths.
        /// </summary>
        private void SaveTableToFile()
        {
            try
            {
                // The group-by names stay empty when their row variable is 0 or any negative value
                // other than -1.
                string groupBy1 = string.Empty;
                string groupBy2 = string.Empty;
                string groupBy3 = string.Empty;
                string fileName = string.Empty;
                string outputPath = s_applicationOutputPathCurrent;
                string initialDir = string.Empty;
                // A positive row variable indexes s_labDataFields and uses that field's database
                // column name. The value -1 selects the resistance-profile field instead. For
                // example, ClusterAlertsRowVariable1 = -1 gives groupBy1 =
                // CommonFields.ResistanceProfiles.Profile.
                if (Globals.Analysis.ClusterAlertsRowVariable1 > 0)
                {
                    groupBy1 = s_labDataFields[Globals.Analysis.ClusterAlertsRowVariable1].dbName;
                }
                else if (Globals.Analysis.ClusterAlertsRowVariable1 == -1)
                {
                    groupBy1 = CommonFields.ResistanceProfiles.Profile;
                }

                if (Globals.Analysis.ClusterAlertsRowVariable2 > 0)
                {
                    groupBy2 = s_labDataFields[Globals.Analysis.ClusterAlertsRowVariable2].dbName;
                }
                else if (Globals.Analysis.ClusterAlertsRowVariable2 == -1)
                {
                    groupBy2 = CommonFields.ResistanceProfiles.Profile;
                }

                if (Globals.Analysis.ClusterAlertsRowVariable3 > 0)
                {
                    groupBy3 = s_labDataFields[Globals.Analysis.ClusterAlertsRowVariable3].dbName;
                }
                else if (Globals.Analysis.ClusterAlertsRowVariable3 == -1)
                {
                    groupBy3 = CommonFields.ResistanceProfiles.Profile;
                }
                // The extension value and the path, name and initial directory are passed by
                // reference, so GetFileName can overwrite them. The export only goes ahead when it
                // returns true.
                string currentExtension = "TABLE";
                if (GetFileName(ref outputPath, ref fileName, ref currentExtension, ref initialDir))
                {
                    this.Cursor = Cursors.WaitCursor;
                    // Opens the per-session SQLite file in the temporary-files folder, where
                    // _currentResultsTable is read from.
                    using (SQLiteConnection thisDBCon = new SQLiteConnection(GetSQLiteConnectionString(TemporaryFilesPath + TempFileCalnevioSessionSQLite, false)))
                    {
                        thisDBCon.Open();
                        // The table name is placed inside square brackets, and any closing bracket
                        // in it is doubled, so the name stays one bracket-quoted identifier. A
                        // null table name becomes an empty name.
                        using (var SQLiteCom = new SQLiteCommand(String.Format("SELECT * FROM [{0}]", (_currentResultsTable ?? string.Empty).Replace("]", "]]")), thisDBCon))
                        {
                            // open a recordset
                            using (var sqliteRecordset = SQLiteCom.ExecuteReader())
                            {
                                // Passed by reference as true for this single call.
                                // SaveRecordsetToFile receives the column variable's dbName by
                                // reference directly from the s_labDataFields element.
                                bool firstRun = true;
                                SaveRecordsetToFile(thisDBCon, sqliteRecordset, ref _currentResultsTable, ref outputPath, ref fileName, ref initialDir, true, ref _databaseFields, ref _databaseFieldsOtherInfo, 
                                    ref _columnHasData, ref _printPart, ref _analysisOrganismText, ref _perctRes, ref _perctInt, ref _perctSDD, ref _perctSusc, 
                                    ref _perctUnk, ref _perctNonSusc, ref _profileAbxHeadings, ref _numIsolates, ref _graphTot, ref _regressTot, 
                                    ref _regressionLineYIntercept, ref _regressionLineSlope, ref _regressionR,
                                    ref groupBy1, ref groupBy2, ref groupBy3, ref s_labDataFields[Globals.Analysis.ClusterAlertsColumnVariable].dbName, ref firstRun);
                            }
                        }
                    }

                    this.Cursor = Cursors.Arrow;
                }

            }
            catch (Exception Ex)
            {
                this.Cursor = Cursors.Arrow;
                bool abortFunction = false;
                // Errors go to the shared handler with this method and form name. abortFunction is
                // only a local value and is not read afterwards.
                modMiscellaneous.SystemErrorHandler(Ex, "SaveTableToFile", "AnalysisOutput", false, ref abortFunction, s_batchMode);
            }
        }

        private void SaveGraphButton_Click(object sender, EventArgs e)
        {
            SaveGraphToFile();
        }

        /// <summary>
        /// Saves the on-screen chart, GraphicalOutput, to a file the user picks. The image format
        /// comes from GetChartImageFormat, which is given the value that GetFileName leaves in
        /// initialDir.
        /// </summary>
        private void SaveGraphToFile()
        {
            try
            {
                string fileName = string.Empty;
                string outputPath = s_applicationOutputPathCurrent;
                string initialDir = string.Empty;
                string fileExt = "GRAPH";
                if (GetFileName(ref outputPath, ref fileName, ref fileExt, ref initialDir))
                {
                    ChartImageFormat imageFormat = GetChartImageFormat(initialDir);
                    // The full target is outputPath joined to fileName with no separator added, so
                    // any separator must already be part of outputPath.
                    GraphicalOutput.SaveImage(outputPath + fileName, imageFormat);
                }
            }
            catch (Exception Ex)
            {
                bool abortFunction = false;
                modMiscellaneous.SystemErrorHandler(Ex, "SaveGraphToFile", "AnalysisOutput", false, ref abortFunction, s_batchMode);
            }
        }

        /// <summary>
        /// Maps an upper-cased format name to a chart image format. Only BMP, GIF, PNG and EMF are
        /// matched; any other text, including JPG or an empty string, falls back to Jpeg. For
        /// example, "png" becomes "PNG" and gives Png, while "tif" gives Jpeg.
        /// </summary>
        public static ChartImageFormat GetChartImageFormat(string outputFileFormat)
        {
            var imageFormat = ChartImageFormat.Jpeg;
            switch (outputFileFormat.NullSafeUpperInvariant())
            {
                case "BMP":
                    {
                        imageFormat = ChartImageFormat.Bmp;
                        break;
                    }

                case "GIF":
                    {
                        imageFormat = ChartImageFormat.Gif;
                        break;
                    }

                case "PNG":
                    {
                        imageFormat = ChartImageFormat.Png;
                        break;
                    }

                case "EMF":
                    {
                        imageFormat = ChartImageFormat.Emf;
                        break;
                    }
            }

            return imageFormat;
        }

        /// <summary>
        /// Keeps only one of the two graph-selection lists selected at a time. A selection in the
        /// RIS list clears the test-measurement list. Any other sender clears the RIS list.
        /// </summary>
        private void HideSelectionOnOpposingListBox(object s, EventArgs e)
        {
            if (ReferenceEquals(s, GraphSelectionRIS))
            {
                GraphSelectionTestMeasurements.ClearSelected();
            }
            else
            {
                GraphSelectionRIS.ClearSelected();
            }
        }

        /// <summary>
        /// Graphs the row picked in the RIS list. It turns the list index into a row number based
        /// on 1, together with a graph type for the current study, and calls GraphHistogram on the
        /// on-screen chart. Nothing happens when the list has no selection.
        /// </summary>
        private void GraphSelectionRIS_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (GraphSelectionRIS.SelectedItems.Count > 0)
            {
                int index;
                string teststring;
                int topRow = 0;
                int JUSTborderRow = 0;
                teststring = GraphSelectionRIS.Text;
                index = GraphSelectionRIS.SelectedIndex;
                switch (Globals.Analysis.Study)
                {
                    case AnalysisStudyTypes.RIS:
                        {
                            // List positions are based on 0 but graph rows are based on 1, so
                            // index 0 graphs row 1.
                            topRow = index + 1;
                            _graphType = "RIS STATS";
                            break;
                        }

                    case AnalysisStudyTypes.SusceptibilitySummary:
                        {
                            _graphType = "RIS SUMMARY ROWS";
                            // In the susceptibility summary, each row has one list entry for each
                            // column variable. Integer division gives the row, and the remainder
                            // gives the column within it, which is passed to GraphHistogram as its
                            // last argument. For example, with 3 column variables, index 7 gives
                            // topRow 3 and JUSTborderRow 1.
                            topRow = index / Globals.Analysis.RisSummaryColumnVariables.Count + 1;
                            JUSTborderRow = index % Globals.Analysis.RisSummaryColumnVariables.Count;
                            break;
                        }

                    case AnalysisStudyTypes.IsolateListing:
                    case AnalysisStudyTypes.IsolateListingSummary:
                        {
                            topRow = index + 1;
                            _graphType = "ISOLATE SUMMARY ROWS";
                            break;
                        }

                    case AnalysisStudyTypes.ResistanceProfiles:
                        {
                            topRow = index + 1;
                            _graphType = "PROFILE SUMMARY ROWS";
                            break;
                        }

                    case AnalysisStudyTypes.ClusterAlerts:
                        {
                            topRow = index + 1;
                            _graphType = "ISOLATE SUMMARY ROWS";
                            break;
                        }

                    case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                    case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                    case AnalysisStudyTypes.MultiFileRisAndDistributions:
                        {
                            // The multi-file and scatterplot studies leave topRow at 0 and keep
                            // whatever _graphType was set before.
                            break;
                        }
                }

                GraphHistogram(teststring, ref _graphType, ref topRow, GraphicalOutput, JUSTborderRow);
            }
        }

        /// <summary>
        /// Graphs the column picked in the test-measurement list. RIS studies map the list index
        /// through _currentRisStatsIndexFromList into _risStats and copy that entry's percentages
        /// into the shared _perct* fields before graphing. Other studies look up the row number in
        /// _statsIndexSelected.
        /// </summary>
        private void GraphSelectionTestMeasurements_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (GraphSelectionTestMeasurements.SelectedItems.Count > 0)
            {
                int index;
                var testCaptionText = GraphSelectionTestMeasurements.Text;
                int topRow = 0;
                int leftSelectionType = 0;
                index = GraphSelectionTestMeasurements.SelectedIndex;
                switch (Globals.Analysis.Study)
                {
                    case AnalysisStudyTypes.RIS:
                        {
                            _graphType = "TEST MEASUREMENTS";
                            topRow = _currentRisStatsIndexFromList[GraphSelectionTestMeasurements.SelectedIndex];
                            // A ref local reads the array element in place rather than taking a
                            // copy of it.
                            ref var currentRisStats = ref _risStats[topRow];
                            _perctRes = currentRisStats.RR;
                            _perctInt = currentRisStats.II;
                            _perctSDD = currentRisStats.SSDD;
                            _perctSusc = currentRisStats.SS;
                            _perctUnk = currentRisStats.Unk;
                            _perctNonSusc = currentRisStats.NonSusc;
                            leftSelectionType = 0;
                            break;
                        }

                    case AnalysisStudyTypes.SusceptibilitySummary:
                        {
                            _graphType = "RIS SUMMARY COLUMNS";
                            // _statsIndexSelected and _graphTypeSelected are indexed from 1, so
                            // list index 0 reads element 1. The summary study also passes the
                            // selected graph type as leftSelectionType, while the other studies
                            // pass 0.
                            topRow = _statsIndexSelected[(index + 1)];
                            leftSelectionType = _graphTypeSelected[(index + 1)];
                            break;
                        }

                    case AnalysisStudyTypes.IsolateListing:
                    case AnalysisStudyTypes.IsolateListingSummary:
                        {
                            topRow = _statsIndexSelected[(index + 1)];
                            _graphType = "ISOLATE SUMMARY COLUMNS";
                            break;
                        }

                    case AnalysisStudyTypes.ResistanceProfiles:
                        {
                            topRow = _statsIndexSelected[(index + 1)];
                            _graphType = "PROFILE SUMMARY COLUMNS";
                            break;
                        }

                    case AnalysisStudyTypes.ClusterAlerts:
                        {
                            topRow = _statsIndexSelected[(index + 1)];
                            _graphType = "ISOLATE SUMMARY COLUMNS";
                            break;
                        }

                    case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                    case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                    case AnalysisStudyTypes.MultiFileRisAndDistributions:
                        {
                            // These studies leave topRow at 0 and keep the previous _graphType.
                            break;
                        }
                }

                GraphHistogram(testCaptionText, ref _graphType, ref topRow, GraphicalOutput, leftSelectionType);
            }
        }

        /// <summary>
        /// Writes one chart file for each entry in Globals.Analysis.ExportedGraphs, without using
        /// the on-screen chart. A "COLUMN" entry looks for a matching item in the test-measurement
        /// list, or in the RIS list for a RIS "number tested" graph. A "ROW" entry looks for a
        /// match in the RIS list, or charts every item when its value is "*". Matching is
        /// case-insensitive text equality on the list items. Entries with any other GraphType are
        /// skipped.
        /// </summary>
        private void CreateExportGraphs()
        {
            foreach (var graphInfo in Globals.Analysis.ExportedGraphs)
            {
                string currentGraphType = String.Empty;
                string graphTitle = graphInfo.GraphDescription;
                switch (graphInfo.GraphType ?? "")
                {
                    case "COLUMN":
                        {
                            var graphColumnValue = graphInfo.GraphVariableValue;
                            bool graphingNumberTested = false;
                            // Resolves placeholder values. The two laboratory tokens become the
                            // current laboratory's country or laboratory code. "{NUMBERTESTED}"
                            // becomes the localised "number tested" caption and makes a RIS study
                            // graph from the RIS list.
                            switch (graphColumnValue.ToUpperInvariant() ?? "")
                            {
                                case "LABORATORY.COUNTRYCODE":
                                    {
                                        graphColumnValue = Laboratory.CountryCode;
                                        break;
                                    }

                                case "LABORATORY.LABORATORYCODE":
                                    {
                                        graphColumnValue = Laboratory.LaboratoryCode;
                                        break;
                                    }

                                case "{NUMBERTESTED}":
                                    {
                                        graphColumnValue = TorroTec.TorroTec_Resources.Resources.NumberTested;
                                        graphingNumberTested = true;
                                        break;
                                    }
                            }

                            // An entry with no description is titled with the resolved column
                            // value.
                            if (string.IsNullOrEmpty(graphTitle))
                            {
                                graphTitle = graphColumnValue;
                            }

                            switch (Globals.Analysis.Study)
                            {
                                case AnalysisStudyTypes.RIS:
                                    {
                                        if (graphingNumberTested)
                                        {
                                            currentGraphType = "RIS STATS";
                                            // Number tested is a RIS-list row, so the graph number
                                            // is the list position plus 1, as in the interactive
                                            // RIS handler. Only the first matching item is
                                            // charted.
                                            for (int index = 0, loopTo = GraphSelectionRIS.Items.Count - 1; index <= loopTo; index++)
                                            {
                                                if ((DatabaseHelper.NullSafeString(GraphSelectionRIS.Items[index]).ToUpperInvariant() ?? "") == (graphColumnValue.ToUpperInvariant() ?? ""))
                                                {
                                                    int graphNumber = index + 1;
                                                    CreateSingleChart(graphInfo.OutputFileName, graphNumber, graphTitle, currentGraphType, graphInfo.ChartHeight, graphInfo.ChartWidth, graphInfo.TitleFontSize);
                                                    break;
                                                }
                                            }
                                        }
                                        else
                                        {
                                            currentGraphType = "TEST MEASUREMENTS";
                                            for (int index = 0, loopTo1 = GraphSelectionTestMeasurements.Items.Count - 1; index <= loopTo1; index++)
                                            {
                                                if ((DatabaseHelper.NullSafeString(GraphSelectionTestMeasurements.Items[index]).ToUpperInvariant() ?? "") == (graphColumnValue.ToUpperInvariant() ?? ""))
                                                {
                                                    // The same mapping as the interactive
                                                    // test-measurement handler. The chosen _risStats
                                                    // percentages are copied into the shared _perct*
                                                    // fields so that GraphHistogram, called from
                                                    // CreateSingleChart, graphs this column.
                                                    int graphNumber = _currentRisStatsIndexFromList[index];
                                                    ref var currentRisStats = ref _risStats[graphNumber];
                                                    _perctRes = currentRisStats.RR;
                                                    _perctInt = currentRisStats.II;
                                                    _perctSDD = currentRisStats.SSDD;
                                                    _perctSusc = currentRisStats.SS;
                                                    _perctUnk = currentRisStats.Unk;
                                                    _perctNonSusc = currentRisStats.NonSusc;
                                                    var currentgraphTitle = graphTitle;
                                                    if (currentgraphTitle.Contains(OrganismNameReplacementKey))
                                                    {
                                                        // When the title has the organism key followed by
                                                        // something with a brace, the three characters after
                                                        // the first character of the remaining text are used
                                                        // as the organism code. For example, a remainder of
                                                        // "{ABC}" gives "ABC". The title then becomes the
                                                        // formatted organism name, a dash, and the column
                                                        // value.
                                                        if (currentgraphTitle.Replace(OrganismNameReplacementKey, string.Empty).Contains("{"))
                                                        {
                                                            string organismCode = currentgraphTitle.Replace(OrganismNameReplacementKey, string.Empty).Substring(1, 3);
                                                            currentgraphTitle = FormatOrganismName(LookupOrganismDescription(organismCode, s_currentOrganismsTable)) + " - " + graphColumnValue;
                                                        }
                                                        else if (!string.IsNullOrEmpty(graphColumnValue))
                                                        {
                                                            // Otherwise the column value itself is read as an
                                                            // organism code in its first three characters. Any
                                                            // text from the fifth character on is added straight
                                                            // after the organism name, and the fourth character
                                                            // is skipped. For example, "XYZ (+)" gives code
                                                            // "XYZ" and adds "(+)".
                                                            string organismCode = graphColumnValue.Substring(0, 3);
                                                            string organismGram = string.Empty;
                                                            if (graphColumnValue.Length > 3)
                                                            {
                                                                organismGram = graphColumnValue.Substring(4);
                                                            }

                                                            currentgraphTitle = FormatOrganismName(LookupOrganismDescription(organismCode, s_currentOrganismsTable)) + organismGram;
                                                        }
                                                        else
                                                        {
                                                            // An empty column value is titled with the localised
                                                            // "None" text.
                                                            currentgraphTitle = TorroTec.TorroTec_Resources.Resources.None;
                                                        }
                                                    }

                                                    CreateSingleChart(graphInfo.OutputFileName, graphNumber, currentgraphTitle, currentGraphType, graphInfo.ChartHeight, graphInfo.ChartWidth, graphInfo.TitleFontSize);
                                                    break;
                                                }
                                            }
                                        }

                                        break;
                                    }

                                case AnalysisStudyTypes.SusceptibilitySummary:
                                    {
                                        currentGraphType = "RIS SUMMARY COLUMNS";
                                        break;
                                    }

                                case AnalysisStudyTypes.IsolateListing:
                                case AnalysisStudyTypes.IsolateListingSummary:
                                    {
                                        currentGraphType = "ISOLATE SUMMARY COLUMNS";
                                        break;
                                    }

                                case AnalysisStudyTypes.ResistanceProfiles:
                                    {
                                        currentGraphType = "PROFILE SUMMARY COLUMNS";
                                        break;
                                    }

                                case AnalysisStudyTypes.ClusterAlerts:
                                    {
                                        currentGraphType = "ISOLATE SUMMARY COLUMNS";
                                        break;
                                    }

                                case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                                case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                                case AnalysisStudyTypes.MultiFileRisAndDistributions:
                                    {
                                        break;
                                    }
                            }

                            // Every study other than RIS searches the test-measurement list. The
                            // graph number comes from _statsIndexSelected at list position plus 1,
                            // and the graph type was set in the switch above. The multi-file and
                            // scatterplot studies keep an empty graph type.
                            if (Globals.Analysis.Study != AnalysisStudyTypes.RIS)
                            {
                                for (int index = 0, loopTo2 = GraphSelectionTestMeasurements.Items.Count - 1; index <= loopTo2; index++)
                                {
                                    if ((DatabaseHelper.NullSafeString(GraphSelectionTestMeasurements.Items[index]).ToUpperInvariant() ?? "") == (graphColumnValue.ToUpperInvariant() ?? ""))
                                    {
                                        int graphNumber = _statsIndexSelected[index + 1];
                                        var currentgraphTitle = graphTitle;
                                        if (currentgraphTitle.Contains(OrganismNameReplacementKey))
                                        {
                                            if (currentgraphTitle.Replace(OrganismNameReplacementKey, string.Empty).Contains("{"))
                                            {
                                                string organismCode = currentgraphTitle.Replace(OrganismNameReplacementKey, string.Empty).Substring(1, 3);
                                                currentgraphTitle = FormatOrganismName(LookupOrganismDescription(organismCode, s_currentOrganismsTable)) + " - " + graphColumnValue;
                                            }
                                            else if (!string.IsNullOrEmpty(graphColumnValue))
                                            {
                                                string organismCode = graphColumnValue.Substring(0, 3);
                                                string organismGram = string.Empty;
                                                if (graphColumnValue.Length > 3)
                                                {
                                                    organismGram = graphColumnValue.Substring(4);
                                                }

                                                currentgraphTitle = FormatOrganismName(LookupOrganismDescription(organismCode, s_currentOrganismsTable)) + organismGram;
                                            }
                                            else
                                            {
                                                currentgraphTitle = TorroTec.TorroTec_Resources.Resources.None;
                                            }
                                        }

                                        CreateSingleChart(graphInfo.OutputFileName, graphNumber, currentgraphTitle, currentGraphType, graphInfo.ChartHeight, graphInfo.ChartWidth, graphInfo.TitleFontSize);
                                        break;
                                    }
                                }
                            }

                            break;
                        }

                    case "ROW":
                        {
                            var currentGraphValue = graphInfo.GraphVariableValue;
                            bool multipleGraphs = false;
                            // "*" means chart every item in the RIS list. The value is cleared
                            // here and set again from each item inside the loop.
                            switch (currentGraphValue.ToUpperInvariant() ?? "")
                            {
                                case "LABORATORY.COUNTRYCODE":
                                    {
                                        currentGraphValue = Laboratory.CountryCode;
                                        break;
                                    }

                                case "LABORATORY.LABORATORYCODE":
                                    {
                                        currentGraphValue = Laboratory.LaboratoryCode;
                                        break;
                                    }

                                case "*":
                                    {
                                        currentGraphValue = string.Empty;
                                        multipleGraphs = true;
                                        break;
                                    }
                            }

                            // In "*" mode the default title is empty, because the value has just
                            // been cleared.
                            if (string.IsNullOrEmpty(graphTitle))
                            {
                                graphTitle = currentGraphValue;
                            }

                            switch (Globals.Analysis.Study)
                            {
                                case AnalysisStudyTypes.RIS:
                                    {
                                        currentGraphType = "RIS STATS";
                                        break;
                                    }

                                case AnalysisStudyTypes.SusceptibilitySummary:
                                    {
                                        currentGraphType = "RIS SUMMARY ROWS";
                                        break;
                                    }

                                case AnalysisStudyTypes.IsolateListing:
                                case AnalysisStudyTypes.IsolateListingSummary:
                                    {
                                        currentGraphType = "ISOLATE SUMMARY ROWS";
                                        break;
                                    }

                                case AnalysisStudyTypes.ResistanceProfiles:
                                    {
                                        currentGraphType = "PROFILE SUMMARY ROWS";
                                        break;
                                    }

                                case AnalysisStudyTypes.ClusterAlerts:
                                    {
                                        currentGraphType = "ISOLATE SUMMARY ROWS";
                                        break;
                                    }

                                case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                                case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                                case AnalysisStudyTypes.MultiFileRisAndDistributions:
                                    {
                                        break;
                                    }
                            }

                            for (int index = 0, loopTo3 = GraphSelectionRIS.Items.Count - 1; index <= loopTo3; index++)
                            {
                                // In "*" mode every item passes the test. Otherwise only the first
                                // case-insensitive match is charted, and the loop breaks after it.
                                if (multipleGraphs || (DatabaseHelper.NullSafeString(GraphSelectionRIS.Items[index]).ToUpperInvariant() ?? "") == (currentGraphValue.ToUpperInvariant() ?? ""))
                                {
                                    int graphNumber = index + 1;
                                    string currentOutputfileName = graphInfo.OutputFileName;
                                    if (multipleGraphs)
                                    {
                                        currentGraphValue = DatabaseHelper.NullSafeString(GraphSelectionRIS.Items[index]);
                                        // Each chart gets its own file name: the row-variable key
                                        // in the name is replaced by the item text. Colons become
                                        // dashes because a colon is not allowed in a Windows file
                                        // name. For example, the item "ABC:North" gives
                                        // "ABC-North" in the name.
                                        currentOutputfileName = currentOutputfileName.Replace(RowVariableReplacementKey, currentGraphValue.Replace(":", "-"));
                                    }

                                    var currentGraphTitle = graphTitle;
                                    if (currentGraphTitle.Contains(OrganismNameReplacementKey))
                                    {
                                        // For row graphs, the organism key is only replaced when a
                                        // brace follows it. Otherwise the title keeps the key text
                                        // unchanged.
                                        if (currentGraphTitle.Replace(OrganismNameReplacementKey, string.Empty).Contains("{"))
                                        {
                                            string organismCode = currentGraphTitle.Replace(OrganismNameReplacementKey, string.Empty).Substring(1, 3);
                                            currentGraphTitle = FormatOrganismName(LookupOrganismDescription(organismCode, s_currentOrganismsTable)) + " - " + currentGraphValue;
                                        }
                                    }
                                    else if (currentGraphTitle.Contains(RowVariableReplacementKey))
                                    {
                                        // The row-variable key swaps the whole title for the row
                                        // value. If one of the three summary row variables is the
                                        // organism field, the first such variable (checked in
                                        // order 1, 2, 3) chooses which colon-separated part of the
                                        // value holds the organism code.
                                        currentGraphTitle = currentGraphValue;
                                        if (!string.IsNullOrEmpty(currentGraphTitle))
                                        {
                                            int headingIndex = -1;
                                            if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable1 > 0)
                                            {
                                                if ((s_labDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable1].dbName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
                                                {
                                                    headingIndex = 0;
                                                }
                                            }

                                            if (headingIndex == -1 && modAnalysisRoutines.m1_AnalysisSummaryRowVariable2 > 0)
                                            {
                                                if ((s_labDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable2].dbName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
                                                {
                                                    headingIndex = 1;
                                                }
                                            }

                                            if (headingIndex == -1 && modAnalysisRoutines.m1_AnalysisSummaryRowVariable3 > 0)
                                            {
                                                if ((s_labDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable3].dbName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
                                                {
                                                    headingIndex = 2;
                                                }
                                            }

                                            if (headingIndex != -1)
                                            {
                                                // Only the organism part is replaced with the
                                                // formatted organism name, and the parts are joined
                                                // again with " - ". For example, "ABC:North" with
                                                // row variable 1 as organism gives the organism
                                                // name, then " - North".
                                                string[] splitHeading = currentGraphTitle.Split(':');
                                                var currentSplitHeading = FormatOrganismName(LookupOrganismDescription(splitHeading[headingIndex], s_currentOrganismsTable));
                                                splitHeading[headingIndex] = currentSplitHeading;
                                                currentGraphTitle = string.Join(" - ", splitHeading);
                                            }
                                        }
                                        else
                                        {
                                            currentGraphTitle = TorroTec.TorroTec_Resources.Resources.None;
                                        }
                                    }

                                    CreateSingleChart(currentOutputfileName, graphNumber, currentGraphTitle, currentGraphType, graphInfo.ChartHeight, graphInfo.ChartWidth, graphInfo.TitleFontSize);
                                    if (!multipleGraphs)
                                    {
                                        break;
                                    }
                                }
                            }

                            break;
                        }
                }
            }
        }

        /// <summary>
        /// Builds an off-screen chart of the given size, lets GraphHistogram fill it for the row or
        /// column number, and saves it to outputFileName. A graphNumber of 0 or less means no match
        /// was found, so no file is written. GraphHistogram must leave at least one title on the
        /// chart, because Titles[0] is used straight after it.
        /// </summary>
        private void CreateSingleChart(string outputFileName, int graphNumber, string graphDescription, string analysisType, int chartHeight, int chartWidth, float titleFontSize)
        {
            if (graphNumber > 0)
            {
                using (var thisChart = new Chart())
                {
                    thisChart.Height = chartHeight;
                    thisChart.Width = chartWidth;
                    GraphHistogram(graphDescription, ref analysisType, ref graphNumber, thisChart, 0);
                    // A non-empty description replaces the title that GraphHistogram set. An empty
                    // one keeps it, but the title font size is applied either way, keeping the
                    // existing font family.
                    if (!string.IsNullOrEmpty(graphDescription))
                    {
                        thisChart.Titles[0].Text = graphDescription;
                    }

                    thisChart.Titles[0].Font = new System.Drawing.Font(thisChart.Titles[0].Font.FontFamily, titleFontSize);
                    // The format comes from the output file's extension with its dot removed. For
                    // example, "out.PNG" gives Png; a file with no extension, or with ".jpg",
                    // saves as Jpeg.
                    ChartImageFormat fileFormat = GetChartImageFormat(System.IO.Path.GetExtension(outputFileName).Replace(".", string.Empty).ToUpperInvariant());
                    thisChart.SaveImage(outputFileName, fileFormat);
                }
            }
        }

        private void MnuCopyTable_Click(object sender, EventArgs e)
        {
            CopyTable();
        }

        private void MnuCopyGraph_Click(object sender, EventArgs e)
        {
            CopyGraph();
        }

        /// <summary>
        /// Opens the graph options dialog for the on-screen chart and writes the chosen settings
        /// back to it. A click whose event arguments are exactly MouseEventArgs with the left
        /// button is ignored. Nothing happens while _showGraph is false. The code assumes the chart
        /// has at least one series and one chart area.
        /// </summary>
        private void MnuGraphOptions_Click(object sender, EventArgs e)
        {
            if (ReferenceEquals(e.GetType(), typeof(MouseEventArgs)))
            {
                var thisMouseEvent = (MouseEventArgs)e;
                if (thisMouseEvent.Button == MouseButtons.Left)
                {
                    return;
                }
            }

            if (!_showGraph)
            {
                return;
            }

            // The dialog starts from the chart's current title, first-series colour, axis titles,
            // Y-axis range and 3D flag. The Y limits are converted from double to decimal for the
            // dialog and back again on OK.
            var graphOptions = new GraphOptions() { CurrentAnalysis = Globals.Analysis.Study };
            if (GraphicalOutput.Titles.Count > 0)
            {
                graphOptions.GraphTitle = GraphicalOutput.Titles[0].Text;
            }

            graphOptions.GraphColor = GraphicalOutput.Series[0].Color;
            graphOptions.X_AxisTitle = GraphicalOutput.ChartAreas[0].AxisX.Title;
            graphOptions.Y_AxisTitle = GraphicalOutput.ChartAreas[0].AxisY.Title;
            graphOptions.Y_AxisMin = Convert.ToDecimal(GraphicalOutput.ChartAreas[0].AxisY.Minimum);
            graphOptions.Y_AxisMax = Convert.ToDecimal(GraphicalOutput.ChartAreas[0].AxisY.Maximum);
            graphOptions.ThreeDimensionalGraph = GraphicalOutput.ChartAreas[0].Area3DStyle.Enable3D;
            using (var graphOptionsForm = new GraphOptionsForm(graphOptions))
            {
                if (FormHelper.ShowModalChild(this, graphOptionsForm) == DialogResult.OK)
                {
                    GraphOptions thisGraphOptions = graphOptionsForm.RetrieveFormOptions();
                    // An existing title is always overwritten, even with blank text. A new title
                    // is only added when the dialog's title is not blank.
                    if (GraphicalOutput.Titles.Count > 0)
                    {
                        GraphicalOutput.Titles[0].Text = thisGraphOptions.GraphTitle;
                    }
                    else if (!string.IsNullOrWhiteSpace(thisGraphOptions.GraphTitle))
                    {
                        GraphicalOutput.Titles.Add(thisGraphOptions.GraphTitle);
                    }

                    GraphicalOutput.Series[0].Color = thisGraphOptions.GraphColor;
                    GraphicalOutput.ChartAreas[0].AxisX.Title = thisGraphOptions.X_AxisTitle;
                    GraphicalOutput.ChartAreas[0].AxisY.Title = thisGraphOptions.Y_AxisTitle;
                    GraphicalOutput.ChartAreas[0].AxisY.Minimum= Convert.ToDouble(thisGraphOptions.Y_AxisMin);
                    GraphicalOutput.ChartAreas[0].AxisY.Maximum = Convert.ToDouble(thisGraphOptions.Y_AxisMax);

                    GraphicalOutput.ChartAreas[0].Area3DStyle.Enable3D = thisGraphOptions.ThreeDimensionalGraph;
                    
                }
            }
        }

        // MnuPrintTable_Click and MnuPrintGraph_Click are in AnalysisOutput.MenusAndPainting.cs with the other menu handlers
    }
}
