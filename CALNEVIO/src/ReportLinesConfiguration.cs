using System;
using System.Drawing;
using System.Windows.Forms;
using TorroTec;

namespace CALNEVIO
{
    /// <summary>
    /// What the heading and footer dialogs of the clinical report share (ReportHeaderConfiguration, ReportFooterConfiguration):
    /// N report lines, each with its alignment (modCommonRoutines.TextAlignEnum: 0 left, 1 centre, 2 right), kept in 1-based arrays of
    /// Globals.s_clinicalReportFormatTemporary; the fonts are kept as they are.
    /// </summary>
    internal class ReportLinesConfiguration : FormTemplate
    {
        protected readonly TextBox[] txtReportLine;
        protected readonly ComboBox[] cmbAlignment;

        protected ReportLinesConfiguration(int numberOfLines, int top, int width)
        {
            txtReportLine = new TextBox[numberOfLines];
            cmbAlignment = new ComboBox[numberOfLines];
            for (int i = 0; i < numberOfLines; i++)
            {
                txtReportLine[i] = new TextBox { Name = "txtReportLine_" + i, Location = new Point(12, top + 30 * i), Size = new Size(width, 20) };
                cmbAlignment[i] = new ComboBox { Name = "cmbAlignment_" + i, DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(20 + width, top + 30 * i), Size = new Size(100, 21) };
                cmbAlignment[i].Items.AddRange(new object[] { "Left", "Center", "Right" });
                cmbAlignment[i].SelectedIndexChanged += cmbAlignment_SelectedIndexChanged;
                Controls.Add(txtReportLine[i]);
                Controls.Add(cmbAlignment[i]);
            }
        }

        /// <summary>Sizes the arrays to the lines, gives a blank line blankAlignment, starts with defaultLines where
        /// every line is blank, and shows the lines.</summary>
        protected void ShowLines(ref string[] lines, ref FontInfo[] fonts, ref int[] alignments, int blankAlignment, params string[] defaultLines)
        {
            int numberOfLines = txtReportLine.Length;
            Array.Resize(ref lines, numberOfLines + 1);
            Array.Resize(ref fonts, numberOfLines + 1);
            Array.Resize(ref alignments, numberOfLines + 1);
            bool haveLines = false;
            for (int i = 1; i <= numberOfLines; i++)
            {
                if (!string.IsNullOrWhiteSpace(lines[i]))
                    haveLines = true;
                else
                    alignments[i] = blankAlignment;
            }
            if (!haveLines)
                defaultLines.CopyTo(lines, 1);
            for (int i = 1; i <= numberOfLines; i++)
            {
                txtReportLine[i - 1].Text = lines[i];
                cmbAlignment[i - 1].SelectedIndex = Math.Max(0, Math.Min(2, alignments[i]));
            }
        }

        private void cmbAlignment_SelectedIndexChanged(object sender, EventArgs e)
        {
            int line = Array.IndexOf(cmbAlignment, sender);
            if (line >= 0 && cmbAlignment[line].SelectedIndex >= 0)
                txtReportLine[line].TextAlign = new[] { HorizontalAlignment.Left, HorizontalAlignment.Center, HorizontalAlignment.Right }[cmbAlignment[line].SelectedIndex];
        }

        /// <summary>Keeps the lines and their alignments, and closes with OK.</summary>
        protected void SaveLines(out string[] lines, int[] alignments)
        {
            lines = new string[txtReportLine.Length + 1];
            for (int i = 1; i <= txtReportLine.Length; i++)
            {
                lines[i] = txtReportLine[i - 1].Text;
                alignments[i] = Math.Max(0, cmbAlignment[i - 1].SelectedIndex);
            }
            DialogResult = DialogResult.OK;
            Close();
        }
    }
}
