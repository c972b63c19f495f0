/*
 * Runs the dialog where the user decides how the values of one export field are checked: not at
 * all, against codes typed into a grid, or against an external code file stored as tab text, comma
 * text, SQLite or dBASE. The constructor takes the code list or code dictionary settings of that
 * field from Globals.BacLinkFields. The Load handler fills the grid and selects the saved option,
 * and only then sets Initialized, which keeps the resize and format-change handlers inert until
 * that point. Format changes, browsing and picking the file option all call CheckCodeFile, which
 * reads the file's column names into three combo boxes. OkButton_Click writes the settings back to
 * the field and saves the grid rows to a temporary file.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace BacLink
{
    public partial class CodeListDictionaryConfiguration
    {
        /// <summary>
        /// Decides which settings of the export field the form edits and which grid columns it
        /// shows. Only CodeList and CodeDictionary have branches in this class; NotSet and
        /// ConversionCode fall through every switch here.
        /// </summary>
        public enum FormModes
        {
            NotSet = 0,
            CodeList = 1,
            CodeDictionary = 2,
            ConversionCode = 3
        }

        /// <summary>
        /// Working copy of the field's code settings. Every handler reads and changes it, and
        /// OkButton_Click assigns it back to the export field's CodeList or CodeDictionary.
        /// </summary>
        private DictionaryInfo _dictionaryInformation;
        /// <summary>
        /// These names serve as both the DataTable column names and the keys used to read and write
        /// row cells. In CodeList mode the table holds DESCRIPT and CODE. In CodeDictionary mode it
        /// holds NEWCODE, OLDCODE and DESCRIPT.
        /// </summary>
        private const string DescriptionColumnName = "DESCRIPT";
        private const string CodeColumnName = "CODE";
        private const string NewCodeColumnName = "NEWCODE";
        private const string OldCodeColumnName = "OLDCODE";

        /// <summary>
        /// Set once in the constructor; it picks the branch in nearly every method below.
        /// </summary>
        private FormModes FormMode { get; set; }
        /// <summary>
        /// Index into Globals.BacLinkFields for the field being configured. It is also passed to
        /// the code file routines so they find that field's codes.
        /// </summary>
        private int DataFieldNumber { get; set; }
        /// <summary>
        /// False until LoadInitialOptions finishes. TableResized does nothing while it is false.
        /// FileStructureComboBox_SelectedIndexChanged then only rechecks a named file and skips the
        /// full format-change handling.
        /// </summary>
        private bool Initialized { get; set; }

        /// <summary>
        /// Backing store for the grid. SetupCodeTable fills it, DeleteCodeTableRow removes from it,
        /// and OkButton_Click turns its rows into the saved entries.
        /// </summary>
        private readonly DataTable _codesDataTable = new DataTable();

        public CodeListDictionaryConfiguration(FormModes formMode_, int fieldNumber)
        {
            // The designer controls must exist before the file-structure combo box is bound below.
            InitializeComponent();
            FormMode = formMode_;
            DataFieldNumber = fieldNumber;
            // The mode chooses which of the two settings objects on the field is edited.
            switch (FormMode)
            {
                case FormModes.CodeList:
                    _dictionaryInformation = Globals.BacLinkFields[DataFieldNumber].ExportField.CodeList;
                    break;
                case FormModes.CodeDictionary:
                    _dictionaryInformation = Globals.BacLinkFields[DataFieldNumber].ExportField.CodeDictionary;
                    break;
            }
            // The new code's allowed length equals the export field's own database length.
            _dictionaryInformation.DictFieldNameCalnevioCodeMaxLength = Globals.BacLinkFields[DataFieldNumber].ExportField.dbLength;

            // Each tuple pairs the text shown in the list with the format key that is stored in
            // DictFileFormat.
            List<Tuple<string, string>> FileStructures = new List<Tuple<string, string>>(4)
            {
                new Tuple<string, string>(Resources.Text + "   (" + Resources.TabDelimited + ")", DictionaryFileFormats.Text_Tab),
                new Tuple<string, string>(Resources.Text + "   (" + Resources.CommaDelimited + ")", DictionaryFileFormats.Text_Comma),
                new Tuple<string, string>(TorroTec.Properties.Resources.NonTranslatedResources.SQLite, DictionaryFileFormats.SQLite),
                new Tuple<string, string>(Resources.dBASE, DictionaryFileFormats.DBASE)
            };
            // Item1 and Item2 are the tuple properties, so the list shows the caption while
            // SelectedValue yields the format key. Assigning DataSource raises
            // SelectedIndexChanged before Initialized is set, so that handler only reacts then if
            // a file name is already typed.
            FileStructureComboBox.DisplayMember = "Item1";
            FileStructureComboBox.ValueMember = "Item2";
            FileStructureComboBox.DataSource = FileStructures;
        }

        /// <summary>
        /// Puts translated text on every control, replacing the designer's fixed English captions.
        /// The Load handler later extends the window title with the field's description.
        /// </summary>
        protected override void ApplyTranslations()
        {
            Text = Resources.DataCodes;
            OkButton.Text = Resources.OK1;
            Cancel_Button.Text = Resources.Cancel1;
            IndicateTheCodesToUseLabel.Text = Resources.IndicateTheCodesToUseInTheNewFile;
            IndicateTheRelationLabel.Text = Resources.IndicateTheRelationBetweenTheOriginalCodesAndTheCodesToUseInTheNewDataFile;
            DescriptionsAreNotRequiredLabel.Text = Resources.DescriptionsAreNotRequired;
            NoCodeValidationRadioButton.Text = Resources.NoCodeValidation1;
            UseCodesFromTheTableBelowRadioButton.Text = Resources.UseCodesFromTheTableBelow1;
            DeleteRowButton.Text = Resources.Delete1;
            UseCodesFromAFileRadioButton.Text = Resources.UseCodesFromAFile1;
            FileNameLabel.Text = Resources.FileName;
            ViewCodesButton.Text = Resources.ViewCodes1;
            BrowseForCodeFileButton.Text = Resources.Browse1;
            FileStructureLabel.Text = Resources.FileStructure;
            CodesFieldLabel.Text = Resources.Codes;
            DescriptionField1Label.Text = Resources.Description;
            OriginalFieldLabel.Text = Resources.OriginalCode;
        }

        private void LoadInitialOptions(object s, EventArgs e)
        {
            // The title names the field being configured, for example "Data codes:  " followed by
            // the translated field description.
            Text = Resources.DataCodes + ":  " + DynamicTranslator.DataField(Globals.BacLinkFields[DataFieldNumber].ExportField.Description);

            switch (FormMode)
            {
                case FormModes.CodeList:
                    // A code list has no original codes, so the original-code combo box and its
                    // label are hidden. The code-list intro text is shown instead of the relation
                    // text.
                    OriginalFieldComboBox.Visible = false;
                    OriginalFieldLabel.Visible = false;
                    IndicateTheCodesToUseLabel.Visible = true;
                    IndicateTheRelationLabel.Visible = false;
                    break;
                case FormModes.CodeDictionary:
                    IndicateTheCodesToUseLabel.Visible = false;
                    IndicateTheRelationLabel.Visible = true;
                    break;
            }
            // Populate the data table
            SetupCodeTable();

            // A null list type is treated like an empty one and selects "no code validation". A
            // value other than the three handled leaves every radio button unchecked.
            switch (_dictionaryInformation.DictListType ?? "")
            {
                case "":
                    NoCodeValidationRadioButton.Checked = true;
                    break;
                case "TABLE":
                    UseCodesFromTheTableBelowRadioButton.Checked = true;
                    break;
                case "FILE":
                    // Checking this button raises RadioButtons_CheckedChanged at once, and that
                    // handler runs SetupCodeFileSection. Because the text box is still empty at
                    // that point, SetupCodeFileSection fills it from the saved path and name
                    // before the next line does the same.
                    UseCodesFromAFileRadioButton.Checked = true;
                    if (!string.IsNullOrEmpty(_dictionaryInformation.DictFileName))
                    {
                        // DictFilePath is joined to the file name without a separator, which
                        // relies on the stored path already ending in one, as MainModule.FixPath
                        // output is used elsewhere here.
                        FileNameTextBox.Text = _dictionaryInformation.DictFilePath + _dictionaryInformation.DictFileName;
                    }
                    break;
            }

            // Set last, so handlers fired by the steps above ran in their reduced, pre-load form.
            Initialized = true;
        }

        private void SetupCodeTable()
        {
            // These arrays follow a one-based layout: index 0 is left unused and Skip(1) below
            // starts from index 1. Each entry's dbLength becomes the MaxLength of its column.
            DataField[] InformationFields = null;
            switch (FormMode)
            {
                case FormModes.CodeList:
                    InformationFields = new DataField[3];
                    InformationFields[1].dbName = DescriptionColumnName;
                    // Code-list columns: DESCRIPT capped at 100 characters, then CODE capped at
                    // the export field's length.
                    InformationFields[1].dbLength = 100;
                    InformationFields[2].dbName = CodeColumnName;
                    InformationFields[2].dbLength = Globals.BacLinkFields[DataFieldNumber].ExportField.dbLength;
                    break;
                case FormModes.CodeDictionary:
                    InformationFields = new DataField[4];
                    // Dictionary columns: NEWCODE at the export field's length, OLDCODE at 100 and
                    // DESCRIPT at 1001.
                    InformationFields[1].dbName = NewCodeColumnName;
                    InformationFields[1].dbLength = Globals.BacLinkFields[DataFieldNumber].ExportField.dbLength;
                    InformationFields[2].dbName = OldCodeColumnName;
                    InformationFields[2].dbLength = 100;
                    InformationFields[3].dbName = DescriptionColumnName;
                    InformationFields[3].dbLength = 1001;
                    break;
            }

            foreach (DataField df in InformationFields.Skip(1))
            {
                // Every column holds strings. MaxLength limits what the DataTable accepts and is
                // copied to the grid further down.
                _codesDataTable.Columns.Add(new DataColumn(df.dbName, typeof(string)) { MaxLength = df.dbLength });
            }

            DictionaryInfoEntry[] UserCodes = new DictionaryInfoEntry[0];
            string ValidEntriesTempFile = Globals.ValidEntriesTempFile;
            bool TreatDelimiterAsText = true;
            bool SuppressMessages = true;

            // Loads the codes already stored for this field and mode into UserCodes. Messages are
            // suppressed and delimiters are read as text.
            CodeFileLibrary.RetrieveUserCodes(DataFieldNumber, FormMode, ref Globals.TemporaryFilesPath, ref ValidEntriesTempFile, ref UserCodes,
                        ref TreatDelimiterAsText, ref SuppressMessages);

            // Starts at 1 because UserCodes uses the same one-based layout, with slot 0 unused.
            for (int i = 1; i <= UserCodes.Length - 1; i++)
            {
                switch (FormMode)
                {
                    case FormModes.CodeList:
                        // Only store entry when there is at least one character in the code field
                        if (string.IsNullOrEmpty(MainModule.LeftDoubleByte(UserCodes[i].DictCalnevioCode, InformationFields[2].dbLength)))
                        {
                            continue;
                        }
                        DataRow R = _codesDataTable.NewRow();
                        // Each cell value goes through MainModule.LeftDoubleByte with its column's
                        // length, so the stored text fits the column's MaxLength.
                        R[DescriptionColumnName] = MainModule.LeftDoubleByte(UserCodes[i].DictFullText, InformationFields[1].dbLength);
                        R[CodeColumnName] = MainModule.LeftDoubleByte(UserCodes[i].DictCalnevioCode, InformationFields[2].dbLength);
                        _codesDataTable.Rows.Add(R);
                        break;
                    case FormModes.CodeDictionary:
                        // A dictionary entry is kept only when its new code is not empty after the
                        // same length handling. A row with just an original code or a description
                        // is dropped.
                        if (!string.IsNullOrEmpty(MainModule.LeftDoubleByte(UserCodes[i].DictCalnevioCode, InformationFields[1].dbLength)))
                        {
                            DataRow Row = _codesDataTable.NewRow();
                            Row[NewCodeColumnName] = MainModule.LeftDoubleByte(UserCodes[i].DictCalnevioCode, InformationFields[1].dbLength);
                            Row[OldCodeColumnName] = MainModule.LeftDoubleByte(UserCodes[i].DictLocalCode, InformationFields[2].dbLength);
                            Row[DescriptionColumnName] = MainModule.LeftDoubleByte(UserCodes[i].DictFullText, InformationFields[3].dbLength);
                            _codesDataTable.Rows.Add(Row);
                        }
                        break;
                }
            }
            // Marks the loaded rows as unchanged, so they start from a clean baseline in the grid.
            _codesDataTable.AcceptChanges();

            // Binding generates one grid column per DataTable column, in the same order, so grid
            // index i matches table column i in the loop below.
            CodeTableDataGridView.DataSource = _codesDataTable;

            // Index 0 and index 1 mean different columns in the two modes, so the captions are
            // chosen by mode and position. The Tag holds the caption for the code-bearing columns.
            for (int i = 0; i <= CodeTableDataGridView.Columns.Count - 1; i++)
            {
                DataGridViewColumn c = CodeTableDataGridView.Columns[i];
                switch (FormMode)
                {
                    case FormModes.CodeList:
                        switch (i)
                        {
                            case 0:
                                c.HeaderText = Resources.Description;
                                break;
                            case 1:
                                c.HeaderText = Resources.Code;
                                c.Tag = Resources.Code;
                                break;
                        }
                        break;
                    case FormModes.CodeDictionary:
                        switch (i)
                        {
                            case 0:
                                c.HeaderText = Resources.NewCode;
                                c.Tag = Resources.NewCode;
                                break;
                            case 1:
                                c.HeaderText = Resources.OriginalCode;
                                c.Tag = Resources.OriginalCode;
                                break;
                            case 2:
                                c.HeaderText = Resources.Description;
                                c.Tag = Resources.Description;
                                break;
                        }
                        break;
                }
                ((DataGridViewTextBoxColumn)CodeTableDataGridView.Columns[i]).MaxInputLength = _codesDataTable.Columns[i].MaxLength;
            }
            // Runs the resize logic once after the columns exist. It still passes through that
            // method's Initialized check.
            TableResized(CodeTableDataGridView, null);
        }

        /// <summary>
        /// Shares the grid's usable width equally among its columns, and the last column takes what
        /// integer division leaves over. Example: a width of 700 over 3 columns gives 233, 233 and
        /// 700 - 466 = 234.
        /// </summary>
        private void TableResized(object s, EventArgs e)
        {
            if (Initialized)
            {
                DoubleBufferedDataGridView tgv = (DoubleBufferedDataGridView)s;

                // With no columns there is nothing to size, and the division below would be by
                // zero.
                if (tgv.ColumnCount > 0)
                {
                    int W = tgv.GetUsableGridWidth();
                    int WidthToAssign = W / tgv.ColumnCount;

                    for (int i = 0; i <= tgv.ColumnCount - 2; i++)
                    {
                        tgv.Columns[i].Width = WidthToAssign;
                    }

                    tgv.Columns[tgv.ColumnCount - 1].Width = W - (WidthToAssign * (tgv.ColumnCount - 1));
                }
            }
        }

        /// <summary>
        /// All three radio buttons share this handler. The unchecked button also fires it, so only
        /// the newly checked one is acted on, and it is identified by comparing control names.
        /// </summary>
        private void RadioButtons_CheckedChanged(object sender, EventArgs e)
        {
            RadioButton RB = (RadioButton)sender;
            if (RB.Checked)
            {
                string RBName = RB.Name ?? "";
                if (RBName == (NoCodeValidationRadioButton.Name ?? ""))
                {
                    // Disabling a panel disables every control inside it, so only the chosen
                    // source can be edited.
                    CodeTablePanel.Enabled = false;
                    CodeFilePanel.Enabled = false;
                }
                else if (RBName == (UseCodesFromTheTableBelowRadioButton.Name ?? ""))
                {
                    CodeTablePanel.Enabled = true;
                    CodeFilePanel.Enabled = false;
                }
                else if (RBName == (UseCodesFromAFileRadioButton.Name ?? ""))
                {
                    CodeTablePanel.Enabled = false;
                    CodeFilePanel.Enabled = true;
                    // The file section is refreshed each time this option becomes checked, which
                    // fills in the file name, format and field combo boxes.
                    SetupCodeFileSection();
                }
            }
        }

        /// <summary>
        /// Reacts to a new file structure being chosen. Before Initialized is set, this includes
        /// the DataSource binding in the constructor and format selection during load, and then it
        /// only rechecks a file that is already named.
        /// </summary>
        private void FileStructureComboBox_SelectedIndexChanged(object s, EventArgs e)
        {
            if (Initialized)
            {
                string sv = DatabaseHelper.NullSafeString(((ComboBox)s).SelectedValue);
                // This compares against the stored format, so reselecting the saved format does
                // not wipe the file name.
                if ((sv ?? "") != (_dictionaryInformation.DictFileFormat ?? ""))
                {
                    // The user selected a different format. The file or table name will be 
                    // different. Therefore delete it so that the next step will set it
                    // to what is expected.
                    string Format = sv ?? "";
                    if (Format == (DictionaryFileFormats.Text_Tab ?? ""))
                    {
                        // Tab and comma text take their delimiter from the format. dBASE and
                        // SQLite store char.MinValue because they have no field delimiter.
                        _dictionaryInformation.DictFieldDelimiter = "\t".First();
                    }
                    else if (Format == (DictionaryFileFormats.Text_Comma ?? ""))
                    {
                        _dictionaryInformation.DictFieldDelimiter = ',';
                    }
                    else if (Format == (DictionaryFileFormats.DBASE ?? "") || Format == (DictionaryFileFormats.SQLite ?? ""))
                    {
                        _dictionaryInformation.DictFieldDelimiter = char.MinValue;
                    }

                    _dictionaryInformation.DictFileFormat = sv;

                    // Reset names of items in file field identification comboboxes.
                    SetupNewDictionaryInformation();
                    // Clearing the text also clears the stored path and name through
                    // FileNameChanged. CheckCodeFile then sees an empty box and puts in the
                    // default file name for the new format.
                    FileNameTextBox.Text = string.Empty;
                    CheckCodeFile();
                }
                else
                {
                    // Give a file with a new format a try
                    if (!string.IsNullOrEmpty(FileNameTextBox.Text))
                    {
                        CheckCodeFile();
                    }
                }
                // Copies the combo box choices back into the settings. Index 0 is the "<None>"
                // entry added by CheckCodeFile and is stored as an empty name. The original-code
                // field is read only in dictionary mode, where its combo box is visible.
                switch (FormMode)
                {
                    case FormModes.CodeList:
                        if (CodesFieldComboBox.SelectedIndex == 0)
                            _dictionaryInformation.DictFieldNameCalnevioCode = string.Empty;
                        else
                            _dictionaryInformation.DictFieldNameCalnevioCode = CodesFieldComboBox.Text;
                        if (DescriptionFieldComboBox.SelectedIndex == 0)
                            _dictionaryInformation.DictFieldNameDescription = string.Empty;
                        else
                            _dictionaryInformation.DictFieldNameDescription = DescriptionFieldComboBox.Text;
                        break;
                    case FormModes.CodeDictionary:
                        if (CodesFieldComboBox.SelectedIndex == 0)
                            _dictionaryInformation.DictFieldNameCalnevioCode = string.Empty;
                        else
                            _dictionaryInformation.DictFieldNameCalnevioCode = CodesFieldComboBox.Text;
                        if (DescriptionFieldComboBox.SelectedIndex == 0)
                            _dictionaryInformation.DictFieldNameDescription = string.Empty;
                        else
                            _dictionaryInformation.DictFieldNameDescription = DescriptionFieldComboBox.Text;
                        if (OriginalFieldComboBox.SelectedIndex == 0)
                            _dictionaryInformation.DictFieldNameLocalCode = string.Empty;
                        else
                            _dictionaryInformation.DictFieldNameLocalCode = OriginalFieldComboBox.Text;
                        break;
                }
            }
            else
            {
                if (!string.IsNullOrEmpty(FileNameTextBox.Text))
                {
                    CheckCodeFile();
                }
            }
        }

        /// <summary>
        /// Removes the selected grid rows from the DataTable. Rows are gathered into a list first,
        /// because removing them during the loop would change SelectedRows while it is being
        /// enumerated.
        /// </summary>
        private void DeleteCodeTableRow(object s, EventArgs e)
        {
            DataGridViewSelectedRowCollection SelectedRows = CodeTableDataGridView.SelectedRows;
            if (SelectedRows.Count > 0)
            {
                List<DataRow> RowsToRemove = new List<DataRow>();
                foreach (DataGridViewRow SelectedRow in SelectedRows)
                {
                    DataRowView SelectedView = SelectedRow.DataBoundItem as DataRowView;
                    // The grid's blank row for new input has no DataRow behind it and is skipped.
                    if (!SelectedRow.IsNewRow && SelectedView != null)
                    {
                        RowsToRemove.Add(SelectedView.Row);
                    }
                }
                foreach (DataRow RowToRemove in RowsToRemove)
                {
                    _codesDataTable.Rows.Remove(RowToRemove);
                }
            }
        }

        /// <summary>
        /// Runs on every text change, so the stored path and name always match the text box. For
        /// example, "C:\codes\age.txt" is split into the directory from MainModule.FixPath and the
        /// name "age.txt". Blank text clears both.
        /// </summary>
        private void FileNameChanged(object s, EventArgs e)
        {
            string FileName = FileNameTextBox.Text.Trim();
            if (!string.IsNullOrWhiteSpace(FileName))
            {
                string DirectoryPath = MainModule.FixPath(Path.GetDirectoryName(FileName));
                string Name = Path.GetFileName(FileName);
                _dictionaryInformation.DictFilePath = DirectoryPath;
                _dictionaryInformation.DictFileName = Name;
            }
            else
            {
                _dictionaryInformation.DictFilePath = string.Empty;
                _dictionaryInformation.DictFileName = string.Empty;
            }
        }

        private void ViewCodesButton_Click(object s, EventArgs e)
        {
            // The viewer needs a file. When none exists at the stored location, one is created
            // with the configured code page first. A failure is reported, but the import and
            // editor still run.
            if (!File.Exists(_dictionaryInformation.DictFilePath + _dictionaryInformation.DictFileName))
            {
                FormModes Mode = FormMode;
                if (!CodeFileLibrary.CreateUserCodeFile(ref _dictionaryInformation, ref Mode, Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage)))
                {
                    MessageBox.Show(Resources.TheFileCouldNotBeCreated);
                }
            }
            string[] DictionaryFiles = new string[0];
            DictionaryInfoEntry[] CodesFound = new DictionaryInfoEntry[0];
            bool ReadAndUseCodesOfFieldLengthOrLess = false;
            int NumberCodesFound = 0;
            bool Abort = true;
            // Reads the file's codes into the ref arguments. DictionaryFiles and CodesFound come
            // back filled in, and the flag is set when the stored codes fit the field's length.
            ImportRoutines.ImportCodesFromFile(FormMode, ref _dictionaryInformation, ref DictionaryFiles, ref CodesFound, ref NumberCodesFound, ref Abort, ref ReadAndUseCodesOfFieldLengthOrLess);
            if (ReadAndUseCodesOfFieldLengthOrLess)
            {
                // Able to use field lengths instead of default values
                ImportRoutines.UpdateDictionaries(ref _dictionaryInformation);
            }

            // The editor gets the file list without its unused slot 0 and the OEM encoding for the
            // configured country. The using block disposes it after the modal display closes.
            using (CodeDictionaryEditor CDE = new CodeDictionaryEditor(_dictionaryInformation,
                                                  Globals.TempFiles, Globals.TemporaryFilesPath, Globals.ApplicationCodePath,
                                                  DictionaryFiles.Skip(1).ToArray(), MainModule.WindowsSystemDefaultOemEncoding(Globals.BaclinkConfig.CountryCode), Globals.BaclinkConfig))
            {
                FormHelper.ShowModalChild(this, CDE);
            }
        }

        private void BrowseForCodeFileButton_Click(object s, EventArgs e)
        {
            // The dialog filter matches the current format, with an "all files" choice always
            // offered. For an unknown format the filter stays empty.
            string Filter = string.Empty;
            string Format = DatabaseHelper.NullSafeString(FileStructureComboBox.SelectedValue) ?? "";
            if (Format == (DictionaryFileFormats.Text_Comma ?? "") || Format == (DictionaryFileFormats.Text_Tab ?? ""))
            {
                Filter = string.Format("{0} (*.txt)|*.txt|{1} (*.*)|*.*", Resources.TextFiles, Resources.AllFiles);
            }
            else if (Format == (DictionaryFileFormats.DBASE ?? ""))
            {
                Filter = string.Format("{0} (*.dbf)|*.dbf|{1} (*.*)|*.*", Resources.dBASEFiles, Resources.AllFiles);
            }
            else if (Format == (DictionaryFileFormats.SQLite ?? ""))
            {
                Filter = string.Format("{0} (*.sqlite)|*.sqlite|{1} (*.*)|*.*", TorroTec.Properties.Resources.NonTranslatedResources.SQLite, Resources.AllFiles);
            }
            string OutputPath = Globals.BaclinkConfig.ConfigurationFilePath;
            string OutputFilename = string.Empty;
            bool Canceled = false;
            try
            {
                // The wait cursor covers only the time the dialog takes to open and close. The
                // finally block restores the arrow even when the dialog throws.
                Cursor = Cursors.WaitCursor;
                MainModule.FileOpenDialog(ref OutputPath, ref OutputFilename, ref Globals.BaclinkConfig.ConfigurationFilePath, Filter, ref Canceled);
            }
            finally
            {
                Cursor = Cursors.Arrow;
            }
            if (!Canceled)
            {
                string DictionaryFile = OutputPath + OutputFilename;
                // The dialog can return without cancelling yet give an empty path and name. Then
                // nothing changes.
                if (string.IsNullOrWhiteSpace(DictionaryFile))
                {
                    return;
                }

                // Setting the text first updates the stored path and name through FileNameChanged,
                // and CheckCodeFile then reads the new file's column names.
                FileNameTextBox.Text = DictionaryFile;
                CheckCodeFile();
            }
        }

        /// <summary>
        /// Prepares the file panel when the file option is chosen. An empty text box is filled from
        /// the saved path and name and the saved format is selected, falling back to comma text.
        /// With no saved name, only comma text is selected. A name the user already typed is kept.
        /// </summary>
        private void SetupCodeFileSection()
        {
            if (string.IsNullOrEmpty(FileNameTextBox.Text) && !string.IsNullOrEmpty(_dictionaryInformation.DictFileName))
            {
                FileNameTextBox.Text = _dictionaryInformation.DictFilePath + _dictionaryInformation.DictFileName;
                string Format = _dictionaryInformation.DictFileFormat;
                if (string.IsNullOrEmpty(Format))
                {
                    Format = DictionaryFileFormats.Text_Comma;
                }
                // Changing SelectedValue can raise FileStructureComboBox_SelectedIndexChanged.
                // After loading, that handler can clear the name and run its own check before the
                // CheckCodeFile call below.
                FileStructureComboBox.SelectedValue = Format;
            }
            else if (string.IsNullOrEmpty(FileNameTextBox.Text))
            {
                FileStructureComboBox.SelectedValue = DictionaryFileFormats.Text_Comma;
            }
            CheckCodeFile();
        }

        private void OkButton_Click(object s, EventArgs e)
        {
            //  Write entries in table also used
            if (NoCodeValidationRadioButton.Checked)
            {
                // Don't need to have a dictionary -- everything can be blank
                _dictionaryInformation.DictListType = string.Empty;
            }
            else if (UseCodesFromTheTableBelowRadioButton.Checked)
            {
                _dictionaryInformation.DictListType = "TABLE";
            }
            else if (UseCodesFromAFileRadioButton.Checked)
            {
                _dictionaryInformation.DictListType = "FILE";
                // The file format and delimiter are taken again from the combo box at the moment
                // of confirmation, using the same rules as the format-change handler.
                _dictionaryInformation.DictFileFormat = DatabaseHelper.NullSafeString(FileStructureComboBox.SelectedValue);
                string Format = _dictionaryInformation.DictFileFormat ?? "";
                if (Format == (DictionaryFileFormats.Text_Tab ?? ""))
                {
                    _dictionaryInformation.DictFieldDelimiter = "\t".First();
                }
                else if (Format == (DictionaryFileFormats.Text_Comma ?? ""))
                {
                    _dictionaryInformation.DictFieldDelimiter = ',';
                }
                else if (Format == (DictionaryFileFormats.DBASE ?? ""))
                {
                    _dictionaryInformation.DictFieldDelimiter = char.MinValue;
                }
                else if (Format == (DictionaryFileFormats.SQLite ?? ""))
                {
                    _dictionaryInformation.DictFieldDelimiter = char.MinValue;
                }
                // The same "<None>" at index 0 maps to an empty field name here, as in the
                // format-change handler.
                switch (FormMode)
                {
                    case FormModes.CodeList:
                        if (CodesFieldComboBox.SelectedIndex == 0)
                            _dictionaryInformation.DictFieldNameCalnevioCode = string.Empty;
                        else
                            _dictionaryInformation.DictFieldNameCalnevioCode = CodesFieldComboBox.Text;
                        if (DescriptionFieldComboBox.SelectedIndex == 0)
                            _dictionaryInformation.DictFieldNameDescription = string.Empty;
                        else
                            _dictionaryInformation.DictFieldNameDescription = DescriptionFieldComboBox.Text;
                        break;
                    case FormModes.CodeDictionary:
                        if (CodesFieldComboBox.SelectedIndex == 0)
                            _dictionaryInformation.DictFieldNameCalnevioCode = string.Empty;
                        else
                            _dictionaryInformation.DictFieldNameCalnevioCode = CodesFieldComboBox.Text;
                        if (DescriptionFieldComboBox.SelectedIndex == 0)
                            _dictionaryInformation.DictFieldNameDescription = string.Empty;
                        else
                            _dictionaryInformation.DictFieldNameDescription = DescriptionFieldComboBox.Text;
                        if (OriginalFieldComboBox.SelectedIndex == 0)
                            _dictionaryInformation.DictFieldNameLocalCode = string.Empty;
                        else
                            _dictionaryInformation.DictFieldNameLocalCode = OriginalFieldComboBox.Text;
                        break;
                }
            }

            // i counts the entries kept. UserCodes is one slot longer than the row count because
            // slot 0 stays unused.
            int i = 0;
            // Commits pending row states before the rows are read.
            _codesDataTable.AcceptChanges();
            DictionaryInfoEntry[] UserCodes = new DictionaryInfoEntry[_codesDataTable.Rows.Count + 1];
            foreach (DataRow Row in _codesDataTable.Rows)
            {
                string Description = DatabaseHelper.NullSafeString(Row[DescriptionColumnName]);
                string Code = string.Empty;
                string OldCode = string.Empty;
                switch (FormMode)
                {
                    case FormModes.CodeList:
                        Code = DatabaseHelper.NullSafeString(Row[CodeColumnName]);
                        break;
                    case FormModes.CodeDictionary:
                        Code = DatabaseHelper.NullSafeString(Row[NewCodeColumnName]);
                        OldCode = DatabaseHelper.NullSafeString(Row[OldCodeColumnName]);
                        break;
                }
                // A row is dropped only when both its description and its code are empty. In
                // dictionary mode a row holding only an original code is therefore dropped.
                if (!(string.IsNullOrEmpty(Description) && string.IsNullOrEmpty(Code)))
                {
                    i += 1;
                    UserCodes[i].DictCalnevioCode = Code;
                    UserCodes[i].DictLocalCode = OldCode;
                    UserCodes[i].DictFullText = Description;
                }
            }
            // Cuts off the unused tail. For example, 5 rows with 2 blank ones fill slots 1 to 3,
            // and the array is resized from 6 to 4.
            Array.Resize(ref UserCodes, i + 1);

            // The edited settings go back onto the export field before saving, so the save call
            // below gets the updated field array.
            switch (FormMode)
            {
                case FormModes.CodeList:
                    Globals.BacLinkFields[DataFieldNumber].ExportField.CodeList = _dictionaryInformation;
                    break;
                case FormModes.CodeDictionary:
                    Globals.BacLinkFields[DataFieldNumber].ExportField.CodeDictionary = _dictionaryInformation;
                    break;
            }

            // The grid codes are saved whatever option was chosen, tagged with the field's
            // database name.
            CodeFileLibrary.SaveUserCodesToTempFile(FormMode, Globals.BacLinkFields, Globals.BacLinkFields[DataFieldNumber].ExportField.dbName, _dictionaryInformation, UserCodes);

            // The form is closed directly. Cancel instead relies on Cancel_Button's DialogResult
            // and never stores the working copy.
            Close();
        }

        /// <summary>
        /// Works out the code file's location and reads its column names into the three field combo
        /// boxes. It enables their sub-panel and returns true only when usable names were found. A
        /// missing file counts as usable and gets default column names.
        /// </summary>
        private bool CheckCodeFile()
        {
            // Clearing the items also resets SelectedIndex to -1, which the fallback checks
            // further down rely on.
            CodesFieldComboBox.Items.Clear();
            DescriptionFieldComboBox.Items.Clear();
            OriginalFieldComboBox.Items.Clear();
            bool IsOk = false;

            string FilePath = null;
            string Name = null;
            if (string.IsNullOrWhiteSpace(FileNameTextBox.Text))
            {
                // An empty box gets the default location for this field, mode and format. That
                // name is then shown in the text box.
                MainModule.GetDefaultCodeFileName(ref Globals.BacLinkFields[DataFieldNumber].ExportField.dbName, FormMode,
                                           ref _dictionaryInformation.DictFileFormat, ref FilePath, ref Name);
                FileNameTextBox.Text = FilePath + Name;
            }
            else
            {
                string FName = FileNameTextBox.Text.Trim();
                FilePath = MainModule.FixPath(Path.GetDirectoryName(FName));
                Name = Path.GetFileName(FName);
            }
            _dictionaryInformation.DictFilePath = FilePath;
            _dictionaryInformation.DictFileName = Name;

            string[] Fields = new string[0];
            // Only an existing file is opened. A missing file is handled in the else branch as a
            // new file with default names.
            if (File.Exists(FilePath + Name))
            {
                string Format = _dictionaryInformation.DictFileFormat ?? "";
                if (Format == (DictionaryFileFormats.Text_Comma ?? "") || Format == (DictionaryFileFormats.Text_Tab ?? ""))
                {
                    string Delimiter;
                    if ((_dictionaryInformation.DictFileFormat ?? "") == (DictionaryFileFormats.Text_Tab ?? ""))
                    {
                        Delimiter = "\t";
                    }
                    else
                    {
                        Delimiter = ",";
                    }
                    using (StreamReader Sr = new StreamReader(_dictionaryInformation.DictFilePath + _dictionaryInformation.DictFileName))
                    {
                        // An empty text file has no header line, so it is rejected.
                        if (Sr.EndOfStream)
                        {
                            IsOk = false;
                        }
                        else
                        {
                            string Hdr = Sr.ReadLine();
                            int i = 0;
                            // Only the first line is parsed, and it is taken as the header of
                            // column names.
                            Misc.ParseDelimitedLine(Hdr, Delimiter, true, ref i, ref Fields, 0, true);
                            // More than two entries are needed. The combo boxes read names from
                            // index 1 on.
                            IsOk = Fields.Count() > 2;
                        }
                    }
                }
                else if (Format == (DictionaryFileFormats.DBASE ?? ""))
                {
                    DataField[] FieldsInfo = new DataField[0];
                    // The file must pass the dBASE check and report more than one entry. Names are
                    // then copied from index 1, and slot 0 of Fields stays null.
                    IsOk = dBASE_Library.IsValid_dBASE(_dictionaryInformation.DictFilePath + _dictionaryInformation.DictFileName, ref FieldsInfo, false) ==
                        dBASE_Library.dBASE_FileStatus.Valid && FieldsInfo.Count() > 1;
                    if (IsOk)
                    {
                        Fields = new string[FieldsInfo.Count()];
                        for (int i = 1; i <= FieldsInfo.Count() - 1; i++)
                        {
                            Fields[i] = FieldsInfo[i].dbName;
                        }
                    }
                    else
                    {
                        // This dBASE-specific message is followed by the general "not a valid code
                        // file" message shown further down.
                        MessageBox.Show(Resources.ThisIsNotaValidDbaseFile);
                    }
                }
                else if (Format == (DictionaryFileFormats.SQLite ?? ""))
                {
                    DataField[] FieldsInfo = new DataField[0];
                    try
                    {
                        // The table read is named after the export field's database name, so a
                        // SQLite code file holds one table per field.
                        string TableName = Globals.BacLinkFields[DataFieldNumber].ExportField.dbName;
                        using (SQLiteConnection Conn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(_dictionaryInformation.DictFilePath + _dictionaryInformation.DictFileName, false)))
                        {
                            Conn.Open();
                            FieldsInfo = SQLite_Database.GetTableSchema_DataField(Conn, TableName, false);
                        }
                        IsOk = FieldsInfo.Count() > 1;
                    }
                    catch
                    {
                        IsOk = false;
                        FieldsInfo = new DataField[0];
                    }
                    if (IsOk)
                    {
                        Fields = new string[FieldsInfo.Count()];
                        for (int i = 1; i <= FieldsInfo.Count() - 1; i++)
                        {
                            Fields[i] = FieldsInfo[i].dbName;
                        }
                    }
                    else
                    {
                        MessageBox.Show(Resources.ThisIsNotAValidCodeFile);
                    }
                }
            }
            else
            {
                // A file that does not exist yet will be created later, so default field names for
                // its format are stored and offered as its columns.
                SetupNewDictionaryInformation();
                // Default column names
                if (FormMode == FormModes.CodeList)
                {
                    if ((_dictionaryInformation.DictFileFormat ?? "") == (DictionaryFileFormats.DBASE ?? ""))
                    {
                        // These default columns line up with SetupNewDictionaryInformation: dBASE
                        // uses short upper-case names, while the other formats use readable names.
                        // Slot 0 is null to keep the one-based layout.
                        Fields = new string[] { null, "WHONETCODE", "DESCRPTION" };
                    }
                    else
                    {
                        Fields = new string[] { null, "CALNEVIO code", "Description" };
                    }
                }
                else if (FormMode == FormModes.CodeDictionary)
                {
                    if ((_dictionaryInformation.DictFileFormat ?? "") == (DictionaryFileFormats.DBASE ?? ""))
                    {
                        Fields = new string[] { null, "LOCALCODE", "WHONETCODE", "DESCRPTION" };
                    }
                    else
                    {
                        Fields = new string[] { null, "Local code", "CALNEVIO code", "Description" };
                    }
                }
                // In other modes Fields stays empty, so each combo box ends up with only "<None>".
                IsOk = true;
            }

            if (IsOk)
            {
                // "<None>" takes index 0, so Fields[i] lands at combo index i and the saved name's
                // position matches its index in Fields.
                CodesFieldComboBox.Items.Add("<" + Resources.None + ">");
                for (int i = 1; i <= Fields.Count() - 1; i++)
                {
                    CodesFieldComboBox.Items.Add(Fields[i]);
                    // The saved name is matched ignoring case. For example, a saved "description"
                    // selects "Description" at index 3 among { null, "Local code", "CALNEVIO
                    // code", "Description" }.
                    if (StringComparer.InvariantCultureIgnoreCase.Equals(_dictionaryInformation.DictFieldNameCalnevioCode, Fields[i]))
                    {
                        CodesFieldComboBox.SelectedIndex = i;
                    }
                }
                // When no saved name matched, the first real column is chosen, or "<None>" if
                // there are no columns.
                if (CodesFieldComboBox.SelectedIndex == -1)
                {
                    if (Fields.Count() > 1)
                        CodesFieldComboBox.SelectedIndex = 1;
                    else
                        CodesFieldComboBox.SelectedIndex = 0;
                }

                DescriptionFieldComboBox.Items.Add("<" + Resources.None + ">");
                for (int i = 1; i <= Fields.Count() - 1; i++)
                {
                    DescriptionFieldComboBox.Items.Add(Fields[i]);
                    if (StringComparer.InvariantCultureIgnoreCase.Equals(_dictionaryInformation.DictFieldNameDescription, Fields[i]))
                    {
                        DescriptionFieldComboBox.SelectedIndex = i;
                    }
                }
                if (DescriptionFieldComboBox.SelectedIndex == -1)
                {
                    if (Fields.Count() > 1)
                        DescriptionFieldComboBox.SelectedIndex = 1;
                    else
                        DescriptionFieldComboBox.SelectedIndex = 0;
                }

                OriginalFieldComboBox.Items.Add("<" + Resources.None + ">");
                for (int i = 1; i <= Fields.Count() - 1; i++)
                {
                    OriginalFieldComboBox.Items.Add(Fields[i]);
                    if (StringComparer.InvariantCultureIgnoreCase.Equals(_dictionaryInformation.DictFieldNameLocalCode, Fields[i]))
                    {
                        OriginalFieldComboBox.SelectedIndex = i;
                    }
                }
                if (OriginalFieldComboBox.SelectedIndex == -1)
                {
                    if (Fields.Count() > 1)
                        OriginalFieldComboBox.SelectedIndex = 1;
                    else
                        OriginalFieldComboBox.SelectedIndex = 0;
                }
            }
            else
            {
                // Names the rejected file and asks for another.
                MessageBox.Show(_dictionaryInformation.DictFileName + "\r\n" +
                                "\r\n" +
                                Resources.ThisIsNotAValidCodeFile +
                                "\r\n" +
                                Resources.PleaseReEnter);
            }
            // The field selectors can be used only after a successful check.
            FieldComboBoxSubPanel.Enabled = IsOk;
            return IsOk;
        }

        /// <summary>
        /// Resets the field's code settings to the default column names of the current format. Text
        /// and SQLite files use readable names and dBASE uses short upper-case ones. An unknown or
        /// empty format gives empty names. It also records the field's number and database name.
        /// </summary>
        private void SetupNewDictionaryInformation()
        {
            string CalnevioCode = string.Empty;
            string LocalCode = string.Empty;
            string Description = string.Empty;
            string Format = _dictionaryInformation.DictFileFormat ?? "";
            if (Format == (DictionaryFileFormats.Text_Tab ?? "") || Format == (DictionaryFileFormats.Text_Comma ?? "") || Format == (DictionaryFileFormats.SQLite ?? ""))
            {
                LocalCode = "Local code";
                CalnevioCode = "CALNEVIO code";
                Description = "Description";
            }
            else if (Format == (DictionaryFileFormats.DBASE ?? ""))
            {
                LocalCode = "LOCALCODE";
                CalnevioCode = "WHONETCODE";
                Description = "DESCRPTION";
            }
            _dictionaryInformation.DictFieldNumber = DataFieldNumber;
            // The settings take the export field's database name, which is also the SQLite table
            // name used in CheckCodeFile.
            _dictionaryInformation.DictFieldName = Globals.BacLinkFields[DataFieldNumber].ExportField.dbName;
            _dictionaryInformation.DictFieldNameLocalCode = LocalCode;
            _dictionaryInformation.DictFieldNameCalnevioCode = CalnevioCode;
            _dictionaryInformation.DictFieldNameDescription = Description;
        }
    }
}
