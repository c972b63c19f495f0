/*
 * Handles the output form's menu commands and prepares the table for printing. Continue only
 * closes the form, and Stop Analysis first sets the shared cancel flag, then closes. Language
 * selection shows its dialog modally, disposes it, then reapplies translations to this form.
 * PD_BeginPrint fills _pages, keyed by page number, and sets _maxPagesWide and _maxPagesTall for
 * the print pass to read.
 */
using System;
using System.Collections.Generic;
using System.Drawing.Printing;
using System.Linq;
using TorroTec;

namespace CALNEVIO
{
    /// <summary>
    /// The menu and print handlers the designer wires and no piece of AnalysisOutput holds,
    /// following the old frmOutputBox.
    /// </summary>
    internal partial class AnalysisOutput : FormTemplate
    {
        private void MnuContinue_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void MnuStopAnalysis_Click(object sender, EventArgs e)
        {
            // The flag is set before Close, so it is already in place when closing begins.
            Globals.CancelAnalysis = true;
            Close();
        }

        private void MnuSelectLanguage_Click(object sender, EventArgs e)
        {
            using (var languageSelection = new LanguageAndDates())
            {
                FormHelper.ShowModalChild(this, languageSelection);
            }

            // Translations are reapplied only after the dialog is disposed, so the form picks up
            // whatever was chosen there.
            ApplyTranslations();
        }

        /// <summary>
        /// Splits the table into pages before printing: first across, into blocks of columns that
        /// fit the printable width, then down, into blocks of rows that fit its height. Pages are
        /// numbered row block by row block, each row block holding every column block.
        /// </summary>
        private void PD_BeginPrint(object sender, PrintEventArgs e)
        {
            _printDocument.OriginAtMargins = true;
            _printDocument.DefaultPageSettings.Margins = new Margins(0, 0, 0, 0);
            // Resetting the start page and the page map lets each print run lay out the pages
            // afresh.
            _pdPrintPageStartPage = 0;
            _pages = new Dictionary<int, PageDetails>();

            // A margin of 40 is taken off each dimension. For example, a printable width of 800
            // leaves 760 for the row header and the columns.
            int maxWidth = (int)_printDocument.DefaultPageSettings.PrintableArea.Width - 40;
            int maxHeight = (int)_printDocument.DefaultPageSettings.PrintableArea.Height - 40 + Label1.Height;
            int pageCount = 0;

            _pages.Add(pageCount, new PageDetails());
            int tmpCols = 0;
            int tmpColsWidths = dataGrid.RowHeadersWidth;
            for (int j = 0; j < dataGrid.Columns.Count; j++)
            {
                // The comparison is strict, and a column that does not fit starts a new block by
                // itself. With a row header of 40 and three columns of 300, 340 and 640 fit, but
                // 940 does not, so page 0 holds two columns and page 1 starts at column 2.
                if (tmpColsWidths + dataGrid.Columns[j].Width < maxWidth)
                {
                    tmpColsWidths += dataGrid.Columns[j].Width;
                    tmpCols++;
                }
                else
                {
                    _pages[pageCount] = new PageDetails { columns = tmpCols, rows = 0, startCol = _pages[pageCount].startCol };
                    tmpColsWidths = dataGrid.RowHeadersWidth + dataGrid.Columns[j].Width;
                    tmpCols = 1;
                    pageCount++;
                    _pages.Add(pageCount, new PageDetails { startCol = j });
                }

                // The final column block is closed here, because no later column will trigger the
                // else branch.
                if (j == dataGrid.Columns.Count - 1 && _pages[pageCount].columns == 0)
                    _pages[pageCount] = new PageDetails { columns = tmpCols, rows = 0, startCol = _pages[pageCount].startCol };
            }

            _maxPagesWide = _pages.Keys.Max() + 1;
            pageCount = 0;
            int tmpRows = 0;
            int tmpRowsHeights = dataGrid.ColumnHeadersHeight;
            // The last grid row is the new-row placeholder and is not printed.
            for (int j = 0; j <= dataGrid.Rows.Count - 2; j++)
            {
                if (tmpRowsHeights + dataGrid.Rows[j].Height < maxHeight)
                {
                    tmpRowsHeights += dataGrid.Rows[j].Height;
                    tmpRows++;
                }
                else
                {
                    // Every page across gets the finished row count. New pages are then added that
                    // copy the column layout of the first row block and start at row j.
                    for (int i = 0; i < _maxPagesWide; i++)
                    {
                        var page = _pages[pageCount + i];
                        _pages[pageCount + i] = new PageDetails { columns = page.columns, rows = tmpRows, startCol = page.startCol, startRow = _pages[pageCount].startRow };
                    }

                    pageCount += _maxPagesWide;
                    for (int i = 0; i < _maxPagesWide; i++)
                        _pages.Add(pageCount + i, new PageDetails { columns = _pages[i].columns, rows = 0, startCol = _pages[i].startCol, startRow = j });

                    tmpRowsHeights = dataGrid.ColumnHeadersHeight + dataGrid.Rows[j].Height;
                    tmpRows = 1;
                }

                if (j == dataGrid.Rows.Count - 2)
                {
                    for (int i = 0; i < _maxPagesWide; i++)
                    {
                        var page = _pages[pageCount + i];
                        if (page.rows == 0)
                            _pages[pageCount + i] = new PageDetails { columns = page.columns, rows = tmpRows, startCol = page.startCol, startRow = page.startRow };
                    }
                }
            }

            // Each row block adds exactly _maxPagesWide entries, so this division has no
            // remainder.
            _maxPagesTall = _pages.Count / _maxPagesWide;
        }
    }
}
