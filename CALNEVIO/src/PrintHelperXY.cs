/*
 * Prints the pages of a PrintDataContainer, drawing one page each time the PrintPage handler is
 * called. Each item on the current page is matched against the container's marker strings to pick
 * a page break, a dotted line, the logo, or plain text. After drawing, the page counter advances
 * and HasMorePages tells the print engine whether to call again. The counter is held by the
 * instance and is only incremented.
 */
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Printing;
using System.Resources;

namespace CALNEVIO {
    public class PrintHelperXY {

        public PrintHelperXY(PrintDataContainer pageData_) {
            PageData = pageData_;

        }

        /// <summary>
        /// Zero-based index of the next page to draw, starting at 0.
        /// </summary>
        private int CurrentPageNumber { get; set; }
        private PrintDataContainer PageData { get; set; }

        //function to print the data
        public void Print_This_Page(object sender, PrintPageEventArgs ev) {
            
            // Make sure we don't go beyond the last page
            if (CurrentPageNumber < PageData.PageCount) {
                StringFormat strFormat = StringFormat.GenericTypographic;
                // Adds trailing spaces to measured widths, so padded text keeps its spacing.
                strFormat.FormatFlags = strFormat.FormatFlags | StringFormatFlags.MeasureTrailingSpaces;       
                
                ev.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit;
                foreach (PrintableString printableStr in PageData.GetPageData(CurrentPageNumber)) {
                    if (printableStr.Text == PrintDataContainer.PageBreakIndicator) {
                        printableStr.DrawPageBreak(ev);
                    }
                    else if (printableStr.Text == PrintDataContainer.DottedLineIndicator) {
                        printableStr.DrawDottedLine(ev);
                    }
                    else if (printableStr.Text == PrintDataContainer.LogoFileIndicator) {
                        printableStr.InsertLogo(ev, PageData.LogoImage, PageData.LogoWidth);
                    }
                    else {
                        printableStr.Print(ev, strFormat);
                    }

                }
                // With PageCount 3, the third call raises the counter to 3, so HasMorePages
                // becomes false and printing ends.
                CurrentPageNumber++;
                if (CurrentPageNumber < PageData.PageCount) {
                    ev.HasMorePages = true;
                }
                else {
                    ev.HasMorePages = false;
                }
            }
        }
    }
}
