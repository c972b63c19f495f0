using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using TorroTec;

namespace CALNEVIO
{
    internal partial class AnalysisOutput : FormTemplate
    {
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            var ChartArea1 = new ChartArea();
            var Legend1 = new Legend();
            var Series1 = new Series();
            ToolTip1 = new ToolTip(components);
            MainMenu1 = new MenuStrip();
            mnuFile = new ToolStripMenuItem();
            SaveTableMenuItem = new ToolStripMenuItem();
            SaveTableMenuItem.Click += new EventHandler(MnuSaveTable_Click);
            SaveGraphMenuItem = new ToolStripMenuItem();
            SaveGraphMenuItem.Click += new EventHandler(MnuSaveGraph_Click);
            mnuGraphOptions = new ToolStripMenuItem();
            mnuGraphOptions.Click += new EventHandler(MnuGraphOptions_Click);
            mnuSep1 = new ToolStripSeparator();
            PrintTableMenuItem = new ToolStripMenuItem();
            PrintTableMenuItem.Click += new EventHandler(MnuPrintTable_Click);
            PrintGraphMenuItem = new ToolStripMenuItem();
            PrintGraphMenuItem.Click += new EventHandler(MnuPrintGraph_Click);
            mnuPrinterSetup = new ToolStripMenuItem();
            mnuSep2 = new ToolStripSeparator();
            mnuSelectLanguage = new ToolStripMenuItem();
            mnuSelectLanguage.Click += new EventHandler(MnuSelectLanguage_Click);
            mnuSep3 = new ToolStripSeparator();
            mnuContinue = new ToolStripMenuItem();
            mnuContinue.Click += new EventHandler(MnuContinue_Click);
            mnuStopAnalysis = new ToolStripMenuItem();
            mnuStopAnalysis.Click += new EventHandler(MnuStopAnalysis_Click);
            mnuEdit = new ToolStripMenuItem();
            CopyTableMenuItem = new ToolStripMenuItem();
            CopyTableMenuItem.Click += new EventHandler(MnuCopyTable_Click);
            CopyGraphMenuItem = new ToolStripMenuItem();
            CopyGraphMenuItem.Click += new EventHandler(MnuCopyGraph_Click);
            GraphSelectionTestMeasurements = new ListBox();
            GraphSelectionTestMeasurements.GotFocus += new EventHandler(HideSelectionOnOpposingListBox);
            GraphSelectionTestMeasurements.SelectedIndexChanged += new EventHandler(GraphSelectionTestMeasurements_SelectedIndexChanged);
            GraphSelectionRIS = new ListBox();
            GraphSelectionRIS.GotFocus += new EventHandler(HideSelectionOnOpposingListBox);
            GraphSelectionRIS.SelectedIndexChanged += new EventHandler(GraphSelectionRIS_SelectedIndexChanged);
            cmdContinue = new Button();
            cmdContinue.Click += new EventHandler(CmdContinue_Click);
            SaveTableButton = new Button();
            SaveTableButton.Click += new EventHandler(SaveTableButton_Click);
            SaveGraphButton = new Button();
            SaveGraphButton.Click += new EventHandler(SaveGraphButton_Click);
            CopyTableButton = new Button();
            CopyTableButton.Click += new EventHandler(CmdCopy_Click);
            CopyGraphButton = new Button();
            CopyGraphButton.Click += new EventHandler(CopyGraphButtonClick);
            chkShowHiddenColumns = new CheckBox();
            chkShowHiddenColumns.CheckedChanged += new EventHandler(ChkShowHiddenColumns_CheckedChanged);
            lstProfileAbxLegend = new ListBox();
            lstSelectionCriteria = new ListBox();
            Label1 = new Label();
            dataGrid = new DoubleBufferedDataGridView();
            dataGrid.KeyDown += new KeyEventHandler(Control_C);

            GraphicalOutput = new Chart();
            GraphicalOutput.MouseClick += new MouseEventHandler(MnuGraphOptions_Click);

