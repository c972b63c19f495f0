/*
 * Loads a delimited dictionary file into an editable grid and writes the grid back to the same
 * file. The constructor stores the caller's settings, picks the text encoding, reads the file into
 * m_Table through LoadFileToGrid and copies its rows into the grid. From then on the grid rows,
 * not m_Table, hold the user's edits. Cell edits and row deletions set m_Dirty, which
 * SaveFileFromGrid clears and which makes OnFormClosing offer to save. The file location comes
 * from the dictionary information, preferring its file-info name when one is set.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace TorroTec
{
    /// <summary>
    /// Editor of a code dictionary (a comma- or tab-delimited text file whose first line names the columns), opened from
    /// the code-list screens of CALNEVIO and BacLink. The callers pass the dictionary's field names (the header fields
    /// BacLink's ImportCodesFromFile reads, CALNEVIO's code and description fields): a dictionary file without a header
    /// line gets them as its columns. Save writes the grid back to the file.
    /// </summary>
    public class CodeDictionaryEditor : FormTemplate
    {
        private DictionaryInfo m_Dictionary;
        private readonly Encoding m_Encoding;
        private readonly string[] m_FieldNames;
        private readonly Dictionary<string, bool> m_TempFiles;
        private readonly string m_TempFolderPath;
        private readonly string m_ApplicationCodePath;
        private readonly Type_BacLinkConfiguration m_BacLinkConfig;
        private readonly Type_ImportExportFields[] m_BacLinkFields;
        private readonly DataTable m_AntibioticsTable;
        private readonly Type_StandardFields m_FieldNumber;
        private readonly Type_CalnevioOrganism[] m_CalnevioOrganisms;
        private readonly Specimen[] m_CalnevioSpecimens;
        private readonly Criteria[] m_Criteria;
        private readonly Type_ImportAntibioticFields[] m_ImportFileDrugs;

        /// <summary>
        /// LoadFileToGrid replaces this table with a new one, so a reference taken earlier through
        /// GridTable no longer matches after a reload.
        /// </summary>
        private DataTable m_Table = new DataTable();
        /// <summary>
        /// True once the grid may differ from the file as last read or written; only the
        /// constructor and a successful save reset it.
        /// </summary>
        private bool m_Dirty;

        /// <summary>Set after a successful save, so the calling form knows to read the dictionary again.</summary>
        public bool RecordsetChanged { get; set; } = false;

        public CodeDictionaryEditor(DictionaryInfo dictionaryInformation, Dictionary<string, bool> tempFiles, string tempFolderPath, string applicationCodePath,
            string[] fieldNames, Encoding fileEncoding, Type_BacLinkConfiguration bacLinkConfig = default, Type_ImportExportFields[] bacLinkFields = null,
            DataTable antibioticsTable = null, Type_StandardFields fieldNumber = default, Type_CalnevioOrganism[] calnevioOrganisms = null,
            Specimen[] calnevioSpecimens = null, Criteria[] criteria = null, Type_ImportAntibioticFields[] importFileDrugs = null)
        {
            InitializeComponent();
            m_Dictionary = dictionaryInformation;
            m_TempFiles = tempFiles;
            m_TempFolderPath = tempFolderPath;
            m_ApplicationCodePath = applicationCodePath;
            m_FieldNames = fieldNames ?? Array.Empty<string>();
            m_BacLinkConfig = bacLinkConfig;
            m_BacLinkFields = bacLinkFields;
            m_AntibioticsTable = antibioticsTable;
            m_FieldNumber = fieldNumber;
            m_CalnevioOrganisms = calnevioOrganisms;
            m_CalnevioSpecimens = calnevioSpecimens;
            m_Criteria = criteria;
            m_ImportFileDrugs = importFileDrugs;
            // the configuration's code page, where one is set, is the one the dictionary was written in
            m_Encoding = bacLinkConfig.DictionaryFileCodePage > 0 ? Encoding.GetEncoding(bacLinkConfig.DictionaryFileCodePage) : (fileEncoding ?? Encoding.Default);

            Text = Text + "      " + DictionaryFileName;
            LoadFileToGrid();
            // The grid holds the rows itself: under Mono a grid bound to a table throws when the user types in its new row
            DataGridView1.FillRows(m_Table);
            m_Dirty = false; // Mono tells the filled cells as changed
            // Delete starts disabled for an empty dictionary; the first cell edit enables it.
            cmdDeleteLine.Enabled = m_Table.Rows.Count > 0;
        }

        /// <summary>
        /// Path and name are joined by plain concatenation when reading and saving, so the path
        /// must already end with a directory separator. Path and name both come from DictFileInfo
        /// when its FileName is set, and otherwise both come from DictFilePath and DictFileName;
        /// they are never mixed.
        /// </summary>
        private string DictionaryFilePath => !string.IsNullOrEmpty(m_Dictionary.DictFileInfo.FileName) ? m_Dictionary.DictFileInfo.FilePath : m_Dictionary.DictFilePath;
        private string DictionaryFileName => !string.IsNullOrEmpty(m_Dictionary.DictFileInfo.FileName) ? m_Dictionary.DictFileInfo.FileName : m_Dictionary.DictFileName;

        /// <summary>
        /// Only the format "TEXT-TAB" gives a tab; every other format value, null included, gives a
        /// comma.
        /// </summary>
        private string Delimiter => m_Dictionary.DictFileFormat == "TEXT-TAB" ? "\t" : ",";

        /// <summary>The dictionary rows as read from the file (columns named by the file's header line).</summary>
        internal DataTable GridTable => m_Table;

        /// <summary>
        /// Reads the dictionary file into the grid table: the first non-blank line names the columns. A missing or empty
        /// file gives an empty table of the passed field names (Description/Code when none is passed).
        /// </summary>
        internal void LoadFileToGrid()
        {
            m_Table = new DataTable();
            string fullPath = (DictionaryFilePath ?? "") + (DictionaryFileName ?? "");
            // A missing name or file is not an error: the editor opens empty with the field
            // columns, and a later save writes the file at that path.
            if (string.IsNullOrEmpty(DictionaryFileName) || !File.Exists(fullPath))
            {
                AddFieldColumns();
                return;
            }

            bool header = true;
            foreach (string rawLine in File.ReadAllLines(fullPath, m_Encoding))
            {
                // Blank and whitespace-only lines are skipped everywhere, so the header is the
                // first line with visible text.
                string line = rawLine.Trim();
                if (line.Length == 0) continue;
                int numFields = 0;
                string[] fields = Array.Empty<string>();
                // Values are taken from fields index 1 upward, so value i goes to column i - 1;
                // fields[0] never becomes a column or cell.
                Misc.ParseDelimitedLine(line, Delimiter, true, ref numFields, ref fields);
                if (header)
                {
                    // Example: a header line parsed into an array of length 3 gives two columns,
                    // named from fields[1] and fields[2].
                    for (int i = 1; i < fields.Length; i++)
                        m_Table.Columns.Add(UniqueColumnName(fields[i], i));
                    header = false;
                }
                else if (fields.Length - 1 <= m_Table.Columns.Count)
                {
                    var row = m_Table.NewRow();
                    for (int i = 1; i < fields.Length; i++)
                        row[i - 1] = fields[i];
                    m_Table.Rows.Add(row);
                }
                else if (MessageBox.Show(line + "\r\r" + "There is an error in the dictionary.", Text, MessageBoxButtons.OKCancel) == DialogResult.Cancel)
                {
                    break;
                }
            }
            // A header still pending means every line was blank, so the table gets the field
            // columns as for a missing file.
            if (header) AddFieldColumns();
            // Marks every loaded row as unchanged.
            m_Table.AcceptChanges();
        }

        private void AddFieldColumns()
        {
            // The caller's names are used as given; Description and Code are used only when the
            // array is empty, which includes a null one.
            string[] names = m_FieldNames.Length > 0 ? m_FieldNames : new[] { "Description", "Code" };
            for (int i = 0; i < names.Length; i++)
                m_Table.Columns.Add(UniqueColumnName(names[i], i + 1));
        }

        /// <summary>
        /// Position is 1-based in both callers. A blank name at position 3 becomes "Field3", and a
        /// taken name gets underscores until it is free, so a second "Code" becomes "Code_" and a
        /// third "Code__".
        /// </summary>
        private string UniqueColumnName(string name, int position)
        {
            string columnName = string.IsNullOrWhiteSpace(name) ? "Field" + position : name;
            while (m_Table.Columns.Contains(columnName)) columnName += "_";
            return columnName;
        }

        /// <summary>Writes the header and every row of the grid back to the dictionary file.</summary>
        internal bool SaveFileFromGrid()
        {
            try
            {
                // Commits a cell still being edited, so its typed value is part of what is
                // written.
                DataGridView1.EndEdit();
                string delimiter = Delimiter;
                var text = new StringBuilder();
                for (int i = 0; i < m_Table.Columns.Count; i++)
                {
                    // the header always has commas
                    text.Append(m_Table.Columns[i].ColumnName.Quote(","));
                    if (i != m_Table.Columns.Count - 1) text.Append(delimiter);
                }
                text.AppendLine();
                // Rows are read from the grid because it holds the edits and deletions; m_Table
                // keeps only the rows as loaded.
                foreach (DataGridViewRow row in DataGridView1.Rows)
                {
                    if (row.IsNewRow) continue;
                    for (int i = 0; i < m_Table.Columns.Count; i++)
                    {
                        // Formatting through "{0}" turns a null cell value into an empty string.
                        // Cells are read by column index, so the grid's columns must be in
                        // m_Table's order.
                        text.Append(string.Format("{0}", row.Cells[i].Value).Quote(","));
                        if (i != m_Table.Columns.Count - 1) text.Append(delimiter);
                    }
                    text.AppendLine();
                }
                // Replaces the whole file in the encoding chosen in the constructor.
                File.WriteAllText(DictionaryFilePath + DictionaryFileName, text.ToString(), m_Encoding);
                m_Dirty = false;
                RecordsetChanged = true;
                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Text);
                return false;
            }
        }

        private void cmdSave_Click(object sender, EventArgs e)
        {
            SaveFileFromGrid();
        }

        private void cmdClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void cmdDeleteLine_Click(object sender, EventArgs e)
        {
            // CurrentRow is null when the grid has no current cell. The empty row for new entries
            // at the bottom is not a data row, so neither case can be deleted.
            if (DataGridView1.CurrentRow == null || DataGridView1.CurrentRow.IsNewRow)
            {
                MessageBox.Show("Please select the row you want to delete!");
                return;
            }
            if (MessageBox.Show("Do you want to delete this row?", "Delete row", MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                // Removes the row from the grid only; the file changes on the next save.
                DataGridView1.Rows.Remove(DataGridView1.CurrentRow);
                m_Dirty = true;
            }
        }

        private void DataGridView1_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            m_Dirty = true;
            cmdDeleteLine.Enabled = true;
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            if (m_Dirty)
            {
                // Yes saves and closes unless the save fails; No closes without saving; Cancel
                // keeps the form open.
                switch (MessageBox.Show("Do you want to save the changes?", Text, MessageBoxButtons.YesNoCancel))
                {
                    case DialogResult.Yes:
                        if (!SaveFileFromGrid()) e.Cancel = true;
                        break;
                    case DialogResult.Cancel:
                        e.Cancel = true;
                        break;
                }
            }
            // Called after e.Cancel is decided, so the base class and FormClosing handlers see the
            // outcome.
            base.OnFormClosing(e);
        }

        #region Designer

        private DataGridView DataGridView1;
        private Button cmdSave;
        private Button cmdClose;
        private Button cmdDeleteLine;

        /// <summary>
        /// Grid deletion by key is off, so rows leave only through the Delete button and its
        /// confirmation. Adding rows is on, which shows the empty new row that deletion and saving
        /// pass over.
        /// </summary>
        private void InitializeComponent()
        {
            DataGridView1 = new DataGridView();
            cmdSave = new Button();
            cmdClose = new Button();
            cmdDeleteLine = new Button();
            ((System.ComponentModel.ISupportInitialize)DataGridView1).BeginInit();
            SuspendLayout();
            //
            // DataGridView1
            //
            DataGridView1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            DataGridView1.Location = new Point(10, 10);
            DataGridView1.Name = "DataGridView1";
            DataGridView1.Size = new Size(760, 380);
            DataGridView1.AllowUserToAddRows = true;
            DataGridView1.AllowUserToDeleteRows = false;
            DataGridView1.CellValueChanged += DataGridView1_CellValueChanged;
            //
            // cmdDeleteLine
            //
            cmdDeleteLine.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            cmdDeleteLine.Location = new Point(10, 400);
            cmdDeleteLine.Name = "cmdDeleteLine";
            cmdDeleteLine.Size = new Size(110, 25);
            cmdDeleteLine.Text = "&Delete line";
            cmdDeleteLine.Click += cmdDeleteLine_Click;
            //
            // cmdSave
            //
            cmdSave.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            cmdSave.Location = new Point(580, 400);
            cmdSave.Name = "cmdSave";
            cmdSave.Size = new Size(90, 25);
            cmdSave.Text = "&Save";
            cmdSave.Click += cmdSave_Click;
            //
            // cmdClose
            //
            cmdClose.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            cmdClose.Location = new Point(680, 400);
            cmdClose.Name = "cmdClose";
            cmdClose.Size = new Size(90, 25);
            cmdClose.Text = "&Close";
            cmdClose.Click += cmdClose_Click;
            //
            // CodeDictionaryEditor
            //
            ClientSize = new Size(780, 435);
            Controls.Add(DataGridView1);
            Controls.Add(cmdDeleteLine);
            Controls.Add(cmdSave);
            Controls.Add(cmdClose);
            Name = "frmEditDictionary";
            Text = "Dictionary";
            ((System.ComponentModel.ISupportInitialize)DataGridView1).EndInit();
            ResumeLayout(false);
        }

        #endregion
    }
}
