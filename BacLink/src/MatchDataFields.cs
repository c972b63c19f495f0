/*
 * Lets the user map each configured output field and each antibiotic slot to a column, a
 * fixed-width column range or a fixed value taken from a sample import file. LoadSampleFile opens
 * the file in the way its configured format needs. It builds ConfigSampleFileFields (1-based, slot
 * 0 unused), buffers up to MaxRows records for database and spreadsheet sources in FirstFewRows,
 * and opens a TextFieldParser for text sources. lstLocalFields mirrors ConfigSampleFileFields
 * entry for entry, while lvCalnevioFields lists the displayed normal fields first and the
 * antibiotic rows after them. MatchFields writes the chosen pairing into Globals.BacLinkFields or
 * Globals.ImportFileDrugs and rewrites the row text, and AddAntibiotic, InsertAntibiotic and
 * DeleteAntibiotic keep the drug array and the list rows in step. All antibiotic row arithmetic
 * depends on m_FirstAntibioticField, which CountDisplayFields sets.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Diagnostics;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources.Resources;
using Workbook = Microsoft.Office.Interop.Excel.Workbook;
using Worksheet = Microsoft.Office.Interop.Excel.Worksheet;
namespace BacLink
{
    [DesignerGenerated()]
    internal partial class MatchDataFields : TorroTec.FormTemplate
    {

        #region Constants
        /// <summary>
        /// Passed as the module identifier to MainModule.SystemErrorHandler when MatchFields fails.
        /// It matches the form's designer Name rather than the class name.
        /// </summary>
        private const string MODULE_NAME = "frmConfigFields";
        #endregion

        #region Variables 
        /// <summary>
        /// Number of BacLinkFields entries flagged IncludeInDisplay. List positions 1 through this
        /// value, 1-based, are normal field rows, and every later row is an antibiotic row.
        /// </summary>
        private int m_NumNormalCalnevioFieldsDisplay;
        /// <summary>
        /// BacLinkFields index of the selected normal row, read from the row's Tag. It is reset to
        /// 0 on every selection change and stays 0 when an antibiotic row or nothing is selected.
        /// </summary>
        private int m_BacLinkFieldNumber;
        /// <summary>
        /// Antibiotic number, 1-based, of the selected antibiotic row as computed by
        /// GetAntibioticNumber. It is 0 when a normal row or nothing is selected, and
        /// AdjustAntibioticButtons treats 0 as "no antibiotic".
        /// </summary>
        private int m_AntibioticNumber;
        /// <summary>
        /// 1-based list position of the first antibiotic row, always one past the displayed normal
        /// fields. Every index formula in the antibiotic add, insert, delete and match code is
        /// built on it.
        /// </summary>
        private int m_FirstAntibioticField;
        /// <summary>
        /// The sample line that picParseFixedLine_MouseDown parses again after each boundary
        /// toggle, so the field list shows the values the new column ranges cut out.
        /// </summary>
        private string m_ParseFixedLine;
        /// <summary>
        /// Fields found in the sample file. Slot 0 is never used, so slot i pairs with
        /// lstLocalFields entry i, and entry 0 is the "none" choice.
        /// </summary>
        private Type_ImportNormalFields[] ConfigSampleFileFields;
        /// <summary>
        /// Boundary marks for fixed-width files, indexed by character position. A true entry at
        /// index n ends a field after column n, and GetFixedFieldsFromPositions turns the marks
        /// into column ranges.
        /// </summary>
        private bool[] FixedPositionTaken;
        /// <summary>
        /// Parser opened by LoadSampleFile for text-based formats only. Dispose and CloseSampleFile
        /// release it, and the Next button state is read from its EndOfData.
        /// </summary>
        private Microsoft.VisualBasic.FileIO.TextFieldParser SampleTextFileReader;
        #endregion

        #region Controls
        /// <summary>
        /// Designer container that owns components such as ToolTip1. Dispose releases it together
        /// with them.
        /// </summary>
        private System.ComponentModel.IContainer components;
        public ToolTip ToolTip1;
        /// <summary>
        /// Each AccessedThroughProperty attribute names the property that wraps the backing field
        /// below it. Those properties hook and unhook the control's events whenever the field is
        /// assigned.
        /// </summary>
        [AccessedThroughProperty("_Label1_2")]
        private Label __Label1_2;
        [AccessedThroughProperty("_Label1_3")]
        private Label __Label1_3;
        [AccessedThroughProperty("_Label1_0")]
        private Label __Label1_0;
        [AccessedThroughProperty("cmdMatchFields")]
        private Button _cmdMatchFields;
        [AccessedThroughProperty("cmbDateFormats")]
        private ComboBox _cmbDateFormats;
        [AccessedThroughProperty("txtFixedValue")]
        private TextBox _txtFixedValue;
        [AccessedThroughProperty("_cmdSampleFile_0")]
        private Button __cmdSampleFile_0;
        [AccessedThroughProperty("hscParseFixedLine")]
        private HScrollBar _hscParseFixedLine;
        [AccessedThroughProperty("picParseFixedLine")]
        private PictureBox _picParseFixedLine;
        [AccessedThroughProperty("picParseFixedLineContainer")]
        private Panel _picParseFixedLineContainer;
        [AccessedThroughProperty("lstLocalFields")]
        private ListBox _lstLocalFields;
        [AccessedThroughProperty("_cmdSampleFile_1")]
        private Button __cmdSampleFile_1;
        [AccessedThroughProperty("_cmdSampleFile_2")]
        private Button __cmdSampleFile_2;
        [AccessedThroughProperty("lblDateFormat")]
        private Label _lblDateFormat;
        [AccessedThroughProperty("lblFixedValue")]
        private Label _lblFixedValue;
        [AccessedThroughProperty("fraLocalFields")]
        private GroupBox _fraLocalFields;
        [AccessedThroughProperty("_cmdModifyAntibioticList_3")]
        private Button __cmdModifyAntibioticList_3;
        [AccessedThroughProperty("_cmdModifyAntibioticList_1")]
        private Button __cmdModifyAntibioticList_1;
        [AccessedThroughProperty("DefineFieldButton")]
        private Button _DefineFieldButton;
        [AccessedThroughProperty("_cmdModifyAntibioticList_0")]
        private Button __cmdModifyAntibioticList_0;
        [AccessedThroughProperty("_Label2_1")]
        private Label __Label2_1;
        [AccessedThroughProperty("fraCalnevioFields")]
        private GroupBox _fraCalnevioFields;
        [AccessedThroughProperty("OkButton")]
        private Button _OkButton;
        [AccessedThroughProperty("lvCalnevioFields")]
        private ListView _lvCalnevioFields;
        [AccessedThroughProperty("ColumnHeader1")]
        private ColumnHeader _ColumnHeader1;
        [AccessedThroughProperty("InstructionsSplitContainer")]
        private SplitContainer _InstructionsSplitContainer;
        [AccessedThroughProperty("ModifyTheListOfDataFieldsButton")]
        private Button _ModifyTheListOfDataFieldsButton;
        #endregion


        #region Fields & Properties                  
        /// <summary>
        /// Cap on the records buffered for preview from dBASE, Access and spreadsheet sources. The
        /// Access query uses it in TOP, and the spreadsheet readers use it to bound the rows and
        /// the range they read.
        /// </summary>
        private const int MaxRows = 10;

        #region Properties

        /// <summary>
        /// Preview cursor into the loaded records. LoadSampleFile and the constructor both set it
        /// to -1 before any record has been shown.
        /// </summary>
        private int _CurrentRowIndex;
        #endregion

        /// <summary>
        /// Wraps _CurrentRowIndex so that every read and write goes through one non-inlined
        /// accessor, the same pattern the control properties use.
        /// </summary>
        private int CurrentRowIndex
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _CurrentRowIndex;

            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set => _CurrentRowIndex = value;
        }

        /// <summary>
        /// Buffered preview rows. Each dictionary maps a source field name to the value read for
        /// it, with dates already converted to text where a date mapping exists.
        /// </summary>
        private List<Dictionary<string, object>> _FirstFewRows;
        /// <summary>
        /// Getter-only, so the list instance created in the constructor is kept for the form's
        /// lifetime and is emptied with Clear, never replaced.
        /// </summary>
        private List<Dictionary<string, object>> FirstFewRows
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _FirstFewRows;
        }
        #endregion

        /// <summary>
        /// The Load handler is attached and the preview state initialised before
        /// InitializeComponent, so the buffer and the cursor exist before any control event can
        /// fire.
        /// </summary>
        [DebuggerNonUserCode()]
        public MatchDataFields() : base()
        {
            Load += frmConfigFields_Load;
            // -1 means no record of the sample has been shown yet.
            CurrentRowIndex = -1;
            _FirstFewRows = new List<Dictionary<string, object>>();

            // This call is required by the designer.
            InitializeComponent();
        }

        /// <summary>
        /// Disposes the designer components and any open sample reader along with the form.
        /// </summary>
        [DebuggerNonUserCode()]
        protected override void Dispose(bool Disposing)
        {
            if (Disposing)
            {
                if (components != null)
                    components.Dispose();
                // The reader is only created for text formats, so it can still be null here when a
                // dBASE, Access or spreadsheet file was the only one loaded.
                if (SampleTextFileReader is object)
                    SampleTextFileReader.Dispose();
            }

            // The base form is disposed last, after the form's own resources, whatever the value
            // of Disposing.
            base.Dispose(Disposing);
        }

        #region Methods
        // translate static strings
        protected override void ApplyTranslations()
        {
            // Each static caption is replaced with its translated resource, so the designer texts
            // below only show until this runs.
            _Label1_2.Text = TorroTec_Resources.ClickOnAWHONETDataFieldAndOnTheCorrespondingFieldFromYourDataFile;
            _Label1_3.Text = TorroTec_Resources.ClickEqualToMatchTwoFields;
            _Label1_0.Text = TorroTec_Resources.SelectASampleDataFile;
            (fraLocalFields).Text = TorroTec_Resources.DataFieldsInTheoriginalFile1;
            // The select-file button reuses the same resource text as the instruction label above
            // it.
            _cmdSampleFile_0.Text = TorroTec_Resources.SelectASampleDataFile;
            _cmdSampleFile_1.Text = TorroTec_Resources.Next1;
            _cmdSampleFile_2.Text = TorroTec_Resources.Close1;
            (lblDateFormat).Text = TorroTec_Resources.DateFormat;
            (lblFixedValue).Text = TorroTec_Resources.FixedValue;
            (fraCalnevioFields).Text = TorroTec_Resources.DataFieldsNewFile1;
            // Insert, Delete, Define and Add share the antibiotic group, and
            // AdjustAntibioticButtons enables them for the selected row.
            _cmdModifyAntibioticList_3.Text = TorroTec_Resources.Insert1;
            _cmdModifyAntibioticList_1.Text = TorroTec_Resources.Delete1;
            // DefineFieldButton is the control whose Click goes to
            // _cmdModifyAntibioticList_2_Click, the wiring set in its property.
            DefineFieldButton.Text = TorroTec_Resources.Define1;
            _cmdModifyAntibioticList_0.Text = TorroTec_Resources.Add1;
            _Label2_1.Text = TorroTec_Resources.Antibiotics;
            OkButton.Text = TorroTec_Resources.OK1;
            ModifyTheListOfDataFieldsButton.Text = TorroTec_Resources.ModifyTheListOfDataFields;
            // The form caption is also replaced, overriding the designer text "DataFields".
            Text = TorroTec_Resources.DataFields;
        }


        // add an antibiotic at the end of the list
        private void AddAntibiotic()
        {
            // Grows the drug array by one slot. Index 0 is never used, so the new antibiotic's
            // number equals the new upper bound.
            Globals.ImportFileDrugs = (Type_ImportAntibioticFields[])Microsoft.VisualBasic.CompilerServices.Utils.CopyArray(Globals.ImportFileDrugs, new Type_ImportAntibioticFields[Globals.ImportFileDrugs.Length + 1]);
            // -1 marks a new antibiotic with no test method chosen yet; InsertAntibiotic uses the
            // same value when it blanks a slot.
            Globals.ImportFileDrugs[Globals.ImportFileDrugs.Length - 1].DrugTestMethod = -1;
            // Both locals exist because MakeAntibioticDisplayName takes its arguments by ref, so
            // literals and expressions cannot be passed directly.
            int antibioticIndex;
            string fieldType;
            {
                // All list rows for the new antibiotic are appended at the bottom, because
                // antibiotic rows always follow the normal field rows.
                var withBlock = lvCalnevioFields;
                // In variable-sequence files each antibiotic takes two list rows, a name row
                // followed by a result row. Otherwise it takes one result row. The index
                // arithmetic in GetAntibioticNumber, DeleteAntibiotic and InsertAntibiotic all
                // depends on this layout.
                if (Globals.BaclinkConfig.ImportFile.VariableSequence)
                {
                    var withBlock1 = new ListViewItem();
                    antibioticIndex = Globals.ImportFileDrugs.Length - 1;
                    // The name row is added first and the result row second, so in the antibiotic
                    // ordinals the odd one is the name and the even one is the result.
                    fieldType = "ABXNAME";
                    withBlock1.Text = MakeAntibioticDisplayName(ref antibioticIndex, ref fieldType) + " = <" + TorroTec_Resources.None + ">";
                    // An empty Tag marks an antibiotic row. Only rows in the normal-field block
                    // carry a field number in their Tag.
                    withBlock1.Tag = string.Empty;
                    // A new row shows "<None>" for its mapping until MatchFields assigns a column.
                    withBlock.Items.Add((ListViewItem)withBlock1);
                    withBlock1 = new ListViewItem();
                    // The index is set again before each call because the ref parameter lets
                    // MakeAntibioticDisplayName change it.
                    antibioticIndex = Globals.ImportFileDrugs.Length - 1;
                    fieldType = "ABXRESULT";
                    withBlock1.Text = MakeAntibioticDisplayName(ref antibioticIndex, ref fieldType) + " = <" + TorroTec_Resources.None + ">";
                    withBlock1.Tag = string.Empty;
                    withBlock.Items.Add((ListViewItem)withBlock1);
                }
                else
                {
                    {
                        var withBlock2 = new ListViewItem();
                        // The single-row layout uses only the result display name, since drug
                        // names are not read in this mode.
                        withBlock2.Tag = string.Empty;
                        antibioticIndex = Globals.ImportFileDrugs.Length - 1;
                        fieldType = "ABXRESULT";
                        withBlock2.Text = MakeAntibioticDisplayName(ref antibioticIndex, ref fieldType) + " = <" + TorroTec_Resources.None + ">";
                        withBlock.Items.Add((ListViewItem)withBlock2);
                    }
                }
                // Selecting the new last row raises SelectedIndexChanged, which updates the
                // antibiotic buttons for it.
                withBlock.Items[withBlock.Items.Count - 1].Selected = true;
                // Scrolls the list so the new row is on screen, which matters once the drug list
                // runs past the visible area.
                withBlock.EnsureVisible(lvCalnevioFields.SelectedItems[0].Index);
            }
            // The Add button is disabled once the array reaches 105 slots, index 0 included.
            // DeleteAntibiotic enables it again.
            if (Globals.ImportFileDrugs.Length >= 105)
                _cmdModifyAntibioticList_0.Enabled = false;
        }

        // change buttons relevant to the antibiotic fields
        private void AdjustAntibioticButtons(ref int TheAntibioticNumber, ref bool TheAntibioticResultField)
        {
            // Zero means no antibiotic is selected, either because nothing is selected or because
            // the row is a normal field. Only then can a fixed value be typed.
            if (TheAntibioticNumber == 0)
            {
                // With no antibiotic selected, Delete, Define and Insert are all switched off
                // because each needs a drug row to act on.
                _cmdModifyAntibioticList_1.Enabled = false;
                DefineFieldButton.Enabled = false;
                _cmdModifyAntibioticList_3.Enabled = false;
                // Add is disabled only when the import file carries no antibiotic results.
                // Otherwise its current state is kept, including the disabled state AddAntibiotic
                // sets at the size limit.
                if (!Globals.BaclinkConfig.ImportFile.HasAntibioticResults)
                    _cmdModifyAntibioticList_0.Enabled = false;
                {
                    // The fixed value box is re-enabled with a normal window background, since
                    // normal fields accept a typed constant.
                    var withBlock = txtFixedValue;
                    withBlock.BackColor = System.Drawing.SystemColors.Window;
                    withBlock.Enabled = true;
                }
            }
            else
            {
                // Selecting any antibiotic row enables Add and Delete. AddAntibiotic may disable
                // Add again once the drug array is full.
                _cmdModifyAntibioticList_0.Enabled = true;
                _cmdModifyAntibioticList_1.Enabled = true;
                // Define is offered only on a result row, and only when the layout is not a
                // variable sequence or allows several methods per line.
                if (!Globals.BaclinkConfig.ImportFile.VariableSequence || Globals.BaclinkConfig.ImportFile.MultipleMethodsPerLine)
                {
                    // TheAntibioticResultField is always true outside variable sequence, so there
                    // Define is offered on every antibiotic row. In variable sequence it is
                    // offered only on the even, result rows.
                    DefineFieldButton.Enabled = TheAntibioticResultField;
                    _cmdModifyAntibioticList_3.Enabled = true;
                }
                else
                {
                    // fixed configurations.  The field definitions are already specified
                    DefineFieldButton.Enabled = false;
                    _cmdModifyAntibioticList_3.Enabled = false;
                }
                {
                    var withBlock1 = txtFixedValue;
                    // Antibiotics cannot take a fixed value, so any typed text is cleared so that
                    // MatchFields maps a column instead.
                    withBlock1.Text = string.Empty;
                    // Disabling the box stops further typing, so the Enter key path in
                    // txtFixedValue_KeyPress cannot carry a constant to an antibiotic.
                    withBlock1.Enabled = false;
                }
            }
        }

        // make local frame visible
        private void AdjustLocalFrame(bool FileLoaded)
        {
            // The select-file button and the sample controls swap visibility, so exactly one of
            // the two states shows. Next and Close appear only while a file is loaded.
            _cmdSampleFile_0.Visible = !FileLoaded;
            _cmdSampleFile_1.Visible = FileLoaded;
            _cmdSampleFile_2.Visible = FileLoaded;
            // This assignment is overridden by the last line of the method, which shows the ruler
            // only for fixed-column files.
            picParseFixedLineContainer.Visible = FileLoaded;
            // The field list, the fixed value box and the date format combo are hidden together
            // while no file is loaded.
            lstLocalFields.Visible = FileLoaded;
            txtFixedValue.Visible = FileLoaded;
            cmbDateFormats.Visible = FileLoaded;
            lblDateFormat.Visible = FileLoaded;
            lblFixedValue.Visible = FileLoaded;
            (picParseFixedLineContainer).Visible = Operators.CompareString(Globals.BaclinkConfig.ImportFile.FileFormat, BacLinkInputFileFormats.TextFixedColumns, false) == 0 && FileLoaded;
        }

        // close the sample file
        private void CloseSampleFile()
        {
            // The reader is disposed but the field keeps its reference. Callers that test it for
            // null still see an object after closing.
            if (SampleTextFileReader is object)
                SampleTextFileReader.Dispose();
            // Returns the frame to its "select a file" state. The caller restores the instruction
            // panels separately.
            AdjustLocalFrame(false);
        }

        // count display fields
        private void CountDisplayFields()
        {
            // Reset before counting, so calling this again after the field list changes gives a
            // fresh total instead of adding to the old one.
            m_NumNormalCalnevioFieldsDisplay = 0;
            // The loop starts at 1 because index 0 of the field array is not used.
            int lastField = Information.UBound(Globals.BacLinkFields, 1);
            for (int i = 1; i <= lastField; i++)
            {
                if (Globals.BacLinkFields[i].ImportField.IncludeInDisplay)
                    m_NumNormalCalnevioFieldsDisplay += 1;
            }

            // Antibiotic rows start right after the displayed normal fields. Example: 20 displayed
            // fields put the first antibiotic at list position 21, which is 1-based.
            m_FirstAntibioticField = m_NumNormalCalnevioFieldsDisplay + 1;
        }

        // delete the antibiotic
        private void DeleteAntibiotic()
        {
            // relinquish the last antibiotic.  There has to be one
            // first shift the rest of the array and the display
            int j = lvCalnevioFields.Items.IndexOf(lvCalnevioFields.SelectedItems[0]) + 1;
            // Receives the name-or-result flag from GetAntibioticNumber. Deletion removes the
            // whole antibiotic whichever of its rows was selected.
            bool ResultField = default;
            // i is the 1-based number of the antibiotic to remove, worked out from the 1-based
            // list position j.
            int i = GetAntibioticNumber(ref j, ref ResultField);
            // Every drug after the deleted one moves down by one. The last slot then holds a
            // duplicate that the resize below drops.
            int lastShifted = Information.UBound(Globals.ImportFileDrugs, 1) - 1;
            string fieldType;
            for (int k = i; k <= lastShifted; k++)
            {
                Globals.ImportFileDrugs[k] = Globals.ImportFileDrugs[k + 1];
                // Names are read after the copy, so each row shows the antibiotic that has just
                // moved into its slot.
                string name = Globals.ImportFileDrugs[k].DrugNameField;
                string result = Globals.ImportFileDrugs[k].DrugResultField;
                // Empty mappings are shown as "<None>".
                if ((name ?? "") == (string.Empty ?? ""))
                    name = "<" + TorroTec_Resources.None + ">";
                if ((result ?? "") == (string.Empty ?? ""))
                    result = "<" + TorroTec_Resources.None + ">";
                if (Globals.BaclinkConfig.ImportFile.VariableSequence)
                {
                    // Position of antibiotic k's name row, 1-based. Example: first antibiotic
                    // field 21, k = 3 gives 25 (name); the result row is at 26. Items[] is
                    // 0-based, hence the -1.
                    int writeString = m_FirstAntibioticField + (k - 1) * 2;
                    fieldType = "ABXNAME";
                    // Rewriting rows in place keeps every list row at its position. Only the
                    // trailing rows are removed afterwards.
                    lvCalnevioFields.Items[writeString - 1].Text = MakeAntibioticDisplayName(ref k, ref fieldType) + " = " + name;
                    fieldType = "ABXRESULT";
                    lvCalnevioFields.Items[writeString].Text = MakeAntibioticDisplayName(ref k, ref fieldType) + " = " + result;
                }
                else
                {
                    // One row per antibiotic. Example: first field 21 and k = 3 give position 23,
                    // which is item 22.
                    int writeString = m_FirstAntibioticField + k - 1;
                    fieldType = "ABXRESULT";
                    // This layout has no name row, so only the result mapping is written back to
                    // the list.
                    lvCalnevioFields.Items[writeString - 1].Text = MakeAntibioticDisplayName(ref k, ref fieldType) + " = " + result;
                }
            }

            // adjust the size of the array
            if (Information.UBound(Globals.ImportFileDrugs, 1) > 1)
                Globals.ImportFileDrugs = (Type_ImportAntibioticFields[])Microsoft.VisualBasic.CompilerServices.Utils.CopyArray(Globals.ImportFileDrugs, new Type_ImportAntibioticFields[Information.UBound(Globals.ImportFileDrugs, 1) - 1 + 1]);
            // this will delete the last one
            else
            {
                // With only one antibiotic left, the array shrinks to a single unused slot 0,
                // which leaves no antibiotics.
                Globals.ImportFileDrugs = (Type_ImportAntibioticFields[])Microsoft.VisualBasic.CompilerServices.Utils.CopyArray(Globals.ImportFileDrugs, new Type_ImportAntibioticFields[1]);
            }

            // adjust display
            lvCalnevioFields.Items.RemoveAt(lvCalnevioFields.Items.Count - 1);
            // The last row is removed rather than the selected one, because the loop above has
            // already moved every later antibiotic's text up. Variable sequence drops a second
            // row, since each antibiotic has two.
            if (Globals.BaclinkConfig.ImportFile.VariableSequence)
                lvCalnevioFields.Items.RemoveAt(lvCalnevioFields.Items.Count - 1);
            // When the last row was deleted, the selection falls back to the new last row.
            if (j > lvCalnevioFields.Items.Count)
                j = lvCalnevioFields.Items.Count;
            // j is 1-based, hence the -1. Selecting the row raises SelectedIndexChanged, which
            // resets the buttons for whatever now sits there.
            lvCalnevioFields.Items[j - 1].Selected = true;
            // Deleting frees capacity, so Add is enabled again below the 105 limit.
            if (Information.UBound(Globals.ImportFileDrugs, 1) < 105)
                _cmdModifyAntibioticList_0.Enabled = true;
        }

        // establish the character positions that are taken and available so far as this is a fixed format
        private void DetermineFixedPositions()
        {
            // Starts with a single slot and grows as FixPosition needs. Each true entry marks a
            // character index where a field boundary lies.
            FixedPositionTaken = new bool[1];
            // Normal fields are marked first and antibiotics after them. The order does not change
            // the result, since marks are only ever set to true here.
            int lastField = Information.UBound(Globals.BacLinkFields, 1);
            for (int i = 1; i <= lastField; i++)
            {
                {
                    var withBlock = Globals.BacLinkFields[i].ImportField;
                    // Copies of struct members are passed by ref, so any change FixPosition made
                    // to them would not reach BacLinkFields. It only reads them.
                    FixPosition(ref withBlock.LocalStartPosition, ref withBlock.LocalFieldLength);
                }
            }

            // Antibiotic slots start at 1 as well, because slot 0 of the drug array is never used.
            int lastDrug = Information.UBound(Globals.ImportFileDrugs, 1);
            for (int i = 1; i <= lastDrug; i++)
            {
                {
                    var withBlock1 = Globals.ImportFileDrugs[i];
                    // Name columns count only in variable sequence, where each antibiotic line
                    // carries its own drug name.
                    if (Globals.BaclinkConfig.ImportFile.VariableSequence)
                        FixPosition(ref withBlock1.DrugNameStartPosition, ref withBlock1.DrugNameLength);
                    // The result column is marked for every antibiotic whatever the layout.
                    FixPosition(ref withBlock1.DrugResultStartPosition, ref withBlock1.DrugResultLength);
                }
            }
        }

        // mark the fied as taken
        private void FixPosition(ref int locStartPosition, ref int locLength)
        {
            // A start position of 0 means the field has no fixed-column position and adds no
            // boundary.
            if (locStartPosition == 0)
                return;
            // The array is grown so that index start+length is valid. Example: start 5 and length
            // 3 need 9 slots.
            if (Information.UBound(FixedPositionTaken, 1) < locStartPosition + locLength)
            {
                // CopyArray keeps the marks already set, so growing the array never loses earlier
                // boundaries.
                var oldFixedPositionTaken = FixedPositionTaken;
                ref var tempref_FixedPositionTaken = ref oldFixedPositionTaken;
                // The new length is start+length+1, so the highest index, start+length, is valid.
                // Example: start 5 and length 3 give length 9, indexes 0 to 8.
                FixedPositionTaken = (bool[])Microsoft.VisualBasic.CompilerServices.Utils.CopyArray(tempref_FixedPositionTaken, new bool[locStartPosition + locLength + 1]);
            }

            // Marks the character before the field (index start-1) and its last character (index
            // start+length-1). Example: start 5 and length 3 mark 4 and 7, which split the line
            // into 1-4, 5-7 and 8 onward.
            FixedPositionTaken[locStartPosition - 1] = true;
            // A field of length 0 marks start-1 twice, which still gives one boundary.
            FixedPositionTaken[locStartPosition + locLength - 1] = true;
        }

        // returns the number as in the list of antibiotics, calculated from the list box
        private int GetAntibioticNumber(ref int TheListPosition, ref bool TheResultField)
        {
            // Gives the 1-based ordinal among the antibiotic rows. Example: with the first
            // antibiotic field at 21, position 24 gives 4.
            int IsNThAntibioticField = TheListPosition - m_FirstAntibioticField + 1;
            // In single-row layout every antibiotic row is a result row, so the ordinal is the
            // antibiotic number itself.
            if (!Globals.BaclinkConfig.ImportFile.VariableSequence)
            {
                TheResultField = true;
                return IsNThAntibioticField;
            }
            else
            {
                // In variable sequence, odd ordinals are name rows and even ordinals are result
                // rows. Ordinal 4 is a result row of antibiotic (4-1)/2+1 = 2.
                TheResultField = IsNThAntibioticField % 2 == 0;
                // Integer division pairs the rows. Ordinal 3 gives (3-1)/2+1 = 2, the name row of
                // antibiotic 2, and ordinal 4 gives the result row of the same antibiotic.
                return (IsNThAntibioticField - 1) / 2 + 1;
            }
        }

        // change the existing import array from field positions to descriptio
        private void GetFixedFieldsFromPositions()
        {
            // Slot 0 is not used. The first field always starts at column 1.
            ConfigSampleFileFields = new Type_ImportNormalFields[2];
            // k counts the fields built so far. A new field starts after each boundary found.
            int k = 1;
            ConfigSampleFileFields[1].LocalStartPosition = 1;
            // The scan starts at index 1, so a mark at index 0, left by a field starting in column
            // 1, adds no extra field; field 1 already starts there.
            int lastPosition = Information.UBound(FixedPositionTaken, 1);
            for (int i = 1; i <= lastPosition; i++)
            {
                // A boundary at index i ends a field, so the next field starts at column i+1.
                // Example: boundaries at 4 and 7 give starts 1, 5 and 8.
                if (FixedPositionTaken[i])
                {
                    k++;
                    // The array grows one slot per boundary, keeping slot 0 unused and the last
                    // slot at index k.
                    ConfigSampleFileFields = (Type_ImportNormalFields[])Microsoft.VisualBasic.CompilerServices.Utils.CopyArray(ConfigSampleFileFields, new Type_ImportNormalFields[k + 1]);
                    ConfigSampleFileFields[k].LocalStartPosition = i + 1;
                }
            }

            // Lengths can only be computed once all starts are known, hence this second pass.
            int lastField = Information.UBound(ConfigSampleFileFields, 1);
            for (int i = 1; i <= lastField; i++)
            {
                // Each field except the last runs up to one column before the next field's start.
                // Example: starts 5 and 8 give "COLUMNS 5 - 7" with length 3.
                if (i != Information.UBound(ConfigSampleFileFields, 1))
                {
                    {
                        ref var withBlock = ref ConfigSampleFileFields[i];
                        // MatchFields later passes this "COLUMNS a - b" name to
                        // ImportRoutines.GetFixedColumnStartAndLength to recover the start and
                        // length.
                        withBlock.LocalFieldName = "COLUMNS " + Conversions.ToString(withBlock.LocalStartPosition) + TorroTec.TextConstants.HyphenSpacer + Conversions.ToString(ConfigSampleFileFields[i + 1].LocalStartPosition - 1);
                        withBlock.LocalFieldLength = ConfigSampleFileFields[i + 1].LocalStartPosition - withBlock.LocalStartPosition;
                    }
                }
                else
                {
                    {
                        ref var withBlock1 = ref ConfigSampleFileFields[i];
                        // The last field has no following start, so it is named open-ended and
                        // given a length larger than the line is expected to be.
                        withBlock1.LocalFieldName = "COLUMNS " + Conversions.ToString(withBlock1.LocalStartPosition) + " - END";
                        // needs to be a large number to retrieve the whole rest of the line
                        withBlock1.LocalFieldLength = 100;
                    }
                }
            }
        }

        // insert an antibiotic at the selected position
        private void InsertAntibiotic()
        {
            // add a space in the antibiotic list
            Globals.ImportFileDrugs = (Type_ImportAntibioticFields[])Microsoft.VisualBasic.CompilerServices.Utils.CopyArray(Globals.ImportFileDrugs, new Type_ImportAntibioticFields[Information.UBound(Globals.ImportFileDrugs, 1) + 1 + 1]);
            // CalnevioDrugResultField receives the number of the selected antibiotic, which
            // becomes the slot of the new blank entry.
            int CalnevioDrugResultField, j;
            string result, name, fieldType;
            // Set by GetAntibioticNumber: true when the selected row is a result row.
            bool drugResultFieldSelected = false; // Initial selection can be overriden.
            {
                var withBlock = lvCalnevioFields;
                // insert a space in the display
                j = withBlock.Items.IndexOf(withBlock.SelectedItems[0]) + 1;
                // Selecting either the name or the result row gives the same antibiotic number,
                // and the flag tells the code below which row of the pair was clicked.
                CalnevioDrugResultField = GetAntibioticNumber(ref j, ref drugResultFieldSelected);
                if (Globals.BaclinkConfig.ImportFile.VariableSequence)
                {
                    // Rows are appended at the end, and the loop below rewrites every shifted
                    // row's text so that the extra rows end up at the bottom.
                    withBlock.Items.Add(string.Empty);
                    // One new row per list row of an antibiotic: two for a name and result pair.
                    withBlock.Items.Add(string.Empty);
                }
                else
                {
                    // Single-row layout needs only one extra row for the new antibiotic.
                    withBlock.Items.Add(string.Empty);
                }

                // place antibiotic info in the space above
                int lastDrug = Information.UBound(Globals.ImportFileDrugs, 1);
                // Walks downward so that each slot is copied before it is overwritten.
                for (int k = lastDrug; k >= CalnevioDrugResultField + 1; k--)
                {
                    // Example: after growing, the upper bound is 6; inserting at 3 copies 5 to 6,
                    // 4 to 5 and 3 to 4, leaving slot 3 free for the blank entry.
                    Globals.ImportFileDrugs[k] = Globals.ImportFileDrugs[k - 1];
                    result = Globals.ImportFileDrugs[k].DrugResultField;
                    name = Globals.ImportFileDrugs[k].DrugNameField;
                    // Null and empty mappings both show as "<None>".
                    if ((result ?? "") == (string.Empty ?? ""))
                        result = "<" + TorroTec_Resources.None + ">";
                    if ((name ?? "") == (string.Empty ?? ""))
                        name = "<" + TorroTec_Resources.None + ">";
                    if (Globals.BaclinkConfig.ImportFile.VariableSequence)
                    {
                        fieldType = "ABXNAME";
                        // 0-based item indexes of antibiotic k's rows: name at first+2k-3, result
                        // at first+2k-2. Example: first 21 and k = 2 give items 22 and 23.
                        withBlock.Items[m_FirstAntibioticField + 2 * k - 3].Text = MakeAntibioticDisplayName(ref k, ref fieldType) + " = " + name;
                        fieldType = "ABXRESULT";
                        withBlock.Items[m_FirstAntibioticField + 2 * k - 2].Text = MakeAntibioticDisplayName(ref k, ref fieldType) + " = " + result;
                    }
                    else
                    {
                        fieldType = "ABXRESULT";
                        // 0-based item of antibiotic k's single row. Example: first 21 and k = 2
                        // give item 21.
                        withBlock.Items[m_FirstAntibioticField + k - 2].Text = MakeAntibioticDisplayName(ref k, ref fieldType) + " = " + result;
                    }
                }

                // blank out the new one
                {
                    // The slot still holds a copy of the antibiotic that moved down, so every
                    // mapped value is cleared explicitly.
                    ref var withBlock1 = ref Globals.ImportFileDrugs[CalnevioDrugResultField];
                    withBlock1.DrugNameField = string.Empty;
                    withBlock1.DrugResultField = string.Empty;
                    // -1 is the "no test method" marker that AddAntibiotic also sets.
                    withBlock1.DrugTestMethod = -1;
                    withBlock1.DrugCalnevioCode = string.Empty;
                    withBlock1.DrugCalnevioPotency = string.Empty;
                }
                // Only the rows of the new antibiotic need fresh text here; the loop above has
                // rewritten all rows below them.
                if (Globals.BaclinkConfig.ImportFile.VariableSequence)
                {
                    // When a result row was selected, j-1 is that result row and its name row sits
                    // just above it. Otherwise j-1 is the name row.
                    if (drugResultFieldSelected)
                    {
                        fieldType = "ABXNAME";
                        // Example: result row at position 24 is selected, so j = 24; items 22 and
                        // 23 hold the new pair's name and result rows.
                        withBlock.Items[j - 2].Text = MakeAntibioticDisplayName(ref CalnevioDrugResultField, ref fieldType) + " = <" + TorroTec_Resources.None + ">";
                        fieldType = "ABXRESULT";
                        withBlock.Items[j - 1].Text = MakeAntibioticDisplayName(ref CalnevioDrugResultField, ref fieldType) + " = <" + TorroTec_Resources.None + ">";
                    }
                    else
                    {
                        fieldType = "ABXNAME";
                        // A name row was selected, so that row and the one below it take the new
                        // pair.
                        withBlock.Items[j - 1].Text = MakeAntibioticDisplayName(ref CalnevioDrugResultField, ref fieldType) + " = <" + TorroTec_Resources.None + ">";
                        fieldType = "ABXRESULT";
                        withBlock.Items[j].Text = MakeAntibioticDisplayName(ref CalnevioDrugResultField, ref fieldType) + " = <" + TorroTec_Resources.None + ">";
                    }
                }
                else
                {
                    fieldType = "ABXRESULT";
                    // Single-row layout rewrites only the selected row, which now belongs to the
                    // new antibiotic.
                    withBlock.Items[j - 1].Text = MakeAntibioticDisplayName(ref CalnevioDrugResultField, ref fieldType) + " = <" + TorroTec_Resources.None + ">";
                }

                // select the new name drug field
                withBlock.Items[j - 1].Selected = true;
            }
        }

        // display the local list
        private void DisplayLocalFieldList(ref string[] locSampleValues)
        {
            {
                // Called after each record read and after each boundary change, so the list always
                // pairs field names with the current sample values.
                var withBlock = lstLocalFields;
                // The list is rebuilt completely, which drops the previous selection.
                withBlock.Items.Clear();
                // List entry 0 is "none", so list index i lines up with ConfigSampleFileFields[i].
                // MatchFields relies on this.
                withBlock.Items.Add("<" + TorroTec_Resources.NoneOfTheBelow + ">");
                // Example: three fields and sample values reaching index 2 give entries "A = x",
                // "B = y" and "C = ".
                int lastField = Information.UBound(ConfigSampleFileFields, 1);
                for (int i = 1; i <= lastField; i++)
                {
                    // Lines with fewer values than fields still list every field, with an empty
                    // sample value.
                    if (i <= Information.UBound(locSampleValues, 1))
                        withBlock.Items.Add(ConfigSampleFileFields[i].LocalFieldName + " = " + locSampleValues[i]);
                    else
                    {
                        withBlock.Items.Add(ConfigSampleFileFields[i].LocalFieldName + " = ");
                    }
                }
            }
        }

        // load the sample file
        private bool LoadSampleFile(ref string locSampleFilePath, ref string locSampleFileName, ref string locSampleTableName)
        {
            // Holds the folder part only; FileExists receives the folder and the file name
            // separately.
            string FullPath;
            // Resets the preview cursor so that the first record is shown again for the new file.
            CurrentRowIndex = -1;
            // The previous file's buffered rows are dropped before anything else, so a failed load
            // leaves no stale preview behind.
            FirstFewRows.Clear();
            // The dialog starts in the last configured data location.
            locSampleFilePath = Globals.BaclinkConfig.ImportFile.DataFileLocation;
            // With no saved data location, the dialog opens in the application data folder.
            if ((locSampleFilePath ?? "") == (string.Empty ?? ""))
            {
                string dataPath = Globals.ApplicationDataPath;
                // MainModule.UsePath takes the path by ref, hence the local copy of the
                // application data path.
                locSampleFilePath = MainModule.UsePath(ref dataPath);
            }
            // The filter is built as description|pattern pairs, the format the open dialog
            // expects.
            string filter = string.Empty;
            // A wildcard in the configured name is used as the filter pattern as it stands.
            // Example: "LAB*.TXT" gives "Data files (LAB*.TXT)|LAB*.TXT|". Otherwise only the
            // extension is used. "All files" is always appended last.
            if (Globals.BaclinkConfig.ImportFile.DataFileName.Contains("*"))
            {
                // {1} appears twice, once in the visible description and once as the pattern
                // itself.
                filter = string.Format("{0} ({1})|{1}|", TorroTec_Resources.DataFiles, Globals.BaclinkConfig.ImportFile.DataFileName.Trim());
            }
            else
            {
                string ext = System.IO.Path.GetExtension(Globals.BaclinkConfig.ImportFile.DataFileName);
                if (!string.IsNullOrEmpty(ext))
                {
                    // Example: a configured name "RESULTS.csv" gives "Data files (*.csv)|*.csv|".
                    filter = string.Format("{0} (*{1})|*{1}|", TorroTec_Resources.DataFiles, ext);
                }
            }
            // Always appended last, so the user can pick a file whose name does not fit the
            // configured pattern.
            filter += string.Format("{0} (*.*)|*.*", TorroTec_Resources.AllFiles);

            // Set by FileOpenDialog when the user cancels; the load then stops with false.
            bool FileCancel = default;
            try
            {
                Cursor = Cursors.WaitCursor;
                // DataFileLocation is passed by ref, so the call can store the chosen folder back
                // into the configuration.
                MainModule.FileOpenDialog(ref locSampleFilePath, ref locSampleFileName, ref Globals.BaclinkConfig.ImportFile.DataFileLocation, filter, ref FileCancel);
                if (FileCancel)
                    return false;
            }
            finally
            {
                // The arrow cursor is restored even when the load returns early on cancel.
                Cursor = Cursors.Arrow;
            }

            // set the file path variables
            FullPath = locSampleFilePath;
            string sampleFileName = locSampleFileName;
            // Both flags go to FileExists by ref and are not read again here.
            bool noCreate = false;
            bool asciiOnly = true;
            if (!modDatabaseRoutines.FileExists(FullPath, sampleFileName, ref noCreate, ref asciiOnly))
            {
                // In batch mode no message box is shown, so an unattended run is not blocked; the
                // load still fails.
                if (!Globals.BatchMode)
                    MessageBox.Show(locSampleFileName + Environment.NewLine + Environment.NewLine + TorroTec_Resources.TheFileWasNotFound);
                return false;
            }

            // Cleared before any conversion step, so a cancel left over from an earlier run cannot
            // stop this load.
            Globals.SystemCancelConversion = false;
            string textConversionPath = string.Empty;
            // The format decides both the preparation step here and the field reading further
            // down.
            var fileCategory = Globals.BaclinkConfig.ImportFile.FileFormat;
            // dBASE and Access files are read directly further down, so nothing is prepared here.
            if (fileCategory == BacLinkInputFileFormats.dBASE || fileCategory == BacLinkInputFileFormats.Access || fileCategory == BacLinkInputFileFormats.NARMS)
            {
            }
            else if (fileCategory == BacLinkInputFileFormats.Excel || fileCategory == BacLinkInputFileFormats.QUARIVAN_Excel || fileCategory == BacLinkInputFileFormats.ALIS || fileCategory == BacLinkInputFileFormats.PrilaLia_Excel || fileCategory == BacLinkInputFileFormats.SILAB_Excel)
            {
                // Lists the workbook's sheets so the sheet to sample can be chosen before any data
                // is read.
                var sheetNames = TorroTec.ExcelLibrary.GetTableNames(locSampleFilePath, locSampleFileName);
                // A workbook with one sheet uses that sheet without asking. Several sheets open a
                // picker, and cancelling it cancels the whole load.
                if (sheetNames.Count > 0)
                {
                    // With exactly one sheet its name is stored without asking; NullSafeString
                    // turns a null name into text.
                    if (sheetNames.Count == 1)
                        Globals.BaclinkConfig.ImportFile.DataTableName = TorroTec.DatabaseHelper.NullSafeString(sheetNames.FirstOrDefault());
                    else
                    {
                        // The dialog opens with the currently configured sheet name as its
                        // starting choice.
                        using (var dlg = new ExcelSheetSelection(sheetNames, Globals.BaclinkConfig.ImportFile.DataTableName))
                        {
                            if (FormHelper.ShowModalChild(this, dlg, false, FormStartPosition.CenterParent) == DialogResult.OK)
                                Globals.BaclinkConfig.ImportFile.DataTableName = dlg.RetrieveFormOptions();
                            else
                            {
                                // The using block still disposes the dialog on this early return.
                                return false;
                            }
                        }
                    }
                }
            }
            else if (fileCategory == BacLinkInputFileFormats.Vitek_Observa)
            {
                // The Observa file is first rewritten with its carriage returns converted into a
                // "CR_" copy in the application folder, and that copy is what gets parsed.
                textConversionPath = "CR_" + locSampleFileName;
                // The conversion may change the application path through its ref parameter, so the
                // value is copied back to Globals.
                string applicationPath = Globals.ApplicationPath;
                modDatabaseRoutinesADO.ConvertFile_CarriageReturns(ref locSampleFilePath, ref locSampleFileName, ref applicationPath, ref textConversionPath);
                Globals.ApplicationPath = applicationPath;
                // Prefixing the application path turns the "CR_" name into the full path of the
                // converted copy.
                textConversionPath = Globals.ApplicationPath + textConversionPath;
            }
            // remove the CR and then treat as IF
            else
                textConversionPath = locSampleFilePath + locSampleFileName;

            // no header info as of yet; first define channels
            ConfigSampleFileFields = new Type_ImportNormalFields[1];
            // Set by the conversion step when the user or an error stops it.
            if (Globals.SystemCancelConversion)
                return false;

            // For dBASE, Access and Excel the path is empty and no text reader is opened.
            if (!string.IsNullOrEmpty(textConversionPath))
            {
                // The configured code page decides how bytes are decoded, so non-ASCII headers and
                // values come out correctly.
                SampleTextFileReader = new Microsoft.VisualBasic.FileIO.TextFieldParser(textConversionPath, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.ImportFile.CodePage)) { HasFieldsEnclosedInQuotes = true };
                // Fixed-width records are split by column position, all other text formats by the
                // configured delimiter.
                if (Operators.CompareString(Globals.BaclinkConfig.ImportFile.FileFormat, BacLinkInputFileFormats.TextFixedColumns, false) == 0)
                    SampleTextFileReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.FixedWidth;
                else
                {
                    SampleTextFileReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited;
                    // HasFieldsEnclosedInQuotes, set above, lets a quoted value contain the
                    // delimiter.
                    SampleTextFileReader.SetDelimiters(new[] { Globals.BaclinkConfig.ImportFile.FieldDelimiter });
                }
            }

            // Delimited formats take their field names from a header row when the configuration
            // says one exists.
            if (BacLinkInputFileFormats.DelimitedFormats.Contains(Globals.BaclinkConfig.ImportFile.FileFormat))
            {
                // Without a header row the field list stays empty here. The preview then fills it
                // from the parsed records.
                if (Globals.BaclinkConfig.ImportFile.Header)
                {
                    // Stays empty if the file holds only blank lines, and the parser then receives
                    // an empty header.
                    string InputText = string.Empty;
                    if ((Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.Vitek_REAL ?? ""))
                    {
                        long dummy = 0;
                        // This delimited format has its own header reader; the position it returns
                        // by ref is not used here.
                        InputText = ImportRoutines.GetVitekREAL_Header(SampleTextFileReader, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.ImportFile.CodePage), ref dummy);
                    }
                    else
                    {
                        // Blank leading lines are skipped, and the first non-blank line is taken
                        // as the header.
                        while (!SampleTextFileReader.EndOfData)
                        {
                            // ReadLine takes the raw line rather than parsed fields, because
                            // ParseDelimitedLine splits it below.
                            InputText = SampleTextFileReader.ReadLine();
                            if (!string.IsNullOrWhiteSpace(InputText))
                                break;
                        }
                    }

                    var headers = new string[1];
                    // Parse position starting at the beginning of the header line.
                    int locPosition = 0;
                    // Fills headers by ref, so the array is resized to match the number of header
                    // fields.
                    TorroTec.Misc.ParseDelimitedLine(InputText, Globals.BaclinkConfig.ImportFile.FieldDelimiter, true, ref locPosition, ref headers, 0, true);
                    // The header array from the parser is sized so that index 0 is unused,
                    // matching ConfigSampleFileFields.
                    ConfigSampleFileFields = new Type_ImportNormalFields[Information.UBound(headers, 1) + 1];

                    // Example: headers "ID", "" and "DATE" give fields "ID", "FIELD 2" and "DATE".
                    int lastField = Information.UBound(ConfigSampleFileFields, 1);
                    for (int i = 1; i <= lastField; i++)
                    {
                        // Columns with an empty header get a synthetic "FIELD n" name so they can
                        // still be matched.
                        if ((headers[i] ?? "") == (string.Empty ?? ""))
                            headers[i] = "FIELD " + Conversions.ToString(i);
                        // Each name becomes the matching key that MatchFields stores in
                        // LocalFieldName.
                        ConfigSampleFileFields[i].LocalFieldName = headers[i];
                    }
                }
            }
            // else take header information from the fields themselves
            else if (Operators.CompareString(Globals.BaclinkConfig.ImportFile.FileFormat, BacLinkInputFileFormats.TextFixedColumns, false) == 0)
            {
                // Fixed-width files have no header. Fields are built from the boundaries of the
                // current mappings, and the user refines them on the ruler.
                FixedPositionTaken = new bool[1];
                // Both arrays are reset before DetermineFixedPositions, so the boundaries come
                // only from the current mappings.
                ConfigSampleFileFields = new Type_ImportNormalFields[1];
                // Positions must be determined before GetFixedFieldsFromPositions, which reads
                // FixedPositionTaken.
                DetermineFixedPositions();
                GetFixedFieldsFromPositions();
            }
            else if (Operators.CompareString(Globals.BaclinkConfig.ImportFile.FileFormat, BacLinkInputFileFormats.Vitek_Observa, false) == 0)
            {
                string dummy = string.Empty;
                long ParseFilePosition = 0L;
                // This format's heading is read by a dedicated routine, and the rest of the branch
                // matches the delimited header handling above.
                string InputText = ImportRoutines.GetVitekObservaHeading(SampleTextFileReader, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.ImportFile.CodePage), ref dummy, ref ParseFilePosition);
                var headers = new string[1];
                int locPosition = 0;
                TorroTec.Misc.ParseDelimitedLine(InputText, Globals.BaclinkConfig.ImportFile.FieldDelimiter, true, ref locPosition, ref headers, 0, true);
                ConfigSampleFileFields = new Type_ImportNormalFields[Information.UBound(headers, 1) + 1];

                int lastField = Information.UBound(ConfigSampleFileFields, 1);
                for (int i = 1; i <= lastField; i++)
                {
                    // Empty heading cells get the same "FIELD n" names as in delimited files.
                    if ((headers[i] ?? "") == (string.Empty ?? ""))
                        headers[i] = "FIELD " + Conversions.ToString(i);
                    ConfigSampleFileFields[i].LocalFieldName = headers[i];
                }
            }
            else if (Operators.CompareString(Globals.BaclinkConfig.ImportFile.FileFormat, BacLinkInputFileFormats.dBASE, false) == 0)
            {
                // dBASE text is decoded with the OEM code page for the configured country.
                using (var reader = new TorroTec.dBASE_Library.Reader(locSampleFilePath + locSampleFileName, MainModule.WindowsSystemDefaultOemEncoding(Globals.BaclinkConfig.CountryCode)))
                {
                    // Counts the buffered records so the loop stops at MaxRows even when the file
                    // is longer.
                    int readCounter = 0;
                    // Only the first MaxRows records are buffered for preview.
                    while (readCounter < MaxRows)
                    {
                        // A null record marks the end of the file, which ends buffering early.
                        var keyValues = reader.GetNextRecord();
                        if (keyValues is null)
                            break;
                        FirstFewRows.Add(keyValues);
                        readCounter += 1;
                    }

                    // Array size equals the reader's field count, and the loop starts at 1. The
                    // reader's field 0 is left out.
                    ConfigSampleFileFields = new Type_ImportNormalFields[reader.Fields.Count() - 1 + 1];
                    int lastField = reader.Fields.Count() - 1;
                    for (int i = 1; i <= lastField; i++)
                        ConfigSampleFileFields[i].LocalFieldName = reader.Fields[i].dbName;
                }
            }
            else if (Operators.CompareString(Globals.BaclinkConfig.ImportFile.FileFormat, BacLinkInputFileFormats.Access, false) == 0 || Operators.CompareString(Globals.BaclinkConfig.ImportFile.FileFormat, BacLinkInputFileFormats.NARMS, false) == 0)
            {
                // OLE DB schema restrictions are catalog, schema, table and column, so this limits
                // the column list to the chosen table.
                var restrictions = new string[] { default, default, Globals.BaclinkConfig.ImportFile.DataTableName, default };
                // DatabaseHelper.GetConnectionString builds the provider string from the full file
                // path.
                using (var oleDbConn = new OleDbConnection(DatabaseHelper.GetConnectionString(locSampleFilePath + locSampleFileName, false)))
                {
                    oleDbConn.Open();
                    // The Columns schema collection returns one row per column of the chosen
                    // table.
                    using (var columnSchemaTable = oleDbConn.GetSchema(OleDbMetaDataCollectionNames.Columns, restrictions))
                    {
                        // Sized to row count + 1 so that ordinal positions, which start at 1 in
                        // OLE DB, index the array directly.
                        ConfigSampleFileFields = new Type_ImportNormalFields[columnSchemaTable.Rows.Count + 1];
                        // In the OLE DB Columns rowset, item 3 is COLUMN_NAME and item 6 is
                        // ORDINAL_POSITION, so each name lands at its column's place whatever
                        // order the schema rows come in. A null ordinal becomes 0 through
                        // NullSafeLong's default.
                        for (int i = 0, loopTo = columnSchemaTable.Rows.Count - 1; i <= loopTo; i++)
                            ConfigSampleFileFields[Conversions.ToInteger(DatabaseHelper.NullSafeLong(RuntimeHelpers.GetObjectValue(columnSchemaTable.Rows[i].ItemArray[6]), 0L))].LocalFieldName = DatabaseHelper.NullSafeString(RuntimeHelpers.GetObjectValue(columnSchemaTable.Rows[i].ItemArray[3]));

                        // Closing brackets in the table name are doubled so that it stays a single
                        // bracketed identifier.
                        using (var command = new OleDbCommand($"SELECT TOP {MaxRows.ToInvariant()} * FROM [{(Globals.BaclinkConfig.ImportFile.DataTableName ?? string.Empty).Replace("]", "]]")}]", oleDbConn))
                        {
                            // TOP limits the query to MaxRows records, so no count check is needed
                            // in the loop.
                            using (var dataReader = command.ExecuteReader())
                            {
                                while (dataReader.Read())
                                {
                                    // One dictionary per record, keyed by the schema's column
                                    // names.
                                    var keyValues = new Dictionary<string, object>();
                                    foreach (DataRow cRow in columnSchemaTable.Rows)
                                    {
                                        var fieldName = DatabaseHelper.NullSafeString(cRow.ItemArray[3]);
                                        // Values are read by column name, so the schema row order
                                        // does not matter.
                                        keyValues[fieldName] = RuntimeHelpers.GetObjectValue(dataReader[fieldName]);
                                    }

                                    FirstFewRows.Add(keyValues);
                                }
                            }
                        }
                    }
                }
            }
            else if (Operators.CompareString(Globals.BaclinkConfig.ImportFile.FileFormat, BacLinkInputFileFormats.Excel, false) == 0 || Operators.CompareString(Globals.BaclinkConfig.ImportFile.FileFormat, BacLinkInputFileFormats.QUARIVAN_Excel, false) == 0 || Operators.CompareString(Globals.BaclinkConfig.ImportFile.FileFormat, BacLinkInputFileFormats.ALIS, false) == 0 || Operators.CompareString(Globals.BaclinkConfig.ImportFile.FileFormat, BacLinkInputFileFormats.PrilaLia_Excel, false) == 0 || Operators.CompareString(Globals.BaclinkConfig.ImportFile.FileFormat, BacLinkInputFileFormats.SILAB_Excel, false) == 0)
            {
                // The form is disabled while Excel is read, which can be slow, so that no clicks
                // arrive midway. The finally block re-enables it.
                Enabled = false;
                // Enabled and the cursor are restored in the finally block even when the sheet
                // check returns false.
                Cursor = Cursors.WaitCursor;
                try
                {
                    var sheetNames = TorroTec.ExcelLibrary.GetTableNames(locSampleFilePath, locSampleFileName);
                    // Maps a source column name to its expanded date formats. Only columns mapped
                    // to a DATE output field are added.
                    var specialFormattingFields = new Dictionary<string, string[]>();
                    // The sheet name stored in the configuration may come from an earlier file and
                    // must exist in this one.
                    if (!sheetNames.Contains(Globals.BaclinkConfig.ImportFile.DataTableName))
                    {
                        // Batch mode suppresses the message; the load fails either way.
                        if (!Globals.BatchMode)
                            MessageBox.Show(TorroTec_Resources.WeCannotFindTheRequestedSheetNameInTheMicrosoftExcelFile);
                        return false;
                    }

                    if (Globals.BaclinkConfig.ImportFile.Header)
                    {
                        // Header names are read from the configured start column and row.
                        List<string> fieldNames = TorroTec.ExcelLibrary.GetFieldNames(locSampleFilePath, locSampleFileName, Globals.BaclinkConfig.ImportFile.DataTableName, Globals.BaclinkConfig.ImportFile.ExcelStartColumn, Globals.BaclinkConfig.ImportFile.ExcelStartRow);

                        // First build the list of fields
                        ConfigSampleFileFields = new Type_ImportNormalFields[fieldNames.Count + 1];
                        // Names are trimmed and stored from slot 1, keeping slot 0 unused.
                        for (int i = 0, loopTo = fieldNames.Count - 1; i <= loopTo; i++)
                            ConfigSampleFileFields[i + 1].LocalFieldName = fieldNames[i].Trim();

                        // Determine mapped columns needing data formatting.
                        for (int j = 0, loopTo1 = fieldNames.Count - 1; j <= loopTo1; j++)
                        {
                            // Each column is checked against every configured field until one with
                            // the same name, ignoring case, is found.
                            var field = fieldNames[j].Trim();
                            // Count()-1 is the array's upper bound; slot 0 is skipped by starting
                            // at 1.
                            int lastBacLinkField = Globals.BacLinkFields.Count() - 1;
                            for (int fieldIndex = 1; fieldIndex <= lastBacLinkField; fieldIndex++)
                            {
                                // Only a match that is also a DATE output field qualifies; other
                                // matches keep the search going.
                                if (StringComparer.InvariantCultureIgnoreCase.Equals(Globals.BacLinkFields[fieldIndex].ImportField.LocalFieldName, field) && Operators.CompareString(Globals.BacLinkFields[fieldIndex].ExportField.dbType, "DATE", false) == 0)
                                {
                                    // ExpandDateFormat yields the format list for the configured
                                    // date format, and the conversions below use its last entry.
                                    specialFormattingFields.Add(key: field, value: Globals.BacLinkFields[fieldIndex].ImportField.DateField.DateFormat.ExpandDateFormat());
                                    break;
                                }
                            }
                        }

                        // Ranges OLE DB cannot address, depending on start column and row, are
                        // read through Excel automation instead.
                        if (TorroTec.ExcelLibrary.IsOleDbCompatible(Globals.BaclinkConfig.ImportFile.ExcelStartColumn, Globals.BaclinkConfig.ImportFile.ExcelStartRow))
                        {
                            // The OLE DB path is used only when the start column and row allow it.
                            using (var oleDbConn = new OleDbConnection(TorroTec.ExcelLibrary.GetConnectionString(locSampleFilePath + locSampleFileName)))
                            {
                                // The connection is opened explicitly before the command runs.
                                oleDbConn.Open();
                                // OLE DB addresses a worksheet as its name followed by '$'.
                                using (var command = new OleDbCommand($"SELECT * FROM [{(Globals.BaclinkConfig.ImportFile.DataTableName + "$").Replace("]", "]]")}]", oleDbConn))
                                {
                                    using (var dataReader = command.ExecuteReader())
                                    {
                                        // The row limit is checked after Read, so one row past
                                        // MaxRows may be fetched but is never stored.
                                        while (dataReader.Read() && FirstFewRows.Count < MaxRows)
                                        {
                                            // One dictionary per sheet row, filled in the header
                                            // order.
                                            var keyValues = new Dictionary<string, object>();
                                            for (int k = 0, loopTo2 = fieldNames.Count - 1; k <= loopTo2; k++)
                                            {
                                                // The untrimmed header name is the key, both for the
                                                // reader column and for the dictionary.
                                                string fieldName = fieldNames[k];
                                                var value = RuntimeHelpers.GetObjectValue(dataReader[fieldName]);
                                                if (specialFormattingFields.ContainsKey(fieldName))
                                                    value = modDatabaseRoutines.ConvertDateToString(RuntimeHelpers.GetObjectValue(value), specialFormattingFields[fieldName].Last());
                                                keyValues.Add(fieldName, RuntimeHelpers.GetObjectValue(value));
                                            }

                                            FirstFewRows.Add(keyValues);
                                        }
                                    }
                                }
                            }
                        }
                        else
                        {
                            // Both start as null so the finally block can release them even if
                            // opening the workbook fails.
                            Workbook book = null;
                            Worksheet sheet = null;
                            try
                            {
                                // Opened read-only, so sampling never changes the source workbook.
                                book = TorroTec.ExcelLibrary.ExcelApplicationInstance.Workbooks.Open(locSampleFilePath + locSampleFileName, Missing.Value, ReadOnly: true, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value);
                                int targetWorksheetIndex = 0;
                                // Excel sheet collections are 1-based, hence the loop from 1 to
                                // Count.
                                int sheetCount = book.Sheets.Count;
                                for (int sheetIndex = 1; sheetIndex <= sheetCount; sheetIndex++)
                                {
                                    var bookSheet = (Worksheet)book.Sheets[sheetIndex];

                                    // Check against worksheet name ignoring the trailing '$'.
                                    string bookSheetName = bookSheet.Name;
                                    // Each sheet's COM reference is released right after its name
                                    // is read, so Excel can close once cleanup runs.
                                    TorroTec.COM_Library.ReleaseComObject(bookSheet);
                                    // A case-sensitive compare; a sheet whose name differs only in
                                    // case is not found and nothing is read.
                                    if (Operators.CompareString(bookSheetName, Globals.BaclinkConfig.ImportFile.DataTableName, false) == 0)
                                    {
                                        targetWorksheetIndex = sheetIndex;
                                        break;
                                    }
                                }

                                // targetWorksheetIndex stays 0 when no sheet matches, and then no
                                // rows are buffered.
                                if (targetWorksheetIndex != 0)
                                {
                                    sheet = (Worksheet)book.Worksheets[targetWorksheetIndex];

                                    // Now read data from the specified worksheet
                                    string cStart = Globals.BaclinkConfig.ImportFile.ExcelStartColumn + Globals.BaclinkConfig.ImportFile.ExcelStartRow.ToInvariant();
                                    // The range ends at the last used column and, at most, MaxRows
                                    // rows below the start row. Example: start row 1 and 500 used
                                    // rows end at row 11.
                                    string cEnd = (TorroTec.ExcelLibrary.GetExcelColumnName(sheet.UsedRange.Columns.Count) + Math.Min(MaxRows + Globals.BaclinkConfig.ImportFile.ExcelStartRow, sheet.UsedRange.Rows.Count).ToInvariant());
                                    // For a multi-cell range, Excel returns a 1-based
                                    // two-dimensional array indexed by row and then column.
                                    object[,] cells = (object[,])sheet.Range[cStart, cEnd].get_Value(Missing.Value);
                                    // GetLength(0) is the number of rows in the range, header row
                                    // included.
                                    int rowCount = (int)cells.GetLength(0);
                                    // Row 1 of the range is the header row, so data starts at row
                                    // 2. Columns follow the header order, one per field name.
                                    for (int r = 2; r <= rowCount; r++)
                                    {
                                        var keyValues = new Dictionary<string, object>();
                                        // Upper index of the header names; column i of the names
                                        // is cell column i+1.
                                        int columnCount = fieldNames.Count - 1;
                                        for (int i = 0, loopTo3 = columnCount; i <= loopTo3; i++)
                                        {
                                            string fieldName = fieldNames[i];
                                            // The +1 converts the 0-based name index into Excel's
                                            // 1-based column.
                                            var value = RuntimeHelpers.GetObjectValue(cells[r, i + 1]);
                                            if (specialFormattingFields.ContainsKey(fieldName))
                                                value = modDatabaseRoutines.ConvertDateToString(RuntimeHelpers.GetObjectValue(value), specialFormattingFields[fieldName].Last());
                                            keyValues.Add(fieldName, RuntimeHelpers.GetObjectValue(value));
                                        }

                                        FirstFewRows.Add(keyValues);
                                    }
                                }
                            }
                            finally
                            {
                                // The sheet and book are released in the finally block whether or
                                // not reading failed, and Excel is then cleaned up.
                                TorroTec.COM_Library.ReleaseComObject(sheet);
                                // The book is released after the sheet, and CleanupExcel runs
                                // last.
                                TorroTec.COM_Library.ReleaseComObject(book);
                                TorroTec.ExcelLibrary.CleanupExcel();
                            }
                        }
                    }
                    else
                    {
                        // This branch handles sheets without a header row, where fields get
                        // generic names.
                        Workbook book = null;
                        Worksheet sheet = null;
                        try
                        {
                            // Read-only open, as in the header branch.
                            book = TorroTec.ExcelLibrary.ExcelApplicationInstance.Workbooks.Open(locSampleFilePath + locSampleFileName, Missing.Value, ReadOnly: true, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value);
                            int targetWorksheetIndex = 0;
                            int sheetCount = book.Sheets.Count;
                            for (int sheetIndex = 1; sheetIndex <= sheetCount; sheetIndex++)
                            {
                                var bookSheet = (Worksheet)book.Sheets[sheetIndex];

                                // Check against worksheet name ignoring the trailing '$'.
                                string bookSheetName = bookSheet.Name;
                                TorroTec.COM_Library.ReleaseComObject(bookSheet);
                                if (Operators.CompareString(bookSheetName, Globals.BaclinkConfig.ImportFile.DataTableName, false) == 0)
                                {
                                    targetWorksheetIndex = sheetIndex;
                                    break;
                                }
                            }
                            // Without a matching sheet nothing is read and the preview buffer
                            // stays empty.
                            if (targetWorksheetIndex != 0)
                            {
                                sheet = (Worksheet)book.Worksheets[targetWorksheetIndex];

                                // Read first few rows from the Microsoft Excel worksheet
                                // First build the list of fields
                                int componentFieldCount = 1 + sheet.UsedRange.Columns.Count - TorroTec.ExcelLibrary.GetExcelColumnNumber(Globals.BaclinkConfig.ImportFile.ExcelStartColumn);
                                for (int iField = 1; iField <= componentFieldCount; iField++)
                                {
                                    // The generic "FIELD n" names are the keys that mappings saved
                                    // for header-less sheets use.
                                    string field = string.Format("FIELD {0}", iField.ToInvariant());

                                    // Determine mapped columns needing data formatting.
                                    int lastBacLinkField = Globals.BacLinkFields.Count() - 1;
                                    for (int fieldIndex = 1; fieldIndex <= lastBacLinkField; fieldIndex++)
                                    {
                                        // The search stops at the first configured field with this
                                        // name, whether or not it is a date.
                                        if (StringComparer.InvariantCultureIgnoreCase.Equals(Globals.BacLinkFields[fieldIndex].ImportField.LocalFieldName, field))
                                        {
                                            // Only DATE output fields add a date format for
                                            // conversion.
                                            if (Operators.CompareString(Globals.BacLinkFields[fieldIndex].ExportField.dbType, "DATE", false) == 0)
                                                specialFormattingFields.Add(key: field, value: Globals.BacLinkFields[fieldIndex].ImportField.DateField.DateFormat.ExpandDateFormat());
                                            break;
                                        }
                                    }
                                }

                                // Now read data from the specified worksheet.
                                string cStart = Globals.BaclinkConfig.ImportFile.ExcelStartColumn + Globals.BaclinkConfig.ImportFile.ExcelStartRow.ToInvariant();
                                // The range end is built the same way as in the header branch.
                                string cEnd = (TorroTec.ExcelLibrary.GetExcelColumnName(sheet.UsedRange.Columns.Count) + Math.Min(MaxRows + Globals.BaclinkConfig.ImportFile.ExcelStartRow, sheet.UsedRange.Rows.Count).ToInvariant());
                                object[,] cells = (object[,])sheet.Range[cStart, cEnd].get_Value(Missing.Value);
                                // Every row in this range is data, because the sheet has no header
                                // row.
                                int rowCount = (int)cells.GetLength(0);
                                // With no header, the range starts with data, so row 1 is
                                // included.
                                for (int r = 1; r <= rowCount; r++)
                                {
                                    var keyValues = new Dictionary<string, object>();
                                    // The column count comes from the array itself rather than
                                    // from componentFieldCount.
                                    int columnCount = (int)cells.GetLength(1);
                                    for (int cCol = 1; cCol <= columnCount; cCol++)
                                    {
                                        // Names are built per cell column, so they match the
                                        // generic names used for date formatting above.
                                        string fieldName = string.Format("FIELD {0}", cCol.ToInvariant());
                                        var value = RuntimeHelpers.GetObjectValue(cells[r, cCol]);
                                        if (specialFormattingFields.ContainsKey(fieldName))
                                            value = modDatabaseRoutines.ConvertDateToString(RuntimeHelpers.GetObjectValue(value), specialFormattingFields[fieldName].Last());
                                        keyValues.Add(fieldName, RuntimeHelpers.GetObjectValue(value));
                                    }

                                    // Each row is buffered as one dictionary, the same shape as
                                    // the other readers produce.
                                    FirstFewRows.Add(keyValues);
                                }
                            }
                        }
                        finally
                        {
                            TorroTec.COM_Library.ReleaseComObject(sheet);
                            TorroTec.COM_Library.ReleaseComObject(book);
                            // Runs after both releases so Excel is cleaned up with no references
                            // held here.
                            TorroTec.ExcelLibrary.CleanupExcel();
                        }
                    }
                }
                finally
                {
                    // Reached on every exit from the spreadsheet branch, including the early
                    // return when the sheet is not found.
                    Cursor = Cursors.Arrow;
                    Enabled = true;
                }
            }

            // Shows the sample controls and fills the list with the first record.
            AdjustLocalFrame(true);
            ReadNextRecord();
            // True tells the click handler to switch the instructions and show the file name.
            return true;
        }

        // enter the marked field
        private void MatchFields()
        {
            // Only one of LocalFieldName and FixedValue ends up non-empty, which decides the row
            // text format at the end.
            string LocalFieldName = string.Empty;
            string fieldName = string.Empty;
            string FixedValue = string.Empty;
            // Filled by GetAntibioticNumber; in variable sequence it tells whether a name or a
            // result row is being matched.
            bool ResultField = default;
            // Stays empty for non-date fields, so their row text gets no format suffix.
            string dateFormat = string.Empty;
            string fieldType;
            // Clears the VB error state, which the catch block fills through Err for the shared
            // error handler.
            ProjectData.ClearProjectError();

            try
            {
                // Nothing happens when no row on the left is selected.
                if (lvCalnevioFields.SelectedItems.Count == 0)
                    return;
                var selected = lvCalnevioFields.SelectedItems[0];
                // Converted to 1-based so it can be compared with the 1-based counts and
                // positions.
                int selectedIndex = lvCalnevioFields.SelectedIndices[0] + 1;
                // A typed fixed value takes precedence over a selected column. List index 0
                // ("none") and no selection both clear the mapping.
                if (Operators.CompareString(txtFixedValue.Text, string.Empty, false) != 0)
                    FixedValue = Strings.Trim(txtFixedValue.Text);
                else if (lstLocalFields.SelectedIndex > 0)
                    LocalFieldName = ConfigSampleFileFields[lstLocalFields.SelectedIndex].LocalFieldName;
                else
                    LocalFieldName = string.Empty;

                switch (selectedIndex)
                {
                    // Positions 1 to m_NumNormalCalnevioFieldsDisplay are normal fields. Anything
                    // beyond is an antibiotic row.
                    case var position when position >= 1 && position <= m_NumNormalCalnevioFieldsDisplay:
                        {
                            // A normal row's Tag holds its BacLinkFields index, and Val turns it
                            // into a number.
                            int BacLinkFieldNumber = (int)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(selected.Tag)));
                            {
                                // A ref alias, so every assignment below changes the global field
                                // entry directly.
                                ref var withBlock = ref Globals.BacLinkFields[BacLinkFieldNumber];
                                if (Operators.CompareString(withBlock.ExportField.dbType, "DATE", false) == 0)
                                {
                                    // The date format comes from the combo, upper-cased. Specimen
                                    // and birth dates also copy it into the top-level
                                    // configuration.
                                    dateFormat = Strings.UCase(Strings.Trim(cmbDateFormats.Text));
                                    {
                                        // The date settings are written even when a fixed value is
                                        // being set.
                                        ref var withBlock1 = ref withBlock.ImportField.DateField;
                                        withBlock1.DateFormat = dateFormat;
                                        // The field's database name decides whether the top-level
                                        // specimen or birth date format follows this one.
                                        string fieldDBName = withBlock.ExportField.dbName;
                                        if (Operators.CompareString(fieldDBName, CommonFields.Specimen.SpecimenDate, false) == 0)
                                            Globals.BaclinkConfig.SpecimenDate.DateFormat = dateFormat;
                                        else if (Operators.CompareString(fieldDBName, CommonFields.Origin.DateOfBirth, false) == 0)
                                            Globals.BaclinkConfig.BirthDate.DateFormat = dateFormat;
                                    }

                                    // The format is put in parentheses for the row text; the
                                    // stored value stays without them.
                                    dateFormat = " (" + dateFormat + ")";
                                }

                                // DynamicTranslator gives the translated display name of the field
                                // for the row text.
                                fieldName = DynamicTranslator.DataField(withBlock.ImportField.CalnevioDescription);
                                if (Operators.CompareString(FixedValue, string.Empty, false) == 0)
                                {
                                    // A column mapping clears any earlier fixed value, keeping the
                                    // two exclusive.
                                    withBlock.ImportField.LocalFixedValue = string.Empty;
                                    // An empty name here clears the mapping, which happens when
                                    // "none" or no column is selected.
                                    withBlock.ImportField.LocalFieldName = LocalFieldName;
                                    // For fixed-width files the chosen "COLUMNS a - b" name is
                                    // turned back into a start and length.
                                    if (Operators.CompareString(Globals.BaclinkConfig.ImportFile.FileFormat, BacLinkInputFileFormats.TextFixedColumns, false) == 0)
                                        ImportRoutines.GetFixedColumnStartAndLength(ref withBlock.ImportField.LocalFieldName, ref withBlock.ImportField.LocalStartPosition, ref withBlock.ImportField.LocalFieldLength);
                                }
                                else
                                {
                                    // A fixed value and a column mapping exclude each other, so
                                    // the column and its position are cleared.
                                    withBlock.ImportField.LocalFixedValue = FixedValue;
                                    withBlock.ImportField.LocalFieldName = string.Empty;
                                    withBlock.ImportField.LocalStartPosition = 0;
                                    withBlock.ImportField.LocalFieldLength = 0;
                                }
                            }

                            // Leaves the switch so the shared row-text update below runs.
                            break;
                        }

                    // Antibiotics take only a column. A fixed value typed for them is shown in the
                    // row text but is not stored.
                    default:
                        {
                            // selectedIndex is 1-based, which is what GetAntibioticNumber expects.
                            int CalnevioDrugResultField = GetAntibioticNumber(ref selectedIndex, ref ResultField);
                            // Single-row layout stores only result columns.
                            if (!Globals.BaclinkConfig.ImportFile.VariableSequence)
                            {
                                Globals.ImportFileDrugs[CalnevioDrugResultField].DrugResultField = LocalFieldName;
                                fieldType = "ABXRESULT";
                                fieldName = MakeAntibioticDisplayName(ref CalnevioDrugResultField, ref fieldType);
                            }
                            else if (!ResultField)
                            {
                                // A name row in variable sequence stores the column holding the
                                // drug name.
                                Globals.ImportFileDrugs[CalnevioDrugResultField].DrugNameField = LocalFieldName;
                                fieldType = "ABXNAME";
                                fieldName = MakeAntibioticDisplayName(ref CalnevioDrugResultField, ref fieldType);
                            }
                            else
                            {
                                // The result row of the pair stores the column holding the test
                                // result.
                                Globals.ImportFileDrugs[CalnevioDrugResultField].DrugResultField = LocalFieldName;
                                fieldType = "ABXRESULT";
                                fieldName = MakeAntibioticDisplayName(ref CalnevioDrugResultField, ref fieldType);
                            }

                            break;
                        }
                }

                // The row text is rebuilt from the stored choice, so it always shows what
                // MatchFields just saved.
                if (Operators.CompareString(FixedValue, string.Empty, false) == 0)
                {
                    if (Operators.CompareString(LocalFieldName, string.Empty, false) == 0)
                        LocalFieldName = "<" + TorroTec_Resources.None + ">";
                    // Example: a date field mapped with format DD/MM/YYYY to column DATE shows
                    // "name (DD/MM/YYYY) = DATE".
                    selected.Text = fieldName + dateFormat + " = " + LocalFieldName;
                }
                else
                    selected.Text = fieldName + dateFormat + " = '" + FixedValue + "'";
            }
            catch (Exception ex)
            {
                // Fills Err from the exception so the shared handler can read its number and
                // description.
                ProjectData.SetProjectError(ex);
                bool errorResult = false;
                // The false argument and errorResult are passed as the handler requires; the
                // result is not read afterwards.
                MainModule.SystemErrorHandler(Information.Err().Number, Information.Err().Description, "MatchDataFields", MODULE_NAME, false, ref errorResult);
                // Cleared again so the error state does not leak into later code.
                ProjectData.ClearProjectError();
            }
        }

        // enable the date format combo for date fields and show the current format
        private void AdjustDateCombo(ref int TheFieldNumber)
        {
            // Called on every selection change, so the combo always reflects the selected field.
            var withBlock = cmbDateFormats;
            // The combo is usable only for DATE output fields; every other field leaves it
            // disabled.
            withBlock.Enabled = Operators.CompareString(Globals.BacLinkFields[TheFieldNumber].ExportField.dbType, "DATE", false) == 0;
            if (withBlock.Enabled)
            {
                withBlock.BackColor = System.Drawing.SystemColors.Window;
                // The stored format is shown as it stands, so the user sees the mapping's current
                // setting.
                string dateFormat = Globals.BacLinkFields[TheFieldNumber].ImportField.DateField.DateFormat;
                // "TODAY" is always the last combo item, so it is selected by index rather than by
                // text.
                if (Operators.CompareString(Strings.UCase(dateFormat), "TODAY", false) == 0)
                    withBlock.SelectedIndex = withBlock.Items.Count - 1;
                else
                    withBlock.Text = dateFormat;
            }
            else
            {
                // Non-date fields show an empty combo, so no stale format is left from the
                // previous row.
                withBlock.Text = string.Empty;
            }
        }

        // move the fixed line picture along with the scroll bar
        private void hscParseFixedLine_Change(int newScrollValue)
        {
            // A Graphics object is needed for the twips-to-pixel conversions at the screen's
            // resolution.
            System.Drawing.Graphics graphics = CreateGraphics();
            var withBlock = picParseFixedLine;
            // Slides the picture in proportion to the scroll value across the width left between
            // the bar and the picture. Maximum - LargeChange + 1 is the largest value the scroll
            // bar can reach.
            withBlock.Left = Utils.ConvertTwipsToXPixels(graphics, (int)Math.Round(Utils.ConvertPixelsToXTwips(graphics, hscParseFixedLine.Left) + (double)((Utils.ConvertPixelsToXTwips(graphics, hscParseFixedLine.Width) - Utils.ConvertPixelsToXTwips(graphics, withBlock.Width)) * newScrollValue) / (double)(hscParseFixedLine.Maximum - hscParseFixedLine.LargeChange + 1)));
        }

        #endregion

        #region Event Handlers

        private void cmbDateFormats_Leave(object eventSender, EventArgs eventArgs)
        {
            // Filled by ImportRoutines.DefineDateFormat, which sets ValidFormat for the entry.
            Type_ImportDate TheDateInfo;
            TheDateInfo = default;
            string ComboEntry = string.Empty;
            {
                var withBlock = cmbDateFormats;
                // The last item stands for "TODAY" whatever its translated wording.
                if (withBlock.SelectedIndex == withBlock.Items.Count - 1)
                    ComboEntry = "TODAY";
                else
                {
                    // set the combo text using whatever was typed in
                    ComboEntry = Strings.Trim(withBlock.Text);
                }
            }

            // DefineDateFormat also returns this flag by ref; the check below uses
            // TheDateInfo.ValidFormat instead.
            bool ComboValid = false;

            // check for a valid date format
            ImportRoutines.DefineDateFormat(ref ComboEntry, ref TheDateInfo, ref ComboValid);
            // An invalid entry is blanked and focus returned, so the user must fix it before a
            // date mapping takes a wrong format.
            if (!TheDateInfo.ValidFormat)
            {
                ComboEntry = string.Empty;
                // The message quotes the combo text as typed, before it is replaced below.
                Interaction.MsgBox(cmbDateFormats.Text + "\r" + "\r" + TorroTec_Resources.YouHaveNotEnteredAValidDateFormat, MsgBoxStyle.OkOnly);
                cmbDateFormats.Focus();
            }

            // use the standard term instead of possible varities of it
            {
                var withBlock1 = cmbDateFormats;
                // Any accepted variant of "TODAY" is replaced by the combo's own last item text.
                if (Operators.CompareString(ComboEntry, "TODAY", false) == 0)
                    withBlock1.Text = Conversions.ToString(cmbDateFormats.Items[withBlock1.Items.Count - 1]);
                else
                {
                    // Holds the trimmed entry, or empty after an invalid one.
                    withBlock1.Text = ComboEntry;
                }
            }
        }

        private void cmdMatchFields_Click(object eventSender, EventArgs eventArgs)
        {
            // The "=" button between the two lists commits the current pairing.
            MatchFields();
        }

        private void lstLocalFields_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
        {
            // Choosing a column discards any fixed value, since MatchFields prefers a non-empty
            // fixed value.
            txtFixedValue.Text = string.Empty;
        }

        private void lstLocalFields_DoubleClick(object eventSender, EventArgs eventArgs)
        {
            // Double-clicking a source field commits it straight away, the same as pressing "=".
            MatchFields();
        }

        private void lvCalnevioFields_DoubleClick(object eventSender, EventArgs eventArgs)
        {
            // Double-click defines a field only on antibiotic rows, 0-based index at or past the
            // first antibiotic row, and only when the Define button is enabled.
            if (lvCalnevioFields.Items.IndexOf(lvCalnevioFields.SelectedItems[0]) >= m_FirstAntibioticField - 1)
            {
                // DefineFieldButton's enabled state already carries the rules for when a
                // definition is allowed.
                if (DefineFieldButton.Enabled)
                    DefineAntibiotic();
            }
        }

        private void picParseFixedLine_MouseDown(object eventSender, MouseEventArgs eventArgs)
        {
            System.Drawing.Graphics graphics = CreateGraphics();
            // Both the click position and the character width are in twips, so their ratio counts
            // characters.
            float x = Utils.ConvertPixelsToXTwips(graphics, eventArgs.X);
            // The width of "X" stands in for every character, which holds for a fixed-pitch font
            // on the ruler.
            int characterWidth = (int)Math.Round(Utils.ConvertPixelsToXTwips(graphics, TextRenderer.MeasureText("X", picParseFixedLine.Font, System.Drawing.Size.Empty, TextFormatFlags.NoPadding).Width));
            // Filled by ParseFixedRecordAllFields through its ref parameter.
            string[] sampleValues = new string[0];
            // Adding half a character rounds to the nearest boundary. Example: width 90 twips and
            // a click at 400 give (400 + 45) / 90 = 4 in integer division.
            int position = (int)((long)Math.Round((double)(x + characterWidth / 2)) / characterWidth);
            // A click beyond the marked range is ignored, so the ruler cannot create boundaries
            // past the longest field.
            if (position <= Information.UBound(FixedPositionTaken, 1))
                FixedPositionTaken[position] = !FixedPositionTaken[position];

            // The toggle rebuilds the field list, parses the sample line again and refreshes the
            // display in that order.
            GetFixedFieldsFromPositions();
            ImportRoutines.ParseFixedRecordAllFields(ref m_ParseFixedLine, ref ConfigSampleFileFields, ref sampleValues);
            DisplayLocalFieldList(ref sampleValues);
        }

        private void txtFixedValue_Enter(object eventSender, EventArgs eventArgs)
        {
            // Entering a fixed value clears the column selection, keeping the two inputs
            // exclusive.
            lstLocalFields.SelectedIndex = -1;
        }

        private void txtFixedValue_KeyPress(object eventSender, KeyPressEventArgs eventArgs)
        {
            // Asc gives the character code so it can be compared with 13, the code for Enter.
            int keyAscii = Strings.Asc(eventArgs.KeyChar);
            // Enter (13) commits the match straight from the text box.
            if (keyAscii == 13)
                MatchFields();
            // The character is written back unchanged; only a code of 0 is swallowed.
            eventArgs.KeyChar = Strings.Chr(keyAscii);
            // Handled is set only for code 0, so Enter still reaches the text box after the match.
            if (keyAscii == 0)
                eventArgs.Handled = true;
        }

        private void hscParseFixedLine_Scroll(object eventSender, ScrollEventArgs eventArgs)
        {
            // The picture moves only once scrolling ends, not on every intermediate value.
            if (eventArgs.Type != ScrollEventType.EndScroll)
                return;
            // Passes the final scroll value, which is the one the picture position is computed
            // from.
            hscParseFixedLine_Change(eventArgs.NewValue);
        }

        private void lvCalnevioFields_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Receives the name-or-result flag from GetAntibioticNumber and is handed on to the
            // button logic.
            bool ResultField = false;
            // Both numbers are reset first, so a stale value never drives the date combo or the
            // buttons for another row type.
            m_BacLinkFieldNumber = 0;
            m_AntibioticNumber = 0;
            // Deselecting all rows resets the antibiotic buttons as for a normal field.
            if (lvCalnevioFields.SelectedItems.Count == 0)
            {
                int noAntibiotic = 0;
                bool noResultField = false;
                AdjustAntibioticButtons(ref noAntibiotic, ref noResultField);
            }
            else
            {
                var selected = lvCalnevioFields.SelectedItems[0];
                // Converted to 1-based to line up with m_NumNormalCalnevioFieldsDisplay and
                // m_FirstAntibioticField.
                int listPosition = lvCalnevioFields.Items.IndexOf(selected) + 1;
                // Normal rows carry their BacLinkFields index in the Tag; antibiotic rows have an
                // empty Tag and are decoded by position instead.
                if (listPosition >= 1 && listPosition <= m_NumNormalCalnevioFieldsDisplay)
                    m_BacLinkFieldNumber = (int)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(selected.Tag)));
                else
                    m_AntibioticNumber = GetAntibioticNumber(ref listPosition, ref ResultField);
                // For antibiotic rows this is called with field number 0, so the combo reflects
                // BacLinkFields[0].
                AdjustDateCombo(ref m_BacLinkFieldNumber);
                // Runs after AdjustDateCombo, so the fixed value box and the antibiotic buttons
                // reflect the new row.
                AdjustAntibioticButtons(ref m_AntibioticNumber, ref ResultField);
            }
        }

        public virtual Label _Label1_2
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => __Label1_2;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set => __Label1_2 = value;
        }

        public virtual Label _Label1_3
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => __Label1_3;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set => __Label1_3 = value;
        }

        public virtual Label _Label1_0
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => __Label1_0;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set => __Label1_0 = value;
        }

        /// <summary>
        /// Each wrapped control property follows the same pattern: the getter returns the backing
        /// field and the setter moves event handlers from the old control to the new one.
        /// </summary>
        public virtual Button cmdMatchFields
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _cmdMatchFields;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set
            {
                // The delegate is built once per assignment and used to unhook the handler from
                // the old control before it is attached to the new one, so a replaced control
                // never keeps it.
                EventHandler withEventsField_Click = cmdMatchFields_Click;
                if (_cmdMatchFields != null)
                    _cmdMatchFields.Click -= withEventsField_Click;
                _cmdMatchFields = value;
                if (_cmdMatchFields != null)
                    _cmdMatchFields.Click += withEventsField_Click;
            }
        }

        public virtual ComboBox cmbDateFormats
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _cmbDateFormats;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set
            {
                EventHandler withEventsField_Leave = cmbDateFormats_Leave;
                if (_cmbDateFormats != null)
                    _cmbDateFormats.Leave -= withEventsField_Leave;
                _cmbDateFormats = value;
                if (_cmbDateFormats != null)
                    _cmbDateFormats.Leave += withEventsField_Leave;
            }
        }

        public virtual TextBox txtFixedValue
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _txtFixedValue;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set
            {
                // The fixed value box carries three handlers, all moved together whenever the
                // control is replaced.
                EventHandler withEventsField_Enter = txtFixedValue_Enter;
                KeyPressEventHandler withEventsField_KeyPress = txtFixedValue_KeyPress;
                EventHandler withEventsField_TextChanged = txtFixedValue_TextChanged;
                if (_txtFixedValue != null)
                {
                    _txtFixedValue.Enter -= withEventsField_Enter;
                    _txtFixedValue.KeyPress -= withEventsField_KeyPress;
                    _txtFixedValue.TextChanged -= withEventsField_TextChanged;
                }

                _txtFixedValue = value;
                if (_txtFixedValue != null)
                {
                    _txtFixedValue.Enter += withEventsField_Enter;
                    _txtFixedValue.KeyPress += withEventsField_KeyPress;
                    _txtFixedValue.TextChanged += withEventsField_TextChanged;
                }
            }
        }

        /// <summary>
        /// The select-file button's Click runs LoadSampleFile through _cmdSampleFile_0_Click.
        /// </summary>
        public virtual Button _cmdSampleFile_0
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => __cmdSampleFile_0;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set
            {
                EventHandler withEventsField_Click = _cmdSampleFile_0_Click;
                if (__cmdSampleFile_0 != null)
                    __cmdSampleFile_0.Click -= withEventsField_Click;
                __cmdSampleFile_0 = value;
                if (__cmdSampleFile_0 != null)
                    __cmdSampleFile_0.Click += withEventsField_Click;
            }
        }

        /// <summary>
        /// Only the Scroll event is hooked; the picture moves when the handler sees EndScroll.
        /// </summary>
        public virtual HScrollBar hscParseFixedLine
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _hscParseFixedLine;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set
            {
                ScrollEventHandler withEventsField_Scroll = hscParseFixedLine_Scroll;
                if (_hscParseFixedLine != null)
                {
                    _hscParseFixedLine.Scroll -= withEventsField_Scroll;
                }

                _hscParseFixedLine = value;
                if (_hscParseFixedLine != null)
                {
                    _hscParseFixedLine.Scroll += withEventsField_Scroll;
                }
            }
        }

        /// <summary>
        /// MouseDown on the ruler picture toggles the fixed-width boundaries.
        /// </summary>
        public virtual PictureBox picParseFixedLine
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _picParseFixedLine;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set
            {
                MouseEventHandler withEventsField_MouseDown = picParseFixedLine_MouseDown;
                if (_picParseFixedLine != null)
                    _picParseFixedLine.MouseDown -= withEventsField_MouseDown;
                _picParseFixedLine = value;
                if (_picParseFixedLine != null)
                    _picParseFixedLine.MouseDown += withEventsField_MouseDown;
            }
        }

        public virtual Panel picParseFixedLineContainer
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _picParseFixedLineContainer;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set => _picParseFixedLineContainer = value;
        }

        /// <summary>
        /// Selecting an entry clears the fixed value, and double-clicking commits the match.
        /// </summary>
        public virtual ListBox lstLocalFields
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _lstLocalFields;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set
            {
                EventHandler withEventsField_SelectedIndexChanged = lstLocalFields_SelectedIndexChanged;
                EventHandler withEventsField_DoubleClick = lstLocalFields_DoubleClick;
                if (_lstLocalFields != null)
                {
                    _lstLocalFields.SelectedIndexChanged -= withEventsField_SelectedIndexChanged;
                    _lstLocalFields.DoubleClick -= withEventsField_DoubleClick;
                }

                _lstLocalFields = value;
                if (_lstLocalFields != null)
                {
                    _lstLocalFields.SelectedIndexChanged += withEventsField_SelectedIndexChanged;
                    _lstLocalFields.DoubleClick += withEventsField_DoubleClick;
                }
            }
        }

        /// <summary>
        /// The Next button advances the preview through _cmdSampleFile_1_Click.
        /// </summary>
        public virtual Button _cmdSampleFile_1
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => __cmdSampleFile_1;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set
            {
                EventHandler withEventsField_Click = _cmdSampleFile_1_Click;
                if (__cmdSampleFile_1 != null)
                    __cmdSampleFile_1.Click -= withEventsField_Click;
                __cmdSampleFile_1 = value;
                if (__cmdSampleFile_1 != null)
                    __cmdSampleFile_1.Click += withEventsField_Click;
            }
        }

        /// <summary>
        /// The Close button releases the sample through _cmdSampleFile_2_Click.
        /// </summary>
        public virtual Button _cmdSampleFile_2
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => __cmdSampleFile_2;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set
            {
                EventHandler withEventsField_Click = _cmdSampleFile_2_Click;
                if (__cmdSampleFile_2 != null)
                    __cmdSampleFile_2.Click -= withEventsField_Click;
                __cmdSampleFile_2 = value;
                if (__cmdSampleFile_2 != null)
                    __cmdSampleFile_2.Click += withEventsField_Click;
            }
        }

        public virtual Label lblDateFormat
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _lblDateFormat;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set => _lblDateFormat = value;
        }

        public virtual Label lblFixedValue
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _lblFixedValue;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set => _lblFixedValue = value;
        }

        public virtual GroupBox fraLocalFields
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _fraLocalFields;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set => _fraLocalFields = value;
        }

        /// <summary>
        /// The Insert button's Click goes to _cmdModifyAntibioticList_3_Click.
        /// </summary>
        public virtual Button _cmdModifyAntibioticList_3
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => __cmdModifyAntibioticList_3;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set
            {
                EventHandler withEventsField_Click = _cmdModifyAntibioticList_3_Click;
                if (__cmdModifyAntibioticList_3 != null)
                    __cmdModifyAntibioticList_3.Click -= withEventsField_Click;
                __cmdModifyAntibioticList_3 = value;
                if (__cmdModifyAntibioticList_3 != null)
                    __cmdModifyAntibioticList_3.Click += withEventsField_Click;
            }
        }

        /// <summary>
        /// The Delete button's Click goes to _cmdModifyAntibioticList_1_Click.
        /// </summary>
        public virtual Button _cmdModifyAntibioticList_1
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => __cmdModifyAntibioticList_1;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set
            {
                EventHandler withEventsField_Click = _cmdModifyAntibioticList_1_Click;
                if (__cmdModifyAntibioticList_1 != null)
                    __cmdModifyAntibioticList_1.Click -= withEventsField_Click;
                __cmdModifyAntibioticList_1 = value;
                if (__cmdModifyAntibioticList_1 != null)
                    __cmdModifyAntibioticList_1.Click += withEventsField_Click;
            }
        }

        /// <summary>
        /// The Define button's Click is wired to the handler numbered _2, matching the old control
        /// array index of this button.
        /// </summary>
        public virtual Button DefineFieldButton
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _DefineFieldButton;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set
            {
                EventHandler withEventsField_Click = _cmdModifyAntibioticList_2_Click;
                if (_DefineFieldButton != null)
                    _DefineFieldButton.Click -= withEventsField_Click;
                _DefineFieldButton = value;
                if (_DefineFieldButton != null)
                    _DefineFieldButton.Click += withEventsField_Click;
            }
        }

        /// <summary>
        /// The Add button's Click goes to _cmdModifyAntibioticList_0_Click.
        /// </summary>
        public virtual Button _cmdModifyAntibioticList_0
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => __cmdModifyAntibioticList_0;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set
            {
                EventHandler withEventsField_Click = _cmdModifyAntibioticList_0_Click;
                if (__cmdModifyAntibioticList_0 != null)
                    __cmdModifyAntibioticList_0.Click -= withEventsField_Click;
                __cmdModifyAntibioticList_0 = value;
                if (__cmdModifyAntibioticList_0 != null)
                    __cmdModifyAntibioticList_0.Click += withEventsField_Click;
            }
        }

        public virtual Label _Label2_1
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => __Label2_1;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set => __Label2_1 = value;
        }

        public virtual GroupBox fraCalnevioFields
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _fraCalnevioFields;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set => _fraCalnevioFields = value;
        }

        /// <summary>
        /// No events are hooked here; the designer gives OkButton DialogResult.Cancel and makes it
        /// the form's CancelButton, so both OK and Escape close the form that way.
        /// </summary>
        public virtual Button OkButton
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _OkButton;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set => _OkButton = value;
        }

        #endregion

        #region Designer
        /// <summary>
        /// Builds the controls, hides the sample controls until a file loads, and sets the ruler
        /// scroll bar's Maximum to 32767 and LargeChange to 1, values the scroll-to-position
        /// formula depends on.
        /// </summary>
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            ToolTip1 = new System.Windows.Forms.ToolTip(components);
            _Label1_2 = new System.Windows.Forms.Label();
            _Label1_3 = new System.Windows.Forms.Label();
            _Label1_0 = new System.Windows.Forms.Label();
            cmdMatchFields = new System.Windows.Forms.Button();
            fraLocalFields = new System.Windows.Forms.GroupBox();
            cmbDateFormats = new System.Windows.Forms.ComboBox();
            txtFixedValue = new System.Windows.Forms.TextBox();
            _cmdSampleFile_0 = new System.Windows.Forms.Button();
            picParseFixedLineContainer = new System.Windows.Forms.Panel();
            hscParseFixedLine = new System.Windows.Forms.HScrollBar();
            picParseFixedLine = new System.Windows.Forms.PictureBox();
            lstLocalFields = new System.Windows.Forms.ListBox();
            _cmdSampleFile_1 = new System.Windows.Forms.Button();
            _cmdSampleFile_2 = new System.Windows.Forms.Button();
            lblDateFormat = new System.Windows.Forms.Label();
            lblFixedValue = new System.Windows.Forms.Label();
            fraCalnevioFields = new System.Windows.Forms.GroupBox();
            ModifyTheListOfDataFieldsButton = new System.Windows.Forms.Button();
            _cmdModifyAntibioticList_3 = new System.Windows.Forms.Button();
            lvCalnevioFields = new System.Windows.Forms.ListView();
            ColumnHeader1 = new System.Windows.Forms.ColumnHeader();
            _cmdModifyAntibioticList_1 = new System.Windows.Forms.Button();
            DefineFieldButton = new System.Windows.Forms.Button();
            _Label2_1 = new System.Windows.Forms.Label();
            _cmdModifyAntibioticList_0 = new System.Windows.Forms.Button();
            OkButton = new System.Windows.Forms.Button();
            InstructionsSplitContainer = new System.Windows.Forms.SplitContainer();
            fraLocalFields.SuspendLayout();
            picParseFixedLineContainer.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(picParseFixedLine)).BeginInit();
            fraCalnevioFields.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(InstructionsSplitContainer)).BeginInit();
            InstructionsSplitContainer.Panel1.SuspendLayout();
            InstructionsSplitContainer.Panel2.SuspendLayout();
            InstructionsSplitContainer.SuspendLayout();
            SuspendLayout();
            _Label1_2.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            _Label1_2.BackColor = System.Drawing.SystemColors.Control;
            _Label1_2.Cursor = System.Windows.Forms.Cursors.Default;
            _Label1_2.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            _Label1_2.ForeColor = System.Drawing.SystemColors.ControlText;
            _Label1_2.Location = new System.Drawing.Point(3, 1);
            _Label1_2.Name = "_Label1_2";
            _Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            _Label1_2.Size = new System.Drawing.Size(319, 20);
            _Label1_2.TabIndex = 18;
            _Label1_2.Text = "Click on a CALNEVIO data field and on the corresponding field from your data file.";
            _Label1_3.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            _Label1_3.BackColor = System.Drawing.SystemColors.Control;
            _Label1_3.Cursor = System.Windows.Forms.Cursors.Default;
            _Label1_3.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            _Label1_3.ForeColor = System.Drawing.SystemColors.ControlText;
            _Label1_3.Location = new System.Drawing.Point(3, 28);
            _Label1_3.Name = "_Label1_3";
            _Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No;
            _Label1_3.Size = new System.Drawing.Size(319, 20);
            _Label1_3.TabIndex = 17;
            _Label1_3.Text = "Click '=' to match the two fields.";
            _Label1_0.BackColor = System.Drawing.SystemColors.Control;
            _Label1_0.Cursor = System.Windows.Forms.Cursors.Default;
            _Label1_0.Dock = System.Windows.Forms.DockStyle.Fill;
            _Label1_0.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            _Label1_0.ForeColor = System.Drawing.SystemColors.ControlText;
            _Label1_0.Location = new System.Drawing.Point(0, 0);
            _Label1_0.Name = "_Label1_0";
            _Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            _Label1_0.Size = new System.Drawing.Size(291, 49);
            _Label1_0.TabIndex = 20;
            _Label1_0.Text = "Select a sample data file";
            cmdMatchFields.Anchor = System.Windows.Forms.AnchorStyles.Top;
            cmdMatchFields.BackColor = System.Drawing.SystemColors.Control;
            cmdMatchFields.Cursor = System.Windows.Forms.Cursors.Default;
            cmdMatchFields.Font = new System.Drawing.Font("Arial", 13.5F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            cmdMatchFields.ForeColor = System.Drawing.SystemColors.ControlText;
            cmdMatchFields.Location = new System.Drawing.Point(356, 218);
            cmdMatchFields.Name = "cmdMatchFields";
            cmdMatchFields.RightToLeft = System.Windows.Forms.RightToLeft.No;
            cmdMatchFields.Size = new System.Drawing.Size(26, 32);
            cmdMatchFields.TabIndex = 1;
            cmdMatchFields.Text = "=";
            cmdMatchFields.UseVisualStyleBackColor = true;
            fraLocalFields.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            fraLocalFields.BackColor = System.Drawing.SystemColors.Control;
            fraLocalFields.Controls.Add(cmbDateFormats);
            fraLocalFields.Controls.Add(txtFixedValue);
            fraLocalFields.Controls.Add(_cmdSampleFile_0);
            fraLocalFields.Controls.Add(picParseFixedLineContainer);
            fraLocalFields.Controls.Add(lstLocalFields);
            fraLocalFields.Controls.Add(_cmdSampleFile_1);
            fraLocalFields.Controls.Add(_cmdSampleFile_2);
            fraLocalFields.Controls.Add(lblDateFormat);
            fraLocalFields.Controls.Add(lblFixedValue);
            fraLocalFields.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            fraLocalFields.ForeColor = System.Drawing.SystemColors.ControlText;
            fraLocalFields.Location = new System.Drawing.Point(395, 67);
            fraLocalFields.Name = "fraLocalFields";
            fraLocalFields.Padding = new System.Windows.Forms.Padding(0);
            fraLocalFields.RightToLeft = System.Windows.Forms.RightToLeft.No;
            fraLocalFields.Size = new System.Drawing.Size(358, 460);
            fraLocalFields.TabIndex = 2;
            fraLocalFields.TabStop = false;
            fraLocalFields.Text = "Data fields in the &original file";
            cmbDateFormats.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            cmbDateFormats.BackColor = System.Drawing.SystemColors.Window;
            cmbDateFormats.Cursor = System.Windows.Forms.Cursors.Default;
            cmbDateFormats.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            cmbDateFormats.ForeColor = System.Drawing.SystemColors.WindowText;
            cmbDateFormats.Location = new System.Drawing.Point(172, 393);
            cmbDateFormats.Name = "cmbDateFormats";
            cmbDateFormats.RightToLeft = System.Windows.Forms.RightToLeft.No;
            cmbDateFormats.Size = new System.Drawing.Size(183, 22);
            cmbDateFormats.TabIndex = 4;
            cmbDateFormats.Text = "cmbDateFormats";
            cmbDateFormats.Visible = false;
            txtFixedValue.AcceptsReturn = true;
            txtFixedValue.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            txtFixedValue.BackColor = System.Drawing.SystemColors.Window;
            txtFixedValue.Cursor = System.Windows.Forms.Cursors.IBeam;
            txtFixedValue.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            txtFixedValue.ForeColor = System.Drawing.SystemColors.WindowText;
            txtFixedValue.Location = new System.Drawing.Point(172, 367);
            txtFixedValue.MaxLength = 0;
            txtFixedValue.Name = "txtFixedValue";
            txtFixedValue.RightToLeft = System.Windows.Forms.RightToLeft.No;
            txtFixedValue.Size = new System.Drawing.Size(183, 20);
            txtFixedValue.TabIndex = 3;
            txtFixedValue.Text = "txtFixedValue";
            _cmdSampleFile_0.Anchor = System.Windows.Forms.AnchorStyles.Top;
            _cmdSampleFile_0.BackColor = System.Drawing.SystemColors.Control;
            _cmdSampleFile_0.Cursor = System.Windows.Forms.Cursors.Default;
            _cmdSampleFile_0.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            _cmdSampleFile_0.ForeColor = System.Drawing.SystemColors.ControlText;
            _cmdSampleFile_0.Location = new System.Drawing.Point(3, 16);
            _cmdSampleFile_0.Name = "_cmdSampleFile_0";
            _cmdSampleFile_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            _cmdSampleFile_0.Size = new System.Drawing.Size(352, 23);
            _cmdSampleFile_0.TabIndex = 2;
            _cmdSampleFile_0.Text = "Select a sample data file";
            _cmdSampleFile_0.UseVisualStyleBackColor = true;
            picParseFixedLineContainer.BackColor = System.Drawing.SystemColors.Control;
            picParseFixedLineContainer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            picParseFixedLineContainer.Controls.Add(hscParseFixedLine);
            picParseFixedLineContainer.Controls.Add(picParseFixedLine);
            picParseFixedLineContainer.Cursor = System.Windows.Forms.Cursors.Default;
            picParseFixedLineContainer.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            picParseFixedLineContainer.ForeColor = System.Drawing.SystemColors.ControlText;
            picParseFixedLineContainer.Location = new System.Drawing.Point(20, 150);
            picParseFixedLineContainer.Name = "picParseFixedLineContainer";
            picParseFixedLineContainer.RightToLeft = System.Windows.Forms.RightToLeft.No;
            picParseFixedLineContainer.Size = new System.Drawing.Size(322, 92);
            picParseFixedLineContainer.TabIndex = 2;
            picParseFixedLineContainer.TabStop = true;
            picParseFixedLineContainer.Visible = false;
            hscParseFixedLine.Cursor = System.Windows.Forms.Cursors.Default;
            hscParseFixedLine.LargeChange = 1;
            hscParseFixedLine.Location = new System.Drawing.Point(0, 60);
            hscParseFixedLine.Maximum = 32767;
            hscParseFixedLine.Name = "hscParseFixedLine";
            hscParseFixedLine.RightToLeft = System.Windows.Forms.RightToLeft.No;
            hscParseFixedLine.Size = new System.Drawing.Size(322, 22);
            hscParseFixedLine.TabIndex = 13;
            hscParseFixedLine.TabStop = true;
            picParseFixedLine.BackColor = System.Drawing.SystemColors.Control;
            picParseFixedLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            picParseFixedLine.Cursor = System.Windows.Forms.Cursors.Default;
            picParseFixedLine.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            picParseFixedLine.ForeColor = System.Drawing.SystemColors.ControlText;
            picParseFixedLine.Location = new System.Drawing.Point(0, 0);
            picParseFixedLine.Name = "picParseFixedLine";
            picParseFixedLine.RightToLeft = System.Windows.Forms.RightToLeft.No;
            picParseFixedLine.Size = new System.Drawing.Size(192, 52);
            picParseFixedLine.TabIndex = 12;
            picParseFixedLine.TabStop = false;
            lstLocalFields.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            lstLocalFields.BackColor = System.Drawing.Color.White;
            lstLocalFields.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            lstLocalFields.Cursor = System.Windows.Forms.Cursors.Default;
            lstLocalFields.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            lstLocalFields.ForeColor = System.Drawing.Color.Black;
            lstLocalFields.ItemHeight = 14;
            lstLocalFields.Location = new System.Drawing.Point(3, 16);
            lstLocalFields.Name = "lstLocalFields";
            lstLocalFields.RightToLeft = System.Windows.Forms.RightToLeft.No;
            lstLocalFields.Size = new System.Drawing.Size(352, 338);
            lstLocalFields.TabIndex = 1;
            lstLocalFields.Visible = false;
            _cmdSampleFile_1.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            _cmdSampleFile_1.BackColor = System.Drawing.SystemColors.Control;
            _cmdSampleFile_1.Cursor = System.Windows.Forms.Cursors.Default;
            _cmdSampleFile_1.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            _cmdSampleFile_1.ForeColor = System.Drawing.SystemColors.ControlText;
            _cmdSampleFile_1.Location = new System.Drawing.Point(3, 434);
            _cmdSampleFile_1.Name = "_cmdSampleFile_1";
            _cmdSampleFile_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            _cmdSampleFile_1.Size = new System.Drawing.Size(132, 23);
            _cmdSampleFile_1.TabIndex = 5;
            _cmdSampleFile_1.Text = "&Next";
            _cmdSampleFile_1.UseVisualStyleBackColor = true;
            _cmdSampleFile_2.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            _cmdSampleFile_2.BackColor = System.Drawing.SystemColors.Control;
            _cmdSampleFile_2.Cursor = System.Windows.Forms.Cursors.Default;
            _cmdSampleFile_2.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            _cmdSampleFile_2.ForeColor = System.Drawing.SystemColors.ControlText;
            _cmdSampleFile_2.Location = new System.Drawing.Point(224, 434);
            _cmdSampleFile_2.Name = "_cmdSampleFile_2";
            _cmdSampleFile_2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            _cmdSampleFile_2.Size = new System.Drawing.Size(131, 23);
            _cmdSampleFile_2.TabIndex = 6;
            _cmdSampleFile_2.Text = "&Close";
            _cmdSampleFile_2.UseVisualStyleBackColor = true;
            _cmdSampleFile_2.Visible = false;
            lblDateFormat.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            lblDateFormat.BackColor = System.Drawing.SystemColors.Control;
            lblDateFormat.Cursor = System.Windows.Forms.Cursors.Default;
            lblDateFormat.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            lblDateFormat.ForeColor = System.Drawing.SystemColors.ControlText;
            lblDateFormat.Location = new System.Drawing.Point(3, 396);
            lblDateFormat.Name = "lblDateFormat";
            lblDateFormat.RightToLeft = System.Windows.Forms.RightToLeft.No;
            lblDateFormat.Size = new System.Drawing.Size(152, 22);
            lblDateFormat.TabIndex = 26;
            lblDateFormat.Text = "Date format";
            lblDateFormat.Visible = false;
            lblFixedValue.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            lblFixedValue.BackColor = System.Drawing.SystemColors.Control;
            lblFixedValue.Cursor = System.Windows.Forms.Cursors.Default;
            lblFixedValue.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            lblFixedValue.ForeColor = System.Drawing.SystemColors.ControlText;
            lblFixedValue.Location = new System.Drawing.Point(3, 370);
            lblFixedValue.Name = "lblFixedValue";
            lblFixedValue.RightToLeft = System.Windows.Forms.RightToLeft.No;
            lblFixedValue.Size = new System.Drawing.Size(138, 22);
            lblFixedValue.TabIndex = 22;
            lblFixedValue.Text = "Fixed value";
            fraCalnevioFields.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            fraCalnevioFields.BackColor = System.Drawing.SystemColors.Control;
            fraCalnevioFields.Controls.Add(ModifyTheListOfDataFieldsButton);
            fraCalnevioFields.Controls.Add(_cmdModifyAntibioticList_3);
            fraCalnevioFields.Controls.Add(lvCalnevioFields);
            fraCalnevioFields.Controls.Add(_cmdModifyAntibioticList_1);
            fraCalnevioFields.Controls.Add(DefineFieldButton);
            fraCalnevioFields.Controls.Add(_Label2_1);
            fraCalnevioFields.Controls.Add(_cmdModifyAntibioticList_0);
            fraCalnevioFields.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            fraCalnevioFields.ForeColor = System.Drawing.SystemColors.ControlText;
            fraCalnevioFields.Location = new System.Drawing.Point(12, 67);
            fraCalnevioFields.Name = "fraCalnevioFields";
            fraCalnevioFields.Padding = new System.Windows.Forms.Padding(0);
            fraCalnevioFields.RightToLeft = System.Windows.Forms.RightToLeft.No;
            fraCalnevioFields.Size = new System.Drawing.Size(335, 460);
            fraCalnevioFields.TabIndex = 0;
            fraCalnevioFields.TabStop = false;
            fraCalnevioFields.Text = "Data fields in the &new file";
            ModifyTheListOfDataFieldsButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            ModifyTheListOfDataFieldsButton.Location = new System.Drawing.Point(3, 347);
            ModifyTheListOfDataFieldsButton.Name = "ModifyTheListOfDataFieldsButton";
            ModifyTheListOfDataFieldsButton.Size = new System.Drawing.Size(329, 23);
            ModifyTheListOfDataFieldsButton.TabIndex = 2;
            ModifyTheListOfDataFieldsButton.Text = "&Modify the list of data fields";
            ModifyTheListOfDataFieldsButton.UseVisualStyleBackColor = true;
            _cmdModifyAntibioticList_3.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            _cmdModifyAntibioticList_3.BackColor = System.Drawing.SystemColors.Control;
            _cmdModifyAntibioticList_3.Cursor = System.Windows.Forms.Cursors.Default;
            _cmdModifyAntibioticList_3.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            _cmdModifyAntibioticList_3.ForeColor = System.Drawing.SystemColors.ControlText;
            _cmdModifyAntibioticList_3.Location = new System.Drawing.Point(218, 434);
            _cmdModifyAntibioticList_3.Name = "_cmdModifyAntibioticList_3";
            _cmdModifyAntibioticList_3.RightToLeft = System.Windows.Forms.RightToLeft.No;
            _cmdModifyAntibioticList_3.Size = new System.Drawing.Size(114, 23);
            _cmdModifyAntibioticList_3.TabIndex = 7;
            _cmdModifyAntibioticList_3.Text = "&Insert";
            _cmdModifyAntibioticList_3.UseVisualStyleBackColor = true;
            lvCalnevioFields.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            lvCalnevioFields.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] { ColumnHeader1 });
            lvCalnevioFields.Cursor = System.Windows.Forms.Cursors.Arrow;
            lvCalnevioFields.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            lvCalnevioFields.HideSelection = false;
            lvCalnevioFields.Location = new System.Drawing.Point(3, 16);
            lvCalnevioFields.MultiSelect = false;
            lvCalnevioFields.Name = "lvCalnevioFields";
            lvCalnevioFields.Size = new System.Drawing.Size(329, 325);
            lvCalnevioFields.TabIndex = 1;
            lvCalnevioFields.UseCompatibleStateImageBehavior = false;
            lvCalnevioFields.View = System.Windows.Forms.View.Details;
            ColumnHeader1.Name = "ColumnHeader1";
            ColumnHeader1.Text = "";
            ColumnHeader1.Width = 288;
            _cmdModifyAntibioticList_1.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            _cmdModifyAntibioticList_1.BackColor = System.Drawing.SystemColors.Control;
            _cmdModifyAntibioticList_1.Cursor = System.Windows.Forms.Cursors.Default;
            _cmdModifyAntibioticList_1.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            _cmdModifyAntibioticList_1.ForeColor = System.Drawing.SystemColors.ControlText;
            _cmdModifyAntibioticList_1.Location = new System.Drawing.Point(218, 405);
            _cmdModifyAntibioticList_1.Name = "_cmdModifyAntibioticList_1";
            _cmdModifyAntibioticList_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            _cmdModifyAntibioticList_1.Size = new System.Drawing.Size(114, 23);
            _cmdModifyAntibioticList_1.TabIndex = 5;
            _cmdModifyAntibioticList_1.Text = "&Delete";
            _cmdModifyAntibioticList_1.UseVisualStyleBackColor = true;
            DefineFieldButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            DefineFieldButton.BackColor = System.Drawing.SystemColors.Control;
            DefineFieldButton.Cursor = System.Windows.Forms.Cursors.Default;
            DefineFieldButton.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            DefineFieldButton.ForeColor = System.Drawing.SystemColors.ControlText;
            DefineFieldButton.Location = new System.Drawing.Point(3, 434);
            DefineFieldButton.Name = "DefineFieldButton";
            DefineFieldButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            DefineFieldButton.Size = new System.Drawing.Size(114, 23);
            DefineFieldButton.TabIndex = 6;
            DefineFieldButton.Text = "De&fine";
            DefineFieldButton.UseVisualStyleBackColor = true;
            _Label2_1.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            _Label2_1.BackColor = System.Drawing.SystemColors.Control;
            _Label2_1.Cursor = System.Windows.Forms.Cursors.Default;
            _Label2_1.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            _Label2_1.ForeColor = System.Drawing.SystemColors.ControlText;
            _Label2_1.Location = new System.Drawing.Point(3, 382);
            _Label2_1.Name = "_Label2_1";
            _Label2_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            _Label2_1.Size = new System.Drawing.Size(329, 20);
            _Label2_1.TabIndex = 3;
            _Label2_1.Text = "Antibiotics";
            _cmdModifyAntibioticList_0.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            _cmdModifyAntibioticList_0.BackColor = System.Drawing.SystemColors.Control;
            _cmdModifyAntibioticList_0.Cursor = System.Windows.Forms.Cursors.Default;
            _cmdModifyAntibioticList_0.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            _cmdModifyAntibioticList_0.ForeColor = System.Drawing.SystemColors.ControlText;
            _cmdModifyAntibioticList_0.Location = new System.Drawing.Point(3, 405);
            _cmdModifyAntibioticList_0.Name = "_cmdModifyAntibioticList_0";
            _cmdModifyAntibioticList_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            _cmdModifyAntibioticList_0.Size = new System.Drawing.Size(114, 23);
            _cmdModifyAntibioticList_0.TabIndex = 4;
            _cmdModifyAntibioticList_0.Text = "&Add";
            _cmdModifyAntibioticList_0.UseVisualStyleBackColor = true;
            OkButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
            OkButton.BackColor = System.Drawing.SystemColors.Control;
            OkButton.Cursor = System.Windows.Forms.Cursors.Default;
            OkButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            OkButton.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            OkButton.ForeColor = System.Drawing.SystemColors.ControlText;
            OkButton.Location = new System.Drawing.Point(620, 12);
            OkButton.Name = "OkButton";
            OkButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            OkButton.Size = new System.Drawing.Size(128, 23);
            OkButton.TabIndex = 3;
            OkButton.Text = "&OK";
            OkButton.UseVisualStyleBackColor = true;
            InstructionsSplitContainer.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            InstructionsSplitContainer.Location = new System.Drawing.Point(12, 12);
            InstructionsSplitContainer.Name = "InstructionsSplitContainer";
            InstructionsSplitContainer.Panel1.Controls.Add(_Label1_0);
            InstructionsSplitContainer.Panel1MinSize = 20;
            InstructionsSplitContainer.Panel2.Controls.Add(_Label1_3);
            InstructionsSplitContainer.Panel2.Controls.Add(_Label1_2);
            InstructionsSplitContainer.Panel2MinSize = 20;
            InstructionsSplitContainer.Size = new System.Drawing.Size(602, 49);
            InstructionsSplitContainer.SplitterDistance = 291;
            InstructionsSplitContainer.SplitterWidth = 1;
            InstructionsSplitContainer.TabIndex = 29;
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 14F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            BackColor = System.Drawing.SystemColors.Control;
            CancelButton = OkButton;
            ClientSize = new System.Drawing.Size(760, 539);
            Controls.Add(InstructionsSplitContainer);
            Controls.Add(cmdMatchFields);
            Controls.Add(fraLocalFields);
            Controls.Add(fraCalnevioFields);
            Controls.Add(OkButton);
            Cursor = System.Windows.Forms.Cursors.Default;
            Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            ForeColor = System.Drawing.SystemColors.WindowText;
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            Location = new System.Drawing.Point(5, 25);
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmConfigFields";
            ShowInTaskbar = false;
            StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            Text = "DataFields";
            fraLocalFields.ResumeLayout(false);
            fraLocalFields.PerformLayout();
            picParseFixedLineContainer.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(picParseFixedLine)).EndInit();
            fraCalnevioFields.ResumeLayout(false);
            InstructionsSplitContainer.Panel1.ResumeLayout(false);
            InstructionsSplitContainer.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(InstructionsSplitContainer)).EndInit();
            InstructionsSplitContainer.ResumeLayout(false);
            ResumeLayout(false);
        }

        /// <summary>
        /// The field list view's DoubleClick and SelectedIndexChanged are moved together whenever
        /// the control is replaced.
        /// </summary>
        internal virtual ListView lvCalnevioFields
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _lvCalnevioFields;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set
            {
                // SelectedIndexChanged drives the date combo and the antibiotic buttons, so it
                // must stay attached for the button states to follow the selection.
                EventHandler withEventsField_DoubleClick = lvCalnevioFields_DoubleClick;
                EventHandler withEventsField_SelectedIndexChanged = lvCalnevioFields_SelectedIndexChanged;
                if (_lvCalnevioFields != null)
                {
                    _lvCalnevioFields.DoubleClick -= withEventsField_DoubleClick;
                    _lvCalnevioFields.SelectedIndexChanged -= withEventsField_SelectedIndexChanged;
                }

                _lvCalnevioFields = value;
                if (_lvCalnevioFields != null)
                {
                    _lvCalnevioFields.DoubleClick += withEventsField_DoubleClick;
                    _lvCalnevioFields.SelectedIndexChanged += withEventsField_SelectedIndexChanged;
                }
            }
        }

        internal virtual ColumnHeader ColumnHeader1
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _ColumnHeader1;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set => _ColumnHeader1 = value;
        }

        internal virtual SplitContainer InstructionsSplitContainer
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _InstructionsSplitContainer;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set => _InstructionsSplitContainer = value;
        }

        /// <summary>
        /// Its Click opens the field-list editor and then rebuilds the left list.
        /// </summary>
        internal virtual Button ModifyTheListOfDataFieldsButton
        {
            [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            get => _ModifyTheListOfDataFieldsButton;

            [MethodImpl(MethodImplOptions.Synchronized | MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
            set
            {
                EventHandler withEventsField_Click = ModifyTheListOfDataFieldsButton_Click;
                if (_ModifyTheListOfDataFieldsButton != null)
                    _ModifyTheListOfDataFieldsButton.Click -= withEventsField_Click;
                _ModifyTheListOfDataFieldsButton = value;
                if (_ModifyTheListOfDataFieldsButton != null)
                    _ModifyTheListOfDataFieldsButton.Click += withEventsField_Click;
            }
        }
        #endregion

        /// <summary>
        /// Hooked through the txtFixedValue property but empty, so typing stores nothing until
        /// MatchFields runs.
        /// </summary>
        private void txtFixedValue_TextChanged(object sender, EventArgs e)
        {
        }

        private void _cmdSampleFile_0_Click(object sender, EventArgs e)
        {
            // Filled by LoadSampleFile through its ref parameters; fileName becomes the frame
            // caption on success.
            string fileName = string.Empty;
            string path = string.Empty;
            string sheetName = string.Empty;
            // False covers cancel, a missing file, a cancelled sheet choice and a sheet that
            // cannot be found.
            bool success = LoadSampleFile(ref path, ref fileName, ref sheetName);
            if (success)
            {
                // Next is enabled only while the text reader has more data. Non-text formats leave
                // it as it is.
                if (SampleTextFileReader is object)
                    _cmdSampleFile_1.Enabled = !SampleTextFileReader.EndOfData;
                // Instructions switch from "select a file" to the matching help once a file is
                // open.
                InstructionsSplitContainer.Panel1Collapsed = true;
                // Shows the matching instructions and hides the "select a file" panel.
                InstructionsSplitContainer.Panel2Collapsed = false;
                // The frame caption now shows the sample file name in place of the translated
                // heading.
                fraLocalFields.Text = fileName;
            }
            else
            {
                // On failure the "select a file" instructions stay in view.
                InstructionsSplitContainer.Panel1Collapsed = false;
                InstructionsSplitContainer.Panel2Collapsed = true;
            }
        }

        private void _cmdSampleFile_1_Click(object sender, EventArgs e)
        {
            // Next is enabled only while the text reader has data left; for non-text formats it
            // keeps its current state.
            ReadNextRecord();
            if (SampleTextFileReader is object)
                _cmdSampleFile_1.Enabled = !SampleTextFileReader.EndOfData;
        }

        private void _cmdSampleFile_2_Click(object sender, EventArgs e)
        {
            // Closing the sample restores the select-file button and hides the sample controls.
            CloseSampleFile();
            // The instructions return to "select a file", the same as after a failed load.
            InstructionsSplitContainer.Panel1Collapsed = false;
            InstructionsSplitContainer.Panel2Collapsed = true;
        }

        private void ModifyTheListOfDataFieldsButton_Click(object sender, EventArgs e)
        {
            // The editor is shown modally over this form and disposed when it closes.
            using (var f = new frmConfigFieldsList())
                FormHelper.ShowModalChild(this, f, false, FormStartPosition.CenterParent);
            // Re-evaluate before regenerating field list, as user may have addded or remvoed data fields.
            CountDisplayFields();
            // Recounting first moves m_FirstAntibioticField, which the list rebuild and all later
            // antibiotic row arithmetic rely on.
            DisplayCalnevioFieldList();
        }
    }
}