            MainSplitterPanel = new SplitContainer();
            GraphContainer = new TableLayoutPanel();
            RowsAndColumnsTableLayout = new TableLayoutPanel();
            ColumnVariableGroupBox = new GroupBox();
            RowVariableGroupBox = new GroupBox();
            ButtonsAndLegendSplitterPanel = new SplitContainer();
            LegendSplitter = new SplitContainer();
            MainMenu1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)dataGrid).BeginInit();
            ((System.ComponentModel.ISupportInitialize)GraphicalOutput).BeginInit();
            ((System.ComponentModel.ISupportInitialize)MainSplitterPanel).BeginInit();
            MainSplitterPanel.Panel1.SuspendLayout();
            MainSplitterPanel.Panel2.SuspendLayout();
            MainSplitterPanel.SuspendLayout();
            GraphContainer.SuspendLayout();
            RowsAndColumnsTableLayout.SuspendLayout();
            ColumnVariableGroupBox.SuspendLayout();
            RowVariableGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)ButtonsAndLegendSplitterPanel).BeginInit();
            ButtonsAndLegendSplitterPanel.Panel1.SuspendLayout();
            ButtonsAndLegendSplitterPanel.Panel2.SuspendLayout();
            ButtonsAndLegendSplitterPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)LegendSplitter).BeginInit();
            LegendSplitter.Panel1.SuspendLayout();
            LegendSplitter.Panel2.SuspendLayout();
            LegendSplitter.SuspendLayout();
            SuspendLayout();
            // MainMenu1
            MainMenu1.Items.AddRange(new ToolStripItem[] { mnuFile, mnuEdit });
            MainMenu1.Location = new Point(0, 0);
            MainMenu1.Name = "MainMenu1";
            MainMenu1.RenderMode = ToolStripRenderMode.System;
            MainMenu1.Size = new Size(1101, 24);
            MainMenu1.Stretch = false;
            MainMenu1.TabIndex = 18;
            // mnuFile
            mnuFile.DropDownItems.AddRange(new ToolStripItem[] { SaveTableMenuItem, SaveGraphMenuItem, mnuGraphOptions, mnuSep1, PrintTableMenuItem, PrintGraphMenuItem, mnuPrinterSetup, mnuSep2, mnuSelectLanguage, mnuSep3, mnuContinue, mnuStopAnalysis });
            mnuFile.Name = "mnuFile";
            mnuFile.Size = new Size(37, 20);
            mnuFile.Text = "&File";
            // SaveTableMenuItem
            SaveTableMenuItem.Name = "SaveTableMenuItem";
            SaveTableMenuItem.ShortcutKeys = (Keys)(Keys.Control | Keys.S);
            SaveTableMenuItem.Size = new Size(180, 22);
            SaveTableMenuItem.Text = "&Save table";
            // SaveGraphMenuItem
            SaveGraphMenuItem.Name = "SaveGraphMenuItem";
            SaveGraphMenuItem.Size = new Size(180, 22);
            SaveGraphMenuItem.Text = "&Save graph";
            // mnuGraphOptions
            mnuGraphOptions.Name = "mnuGraphOptions";
            mnuGraphOptions.Size = new Size(180, 22);
            mnuGraphOptions.Text = "Graph &options";
            // mnuSep1
            mnuSep1.Name = "mnuSep1";
            mnuSep1.Size = new Size(177, 6);
            // PrintTableMenuItem
            PrintTableMenuItem.Name = "PrintTableMenuItem";
            PrintTableMenuItem.ShortcutKeys = (Keys)(Keys.Control | Keys.P);
            PrintTableMenuItem.Size = new Size(180, 22);
            PrintTableMenuItem.Text = "&Print table";
            // PrintGraphMenuItem
            PrintGraphMenuItem.Name = "PrintGraphMenuItem";
            PrintGraphMenuItem.Size = new Size(180, 22);
            PrintGraphMenuItem.Text = "Print graph";
            // mnuPrinterSetup
            mnuPrinterSetup.Name = "mnuPrinterSetup";
            mnuPrinterSetup.Size = new Size(180, 22);
            mnuPrinterSetup.Text = "Printer set&up";
            mnuPrinterSetup.Visible = false;
            // mnuSep2
            mnuSep2.Name = "mnuSep2";
            mnuSep2.Size = new Size(177, 6);
            // mnuSelectLanguage
            mnuSelectLanguage.Name = "mnuSelectLanguage";
            mnuSelectLanguage.Size = new Size(180, 22);
            mnuSelectLanguage.Text = "Select &language";
            // mnuSep3
            mnuSep3.Name = "mnuSep3";
            mnuSep3.Size = new Size(177, 6);
            // mnuContinue
            mnuContinue.Name = "mnuContinue";
            mnuContinue.Size = new Size(180, 22);
            mnuContinue.Text = "&Continue";
            // mnuStopAnalysis
            mnuStopAnalysis.Name = "mnuStopAnalysis";
            mnuStopAnalysis.Size = new Size(180, 22);
            mnuStopAnalysis.Text = "&Stop analysis";
            // mnuEdit
            mnuEdit.DropDownItems.AddRange(new ToolStripItem[] { CopyTableMenuItem, CopyGraphMenuItem });
            mnuEdit.Name = "mnuEdit";
            mnuEdit.Size = new Size(39, 20);
            mnuEdit.Text = "&Edit";
            // CopyTableMenuItem
            CopyTableMenuItem.Name = "CopyTableMenuItem";
            CopyTableMenuItem.ShortcutKeys = (Keys)(Keys.Control | Keys.T);
            CopyTableMenuItem.Size = new Size(178, 22);
            CopyTableMenuItem.Text = "Copy table";
            // CopyGraphMenuItem
            CopyGraphMenuItem.Name = "CopyGraphMenuItem";
            CopyGraphMenuItem.ShortcutKeys = (Keys)(Keys.Control | Keys.G);
            CopyGraphMenuItem.Size = new Size(178, 22);
            CopyGraphMenuItem.Text = "Copy graph";
            // GraphSelectionTestMeasurements
            GraphSelectionTestMeasurements.BackColor = SystemColors.Window;
            GraphSelectionTestMeasurements.Cursor = Cursors.Default;
            GraphSelectionTestMeasurements.Dock = DockStyle.Fill;
            GraphSelectionTestMeasurements.Font = Font;
            GraphSelectionTestMeasurements.ForeColor = SystemColors.WindowText;
            GraphSelectionTestMeasurements.Location = new Point(3, 16);
            GraphSelectionTestMeasurements.Name = "GraphSelectionTestMeasurements";
            GraphSelectionTestMeasurements.RightToLeft = RightToLeft.No;
            GraphSelectionTestMeasurements.Size = new Size(421, 118);
            GraphSelectionTestMeasurements.TabIndex = 14;
            // GraphSelectionRIS
            GraphSelectionRIS.BackColor = SystemColors.Window;
            GraphSelectionRIS.Cursor = Cursors.Default;
            GraphSelectionRIS.Dock = DockStyle.Fill;
            GraphSelectionRIS.Font = Font;
            GraphSelectionRIS.ForeColor = SystemColors.WindowText;
            GraphSelectionRIS.Location = new Point(3, 16);
            GraphSelectionRIS.Name = "GraphSelectionRIS";
            GraphSelectionRIS.RightToLeft = RightToLeft.No;
            GraphSelectionRIS.Size = new Size(421, 118);
            GraphSelectionRIS.TabIndex = 12;
            // cmdContinue
            cmdContinue.BackColor = SystemColors.Control;
            cmdContinue.Cursor = Cursors.Default;
            cmdContinue.Font = Font;
            cmdContinue.ForeColor = SystemColors.ControlText;
            cmdContinue.Location = new Point(537, 4);
            cmdContinue.Name = "cmdContinue";
            cmdContinue.RightToLeft = RightToLeft.No;
            cmdContinue.Size = new Size(110, 23);
            cmdContinue.TabIndex = 8;
            cmdContinue.Text = "&Continue";
            cmdContinue.UseVisualStyleBackColor = true;
            // SaveTableButton
            SaveTableButton.BackColor = SystemColors.Control;
            SaveTableButton.Cursor = Cursors.Default;
            SaveTableButton.Font = Font;
            SaveTableButton.ForeColor = SystemColors.ControlText;
            SaveTableButton.Location = new Point(246, 4);
            SaveTableButton.Name = "SaveTableButton";
            SaveTableButton.RightToLeft = RightToLeft.No;
            SaveTableButton.Size = new Size(130, 23);
            SaveTableButton.TabIndex = 6;
            SaveTableButton.Text = "Save &table";
            SaveTableButton.UseVisualStyleBackColor = true;
            // SaveGraphButton
            SaveGraphButton.BackColor = SystemColors.Control;
            SaveGraphButton.Cursor = Cursors.Default;
            SaveGraphButton.Font = Font;
            SaveGraphButton.ForeColor = SystemColors.ControlText;
            SaveGraphButton.Location = new Point(382, 4);
            SaveGraphButton.Name = "SaveGraphButton";
            SaveGraphButton.RightToLeft = RightToLeft.No;
            SaveGraphButton.Size = new Size(149, 23);
            SaveGraphButton.TabIndex = 7;
            SaveGraphButton.Text = "Save &graph";
            SaveGraphButton.UseVisualStyleBackColor = true;
            // CopyTableButton
            CopyTableButton.BackColor = SystemColors.Control;
            CopyTableButton.Cursor = Cursors.Default;
            CopyTableButton.Font = Font;
            CopyTableButton.ForeColor = SystemColors.ControlText;
            CopyTableButton.Location = new Point(3, 4);
            CopyTableButton.Name = "CopyTableButton";
            CopyTableButton.RightToLeft = RightToLeft.No;
            CopyTableButton.Size = new Size(105, 23);
            CopyTableButton.TabIndex = 3;
            CopyTableButton.Text = "Copy table";
            CopyTableButton.UseVisualStyleBackColor = true;
            // CopyGraphButton
            CopyGraphButton.BackColor = SystemColors.Control;
            CopyGraphButton.Cursor = Cursors.Default;
            CopyGraphButton.Font = Font;
            CopyGraphButton.ForeColor = SystemColors.ControlText;
            CopyGraphButton.Location = new Point(114, 4);
            CopyGraphButton.Name = "CopyGraphButton";
            CopyGraphButton.RightToLeft = RightToLeft.No;
            CopyGraphButton.Size = new Size(126, 23);
            CopyGraphButton.TabIndex = 4;
            CopyGraphButton.Text = "Copy graph";
            CopyGraphButton.UseVisualStyleBackColor = true;
            // chkShowHiddenColumns
            chkShowHiddenColumns.BackColor = SystemColors.Control;
            chkShowHiddenColumns.Cursor = Cursors.Default;
            chkShowHiddenColumns.Font = Font;
            chkShowHiddenColumns.ForeColor = SystemColors.ControlText;
            chkShowHiddenColumns.Location = new Point(653, 7);
            chkShowHiddenColumns.Name = "chkShowHiddenColumns";
            chkShowHiddenColumns.RightToLeft = RightToLeft.No;
            chkShowHiddenColumns.Size = new Size(173, 19);
            chkShowHiddenColumns.TabIndex = 9;
            chkShowHiddenColumns.Text = "Show hidden columns";
            chkShowHiddenColumns.UseVisualStyleBackColor = true;
            // lstProfileAbxLegend
            lstProfileAbxLegend.BackColor = SystemColors.Window;
            lstProfileAbxLegend.ColumnWidth = 200;
            lstProfileAbxLegend.Cursor = Cursors.Default;
            lstProfileAbxLegend.Dock = DockStyle.Fill;
            lstProfileAbxLegend.Font = new Font("Arial", (float)8.0f);
            lstProfileAbxLegend.ForeColor = SystemColors.WindowText;
            lstProfileAbxLegend.ItemHeight = 14;
            lstProfileAbxLegend.Location = new Point(0, 0);
            lstProfileAbxLegend.MultiColumn = true;
            lstProfileAbxLegend.Name = "lstProfileAbxLegend";
            lstProfileAbxLegend.RightToLeft = RightToLeft.No;
            lstProfileAbxLegend.Size = new Size(544, 86);
            lstProfileAbxLegend.TabIndex = 11;
            // lstSelectionCriteria
            lstSelectionCriteria.BackColor = SystemColors.Window;
            lstSelectionCriteria.ColumnWidth = 200;
            lstSelectionCriteria.Cursor = Cursors.Default;
            lstSelectionCriteria.Dock = DockStyle.Fill;
            lstSelectionCriteria.Font = Font;
            lstSelectionCriteria.ForeColor = SystemColors.WindowText;
            lstSelectionCriteria.Location = new Point(0, 0);
            lstSelectionCriteria.Name = "lstSelectionCriteria";
            lstSelectionCriteria.RightToLeft = RightToLeft.No;
            lstSelectionCriteria.Size = new Size(538, 86);
            lstSelectionCriteria.TabIndex = 10;
            // Label1
            Label1.BackColor = SystemColors.Control;
            Label1.Cursor = Cursors.Default;
            Label1.Font = Font;
            Label1.ForeColor = SystemColors.ControlText;
            Label1.Location = new Point(413, 422);
            Label1.Name = "Label1";
            Label1.RightToLeft = RightToLeft.No;
            Label1.Size = new Size(40, 16);
            Label1.TabIndex = 17;
            Label1.Text = "Label1";
            Label1.Visible = false;
            // dataGrid
            dataGrid.AllowUserToAddRows = false;
            dataGrid.AllowUserToDeleteRows = false;
            dataGrid.AllowUserToOrderColumns = true;
            dataGrid.AllowUserToResizeRows = false;
            dataGrid.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            dataGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dataGrid.EditMode = DataGridViewEditMode.EditOnEnter;
            dataGrid.Location = new Point(3, 3);
            dataGrid.Name = "dataGrid";
            dataGrid.RowTemplate.Height = 24;
            dataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dataGrid.Size = new Size(1085, 216);
            dataGrid.TabIndex = 22;
            dataGrid.Visible = false;
            // GraphicalOutput
            ChartArea1.Name = "ChartArea1";
            GraphicalOutput.ChartAreas.Add(ChartArea1);
            GraphicalOutput.Dock = DockStyle.Fill;
            Legend1.Name = "Legend1";
            GraphicalOutput.Legends.Add(Legend1);
            GraphicalOutput.Location = new Point(3, 3);
            GraphicalOutput.Name = "GraphicalOutput";
            Series1.ChartArea = "ChartArea1";
            Series1.Legend = "Legend1";
            Series1.Name = "Series1";
            GraphicalOutput.Series.Add(Series1);
            GraphicalOutput.Size = new Size(640, 286);
            GraphicalOutput.TabIndex = 23;
            GraphicalOutput.Text = "Chart1";
            // MainSplitterPanel
            MainSplitterPanel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            MainSplitterPanel.BorderStyle = BorderStyle.Fixed3D;
            MainSplitterPanel.Location = new Point(3, 163);
            MainSplitterPanel.Name = "MainSplitterPanel";
            MainSplitterPanel.Orientation = Orientation.Horizontal;
            // MainSplitterPanel.Panel1
            MainSplitterPanel.Panel1.BackColor = SystemColors.Control;
            MainSplitterPanel.Panel1.Controls.Add(dataGrid);
            MainSplitterPanel.Panel1MinSize = 120;
            // MainSplitterPanel.Panel2
            MainSplitterPanel.Panel2.BackColor = SystemColors.Control;
            MainSplitterPanel.Panel2.Controls.Add(GraphContainer);
            MainSplitterPanel.Panel2MinSize = 250;
            MainSplitterPanel.Size = new Size(1095, 532);
            MainSplitterPanel.SplitterDistance = 226;
            MainSplitterPanel.TabIndex = 27;
            // GraphContainer
            GraphContainer.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            GraphContainer.ColumnCount = 2;
            GraphContainer.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 59.58084f));
            GraphContainer.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 40.41916f));
            GraphContainer.Controls.Add(GraphicalOutput, 0, 0);
            GraphContainer.Controls.Add(RowsAndColumnsTableLayout, 1, 0);
            GraphContainer.Location = new Point(3, 3);
            GraphContainer.Name = "GraphContainer";
            GraphContainer.RowCount = 1;
            GraphContainer.RowStyles.Add(new RowStyle(SizeType.Percent, 50f));
            GraphContainer.Size = new Size(1085, 292);
            GraphContainer.TabIndex = 32;
            // RowsAndColumnsTableLayout
            RowsAndColumnsTableLayout.ColumnCount = 1;
            RowsAndColumnsTableLayout.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50f));
            RowsAndColumnsTableLayout.Controls.Add(ColumnVariableGroupBox, 0, 1);
            RowsAndColumnsTableLayout.Controls.Add(RowVariableGroupBox, 0, 0);
            RowsAndColumnsTableLayout.Dock = DockStyle.Fill;
            RowsAndColumnsTableLayout.Location = new Point(649, 3);
            RowsAndColumnsTableLayout.Name = "RowsAndColumnsTableLayout";
            RowsAndColumnsTableLayout.RowCount = 2;
            RowsAndColumnsTableLayout.RowStyles.Add(new RowStyle(SizeType.Percent, 50f));
            RowsAndColumnsTableLayout.RowStyles.Add(new RowStyle(SizeType.Percent, 50f));
            RowsAndColumnsTableLayout.Size = new Size(433, 286);
            RowsAndColumnsTableLayout.TabIndex = 24;
            // ColumnVariableGroupBox
            ColumnVariableGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            ColumnVariableGroupBox.Controls.Add(GraphSelectionTestMeasurements);
            ColumnVariableGroupBox.Location = new Point(3, 146);
            ColumnVariableGroupBox.Name = "ColumnVariableGroupBox";
            ColumnVariableGroupBox.Size = new Size(427, 137);
            ColumnVariableGroupBox.TabIndex = 30;
            ColumnVariableGroupBox.TabStop = false;
            ColumnVariableGroupBox.Text = "Columns label";
            // RowVariableGroupBox
            RowVariableGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            RowVariableGroupBox.Controls.Add(GraphSelectionRIS);
            RowVariableGroupBox.Location = new Point(3, 3);
            RowVariableGroupBox.Name = "RowVariableGroupBox";
            RowVariableGroupBox.Size = new Size(427, 137);
            RowVariableGroupBox.TabIndex = 29;
            RowVariableGroupBox.TabStop = false;
            RowVariableGroupBox.Text = "Rows label";
            // ButtonsAndLegendSplitterPanel
            ButtonsAndLegendSplitterPanel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            ButtonsAndLegendSplitterPanel.BorderStyle = BorderStyle.FixedSingle;
            ButtonsAndLegendSplitterPanel.IsSplitterFixed = true;
            ButtonsAndLegendSplitterPanel.Location = new Point(3, 26);
            ButtonsAndLegendSplitterPanel.Name = "ButtonsAndLegendSplitterPanel";
            ButtonsAndLegendSplitterPanel.Orientation = Orientation.Horizontal;
            // ButtonsAndLegendSplitterPanel.Panel1
            ButtonsAndLegendSplitterPanel.Panel1.Controls.Add(CopyTableButton);
            ButtonsAndLegendSplitterPanel.Panel1.Controls.Add(cmdContinue);
            ButtonsAndLegendSplitterPanel.Panel1.Controls.Add(chkShowHiddenColumns);
            ButtonsAndLegendSplitterPanel.Panel1.Controls.Add(CopyGraphButton);
            ButtonsAndLegendSplitterPanel.Panel1.Controls.Add(SaveGraphButton);
            ButtonsAndLegendSplitterPanel.Panel1.Controls.Add(SaveTableButton);
            // ButtonsAndLegendSplitterPanel.Panel2
            ButtonsAndLegendSplitterPanel.Panel2.Controls.Add(LegendSplitter);
            ButtonsAndLegendSplitterPanel.Panel2MinSize = 12;
            ButtonsAndLegendSplitterPanel.Size = new Size(1095, 132);
            ButtonsAndLegendSplitterPanel.SplitterDistance = 34;
            ButtonsAndLegendSplitterPanel.TabIndex = 12;
            // LegendSplitter
            LegendSplitter.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            LegendSplitter.Location = new Point(4, 3);
            LegendSplitter.Name = "LegendSplitter";
            // LegendSplitter.Panel1
            LegendSplitter.Panel1.Controls.Add(lstSelectionCriteria);
            // LegendSplitter.Panel2
            LegendSplitter.Panel2.Controls.Add(lstProfileAbxLegend);
            LegendSplitter.Size = new Size(1086, 86);
            LegendSplitter.SplitterDistance = 538;
            LegendSplitter.TabIndex = 12;
            // AnalysisOutput
            AutoScaleDimensions = new SizeF(6f, 13f);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = SystemColors.Control;
            ClientSize = new Size(1101, 701);
            Controls.Add(ButtonsAndLegendSplitterPanel);
            Controls.Add(MainSplitterPanel);
            Controls.Add(Label1);
            Controls.Add(MainMenu1);
            Cursor = Cursors.Default;
            Font = Font;
            MinimumSize = new Size(763, 588);
            Name = "AnalysisOutput";
            ShowInTaskbar = false;
            SizeGripStyle = SizeGripStyle.Hide;
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Analysis results";
            MainMenu1.ResumeLayout(false);
            MainMenu1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)dataGrid).EndInit();
            ((System.ComponentModel.ISupportInitialize)GraphicalOutput).EndInit();
            MainSplitterPanel.Panel1.ResumeLayout(false);
            MainSplitterPanel.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)MainSplitterPanel).EndInit();
            MainSplitterPanel.ResumeLayout(false);
            GraphContainer.ResumeLayout(false);
            RowsAndColumnsTableLayout.ResumeLayout(false);
            ColumnVariableGroupBox.ResumeLayout(false);
            RowVariableGroupBox.ResumeLayout(false);
            ButtonsAndLegendSplitterPanel.Panel1.ResumeLayout(false);
            ButtonsAndLegendSplitterPanel.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)ButtonsAndLegendSplitterPanel).EndInit();
            ButtonsAndLegendSplitterPanel.ResumeLayout(false);
            LegendSplitter.Panel1.ResumeLayout(false);
            LegendSplitter.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)LegendSplitter).EndInit();
            LegendSplitter.ResumeLayout(false);
            Load += new EventHandler(LoadHandler);
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
