using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using CALNEVIO.GLASS.Library;
using TorroTec;
using TorroTec.GLASS.Library;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO.GLASS.Validation
{
    /// <summary>
    /// Implements a validation form used for displaying various types of validation outputs.
    /// </summary>
    internal class ValidationForm : FormTemplate
    {
        internal DoubleBufferedDataGridView PrimaryDataTable;
        internal ComboBox AvailableAnalyses;
        internal Label ValidationReportLabel;
        internal ComboBox SubOptions;
        internal Button CopyTableButton;
        internal Button CloseFormButton;
        internal ComboBox PathogenFilter;
        internal Label PathogenLabel;
        internal ComboBox SpecimenFilter;
        internal Label SpecimenTypeLabel;
        internal Label StratificationLabel;
        internal Label RowCountLabel;

        /// <summary>
        /// Defines the table containing validation data which is used to populate the GUI.
        /// </summary>
        private DataTable ValidationDataTable;

        /// <summary>
        /// The RIS GLASS export file associated withe the input analysis dataset. This is used when generating the raw RIS data
        /// validation table.
        /// </summary>
        private string RisOutputFile { get; set; }
        
        /// <summary>
        /// The sample GLASS export file associated withe the input analysis dataset. This is used when generating the raw sample data
        /// validation table.
        /// </summary>
        private string SampleOutputFile { get; set; }

        /// <summary>
        /// The path to the .mdb analysis file containing CALNEVIO GLASS statistics data.
        /// </summary>
        private string AnalysisDatabaseFile { get; set; }

        /// <summary>
        /// The currently selected pathogen of the pathogen drop down box, and thus, the current value of the filter being applied
        /// to the Pathogen column in the GUI.
        /// </summary>
        private string PathogenFilterValue { get; set; }

        /// <summary>
        /// The currently selected specimen type of the specimen drop down box, and thus, the current value of the filter being applied
        /// to the Specimen type column in the GUI.
        /// </summary>
        private string SpecimenFilterValue { get; set; }


        /// <summary>
        /// Sits between ValidationDataTable and the grid. Filtering is done here, so the table
        /// itself is never altered, and Count reports only the rows that pass the filter.
        /// </summary>
        private readonly BindingSource _validationBindingSource;

        /// <summary>
        /// Maps the English translations to the actual translations obtained from localisations when performing column heading
        /// translation during GUI population.
        /// </summary>
        private readonly Dictionary<string, string> _columnHeadingTranslations = new Dictionary<string, string>();

        // Overrides the parent method for disposing of the form and its components. Specifically, this method ensures that the
        // DataTable object is cleaned up correctly.
        //
        // Params:
        //   disposing: True to release both managed and unmanaged resources; false to releases only unmanaged resources.
        [System.Diagnostics.DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            // The finally block makes sure base.Dispose runs even if disposing the table or the
            // grid throws.
            try
            {
                if (disposing)
                {
                    // Only the most recently loaded table is held here, so that is the only one
                    // disposed.
                    this.ValidationDataTable?.Dispose();
                    this.PrimaryDataTable?.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// Creates and lays out the controls of the form.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.AvailableAnalyses = new ComboBox();
            this.ValidationReportLabel = new Label();
            this.SubOptions = new ComboBox();
            this.CopyTableButton = new Button();
            this.CloseFormButton = new Button();
            this.PathogenFilter = new ComboBox();
            this.PathogenLabel = new Label();
            this.SpecimenFilter = new ComboBox();
            this.SpecimenTypeLabel = new Label();
            this.StratificationLabel = new Label();
            this.RowCountLabel = new Label();
            this.PrimaryDataTable = new DoubleBufferedDataGridView();
            ((ISupportInitialize)this.PrimaryDataTable).BeginInit();
            this.SuspendLayout();

            // AvailableAnalyses
            this.AvailableAnalyses.AutoCompleteMode = AutoCompleteMode.Suggest;
            this.AvailableAnalyses.AutoCompleteSource = AutoCompleteSource.ListItems;
            this.AvailableAnalyses.DropDownStyle = ComboBoxStyle.DropDownList;
            this.AvailableAnalyses.FormattingEnabled = true;
            this.AvailableAnalyses.Location = new Point(113, 6);
            this.AvailableAnalyses.Name = "AvailableAnalyses";
            this.AvailableAnalyses.Size = new Size(194, 21);
            this.AvailableAnalyses.TabIndex = 1;
            this.AvailableAnalyses.SelectedIndexChanged += new EventHandler(this.SelectedAnalysisChange);

            // ValidationReportLabel
            this.ValidationReportLabel.AutoSize = true;
            this.ValidationReportLabel.Location = new Point(6, 11);
            this.ValidationReportLabel.Name = "ValidationReportLabel";
            this.ValidationReportLabel.Size = new Size(83, 13);
            this.ValidationReportLabel.TabIndex = 2;
            this.ValidationReportLabel.Text = "Validation report";

            // SubOptions
            this.SubOptions.AutoCompleteMode = AutoCompleteMode.Suggest;
            this.SubOptions.AutoCompleteSource = AutoCompleteSource.ListItems;
            this.SubOptions.DropDownStyle = ComboBoxStyle.DropDownList;
            this.SubOptions.FormattingEnabled = true;
            this.SubOptions.Location = new Point(113, 33);
            this.SubOptions.Name = "SubOptions";
            this.SubOptions.Size = new Size(194, 21);
            this.SubOptions.TabIndex = 3;
            this.SubOptions.SelectedIndexChanged += new EventHandler(this.SelectedOptionChange);

            // CopyTableButton
            this.CopyTableButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.CopyTableButton.Location = new Point(715, 6);
            this.CopyTableButton.Name = "CopyTableButton";
            this.CopyTableButton.Size = new Size(137, 23);
            this.CopyTableButton.TabIndex = 4;
            this.CopyTableButton.Text = "Copy table";
            this.CopyTableButton.UseVisualStyleBackColor = true;
            this.CopyTableButton.Click += new EventHandler(this.CopyTableButton_Click);

            // CloseFormButton
            this.CloseFormButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.CloseFormButton.Location = new Point(858, 6);
            this.CloseFormButton.Name = "CloseFormButton";
            this.CloseFormButton.Size = new Size(133, 23);
            this.CloseFormButton.TabIndex = 5;
            this.CloseFormButton.Text = "Close";
            this.CloseFormButton.UseVisualStyleBackColor = true;
            this.CloseFormButton.Click += new EventHandler(this.CloseFormButton_Click);

            // PathogenFilter
            this.PathogenFilter.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.PathogenFilter.DropDownStyle = ComboBoxStyle.DropDownList;
            this.PathogenFilter.FormattingEnabled = true;
            this.PathogenFilter.Location = new Point(501, 6);
            this.PathogenFilter.Name = "PathogenFilter";
            this.PathogenFilter.Size = new Size(147, 21);
            this.PathogenFilter.TabIndex = 6;
            this.PathogenFilter.SelectedValueChanged += new EventHandler(this.PathogenFilterChange);

            // PathogenLabel
            this.PathogenLabel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.PathogenLabel.AutoSize = true;
            this.PathogenLabel.Location = new Point(368, 9);
            this.PathogenLabel.Name = "PathogenLabel";
            this.PathogenLabel.Size = new Size(53, 13);
            this.PathogenLabel.TabIndex = 7;
            this.PathogenLabel.Text = "Pathogen";

            // SpecimenFilter
            this.SpecimenFilter.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.SpecimenFilter.DropDownStyle = ComboBoxStyle.DropDownList;
            this.SpecimenFilter.FormattingEnabled = true;
            this.SpecimenFilter.Location = new Point(501, 33);
            this.SpecimenFilter.Name = "SpecimenFilter";
            this.SpecimenFilter.Size = new Size(147, 21);
            this.SpecimenFilter.TabIndex = 8;
            this.SpecimenFilter.SelectedValueChanged += new EventHandler(this.SpecimenFilterChange);

            // SpecimenTypeLabel
            this.SpecimenTypeLabel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.SpecimenTypeLabel.AutoSize = true;
            this.SpecimenTypeLabel.Location = new Point(368, 36);
            this.SpecimenTypeLabel.Name = "SpecimenTypeLabel";
            this.SpecimenTypeLabel.Size = new Size(77, 13);
            this.SpecimenTypeLabel.TabIndex = 9;
            this.SpecimenTypeLabel.Text = "Specimen type";

            // StratificationLabel
            this.StratificationLabel.AutoSize = true;
            this.StratificationLabel.Location = new Point(6, 36);
            this.StratificationLabel.Name = "StratificationLabel";
            this.StratificationLabel.Size = new Size(65, 13);
            this.StratificationLabel.TabIndex = 10;
            this.StratificationLabel.Text = "Stratification";

            // RowCountLabel
            this.RowCountLabel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.RowCountLabel.Location = new Point(715, 51);
            this.RowCountLabel.Name = "RowCountLabel";
            this.RowCountLabel.Size = new Size(276, 17);
            this.RowCountLabel.TabIndex = 11;
            this.RowCountLabel.Text = "Row count:";
            this.RowCountLabel.TextAlign = ContentAlignment.MiddleCenter;

            // PrimaryDataTable
            this.PrimaryDataTable.AllowUserToAddRows = false;
            this.PrimaryDataTable.AllowUserToDeleteRows = false;
            this.PrimaryDataTable.AllowUserToOrderColumns = true;
            this.PrimaryDataTable.AllowUserToResizeRows = false;
            this.PrimaryDataTable.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.PrimaryDataTable.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            this.PrimaryDataTable.BackgroundColor = SystemColors.Control;
            this.PrimaryDataTable.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText;
            this.PrimaryDataTable.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.PrimaryDataTable.EditMode = DataGridViewEditMode.EditProgrammatically;
            this.PrimaryDataTable.Location = new Point(6, 71);
            this.PrimaryDataTable.Name = "PrimaryDataTable";
            this.PrimaryDataTable.ReadOnly = true;
            this.PrimaryDataTable.ShowCellErrors = false;
            this.PrimaryDataTable.ShowCellToolTips = false;
            this.PrimaryDataTable.ShowEditingIcon = false;
            this.PrimaryDataTable.ShowRowErrors = false;
            this.PrimaryDataTable.Size = new Size(985, 536);
            this.PrimaryDataTable.TabIndex = 0;
            this.PrimaryDataTable.Resize += new EventHandler(this.GridResized);

            // ValidationForm
            this.AutoScaleDimensions = new SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(997, 613);
            this.Controls.Add(this.RowCountLabel);
            this.Controls.Add(this.StratificationLabel);
            this.Controls.Add(this.SpecimenTypeLabel);
            this.Controls.Add(this.SpecimenFilter);
            this.Controls.Add(this.PathogenLabel);
            this.Controls.Add(this.PathogenFilter);
            this.Controls.Add(this.CloseFormButton);
            this.Controls.Add(this.CopyTableButton);
            this.Controls.Add(this.SubOptions);
            this.Controls.Add(this.ValidationReportLabel);
            this.Controls.Add(this.AvailableAnalyses);
            this.Controls.Add(this.PrimaryDataTable);
            this.MinimumSize = new Size(843, 309);
            this.Name = "ValidationForm";
            this.Padding = new Padding(3);
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "GLASS Validation";
            this.WindowState = FormWindowState.Maximized;
            ((ISupportInitialize)this.PrimaryDataTable).EndInit();
            this.Load += new EventHandler(this.LoadForm);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        // Constructor. Initialises the component, sets up file names and the binding source object to a new instance.
        //
        // Params:
        //   accessFile_: The MDB access file path.
        //   risOutputFile_: The path to the GLASS RIS statistics file.
        //   sampleOutputFile_: The path to the GLASS sample statistics file.
        public ValidationForm(string accessFile_, string risOutputFile_, string sampleOutputFile_) : base()
        {
            this.InitializeComponent();

            this.AnalysisDatabaseFile = accessFile_;
            this.RisOutputFile = risOutputFile_;
            this.SampleOutputFile = sampleOutputFile_;
            // Created after InitializeComponent. This is safe because the Load handler wired there
            // runs later, once this field is set.
            this._validationBindingSource = new BindingSource();
        }

        // Event handler triggered when the form is loaded. Sets up and populates various components of the GUI.
        //
        // Params:
        //   s: The source of the event.
        //   e: The event data.
        private void LoadForm(object s, EventArgs e)
        {
            // Setup resizing.
            this.ResizeRedraw = true;
            this.PrimaryDataTable.AutoSize = true;

            // Get the RIS table name.
            string risTableName = CommonRoutines.GetRisTableName(this.AnalysisDatabaseFile);
            
            // Get the samples table name.
            string samplesTableName = CommonRoutines.GetSamplesTable(this.AnalysisDatabaseFile);

            // Populate the options available for the Analysis combo box.
            // If an RIS table exists, enable the RIS statistics option.
            if (!string.IsNullOrEmpty(risTableName))
            {
                // The item is the localised resource string itself. SelectedAnalysisChange,
                // UpdateSuboptions and DrawValidationTable compare against that same resource, so
                // all of them must keep using it.
                this.AvailableAnalyses.Items.Add(Resources.RISstatistics);
            }

            // If a samples table exists, enable the sample statistics option.
            if (!string.IsNullOrEmpty(samplesTableName))
            {
                this.AvailableAnalyses.Items.Add(Resources.SampleStatistics);
            }

            if (this.AvailableAnalyses.Items.Count > 0)
            {
                // Selecting the first analysis here builds and draws a table before the filter
                // lists below exist. At that point both filter values are null, so no filter is
                // applied. If neither table exists, nothing is selected and the grid stays empty.
                this.AvailableAnalyses.SelectedIndex = 0;
            }

            // Set up the pathogen and specimen filter lists.
            this.SetupPathogenList();
            // The filter lists are filled after the table is drawn. Their initial "All" selection
            // fires the change handlers, which set the filter values and the row count label.
            this.SetupSpecimenList();
        }

        /// <summary>
        /// Event handler for the change of the selected analysis from the Analysis drop down selection list component.
        /// </summary>
        /// <param name="s">The event source.</param>
        /// <param name="e">The event args.</param>
        private void SelectedAnalysisChange(object s, EventArgs e)
        {
            // Toggle pathogen filter if no RIS statistics is selected. Reason: There's no mapping between testing pathogen and reported
            // (analyzed) pathogen in samples statistics.
            if (this.AvailableAnalyses.SelectedItem != null)
            {
                this.PathogenFilter.Enabled = (this.AvailableAnalyses.SelectedItem.ToString() == Resources.RISstatistics);
                // UpdateSuboptions clears the list and then selects index 0. That always raises
                // SelectedOptionChange, so changing the analysis redraws the table.
                this.UpdateSuboptions(this.AvailableAnalyses.SelectedItem.ToString());
            }
        }

        /// <summary>
        /// Event handler for the change of the selected analysis suboption.
        /// </summary>
        /// <param name="s">The event source.</param>
        /// <param name="e">The event arguments.</param>
        private void SelectedOptionChange(object s, EventArgs e)
        {
            this.DrawValidationTable(this.AvailableAnalyses.SelectedItem.ToString(), this.SubOptions.SelectedItem.ToString());
        }

        /// <summary>
        /// Event handler for the change of pathogen filter to be applied to the generated GUI's PrimaryDataTable component.
        /// </summary>
        /// <param name="s">The event source.</param>
        /// <param name="e">The event arguments.</param>
        private void PathogenFilterChange(object s, EventArgs e)
        {
            ComboBox pathogenFilter = (ComboBox)s;
            this.PathogenFilterValue = pathogenFilter.SelectedItem.ToString();
            this.ApplyFiltering(this.PathogenFilterValue, this.SpecimenFilterValue);
        }

        /// <summary>
        /// Event handler for the change of specimen filter to be applied to the generated GUI's PrimaryDataTable component.
        /// </summary>
        /// <param name="s">The event source.</param>
        /// <param name="e">The event arguments.</param>
        private void SpecimenFilterChange(object s, EventArgs e)
        {
            ComboBox specimenFilter = (ComboBox)s;
            this.SpecimenFilterValue = specimenFilter.SelectedItem.ToString();
            this.ApplyFiltering(this.PathogenFilterValue, this.SpecimenFilterValue);
        }

        // Applies the filters according to the specified pathogen/specimen to the contents of the PrimaryDataTable component.
        //
        // Params:
        //   pathogen: The pathogen to filter by.
        //   specimen: The specimen to filter by.
        private void ApplyFiltering(string pathogen, string specimen)
        {
            string pathogenFilter = string.Empty;
            // The pathogen filter is ignored while the pathogen box is disabled (sample
            // statistics), even though PathogenFilterValue keeps its last value. Switching back to
            // RIS statistics applies that value again.
            if (this.PathogenFilter.Enabled && !string.IsNullOrEmpty(pathogen))
            {
                if (pathogen != Resources.All)
                {
                    // Doubling single quotes keeps the value one literal in the DataView filter
                    // syntax. Without it a name with an apostrophe would end the literal early and
                    // the filter expression would fail to parse.
                    pathogenFilter = $"Pathogen = '{pathogen.Replace("'", "''")}'";
                }
            }

            string specimenFilter = string.Empty;
            if (!string.IsNullOrEmpty(specimen))
            {
                if (specimen != Resources.All)
                {
                    specimenFilter = $"Specimen = '{specimen.Replace("'", "''")}'";
                }
            }

            // Construct and apply AND'ed filter using pathogen and specimen filtering.
            // Remove filter if there's nothing to filter by.
            string filter = string.Empty;
            if (!string.IsNullOrEmpty(pathogenFilter) && !string.IsNullOrEmpty(specimenFilter))
            {
                // Both filters are combined with AND, so a row must match the pathogen and the
                // specimen. For example, pathogen ESCCOL with specimen BLOOD shows only the rows
                // that have both.
                filter = $"{pathogenFilter} AND {specimenFilter}";
            }
            else if (!string.IsNullOrEmpty(pathogenFilter))
            {
                filter = pathogenFilter;
            }
            else if (!string.IsNullOrEmpty(specimenFilter))
            {
                filter = specimenFilter;
            }

            if (string.IsNullOrEmpty(filter))
            {
                // RemoveFilter clears the filter expression, so every row of the current table is
                // shown.
                this._validationBindingSource.RemoveFilter();
            }
            else
            {
                this._validationBindingSource.Filter = filter;
            }

            // Update row count dialog.
            this.RowCountLabel.Text = $"{Resources.RowCount} {this._validationBindingSource.Count}";
        }

        /// <summary>
        /// Updates the options available within the suboption selection drop down menu based on the input selected analysis type.
        /// </summary>
        /// <param name="selectedAnalysis">The selected analysis type.</param>
        private void UpdateSuboptions(string selectedAnalysis)
        {
            ComboBox.ObjectCollection suboptions = this.SubOptions.Items;
            // Items are cleared only inside a matching case, so an unknown analysis throws and
            // leaves the previous suboptions in place.
            switch ((selectedAnalysis ?? ""))
            {
                case string s when s == (Resources.RISstatistics ?? ""):
                    this.SubOptions.Items.Clear();
                    suboptions.Add(Resources.Overall);
                    suboptions.Add(Resources.Gender);
                    suboptions.Add(Resources.AgeGroup);
                    suboptions.Add(Resources.Origin);
                    suboptions.Add(Resources.ExportedData);
                    // Both analyses offer the same five suboptions, and DrawValidationTable has a
                    // case for each one. A suboption added here without a matching case there
                    // throws NotImplementedException.
                    break;

                case string s when s == (Resources.SampleStatistics ?? ""):
                    this.SubOptions.Items.Clear();
                    suboptions.Add(Resources.Overall);
                    suboptions.Add(Resources.Gender);
                    suboptions.Add(Resources.AgeGroup);
                    suboptions.Add(Resources.Origin);
                    suboptions.Add(Resources.ExportedData);
                    break;

                default:
                    throw new ArgumentException($"Unknown analysis requested: '{selectedAnalysis}'");
            }
            // Default to first option if any are present.
            if (this.SubOptions.Items.Count > 0)
            {
                this.SubOptions.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Issues a call to one of the analysis modules to obtain a table of data in memory, and then populates the main data table
        /// displayed within the GUI with the input data.
        /// </summary>
        /// <param name="selectedAnalysis">The type of analysis being requested (RIS or sample).</param>
        /// <param name="selectedSuboption">The type of analysis table being requested (i.e., "Overall" or "Sex").</param>
        private void DrawValidationTable(string selectedAnalysis, string selectedSuboption)
        {
            // An unknown analysis or suboption throws here, before the grid is touched, so the
            // previous table stays on screen.
            switch (selectedAnalysis ?? "")
            {
                // RIS table validation.
                case string s when s == (Resources.RISstatistics ?? ""):
                    switch (selectedSuboption ?? "")
                    {
                        case string s1 when s1 == (Resources.Overall ?? ""):
                            this.ValidationDataTable = RIS.Overall(this.AnalysisDatabaseFile);
                            break;
                        case string s2 when s2 == (Resources.Gender ?? ""):
                            this.ValidationDataTable = RIS.BySex(this.AnalysisDatabaseFile);
                            break;
                        case string s3 when s3 == (Resources.AgeGroup ?? ""):
                            this.ValidationDataTable = RIS.ByAgeGroup(this.AnalysisDatabaseFile);
                            break;
                        case string s4 when s4 == (Resources.Origin ?? ""):
                            this.ValidationDataTable = RIS.ByOrigin(this.AnalysisDatabaseFile);
                            break;
                        case string s5 when s5 == (Resources.ExportedData ?? ""):
                            // Exported data is read from the export file passed to the
                            // constructor, not from the analysis database.
                            this.ValidationDataTable = RIS.RawData(this.RisOutputFile);
                            break;
                        default:
                            throw new NotImplementedException("Analysis not implemented.");
                    }

                    break;

                // Samples statistics table validation.
                case string s6 when s6 == (Resources.SampleStatistics ?? ""):
                    switch (selectedSuboption ?? "")
                    {
                        case string s7 when s7 == (Resources.Overall ?? ""):
                            this.ValidationDataTable = Samples.Overall(this.AnalysisDatabaseFile);
                            break;
                        case string s8 when s8 == (Resources.Gender ?? ""):
                            this.ValidationDataTable = Samples.BySex(this.AnalysisDatabaseFile);
                            break;
                        case string s9 when s9 == (Resources.AgeGroup ?? ""):
                            this.ValidationDataTable = Samples.ByAgeGroup(this.AnalysisDatabaseFile);
                            break;
                        case string s10 when s10 == (Resources.Origin ?? ""):
                            this.ValidationDataTable = Samples.ByOrigin(this.AnalysisDatabaseFile);
                            break;
                        case string s11 when s11 == (Resources.ExportedData ?? ""):
                            // Exported data is read from the export file passed to the
                            // constructor, not from the analysis database.
                            this.ValidationDataTable = Samples.RawData(this.SampleOutputFile);
                            break;
                        default:
                            throw new NotImplementedException("Analysis not implemented.");
                    }

                    break;
                default:
                    throw new NotImplementedException("Analysis not implemented.");
            }

            // Clear current table ready for new data to be inserted.
            this.PrimaryDataTable.Columns.Clear();

            // Populate with new data.
            if (this.ValidationDataTable != null)
            {
                // Center align headings text.
                this.PrimaryDataTable.ColumnHeadersDefaultCellStyle = new DataGridViewCellStyle
                {
                    Alignment = DataGridViewContentAlignment.MiddleCenter,
                    WrapMode = DataGridViewTriState.True
                };

                // The old filter is removed before the data source is swapped, so the previous
                // table's filter is not carried over to the new one. The current selections are
                // then reapplied below, which also refreshes the row count.
                this._validationBindingSource.RemoveFilter();
                this._validationBindingSource.DataSource = this.ValidationDataTable;

                this.ApplyFiltering(this.PathogenFilterValue, this.SpecimenFilterValue);
                // The grid is bound to the binding source only once. After that, replacing the
                // binding source's DataSource is enough to refresh the grid.
                if (this.PrimaryDataTable.DataSource == null)
                {
                    this.PrimaryDataTable.DataSource = this._validationBindingSource;
                }

                // Set up initial cosmetics.
                if (this.PrimaryDataTable.Columns.Count > 0)
                {
                    // Requires at least one column, because Columns[0] would throw on an empty
                    // grid. Sorting a bound grid sorts through the binding source, and the
                    // underlying table is left as it is.
                    this.PrimaryDataTable.Sort(this.PrimaryDataTable.Columns[0], ListSortDirection.Ascending);
                }

                foreach (DataGridViewColumn column in this.PrimaryDataTable.Columns)
                {
                    // Perform column heading translation. This loop is valid because there is a one-one relationship between English and
                    // non-English translations. Furthermore, each table will usually have a unique set of headings anyway.
                    if (this._columnHeadingTranslations.ContainsKey(column.HeaderText))
                    {
                        column.HeaderText = this._columnHeadingTranslations[column.HeaderText];
                    }

                    // Center align decimal cells only.
                    if (column.ValueType == typeof(decimal))
                    {
                        // Only decimal columns are centred; other columns keep the default
                        // alignment.
                        column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                    }

                    // Stops Fill mode from squeezing columns below 80 pixels on a narrow window.
                    column.MinimumWidth = 80;
                }
            }
        }

        /// <summary>
        /// Redraws the size of the main table of data when the size of the form is changed.
        /// </summary>
        /// <param name="s">The form.</param>
        /// <param name="e">The event arguments.</param>
        private void GridResized(object s, EventArgs e)
        {
            DoubleBufferedDataGridView grid = (DoubleBufferedDataGridView)s;
            // AutoResizeColumns is skipped while no table is loaded.
            if (grid.Columns.Count > 0)
            {
                grid.AutoResizeColumns();
            }
        }

        /// <summary>
        /// Updates GUI with components for letting the user select and filter using the desired pathogen.
        /// </summary>
        private void SetupPathogenList()
        {
            ComboBox.ObjectCollection items = this.PathogenFilter.Items;
            items.Add(Resources.All);
            items.Add(Pathogens.ACISPP);
            items.Add(Pathogens.ESCCOL);
            items.Add(Pathogens.HAEINF);
            items.Add(Pathogens.KLEPNE);
            items.Add(Pathogens.NEIGON);
            items.Add(Pathogens.NEIMEN);
            items.Add(Pathogens.PSEAER);
            items.Add(Pathogens.SALPAR);
            items.Add(Pathogens.SALSPP);
            items.Add(Pathogens.SALTYP);
            items.Add(Pathogens.SHISPP);
            items.Add(Pathogens.STAAUR);
            items.Add(Pathogens.STRPNE);

            // Selecting index 0 ("All") raises PathogenFilterChange, so PathogenFilterValue is set
            // from here on.
            this.PathogenFilter.SelectedIndex = 0;
        }

        /// <summary>
        /// Updates GUI with components for letting the user select and filter using the desired specimen.
        /// </summary>
        private void SetupSpecimenList()
        {
            ComboBox.ObjectCollection items = this.SpecimenFilter.Items;
            items.Add(Resources.All);
            items.Add(SpecimenTypes.ANORECTAL);
            items.Add(SpecimenTypes.BLOOD);
            items.Add(SpecimenTypes.CEREBROSPINAL_FLUID);
            items.Add(SpecimenTypes.LOWER_RESPIRATORY_TRACT);
            items.Add(SpecimenTypes.PHARYNGEAL);
            items.Add(SpecimenTypes.STOOL);
            items.Add(SpecimenTypes.URINE);
            items.Add(SpecimenTypes.UROGENITAL);

            // Selecting index 0 ("All") raises SpecimenFilterChange, so SpecimenFilterValue is set
            // from here on.
            this.SpecimenFilter.SelectedIndex = 0;
        }

        /// <summary>
        /// Applies all translations to retrieve the localized string representations of each string to be displayed within the GUI.
        /// </summary>
        protected override void ApplyTranslations()
        {
            // Set base form title.
            this.Text = Resources.ValidationReport;

            // Set generic dialog translations.
            this.ValidationReportLabel.Text = Resources.ValidationReport;
            this.CopyTableButton.Text = Resources.CopyTable;
            this.CloseFormButton.Text = Resources.Exit1;

            // Set filter translations.
            this.PathogenLabel.Text = Resources.Pathogen;
            this.SpecimenTypeLabel.Text = Resources.SpecimenType;
            this.StratificationLabel.Text = Resources.Stratification;
            // ApplyFiltering later replaces this text with the label followed by the count.
            this.RowCountLabel.Text = Resources.RowCount;

            // Add column header translation mappings for all to be displayed tables. The following code block is necessary because
            // the GUI automatically stylises table headers such that underscores are replaced by whitespace, and the resulting text is
            // also title cased. This results in English values which therefore need to be mapped to localised values.
            this._columnHeadingTranslations.Add("Country", Resources.Country);
            this._columnHeadingTranslations.Add("Year", Resources.Year);
            this._columnHeadingTranslations.Add("Sex", Resources.Gender);
            this._columnHeadingTranslations.Add("Infection origin", Resources.InfectionOrigin);
            this._columnHeadingTranslations.Add("Age group", Resources.AgeGroup);
            this._columnHeadingTranslations.Add("Batch ID", Resources.BatchID);
            this._columnHeadingTranslations.Add("Specimen", Resources.Specimen);
            this._columnHeadingTranslations.Add("Pathogen", Resources.Pathogen);
            this._columnHeadingTranslations.Add("Antibiotic", Resources.Antibiotic);
            this._columnHeadingTranslations.Add("Number with AST", Resources.NumberOfAntibioticsWithTestResults);
            this._columnHeadingTranslations.Add("Number resistant", Resources.Resistant);
            this._columnHeadingTranslations.Add("Number intermediate", Resources.Intermediate);
            this._columnHeadingTranslations.Add("Number susceptible", Resources.Susceptible);
            this._columnHeadingTranslations.Add("Number non susceptible", Resources.NonSusceptible);
            this._columnHeadingTranslations.Add("Number without interpretation", Resources.NoInterpretation);
            this._columnHeadingTranslations.Add("Number without AST", Resources.NoAntimicrobialSusceptibilityTesting);
            this._columnHeadingTranslations.Add("% Resistant", Resources.PercentR);
            this._columnHeadingTranslations.Add("% Intermediate", Resources.PercentI);
            this._columnHeadingTranslations.Add("% Susceptible", Resources.PercentS);
            this._columnHeadingTranslations.Add("% Non susceptible", Resources.PercentNonsusceptible);
            this._columnHeadingTranslations.Add("% without interpretation", Resources.PercentNoInterpretation);
            this._columnHeadingTranslations.Add("% without AST", Resources.PercentNoAntimicrobialSusceptibilityTesting);
            this._columnHeadingTranslations.Add("Number of patients", Resources.NumberOfPatients);
            this._columnHeadingTranslations.Add("Number infected", Resources.NumberOfInfectedPatients);
        }

        /// <summary>
        /// Event handler for button which copies contents of PrimaryTable to clipboard so that it can be pasted into another
        /// application for viewing.
        /// </summary>
        /// <param name="sender">The event source.</param>
        /// <param name="e">The event arguments.</param>
        private void CopyTableButton_Click(object sender, EventArgs e)
        {
            // GetClipboardContent returns only the selected cells, so everything is selected
            // first. ClipboardCopyMode adds the header row to the copy.
            this.PrimaryDataTable.SelectAll();
            Clipboard.SetDataObject(this.PrimaryDataTable.GetClipboardContent());
        }

        /// <summary>
        /// Event handler for dialog exit button, which simply closes the form.
        /// </summary>
        /// <param name="sender">The event source.</param>
        /// <param name="e">The event args.</param>
        private void CloseFormButton_Click(object sender, EventArgs e)
        {
            this.Close();
        }
    }
}
