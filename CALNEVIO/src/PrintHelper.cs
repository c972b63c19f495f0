using System;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using System.Resources;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using CALNEVIO.Properties;
using TorroTec;
using TorroTec.Properties;
using static Microsoft.VisualBasic.Strings;

namespace CALNEVIO;

internal class PrintHelper
{
    public PrintHelper(Font font_, string[] DocumentPages_)
    {
        DocumentFont = font_;
        DocumentPages = DocumentPages_;
    }

    private Font DocumentFont { get; set; }
    private string[] DocumentPages { get; set; }
    private int CurrentPageNumber { get; set; }
    private int CurrentLineNumber { get; set; }

    // Print This Page: This sub handles all the drawing that takes place on a page
    public void Print_This_Page(object sender, PrintPageEventArgs ev)
    {
        // first find how many lines can fit into page, how many full lines left at end of page
        var lines = Math.Truncate(Conversions.ToDouble(ev.MarginBounds.Height / DocumentFont.GetHeight(ev.Graphics)));
        float LinePosition = 0f;
        var x_position = 0;
        var use_x_position = ev.MarginBounds.Left;
        var use_y_position = ev.MarginBounds.Top + 0;
        var format_ = new StringFormat();
        var TABs = new float[] { 150f, 100, 100 };
        format_.SetTabStops(0.0f, TABs);

        // Whenever at least one line fits, the drawing origin is moved to a fixed 25, 15 instead
        // of the margin corner.
        if (lines > 0d)
        {
            // Shift these extended lines
            use_y_position = 15;
            // Fix the page margin problem in laser prints
            use_x_position = 25;
        }

        var pageContent = DocumentPages[CurrentPageNumber];
        // Text is split on carriage returns and stray line feeds removed, so both CRLF and CR
        // endings give one entry per line.
        var allLines = pageContent.Split(Constants.vbCrLf.ToCharArray()[0]).Select(line => line.Replace("\n", string.Empty)).ToArray();

        if (allLines.Count() != 0)
        {
            // A page whose text is empty produces one empty line and draws nothing.
            if (allLines.Count() != 1 || !string.IsNullOrEmpty(allLines[0]))
            {
                // Printing resumes at CurrentLineNumber so a page too long for one sheet continues
                // on the next.
                for (var line = CurrentLineNumber; line <= allLines.Count() - 1; line++)
                {
                    var theLine = allLines[line];
                    // this controls how many printable lines there is space for on the page
                    if (!(x_position < lines))
                    {
                        break;
                    }

                    LinePosition = use_y_position + x_position * DocumentFont.GetHeight(ev.Graphics);
                    ev.Graphics.DrawString(theLine, DocumentFont, Brushes.Black, use_x_position, LinePosition, format_);
                    x_position += 1;
                    // Finish Printing Line
                    CurrentLineNumber += 1;
                }
            }
        }

        // More sheets are asked for until every line has been drawn, then the next
        // page of text starts at its first line.
        if (CurrentLineNumber < allLines.Count() && (allLines.Count() != 1 || !string.IsNullOrEmpty(allLines[0])))
        {
            ev.HasMorePages = true;
        }
        else
        {
            if (CurrentPageNumber < DocumentPages.Count() - 1)
            {
                ev.HasMorePages = true;
                CurrentPageNumber += 1;
                CurrentLineNumber = 0;
            }
            else
            {
                ev.HasMorePages = false;
            }
        }
    }
}
