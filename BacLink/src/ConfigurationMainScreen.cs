/*
 * Edits the global BaclinkConfig, which holds a laboratory's import configuration, through one
 * screen and a set of modal sub-screens. On load it fills defaults when the configuration has no
 * file name yet. It then lists countries from CountriesTable, selects the stored country and
 * copies the laboratory name and code into their boxes. It clears the change flag last. Each edit
 * or sub-screen visit sets _configChanges. Save, Save As, Exit and closing all copy the name, code
 * and country back into the global first. Saving picks a file through GetConfigFileName when
 * needed, then calls SaveConfigurationFile, and closing with the flag set asks whether to save.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.TorroTec_Resources;
using static TorroTec.BacLinkConfigurationLibrary;
using static TorroTec.CodeLookup;
using static TorroTec.CommonFields;
using static TorroTec.FormHelper;
using static BacLink.Globals;
using db = TorroTec.DatabaseHelper;
using static BacLink.MainModule;
using static BacLink.modDatabaseRoutines;

namespace BacLink
{
    /// <summary>
    /// The form derives from FormTemplate and overrides its ApplyTranslations to replace the
    /// designer captions with resource strings.
    /// </summary>
    [DesignerGenerated]
    internal class ConfigurationMainScreen : TorroTec.FormTemplate
    {
        /// <summary>
        /// InitializeComponent also subscribes every event handler in this class, including Load
        /// and FormClosing, so no handler needs a separate subscription.
        /// </summary>
        [DebuggerNonUserCode]
        public ConfigurationMainScreen() : base()
        {
            //This call is required by the Windows Form Designer.
            InitializeComponent();
        }

        //Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode]
        protected override void Dispose(bool Disposing)
        {
            // Components are disposed only on an explicit Dispose, not from the finaliser.
            if (Disposing)
            {
                if (components is object)
                {
                    components.Dispose();
                }
            }
            // The base Dispose runs on both paths, so the form's own window resources are released
            // whether or not Disposing is true.
            base.Dispose(Disposing);
        }

        /// <summary>
        /// Owns ToolTip1, which is created with this container, so disposing the container in
        /// Dispose also releases the tooltip.
        /// </summary>
        private IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            ToolTip1 = new ToolTip(components);
            Frame3 = new GroupBox();
            FilterButton = new Button();
            FilterButton.Click += new System.EventHandler(FilterButton_Click);
            NewFileButton = new Button();
            NewFileButton.Click += new System.EventHandler(NewFileButton_Click);
            lblDataFilter = new Label();
            lblNewDataFile = new Label();
            SaveAsButton = new Button();
            SaveAsButton.Click += new System.EventHandler(SaveAsButton_Click);
            Frame2 = new GroupBox();
            LaboratoryNameTextBox = new TextBox();
            LaboratoryNameTextBox.TextChanged += new System.EventHandler(LaboratoryNameTextBox_TextChanged);
            CountryNameComboBox = new ComboBox();
            CountryNameComboBox.SelectedIndexChanged += new System.EventHandler(CountryNameComboBox_SelectedIndexChanged);
            LaboratoryCodeTextBox = new TextBox();
            LaboratoryCodeTextBox.TextChanged += new System.EventHandler(LaboratoryCodeTextBox_TextChanged);
            LaboratoryCodeTextBox.Leave += new System.EventHandler(LaboratoryCodeTextBox_Leave);
            Max10LettersLabel = new Label();
            lblCountryCode = new Label();
            Label1 = new Label();
            Label3 = new Label();
            Label2 = new Label();
            Frame1 = new GroupBox();
            CodesAndDatesButton = new Button();
            CodesAndDatesButton.Click += new System.EventHandler(CodesAndDatesButton_Click);
            FileStructureButton = new Button();
            FileStructureButton.Click += new System.EventHandler(FileStructureButton_Click);
            lblCodesDates = new Label();
            DescribeTheStructureLabel = new Label();
            SaveButton = new Button();
            SaveButton.Click += new System.EventHandler(SaveButton_Click);
            ExitButton = new Button();
            ExitButton.Click += new System.EventHandler(ExitButton_Click);
            lblConfigurationFile = new Label();
            Frame3.SuspendLayout();
            Frame2.SuspendLayout();
            Frame1.SuspendLayout();
            SuspendLayout();
            // 
            // Frame3
            // 
            Frame3.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            Frame3.BackColor = SystemColors.Control;
            Frame3.Controls.Add(FilterButton);
            Frame3.Controls.Add(NewFileButton);
            Frame3.Controls.Add(lblDataFilter);
            Frame3.Controls.Add(lblNewDataFile);
            Frame3.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            Frame3.ForeColor = SystemColors.ControlText;
            Frame3.Location = new Point(12, 245);
            Frame3.Name = "Frame3";
            Frame3.Padding = new Padding(0);
            Frame3.RightToLeft = RightToLeft.No;
            Frame3.Size = new Size(751, 84);
            Frame3.TabIndex = 16;
            Frame3.TabStop = false;
            // 
            // FilterButton
            // 
            FilterButton.BackColor = SystemColors.Control;
            FilterButton.Cursor = Cursors.Default;
            FilterButton.Enabled = false;
            FilterButton.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            FilterButton.ForeColor = SystemColors.ControlText;
            FilterButton.Location = new Point(3, 47);
            FilterButton.Name = "FilterButton";
            FilterButton.RightToLeft = RightToLeft.No;
            FilterButton.Size = new Size(193, 25);
            FilterButton.TabIndex = 19;
            FilterButton.Text = "Data filter";
            FilterButton.UseVisualStyleBackColor = true;
            // 
            // NewFileButton
            // 
            NewFileButton.BackColor = SystemColors.Control;
            NewFileButton.Cursor = Cursors.Default;
            NewFileButton.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            NewFileButton.ForeColor = SystemColors.ControlText;
            NewFileButton.Location = new Point(3, 16);
            NewFileButton.Name = "NewFileButton";
            NewFileButton.RightToLeft = RightToLeft.No;
            NewFileButton.Size = new Size(193, 25);
            NewFileButton.TabIndex = 17;
            NewFileButton.Text = "New data file";
            NewFileButton.UseVisualStyleBackColor = true;
            // 
            // lblDataFilter
            // 
            lblDataFilter.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            lblDataFilter.BackColor = SystemColors.Control;
            lblDataFilter.Cursor = Cursors.Default;
            lblDataFilter.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            lblDataFilter.ForeColor = SystemColors.ControlText;
            lblDataFilter.Location = new Point(202, 52);
            lblDataFilter.Name = "lblDataFilter";
            lblDataFilter.RightToLeft = RightToLeft.No;
            lblDataFilter.Size = new Size(546, 20);
            lblDataFilter.TabIndex = 20;
            lblDataFilter.Text = "Indicate the isolates to be included in the new data file.";
            // 
            // lblNewDataFile
            // 
            lblNewDataFile.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            lblNewDataFile.BackColor = SystemColors.Control;
            lblNewDataFile.Cursor = Cursors.Default;
            lblNewDataFile.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            lblNewDataFile.ForeColor = SystemColors.ControlText;
            lblNewDataFile.Location = new Point(202, 21);
            lblNewDataFile.Name = "lblNewDataFile";
            lblNewDataFile.RightToLeft = RightToLeft.No;
            lblNewDataFile.Size = new Size(546, 20);
            lblNewDataFile.TabIndex = 18;
            lblNewDataFile.Text = "Indicate the name and format of the new data file.";
            // 
            // SaveAsButton
            // 
            SaveAsButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            SaveAsButton.BackColor = SystemColors.Control;
            SaveAsButton.Cursor = Cursors.Default;
            SaveAsButton.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            SaveAsButton.ForeColor = SystemColors.ControlText;
            SaveAsButton.Location = new Point(12, 339);
            SaveAsButton.Name = "SaveAsButton";
            SaveAsButton.RightToLeft = RightToLeft.No;
            SaveAsButton.Size = new Size(132, 25);
            SaveAsButton.TabIndex = 22;
            SaveAsButton.Text = "Save &as";
            SaveAsButton.UseVisualStyleBackColor = true;
            // 
            // Frame2
            // 
            Frame2.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            Frame2.BackColor = SystemColors.Control;
            Frame2.Controls.Add(LaboratoryNameTextBox);
            Frame2.Controls.Add(CountryNameComboBox);
            Frame2.Controls.Add(LaboratoryCodeTextBox);
            Frame2.Controls.Add(Max10LettersLabel);
            Frame2.Controls.Add(lblCountryCode);
            Frame2.Controls.Add(Label1);
            Frame2.Controls.Add(Label3);
            Frame2.Controls.Add(Label2);
            Frame2.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            Frame2.ForeColor = SystemColors.ControlText;
            Frame2.Location = new Point(12, 34);
            Frame2.Name = "Frame2";
            Frame2.Padding = new Padding(0);
            Frame2.RightToLeft = RightToLeft.No;
            Frame2.Size = new Size(751, 116);
            Frame2.TabIndex = 1;
            Frame2.TabStop = false;
            // 
            // LaboratoryNameTextBox
            // 
            LaboratoryNameTextBox.AcceptsReturn = true;
            LaboratoryNameTextBox.BackColor = SystemColors.Window;
            LaboratoryNameTextBox.BorderStyle = BorderStyle.FixedSingle;
            LaboratoryNameTextBox.Cursor = Cursors.IBeam;
            LaboratoryNameTextBox.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            LaboratoryNameTextBox.ForeColor = SystemColors.WindowText;
            LaboratoryNameTextBox.Location = new Point(197, 44);
            LaboratoryNameTextBox.MaxLength = 0;
            LaboratoryNameTextBox.Name = "LaboratoryNameTextBox";
            LaboratoryNameTextBox.RightToLeft = RightToLeft.No;
            LaboratoryNameTextBox.Size = new Size(413, 20);
            LaboratoryNameTextBox.TabIndex = 6;
            // 
            // CountryNameComboBox
            // 
            CountryNameComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
            CountryNameComboBox.AutoCompleteSource = AutoCompleteSource.ListItems;
            CountryNameComboBox.BackColor = SystemColors.Window;
            CountryNameComboBox.Cursor = Cursors.Default;
            CountryNameComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            CountryNameComboBox.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            CountryNameComboBox.ForeColor = SystemColors.WindowText;
            CountryNameComboBox.Location = new Point(197, 16);
            CountryNameComboBox.Name = "CountryNameComboBox";
            CountryNameComboBox.RightToLeft = RightToLeft.No;
            CountryNameComboBox.Size = new Size(413, 22);
            CountryNameComboBox.Sorted = true;
            CountryNameComboBox.TabIndex = 3;
            // 
            // LaboratoryCodeTextBox
            // 
            LaboratoryCodeTextBox.AcceptsReturn = true;
            LaboratoryCodeTextBox.BackColor = SystemColors.Window;
            LaboratoryCodeTextBox.BorderStyle = BorderStyle.FixedSingle;
            LaboratoryCodeTextBox.Cursor = Cursors.IBeam;
            LaboratoryCodeTextBox.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            LaboratoryCodeTextBox.ForeColor = SystemColors.WindowText;
            LaboratoryCodeTextBox.Location = new Point(197, 70);
            LaboratoryCodeTextBox.MaxLength = 10;
            LaboratoryCodeTextBox.Name = "LaboratoryCodeTextBox";
            LaboratoryCodeTextBox.RightToLeft = RightToLeft.No;
            LaboratoryCodeTextBox.Size = new Size(90, 20);
            LaboratoryCodeTextBox.TabIndex = 8;
            // 
            // Max10LettersLabel
            // 
            Max10LettersLabel.BackColor = SystemColors.Control;
            Max10LettersLabel.Cursor = Cursors.Default;
            Max10LettersLabel.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            Max10LettersLabel.ForeColor = SystemColors.ControlText;
            Max10LettersLabel.Location = new Point(3, 92);
            Max10LettersLabel.Name = "Max10LettersLabel";
            Max10LettersLabel.RightToLeft = RightToLeft.No;
            Max10LettersLabel.Size = new Size(188, 16);
            Max10LettersLabel.TabIndex = 10;
            Max10LettersLabel.Text = "Maximum 3 letters";
            // 
            // lblCountryCode
            // 
            lblCountryCode.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            lblCountryCode.BackColor = SystemColors.Control;
            lblCountryCode.Cursor = Cursors.Default;
            lblCountryCode.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            lblCountryCode.ForeColor = SystemColors.ControlText;
            lblCountryCode.Location = new Point(616, 19);
            lblCountryCode.Name = "lblCountryCode";
            lblCountryCode.RightToLeft = RightToLeft.No;
            lblCountryCode.Size = new Size(132, 22);
            lblCountryCode.TabIndex = 4;
            lblCountryCode.Text = "lblCountryCode";
            // 
            // Label1
            // 
            Label1.BackColor = SystemColors.Control;
            Label1.Cursor = Cursors.Default;
            Label1.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            Label1.ForeColor = SystemColors.ControlText;
            Label1.Location = new Point(3, 46);
            Label1.Name = "Label1";
            Label1.RightToLeft = RightToLeft.No;
            Label1.Size = new Size(188, 20);
            Label1.TabIndex = 5;
            Label1.Text = "Laboratory name";
            // 
            // Label3
            // 
            Label3.BackColor = SystemColors.Control;
            Label3.Cursor = Cursors.Default;
            Label3.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            Label3.ForeColor = SystemColors.ControlText;
            Label3.Location = new Point(3, 72);
            Label3.Name = "Label3";
            Label3.RightToLeft = RightToLeft.No;
            Label3.Size = new Size(188, 20);
            Label3.TabIndex = 7;
            Label3.Text = "Laboratory code";
            // 
            // Label2
            // 
            Label2.BackColor = SystemColors.Control;
            Label2.Cursor = Cursors.Default;
            Label2.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            Label2.ForeColor = SystemColors.WindowText;
            Label2.Location = new Point(3, 19);
            Label2.Name = "Label2";
            Label2.RightToLeft = RightToLeft.No;
            Label2.Size = new Size(188, 20);
            Label2.TabIndex = 2;
            Label2.Text = "Country";
            // 
            // Frame1
            // 
            Frame1.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            Frame1.BackColor = SystemColors.Control;
            Frame1.Controls.Add(CodesAndDatesButton);
            Frame1.Controls.Add(FileStructureButton);
            Frame1.Controls.Add(lblCodesDates);
            Frame1.Controls.Add(DescribeTheStructureLabel);
            Frame1.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            Frame1.ForeColor = SystemColors.ControlText;
            Frame1.Location = new Point(12, 156);
            Frame1.Name = "Frame1";
            Frame1.Padding = new Padding(0);
            Frame1.RightToLeft = RightToLeft.No;
            Frame1.Size = new Size(751, 83);
            Frame1.TabIndex = 11;
            Frame1.TabStop = false;
            // 
            // CodesAndDatesButton
            // 
            CodesAndDatesButton.BackColor = SystemColors.Control;
            CodesAndDatesButton.Cursor = Cursors.Default;
            CodesAndDatesButton.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            CodesAndDatesButton.ForeColor = SystemColors.ControlText;
            CodesAndDatesButton.Location = new Point(3, 47);
            CodesAndDatesButton.Name = "CodesAndDatesButton";
            CodesAndDatesButton.RightToLeft = RightToLeft.No;
            CodesAndDatesButton.Size = new Size(193, 25);
            CodesAndDatesButton.TabIndex = 14;
            CodesAndDatesButton.Text = "Codes and dates";
            CodesAndDatesButton.UseVisualStyleBackColor = true;
            // 
            // FileStructureButton
            // 
            FileStructureButton.BackColor = SystemColors.Control;
            FileStructureButton.Cursor = Cursors.Default;
            FileStructureButton.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            FileStructureButton.ForeColor = SystemColors.ControlText;
            FileStructureButton.Location = new Point(3, 16);
            FileStructureButton.Name = "FileStructureButton";
            FileStructureButton.RightToLeft = RightToLeft.No;
            FileStructureButton.Size = new Size(193, 25);
            FileStructureButton.TabIndex = 12;
            FileStructureButton.Text = "&File structure";
            FileStructureButton.UseVisualStyleBackColor = true;
            // 
            // lblCodesDates
            // 
            lblCodesDates.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            lblCodesDates.BackColor = SystemColors.Control;
            lblCodesDates.Cursor = Cursors.Default;
            lblCodesDates.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            lblCodesDates.ForeColor = SystemColors.ControlText;
            lblCodesDates.Location = new Point(202, 52);
            lblCodesDates.Name = "lblCodesDates";
            lblCodesDates.RightToLeft = RightToLeft.No;
            lblCodesDates.Size = new Size(546, 20);
            lblCodesDates.TabIndex = 15;
            lblCodesDates.Text = "Enter the codes and date formats used in your data files.";
            // 
            // DescribeTheStructureLabel
            // 
            DescribeTheStructureLabel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            DescribeTheStructureLabel.BackColor = SystemColors.Control;
            DescribeTheStructureLabel.Cursor = Cursors.Default;
            DescribeTheStructureLabel.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            DescribeTheStructureLabel.ForeColor = SystemColors.ControlText;
            DescribeTheStructureLabel.Location = new Point(202, 21);
            DescribeTheStructureLabel.Name = "DescribeTheStructureLabel";
            DescribeTheStructureLabel.RightToLeft = RightToLeft.No;
            DescribeTheStructureLabel.Size = new Size(546, 20);
            DescribeTheStructureLabel.TabIndex = 13;
            DescribeTheStructureLabel.Text = "Describe the structure of your data files.";
            // 
            // SaveButton
            // 
            SaveButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            SaveButton.BackColor = SystemColors.Control;
            SaveButton.Cursor = Cursors.Default;
            SaveButton.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            SaveButton.ForeColor = SystemColors.ControlText;
            SaveButton.Location = new Point(493, 339);
            SaveButton.Name = "SaveButton";
            SaveButton.RightToLeft = RightToLeft.No;
            SaveButton.Size = new Size(132, 25);
            SaveButton.TabIndex = 21;
            SaveButton.Text = "&Save";
            SaveButton.UseVisualStyleBackColor = true;
            // 
            // ExitButton
            // 
            ExitButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            ExitButton.BackColor = SystemColors.Control;
            ExitButton.Cursor = Cursors.Default;
            ExitButton.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            ExitButton.ForeColor = SystemColors.ControlText;
            ExitButton.Location = new Point(631, 339);
            ExitButton.Name = "ExitButton";
            ExitButton.RightToLeft = RightToLeft.No;
            ExitButton.Size = new Size(132, 25);
            ExitButton.TabIndex = 23;
            ExitButton.Text = "E&xit";
            ExitButton.UseVisualStyleBackColor = true;
            // 
            // lblConfigurationFile
            // 
            lblConfigurationFile.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            lblConfigurationFile.BackColor = SystemColors.Control;
            lblConfigurationFile.Cursor = Cursors.Default;
            lblConfigurationFile.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            lblConfigurationFile.ForeColor = SystemColors.ControlText;
            lblConfigurationFile.Location = new Point(12, 9);
            lblConfigurationFile.Name = "lblConfigurationFile";
            lblConfigurationFile.RightToLeft = RightToLeft.No;
            lblConfigurationFile.Size = new Size(751, 22);
            lblConfigurationFile.TabIndex = 0;
            lblConfigurationFile.Text = "lblConfigurationFile";
            // 
            // ConfigurationMainScreen
            // 
            AutoScaleDimensions = new SizeF(6f, 14f);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = SystemColors.Control;
            ClientSize = new Size(775, 376);
            Controls.Add(Frame3);
            Controls.Add(SaveAsButton);
            Controls.Add(Frame2);
            Controls.Add(Frame1);
            Controls.Add(SaveButton);
            Controls.Add(ExitButton);
            Controls.Add(lblConfigurationFile);
            Cursor = Cursors.Default;
            Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            Location = new Point(4, 28);
            MinimumSize = new Size(613, 415);
            Name = "ConfigurationMainScreen";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "File format";
            Frame3.ResumeLayout(false);
            Frame2.ResumeLayout(false);
            Frame2.PerformLayout();
            Frame1.ResumeLayout(false);
            Load += new System.EventHandler(ConfigurationMainScreen_Load);
            FormClosing += new FormClosingEventHandler(ConfigurationMainScreen_FormClosing);
            ResumeLayout(false);
        }

        /// <summary>
        /// Passed to the error handler to identify this screen.
        /// </summary>
        private const string ModuleName = "frmConfigGeneral";
        /// <summary>
        /// Set by any edit or sub-screen visit and cleared after loading or saving; decides whether
        /// closing asks to save.
        /// </summary>
        private bool _configChanges = false;

        /// <summary>
        /// Separates the window caption from the laboratory name in the title.
        /// </summary>
        private const string TitleSpace = "       ";


        /// <summary>
        /// Asks for a target .cfg file and returns true only when a name was chosen and, for an
        /// existing file, replacement was confirmed. Only then are the label and BaclinkConfig's
        /// path and name updated. SaveConfig calls it for Save As, and for Save when no file name
        /// is stored.
        /// </summary>
        private bool GetConfigFileName()
        {
            string outputFilePath = string.Empty;
            var outputFileName = string.Empty;
            // Set by FileSaveDialog through its ref parameter when the user backs out.
            var cancelled = false;
            // Dialog filter in the usual "description|pattern" form, so only .cfg files are
            // listed.
            var extension = "Config files (*.cfg)|*.cfg";

            // A file name is proposed only when both the laboratory name and the import format are
            // set; otherwise the dialog opens with an empty name.
            if (!string.IsNullOrEmpty(BaclinkConfig.LaboratoryName) && !string.IsNullOrEmpty(BaclinkConfig.ImportFile.FileFormat))
            {
                // Trimming first means a format such as " Delimited (tab) " still loses its
                // bracketed part cleanly.
                var format = BaclinkConfig.ImportFile.FileFormat.Trim();
                // Drops a trailing parenthesised part of the format name. For example, laboratory
                // "LabA" with format "Delimited (tab)" gives the proposed name
                // "LabA-Delimited.cfg".
                if (format.Contains("("))
                    format = format.Substring(0, format.IndexOf('(')).Trim();

                // The laboratory name is used as stored, without trimming, so surrounding spaces
                // end up in the proposed file name.
                outputFileName = $"{BaclinkConfig.LaboratoryName}-{format}.cfg";
            }

            try
            {
                Cursor = Cursors.WaitCursor;
                // The path, name and flag go by reference, so the folder and name chosen in the
                // dialog come back in outputFilePath and outputFileName for the checks below.
                MainModule.FileSaveDialog(ref outputFilePath, ref outputFileName, ref BaclinkConfig.ConfigurationFilePath, extension, ref cancelled, true);
            }
            finally
            {
                // The cursor is restored even if the dialog throws.
                Cursor = Cursors.Arrow;
            }

            // A cancelled dialog changes nothing, and SaveConfig returns without saving.
            if (cancelled)
                return false;

            // The check is case-sensitive, so "X.CFG" becomes "X.CFG.cfg".
            if (!outputFileName.EndsWith(".cfg"))
                outputFileName += ".cfg";

            var backupFile = false;
            var throwException = true;
            // ReplaceFile runs only for an existing file. Any result other than true aborts, and
            // the stored path and name stay as they were.
            if ((modDatabaseRoutines.FileExists(outputFilePath, outputFileName, ref backupFile, ref throwException) && FileHelper.ReplaceFile(outputFilePath, outputFileName, true) != true))
            {
                return false;
            }
            // The path and name are updated only after the target has been confirmed.
            lblConfigurationFile.Text = Conversions.ToString(TorroTec_Resources.Resources.ConfigurationFile + "     " + outputFileName);
            Globals.BaclinkConfig.ConfigurationFilePath = outputFilePath;
            Globals.BaclinkConfig.ConfigurationFileName = outputFileName;
            return true;
        }

        /// <summary>
        /// Keeps the country label, BaclinkConfig.CountryCode and, where it applies, the Country
        /// field's fixed value in step with the selected list entry.
        /// </summary>
        private void CountryNameComboBox_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
        {
            var comboBox = (ComboBox)eventSender;
            // A SelectedIndex of -1, for no selection, leaves the label, the code and the flag
            // untouched.
            if ((comboBox.SelectedIndex >= 0))
            {
                // The cast relies on every item being the Tuple of display name and code added in
                // ConfigurationMainScreen_Load.
                var value = (Tuple<string, string>)comboBox.SelectedItem;
                // The label matters beyond display, because FormClosing, SaveConfig and
                // ExitButton_Click all read CountryCode back from it.
                lblCountryCode.Text = value.Item2;
                BaclinkConfig.CountryCode = value.Item2;
                // The fixed country value is written only when the country field exists and is not
                // mapped to a column of the source file.
                if (Globals.FieldNumber.Country > 0)
                {
                    if (string.IsNullOrEmpty(BacLinkFields[Globals.FieldNumber.Country].ImportField.LocalFieldName))
                        BacLinkFields[Globals.FieldNumber.Country].ImportField.LocalFixedValue = BaclinkConfig.CountryCode;
                }
                // This also fires when Load selects the stored country; Load clears the flag again
                // at its end.
                _configChanges = true;
            }
        }

        /// <summary>
        /// Prepares the configuration and fills the controls from it. The steps run in this order:
        /// defaults, caption, country list, country selection, text boxes, filter button, then the
        /// flag reset.
        /// </summary>
        private void ConfigurationMainScreen_Load(object eventSender, EventArgs eventArgs)
        {
            try
            {
                ConfigurationStatus = Conversions.ToString("CONFIGURATION");

                // Defaults apply only to a new configuration with no file name yet; a loaded
                // configuration keeps its own values.
                if (string.IsNullOrEmpty(BaclinkConfig.ConfigurationFileName))
                {
                    // InitializeConfiguration runs before the assignments below, so these defaults
                    // take precedence over whatever it sets for the same members.
                    ImportRoutines.InitializeConfiguration();

                    // New configurations expect their code dictionaries as Unicode files in the
                    // UTF-8 code page.
                    BaclinkConfig.DictionaryFileOrigin = EncodingHelper.FileTypes.Unicode;
                    BaclinkConfig.DictionaryFileCodePage = Encoding.UTF8.CodePage;

                    // The standard import and export fields are set up here, before the country
                    // and laboratory handlers write fixed values into BacLinkFields.
                    ImportRoutines.DefineStandardImportFields();
                    ImportRoutines.FindStandardExportFields();
                    {
                        // The ref local makes the writes land on the global itself rather than on
                        // a copy, even when it is a value type.
                        ref var withBlock = ref Globals.BaclinkConfig;
                        withBlock.Version = Conversions.ToString("A");
                        // All four date fields default to the same "D/M/Y" format, day before
                        // month before year.
                        withBlock.SpecimenDate.DateFormat = Conversions.ToString("D/M/Y");
                        withBlock.BirthDate.DateFormat = Conversions.ToString("D/M/Y");
                        withBlock.DateFinalized.DateFormat = Conversions.ToString("D/M/Y");
                        withBlock.DateAdmission.DateFormat = Conversions.ToString("D/M/Y");
                        // The code settings below are comma-separated lists of accepted codes.
                        withBlock.MaleCodes = Conversions.ToString("M,MALE");
                        withBlock.FemaleCodes = Conversions.ToString("F,FEMALE");
                        withBlock.OtherSexCodes = Conversions.ToString("O,OTH,OTHER");
                        // Sex codes not found in any list can be treated through the unknown and
                        // ignored lists; the ignored list starts empty.
                        withBlock.UnknownSexCodes = Conversions.ToString("U,X,UNK,UNKNOWN,UNSPECIFIED");
                        withBlock.IgnoredSexCodes = Conversions.ToString(string.Empty);
                        withBlock.BetaPositiveCodes = Conversions.ToString("+,P,POS,POSITIVE");
                        withBlock.BetaNegativeCodes = Conversions.ToString("-,N,NEG,NEGATIVE");
                        // The same set of "no result" markers is used for beta-lactamase and for
                        // interpretation codes.
                        withBlock.IgnoredBetaLactamaseCodes = Conversions.ToString("NA,N/A,NO RESULT,N/R,TRM");
                        withBlock.ResistantCodes = Conversions.ToString("R,RESISTANT");
                        withBlock.IntermediateCodes = Conversions.ToString("I,INTERMEDIATE");
                        withBlock.SusceptibleCodes = Conversions.ToString("S,SUSCEPTIBLE");
                        withBlock.SusceptibleDoseDependentCodes = Conversions.ToString("SDD");
                        withBlock.NonSusceptibleCodes = Conversions.ToString("NS");
                        withBlock.WildTypeCodes = Conversions.ToString("WT");
                        withBlock.NonWildTypeCodes = Conversions.ToString("NWT");
                        withBlock.IgnoredInterpretationCodes = Conversions.ToString("NA,N/A,NO RESULT,N/R,TRM");
                        withBlock.DiskCodes = Conversions.ToString("DISK,KB");
                        withBlock.MicCodes = Conversions.ToString("MIC");
                        withBlock.ETestCodes = Conversions.ToString("ETEST");
                        withBlock.IgnoredTestMethods = Conversions.ToString(string.Empty);
                        // The disk-zero option starts switched off for a new configuration.
                        withBlock.DiskZeroIsSixMM = false;
                    }
                }

                // This appends the stored name to the current caption.
                // LaboratoryNameTextBox_TextChanged rebuilds the caption from the resource when
                // the name box is filled below.
                Text = Conversions.ToString(Text + TitleSpace + BaclinkConfig.LaboratoryName);

                // At load the label shows just the file name, with no caption prefix.
                lblConfigurationFile.Text = BaclinkConfig.ConfigurationFileName;

                // Cleared so that the label stays empty unless a stored country code is matched
                // below.
                lblCountryCode.Text = string.Empty;

                DataView vew = new DataView(CountriesTable);
                using (vew)
                {
                    // The view sorts by country name, but the combo box has Sorted set, so it
                    // orders the translated display texts itself.
                    vew.Sort = string.Format("[{0}] ASC", CountryColumns.COUNTRY.ColumnName);
                    // Countries with an empty ISO3_97 code are left out of the list.
                    vew.RowFilter = string.Format("[{0}] <> ''", CountryColumns.ISO3_97);

                    bool isFirstRow = false;
                    CountryNameComboBox.Items.Clear();
                    foreach (DataRowView row in vew)
                    {
                        // Upper-casing here and at the comparison below makes the stored code
                        // match regardless of its case.
                        var code = db.NullSafeString(row[CountryColumns.ISO3_97.ColumnName]).ToUpperInvariant();
                        // Each item pairs the translated country name, shown in the list, with the
                        // upper-cased code, which the selection handler reads as Item2.
                        var tpl = new Tuple<string, string>(DynamicTranslator.Country(db.NullSafeString(row[CountryColumns.COUNTRY.ColumnName])), code);
                        // The display and value members are set once, on the first row; with no
                        // rows they are never set.
                        if (!isFirstRow)
                        {
                            isFirstRow = true;
                            CountryNameComboBox.DisplayMember = nameof(Tuple<string, string>.Item1);
                            CountryNameComboBox.ValueMember = nameof(Tuple<string, string>.Item2);
                        }
                        CountryNameComboBox.Items.Add(tpl);
                    }
                }

                if (!string.IsNullOrEmpty(BaclinkConfig.CountryCode))
                {
                    // A stored code of "ROM" is rewritten to "ROU" before matching so it can still
                    // find its list entry. Any other code not in the list selects nothing and
                    // leaves the country label empty.
                    if (BaclinkConfig.CountryCode == "ROM")
                        BaclinkConfig.CountryCode = "ROU";

                    // Only the first item whose code matches is selected; the loop stops there.
                    foreach (var item in CountryNameComboBox.Items)
                    {
                        if (((Tuple<string, string>)item).Item2 == (BaclinkConfig.CountryCode.ToUpperInvariant()))
                        {
                            // Setting SelectedItem fires CountryNameComboBox_SelectedIndexChanged,
                            // which fills the country label, the country code and possibly the
                            // country fixed value.
                            CountryNameComboBox.SelectedItem = item;
                            break;
                        }
                    }
                }

                // Filling the name box fires its TextChanged handler, which rebuilds the caption
                // from the resource and the name.
                LaboratoryNameTextBox.Text = BaclinkConfig.LaboratoryName;
                // Setting the code box here fires only TextChanged, not Leave, so the dictionary
                // file names and the laboratory fixed value are not recomputed on load.
                LaboratoryCodeTextBox.Text = BaclinkConfig.LaboratoryCode;

                // The filter button is set from the field mapping as it was loaded.
                EnableDataFilter();

                // Must stay last, because setting SelectedItem and the two text boxes above fires
                // their change handlers, which set the flag even though nothing was edited.
                _configChanges = false;
            }
            catch (Exception ex)
            {
                // Passed by reference to the shared error handler, which may change it.
                bool silentMode = false;
                // Errors are reported rather than rethrown, so the screen still opens with
                // whatever was filled in.
                SystemErrorHandler(ex, "ConfigurationMainScreen_Load", "ConfigurationMainScreen", false, ref silentMode);
            }
        }

        /// <summary>
        /// Offers to save unsaved changes and can cancel the close. The values are copied into the
        /// global on every close path, whatever the user answers.
        /// </summary>
        private void ConfigurationMainScreen_FormClosing(object eventSender, FormClosingEventArgs eventArgs)
        {
            {
                // sets bits that are displayed on the screen.
                ref var withBlock = ref Globals.BaclinkConfig;
                // The screen values are copied into the global before the prompt, so the in-memory
                // configuration keeps them even when the user answers No.
                withBlock.LaboratoryName = LaboratoryNameTextBox.Text;
                withBlock.LaboratoryCode = LaboratoryCodeTextBox.Text;
                // CountryCode is taken from the label, which holds the code of the selected
                // country and is empty when no country is selected.
                withBlock.CountryCode = lblCountryCode.Text;
            }
            
            // if changes have been made, but not saved
            if (_configChanges)
            {
                // Yes, No and Cancel are offered. No has no case in the switch, so the form closes
                // without saving, keeping the values already copied above.
                var formResult = Interaction.MsgBox(Conversions.ToString(TorroTec_Resources.Resources.DoYouWantToSaveTheChanges), MsgBoxStyle.YesNoCancel);
                switch (formResult)
                {
                    case MsgBoxResult.Cancel: // Cancel
                        {
                            // The screen stays open with the changes on it.
                            eventArgs.Cancel = true;
                            return;
                        }

                    case MsgBoxResult.Yes: // yes
                        {
                            // Without a file name yet, the save goes through the file dialog.
                            if (string.IsNullOrEmpty(BaclinkConfig.ConfigurationFileName))
                            {
                                // Save As mode runs GetConfigFileName first. Cancelling that
                                // dialog returns before saving, so _configChanges stays true.
                                SaveConfig(true);
                            }
                            else
                            {
                                SaveConfig(false);
                            }

                            // A save that was cancelled in the file dialog, or failed, keeps the
                            // screen open with the changes on it.
                            eventArgs.Cancel = _configChanges;
                            break;
                        }
                }
            }
        }

        /// <summary>
        /// Any change to the code text, including the one made by the Leave handler, marks the
        /// configuration as changed.
        /// </summary>
        private void LaboratoryCodeTextBox_TextChanged(object eventSender, EventArgs eventArgs)
        {
            _configChanges = true;
        }

        /// <summary>
        /// Normalises the code on leaving the box. When the code really changed, it pushes the code
        /// into the laboratory fixed value and the dictionary file names.
        /// </summary>
        private void LaboratoryCodeTextBox_Leave(object eventSender, EventArgs eventArgs)
        {
            // Setting Text here fires TextChanged, so leaving the box always marks the
            // configuration as changed, even when the code is the same.
            LaboratoryCodeTextBox.Text = SmartUpperCase(Strings.Trim(LaboratoryCodeTextBox.Text));
            {
                ref var withBlock = ref Globals.BaclinkConfig;
                // The laboratory fixed value and the dictionary names are updated only when the
                // normalised code differs from the stored one.
                if ((withBlock.LaboratoryCode ?? "") != (LaboratoryCodeTextBox.Text ?? ""))
                {
                    withBlock.LaboratoryCode = LaboratoryCodeTextBox.Text;
                    // The code becomes the Laboratory field's fixed value only when that field is
                    // not mapped to a column of the source file.
                    if (string.IsNullOrEmpty(BacLinkFields[Globals.FieldNumber.Laboratory].ImportField.LocalFieldName))
                        BacLinkFields[Globals.FieldNumber.Laboratory].ImportField.LocalFixedValue = BaclinkConfig.LaboratoryCode;
                    // An empty code leaves the dictionary file names as they were.
                    if (!string.IsNullOrEmpty(withBlock.LaboratoryCode))
                    {
                        AdjustDictionaryFileNames();
                    }
                }
            }
        }

        /// <summary>
        /// Renames the four code dictionaries after the laboratory code, as prefix + "_" +
        /// lower-cased code + the text extension. A custom DictFileNameBase is kept as the prefix.
        /// With code "ABC" and no base, the location file becomes "CodeDict_Location_abc" plus that
        /// extension. Each dictionary path is set to the current configuration path.
        /// </summary>
        private void AdjustDictionaryFileNames()
        {
            // Ref locals make each write land on the global configuration and its dictionary
            // members, not on copies.
            ref var withBlock = ref Globals.BaclinkConfig;
            {
                ref var withBlock1 = ref withBlock.LocationDictionary;
                // Each dictionary is also bound to the field it translates, so the field names are
                // reset along with the file names.
                withBlock1.DictFieldName = CommonFields.Location.Ward;
                // The dictionaries are placed beside the configuration file. With no file chosen
                // yet, this takes whatever path is currently stored.
                withBlock1.DictFilePath = BaclinkConfig.ConfigurationFilePath;
                string prefix;
                if (string.IsNullOrEmpty(withBlock1.DictFileNameBase))
                {
                    prefix = "CodeDict_Location";
                }
                else
                {
                    prefix = withBlock1.DictFileNameBase;
                }
                withBlock1.DictFileName = prefix + "_" + SmartLowerCase(BaclinkConfig.LaboratoryCode) + FileExtensions.Text;
            }
            {
                ref var withBlock2 = ref withBlock.SpecimenDictionary;
                withBlock2.DictFieldName = CommonFields.Specimen.SpecimenType;
                withBlock2.DictFilePath = BaclinkConfig.ConfigurationFilePath;
                string prefix;
                if (string.IsNullOrEmpty(withBlock2.DictFileNameBase))
                {
                    prefix = "CodeDict_Specimen";
                }
                else
                {
                    prefix = withBlock2.DictFileNameBase;
                }
                withBlock2.DictFileName = prefix + "_" + SmartLowerCase(BaclinkConfig.LaboratoryCode) + FileExtensions.Text;
            }
            {
                ref var withBlock3 = ref withBlock.OrganismDictionary;
                withBlock3.DictFieldName = Microbiology.Organism;
                withBlock3.DictFilePath = BaclinkConfig.ConfigurationFilePath;
                string prefix;
                if (string.IsNullOrEmpty(withBlock3.DictFileNameBase))
                {
                    prefix = "CodeDict_Organism";
                }
                else
                {
                    prefix = withBlock3.DictFileNameBase;
                }
                withBlock3.DictFileName = prefix + "_" + SmartLowerCase(BaclinkConfig.LaboratoryCode) + FileExtensions.Text;
            }
            {
                ref var withBlock4 = ref withBlock.AntibioticDictionary;
                withBlock4.DictFieldName = "ANTIBIOTIC";
                withBlock4.DictFilePath = BaclinkConfig.ConfigurationFilePath;
                string prefix;
                if (string.IsNullOrEmpty(withBlock4.DictFileNameBase))
                {
                    prefix = "CodeDict_Antibiotic";
                }
                else
                {
                    prefix = withBlock4.DictFileNameBase;
                }
                withBlock4.DictFileName = prefix + "_" + SmartLowerCase(BaclinkConfig.LaboratoryCode) + FileExtensions.Text;
            }
        }

        /// <summary>
        /// Called for every keystroke in the name box, and also when Load fills it.
        /// </summary>
        private void LaboratoryNameTextBox_TextChanged(object eventSender, EventArgs eventArgs)
        {
            // The caption is rebuilt from the resource every time, so repeated edits do not pile
            // up laboratory names. A blank or whitespace-only name shows the bare caption.
            var windowCaption = Resources.BacLinkConfiguration;
            if (!string.IsNullOrEmpty(Strings.Trim(LaboratoryNameTextBox.Text)))
            {
                windowCaption = windowCaption + TitleSpace + LaboratoryNameTextBox.Text;
            }

            Text = windowCaption;
            // Setting the flag here also covers the assignment made during Load, which Load then
            // clears.
            _configChanges = true;
        }

        private void SaveButton_Click(object sender, EventArgs e)
        {
            SaveConfig(false);
        }

        private void SaveAsButton_Click(object sender, EventArgs e)
        {
            SaveConfig(true);
        }

        /// <summary>
        /// Copies the screen values into the global, obtains a file name when needed and writes the
        /// file. _configChanges is cleared only when SaveConfigurationFile reports success.
        /// </summary>
        private void SaveConfig(bool saveAsMode)
        {
            try
            {
                {
                    // sets bits that are displayed on the screen in this package.
                    ref var withBlock = ref Globals.BaclinkConfig;
                    withBlock.LaboratoryName = LaboratoryNameTextBox.Text;
                    withBlock.LaboratoryCode = LaboratoryCodeTextBox.Text;
                    withBlock.CountryCode = lblCountryCode.Text;
                }

                // Save falls back to the file dialog when no file name has been chosen yet;
                // cancelling the dialog saves nothing.
                if (saveAsMode || string.IsNullOrWhiteSpace(BaclinkConfig.ConfigurationFileName))
                {
                    // GetConfigFileName returns false on cancel or on a declined replacement; in
                    // both cases nothing is written and the flag stays set.
                    if (!GetConfigFileName())
                        return;
                }

                // The configuration, the field list, the filter criteria and the drug list are all
                // saved together. A false result shows no message and leaves the flag set, so
                // FormClosing keeps the form open.
                if (SaveConfigurationFile(BaclinkConfig, BacLinkFields, Globals.Criteria, ImportFileDrugs,
                                          TemporaryFilesPath + ValidEntriesTempFile))
                {
                    MessageBox.Show(Resources.ChangesSavedSuccessfully);
                    _configChanges = false;
                }

                // The caption is rebuilt even after a failed save, from the resource caption and
                // the name just copied in.
                Text = Conversions.ToString(TorroTec_Resources.Resources.BacLinkConfiguration + TitleSpace + Globals.BaclinkConfig.LaboratoryName);
            }

            catch (Exception ex)
            {
                bool silentMode = false;
                // Errors are reported, not rethrown, and the flag stays set, so the close prompt
                // still appears.
                SystemErrorHandler(ex, "SaveConfig", ModuleName, false, ref silentMode);
            }
        }

        /// <summary>
        /// Stores the screen values before closing, so the global holds them even if the close is
        /// later cancelled.
        /// </summary>
        private void ExitButton_Click(object sender, EventArgs e)
        {
            {
                {
                    // sets bits that are displayed on the screen in this package.
                    ref var withBlock = ref Globals.BaclinkConfig;
                    withBlock.LaboratoryName = LaboratoryNameTextBox.Text;
                    withBlock.LaboratoryCode = LaboratoryCodeTextBox.Text;
                    withBlock.CountryCode = lblCountryCode.Text;
                }
            }

            // Close raises FormClosing, which copies the same values again and asks about unsaved
            // changes.
            Close();
        }

        private void FileStructureButton_Click(object sender, EventArgs e)
        {
            // The using block disposes the sub-screen once its modal session ends.
            using (var form = new SourceFileStructure())
            {
                ShowModalChild(this, form);
            }
            // The structure screen can change which fields are mapped to columns of the file, so
            // the filter button's state is worked out again.
            EnableDataFilter();

            // The configuration is marked as changed whenever a sub-screen closes, whether or not
            // anything was edited in it.
            _configChanges = true;
        }

        /// <summary>
        /// The data filter's criteria are checked against the values the conversion reads from the file's fields, so
        /// the Data filter button is on once a field of the format is matched to a column of the file.
        /// </summary>
        private void EnableDataFilter()
        {
            // The element at index 0 is left out of the check. For example, if only element 0 has
            // a LocalFieldName, the button stays disabled.
            FilterButton.Enabled = BacLinkFields.Skip(1).Any(f => !string.IsNullOrEmpty(f.ImportField.LocalFieldName));
        }

        /// <summary>
        /// Opens the codes and dates screen; its dialog result is ignored.
        /// </summary>
        private void CodesAndDatesButton_Click(object sender, EventArgs e)
        {
            using (var form = new ConfigureLaboratoryCodesForm())
            {
                ShowModalChild(this, form);
            }

            _configChanges = true;
        }

        /// <summary>
        /// Opens the output file settings screen; as with the other sub-screens except the filter,
        /// the flag is set even if nothing was changed.
        /// </summary>
        private void NewFileButton_Click(object sender, EventArgs e)
        {
            using (var form = new DefaultOutputFileSettings())
            {
                ShowModalChild(this, form);
            }

            _configChanges = true;
        }

        /// <summary>
        /// Unlike the other sub-screens, the filter screen sets the flag only when it returns OK.
        /// The |= keeps a flag that an earlier edit already set.
        /// </summary>
        private void FilterButton_Click(object sender, EventArgs e)
        {
            using (var form = new DataFilterConfiguration())
            {
                // Cancel leaves the filter as it was
                _configChanges |= ShowModalChild(this, form) == DialogResult.OK;
            }
        }

        /// <summary>
        /// Replaces the designer's English captions with resource strings. The caption here carries
        /// no laboratory name; the name box handler and SaveConfig append it.
        /// </summary>
        protected override void ApplyTranslations()
        {
            Text = Resources.BacLinkConfiguration;
            FilterButton.Text = Resources.DataFilter;
            NewFileButton.Text = Resources.NewDataFile;
            lblDataFilter.Text = Resources.IndicateTheIsolatesToBeIncludedInTheNewDataFile;
            lblNewDataFile.Text = Resources.IndicateTheNameAndFormatOfTheNewDataFile;
            SaveAsButton.Text = Resources.SaveAs1;
            Max10LettersLabel.Text = Resources.Max10Letters;
            Label1.Text = Resources.LaboratoryName;
            Label2.Text = Resources.Country;
            Label3.Text = Resources.LaboratoryCode;
            CodesAndDatesButton.Text = Resources.CodesAndDates;
            FileStructureButton.Text = Resources.FileStructure;
            lblCodesDates.Text = Resources.EnterTheCodesAndDateFormatsUsedInYourDataFiles;
            DescribeTheStructureLabel.Text = Resources.DescribeTheStructureOfYourDataFiles;
            SaveButton.Text = Resources.Save1;
            ExitButton.Text = Resources.Exit1;
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// The designer-created controls are public fields, so code holding a reference to the form
        /// can reach them directly.
        /// </summary>
        public ToolTip ToolTip1;
        public Button FilterButton;
        public Button NewFileButton;
        public Label lblDataFilter;
        public Label lblNewDataFile;
        public GroupBox Frame3;
        public Button SaveAsButton;
        public TextBox LaboratoryNameTextBox;
        public ComboBox CountryNameComboBox;
        public TextBox LaboratoryCodeTextBox;
        public Label Max10LettersLabel;
        public Label lblCountryCode;
        public Label Label1;
        public Label Label3;
        public Label Label2;
        public GroupBox Frame2;
        public Button CodesAndDatesButton;
        public Button FileStructureButton;
        public Label lblCodesDates;
        public Label DescribeTheStructureLabel;
        public GroupBox Frame1;
        public Button SaveButton;
        public Button ExitButton;
        public Label lblConfigurationFile;
        #endregion

    }
}
