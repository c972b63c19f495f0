/*
 * Edits one isolate selection criterion for a single data field and writes it into the shared
 * Globals.s_criteria or Globals.s_drugCriteriaAbridged arrays. A caller first runs LoadForm to
 * supply the field table, the field index and the antibiotic number. Form_Load_Handler then shows
 * one of four panels (numeric range, code list, date range or antibiotic result list), fills its
 * value lists and copies in any saved criterion for the same field. Move buttons, double-clicks
 * and the Enter key shift values between the candidate and selected lists. cmdOK_Click then picks
 * or appends a slot and stores the values and display text, or flags the criterion for removal,
 * which the caller reads through RetrieveFormOptions.
 */
#pragma warning disable IDE0079
#pragma warning disable RS0030
#pragma warning disable RS0051
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Extensions = TorroTec.Misc;
using Resources = TorroTec.TorroTec_Resources.Resources;
using TorroTec;
using System.Collections.Generic;

namespace CALNEVIO
{
    partial class IsolateCriteriaEditor
    {
        #region Initialization/Termination

        /// <summary>
        /// Builds only the designer controls. The field table and criterion settings arrive later
        /// through LoadForm, and they must arrive before the Load event runs.
        /// </summary>
        public IsolateCriteriaEditor()
        {
            InitializeComponent();
        }


        #region Upgrade Support

        /// <summary>
        /// Disposes the designer's component container, which owns ToolTip1, before the base form
        /// releases its controls.
        /// </summary>
        protected override void Dispose( bool Disposing )
        {
            // components is null if InitializeComponent never ran, so the null test keeps Dispose
            // from being called on nothing.
            if ( Disposing && components is not null )
            {
                components.Dispose();
            }
            base.Dispose( Disposing );
        }

        #endregion

        #endregion

        #region "Form fields"

        // Data field names, types, and number from the VariableInfo table
        private TorroTec.DataField[] _isolateCriteriaDataFields;
        /// <summary>
        /// Index into _isolateCriteriaDataFields for the field being edited. The value -1 selects
        /// the special range criterion, which has no row in the table and is named LOS_HOSP in
        /// Form_Load_Handler.
        /// </summary>
        private int _currentFieldNumber;
        /// <summary>
        /// Index into Globals.s_labDrugs. It supplies the drug code shown in the value prompt and
        /// is stored as AntibioticNumber on a saved drug criterion.
        /// </summary>
        private int _currentAntibioticNumber;
        /// <summary>
        /// Name used in the panel headers and passed by ref to UpdateValueList when the
        /// extended-list or Group checkbox reloads candidates. For antibiotic fields it is the
        /// converted drug code, not the raw dbName.
        /// </summary>
        private string _criteriaFieldName;
        private bool _enableExcludeOption;
        /// <summary>
        /// True when Form_Load_Handler found a saved criterion for this field. cmdOK_Click then
        /// reuses _currentCriterionNumber instead of appending a slot, and treats empty input as
        /// removal.
        /// </summary>
        private bool _editMode;
        /// <summary>
        /// Slot in Globals.s_criteria, or in Globals.s_drugCriteriaAbridged for antibiotic fields,
        /// found while loading. It is only meaningful while _editMode is true.
        /// </summary>
        private int _currentCriterionNumber;
        /// <summary>
        /// Set by cmdOK_Click only when an existing criterion was emptied. It is handed to the
        /// caller through RetrieveFormOptions.
        /// </summary>
        private bool _removeThisCriterion;
        /// <summary>
        /// Passed by ref to SearchValueList on every search keystroke, so it carries whatever that
        /// call leaves from one keystroke to the next.
        /// </summary>
        private string _previousSearchText;

        /// <summary>
        /// Result of the last UpdateValueList call, or true for antibiotic fields. When false,
        /// typed codes are accepted without lookup and the antibiotic --&gt; button does nothing.
        /// </summary>
        private bool FieldHasCodeList { get; set; }

        #endregion

        #region Translations

        /// <summary>
        /// Apply translations specific to this screen
        /// </summary>
        protected override void ApplyTranslations()
        {
            // Text
            this.Text = TorroTec.TorroTec_Resources.Resources.Isolates;

            // Control text
            NumericRangeIncludeRadioButton.Text = TorroTec.TorroTec_Resources.Resources.Include1;
            // The three panels each have their own Include/Exclude pair, so the same two resources
            // are applied to every pair separately.
            NumericRangeExcludeRadioButton.Text = TorroTec.TorroTec_Resources.Resources.Exclude;
            LessThanOrEqualLabel.Text = TorroTec.TorroTec_Resources.Resources.LessThanOrEquals1;
            GreaterThanOrEqualLabel.Text = TorroTec.TorroTec_Resources.Resources.GreaterThanOrEqual1;
            DateRangeExcludeRadioButton.Text = TorroTec.TorroTec_Resources.Resources.Exclude;
            DateRangeIncludeRadioButton.Text = TorroTec.TorroTec_Resources.Resources.Include1;
            StartDateLabel.Text = TorroTec.TorroTec_Resources.Resources.StartDate;
            EndDateLabel.Text = TorroTec.TorroTec_Resources.Resources.EndDate;
            DoubleClickingInstructionsLabel.Text = TorroTec.TorroTec_Resources.Resources.YouMayMakeYourSelectionsByDoubleClicking;
            Cancel_Button.Text = TorroTec.TorroTec_Resources.Resources.Cancel1;
            OkButton.Text = TorroTec.TorroTec_Resources.Resources.OK1;
            MultiValueIncludeRadioButton.Text = TorroTec.TorroTec_Resources.Resources.Include1;
            MultiValueExcludeRadioButton.Text = TorroTec.TorroTec_Resources.Resources.Exclude;
            UseExtendedListCheckbox.Text = TorroTec.TorroTec_Resources.Resources.ExtendedList1;
            CodeLabel.Text = TorroTec.TorroTec_Resources.Resources.Code;
            SearchLabel.Text = TorroTec.TorroTec_Resources.Resources.Search;
            DoubleClickingInstructionsLabel_2.Text = TorroTec.TorroTec_Resources.Resources.MakeYourSelectionsByDoubleClickingOrByTypingTheCodes;
            GroupCheckbox.Text = TorroTec.TorroTec_Resources.Resources.Group;
        }

        #endregion

        /// <summary>
        /// Loads the form with data field information.
        /// </summary>
        public void LoadForm( ref string[] TheDataFieldNames, ref string[] TheDataFieldTypes, ref int[] TheDataFieldLengths
        , ref string[] TheDataFieldDescriptions, ref int CurrentFieldNumber, ref int CurrentAntibioticNumber, ref bool EnableExcludeOption )
        {
            // Save the data field array
            string[] tempRefParam = TheDataFieldNames;
            // PutDataFieldInfoInVariable takes all its arrays by ref, so they go through locals,
            // and whatever the call leaves in them is copied back to the caller's ref parameters.
            string[] tempRefParam2 = TheDataFieldTypes;
            int[] tempRefParam3 = TheDataFieldLengths;
            string[] tempRefParam4 = TheDataFieldDescriptions;
            // Builds _isolateCriteriaDataFields from the four parallel arrays. Every later lookup
            // by _currentFieldNumber indexes this result.
            modDatabaseTools.PutDataFieldInfoInVariable( ref _isolateCriteriaDataFields, ref tempRefParam, ref tempRefParam2, ref tempRefParam3, ref tempRefParam4 );
            TheDataFieldNames = tempRefParam;
            TheDataFieldTypes = tempRefParam2;
            TheDataFieldLengths = tempRefParam3;
            TheDataFieldDescriptions = tempRefParam4;

            // Get the field number of the criteria field
            _currentFieldNumber = CurrentFieldNumber;
            // Form_Load_Handler reads these values, so LoadForm has to run before the form is
            // shown.
            _currentAntibioticNumber = CurrentAntibioticNumber;

            // Becomes the initial checked state of all three Exclude buttons at load time, before
            // any saved criterion can override it.
            _enableExcludeOption = EnableExcludeOption;
        }

        /// <summary>
        /// Runs on Load. It fills the fixed result list, chooses and positions the panel for the
        /// field type, sizes the form around it and labels the field in every header. It then
        /// searches the saved criteria to prefill the controls. Errors go to SystemErrorHandler,
        /// and the cursor is reset to the arrow in every case.
        /// </summary>
        private void Form_Load_Handler( object eventSender, EventArgs eventArgs )
        {
            try
            {
                int i, j, k, imax;

                string displayLine = string.Empty;
                short abxCode;
                float abxValue;
                string antibioticName = string.Empty;
                int tempNumTxtValues = 0;
                string[] tempArrayTxtValues = [];
                string textValueName = string.Empty;
                bool retrieveInfo = false;

                // The order of these twelve entries is part of the stored data: the selected index
                // is saved as the result code. Resistant through NonResistant are 0-4, the
                // operators > < = >= <= are 5-9, Tested is 10 and NotTested is 11. Reordering them
                // changes the meaning of every saved drug criterion.
                lstAntibioticValues.Items.Add( Resources.Resistant );
                lstAntibioticValues.Items.Add( Resources.Intermediate );
                lstAntibioticValues.Items.Add( Resources.Susceptible );
                lstAntibioticValues.Items.Add( Resources.NonSusceptible );
                lstAntibioticValues.Items.Add( Resources.NonResistant );
                // Each operator entry starts with its symbol followed by a space. The load code
                // keeps only the text before the first space, so this entry shows as ">".
                lstAntibioticValues.Items.Add( "> " + " " + Resources.GreaterThan + "..." );
                lstAntibioticValues.Items.Add( "< " + " " + Resources.LessThan + "..." );
                lstAntibioticValues.Items.Add( "= " + " " + Resources.Equals_ + "..." );
                lstAntibioticValues.Items.Add( ">= " + Resources.GreaterThanOrEquals + "..." );
                lstAntibioticValues.Items.Add( "<= " + Resources.LessThanOrEquals + "..." );
                lstAntibioticValues.Items.Add( Resources.Tested );
                lstAntibioticValues.Items.Add( Resources.NotTested );
                // All four panels start hidden. Only the panel chosen below is made visible, after
                // the layout is set.
                fraTextCriteria.Visible = false;
                fraTextRangeCriteria.Visible = false;
                fraAntibioticCriteria.Visible = false;
                fraDateCriteria.Visible = false;

                // Fallback used when no branch below picks a panel. The button layout then
                // measures this empty panel, which is never added to the form.
                Panel tempPanel = new();
                Panel tempFrame = fraTextCriteria;
                // The other three panels are moved onto fraTextCriteria's top-left corner.
                // Whichever panel is shown then sits in the same spot, and the button layout can
                // rely on its Top and Left.
                fraDateCriteria.Top = tempFrame.Top;
                fraDateCriteria.Left = tempFrame.Left;
                fraTextRangeCriteria.Top = tempFrame.Top;
                fraTextRangeCriteria.Left = tempFrame.Left;
                fraAntibioticCriteria.Top = tempFrame.Top;
                fraAntibioticCriteria.Left = tempFrame.Left;
                // The designer leaves the control names as text in these boxes. Clearing them
                // makes a new criterion start blank, and only saved values are filled back in
                // further down.
                txtStartTextRange.Text = string.Empty;
                txtEndTextRange.Text = string.Empty;
                txtStartDateCriterion.Text = string.Empty;
                txtEndDateCriterion.Text = string.Empty;

                // The -1 criterion reuses the numeric range panel but hides its list box, so only
                // the start and end boxes and the radio buttons remain.
                if ( _currentFieldNumber == -1 )
                {
                    // This is the SpecimenNum
                    tempPanel = fraTextRangeCriteria;
                    lstTextRangeCriteria.Visible = false;
                }
                else
                {
                    // A ref to the array element, so the ref arguments dbName, dbType and dbLength
                    // given to UpdateValueList refer to the stored field itself.
                    ref var argField1 = ref _isolateCriteriaDataFields[_currentFieldNumber];
                    var tempDataFieldType = argField1.dbType ?? "";
                    // The ?? "" on both sides makes a null type or constant compare as an empty
                    // string instead of null.
                    if ( tempDataFieldType == ( FieldTypes.Text ?? "" ) )
                    {
                        // The extended-list checkbox is shown for the organism field, and for the
                        // specimen type field only when the laboratory country code is "ARG". It
                        // is hidden for every other field.
                        if ( ( argField1.dbName ?? "" ) == ( CommonFields.Microbiology.Organism ?? "" ) )
                        {
                            this.UseExtendedListCheckbox.Visible = true;
                        }
                        // Display the checkbox for the extended list of specimen types for Elretia- Klebsiella
                        else if ( ( argField1.dbName ?? "" ) == ( CommonFields.Specimen.SpecimenType ?? "" ) && Globals.Laboratory.CountryCode == "ARG" )
                        {
                            this.UseExtendedListCheckbox.Visible = true;
                        }
                        else
                        {
                            this.UseExtendedListCheckbox.Visible = false;
                        }

                        // Age is entered as a start and end value in the range panel. Its list box
                        // is still filled by UpdateValueList, whose result also sets
                        // FieldHasCodeList.
                        if ( ( argField1.dbName ?? "" ) == ( CommonFields.Origin.Age ?? "" ) )
                        {
                            // Age is a range that doesn't depend on a translation
                            tempPanel = fraTextRangeCriteria;


                            var argdataDescription = TorroTec.DynamicTranslator.DataField( argField1.Description );
                            var argspeciesType = "HUMAN";
                            var argshowEmpty = false;
                            var argdictionary = "";
                            var argvalueList = lstTextRangeCriteria;
                            // The checkbox state is passed as its enum number in text: "0" when
                            // unchecked and "1" when checked. The list that is built therefore
                            // follows the extended-list choice.
                            var argsResult = ( (int)this.UseExtendedListCheckbox.CheckState ).ToString();
                            TorroTec.DoubleBufferedDataGridView argvalueGridView = null;
                            FieldHasCodeList = modConfigurationRoutines.UpdateValueList( ref _currentFieldNumber, ref _isolateCriteriaDataFields, ref argField1.dbName, ref argField1.dbType, ref argdataDescription, argvalueList, argsResult, ref argField1.dbLength, ref argspeciesType, ref argshowEmpty, ref argdictionary, null, ref argvalueGridView, false );
                        }
                        else
                        {
                            // Determine what value list if any applies for this field
                            tempPanel = fraTextCriteria;
                            // The entry box is shown and focused so the user can type a code at
                            // once and press Enter, which goes to txtTextCriterion_KeyPress.
                            textCodeEntryBox.Visible = true;

                            textCodeEntryBox.Select();

                            textCodeEntryBox.Focus();


                            var argdataDescription1 = TorroTec.DynamicTranslator.DataField( argField1.Description );
                            var argspeciesType1 = "HUMAN";
                            var argshowEmpty1 = false;
                            var argdictionary1 = "";
                            var argvalueList1 = candidateValueList;
                            var argsResult1 = ( (int)this.UseExtendedListCheckbox.CheckState ).ToString();
                            TorroTec.DoubleBufferedDataGridView valueGridView = null;
                            // Fills candidateValueList. AddTextCriterionToList later looks up
                            // typed codes in candidateValueList.Tag and throws unless that Tag
                            // holds a List<string>.
                            FieldHasCodeList = modConfigurationRoutines.UpdateValueList( ref _currentFieldNumber, ref _isolateCriteriaDataFields, ref argField1.dbName, ref argField1.dbType, ref argdataDescription1, argvalueList1, argsResult1, ref argField1.dbLength, ref argspeciesType1, ref argshowEmpty1, ref argdictionary1, null, ref valueGridView, false );
                        }
                        // The Group checkbox is shown only for the animal species field. Toggling
                        // it reloads the candidates through GroupCheckbox_CheckedChanged.
                        if ( ( argField1.dbName ?? "" ) == ( VetFields.AnimalSpecies ?? "" ) )
                        {
                            GroupCheckbox.Visible = true;
                        }
                        // When candidates exist, the instructions, Code and Search labels and the
                        // search box are shown. When there are none, only free typing is left, so
                        // the search controls are hidden and the entry box moves to where the Code
                        // label starts.
                        if ( candidateValueList.Items.Count > 0 )
                        {
                            DoubleClickingInstructionsLabel_2.Visible = true;
                            CodeLabel.Visible = true;
                            SearchLabel.Visible = true;
                            txtSearchValue.Visible = true;
                        }
                        else
                        {
                            textCodeEntryBox.Left = CodeLabel.Left;
                            CodeLabel.Visible = false;
                            SearchLabel.Visible = false;
                            txtSearchValue.Visible = false;
                        }
                        // Starts with no candidate highlighted and an empty code box, whatever the
                        // list filling left behind.
                        candidateValueList.SelectedIndex = -1;
                        textCodeEntryBox.Text = string.Empty;
                    }
                    else if ( tempDataFieldType == ( FieldTypes.Date_ ?? "" ) )
                    {
                        // Date fields use the date panel, and its header label is set to 35 pixels
                        // high.
                        tempPanel = fraDateCriteria;
                        fraTextCriteria.Visible = false;
                        DateRangeDataFieldNameLabel.Height = 35;
                    }
                    else if ( tempDataFieldType == ( FieldTypes.Antibiotic ?? "" ) )
                    {
                        tempPanel = fraAntibioticCriteria;
                        // Result index 0 is preselected, so pressing --> or Enter straight away
                        // adds that entry.
                        lstAntibioticValues.SelectedIndex = 0;
                        // Antibiotic fields never call UpdateValueList, so FieldHasCodeList is
                        // forced true here. Otherwise cmdMoveAbxRight_Click would return without
                        // adding anything.
                        FieldHasCodeList = true;
                    }
                }
                Button tempButton = Cancel_Button;
                // Places Cancel half a button height below the panel. With the designer sizes and
                // the code-list panel (Top 7, Height 293, button Height 20), Top = 7 + 293 + 10 =
                // 310.
                tempButton.Top = (int)Math.Round( tempPanel.Top + tempPanel.Height + ( OkButton.Height ) / 2.0d );
                // Right-aligns Cancel 10 pixels inside the panel's right edge. For the code-list
                // panel this is 8 + 559 - 96 - 10 = 461.
                tempButton.Left = tempPanel.Left + tempPanel.Width - tempButton.Width - 10;
                // OK sits left of Cancel with a gap of a quarter of its width: 461 - 95 - 23.75 =
                // 342.25, which rounds to 342.
                OkButton.Left = (int)Math.Round( Cancel_Button.Left - OkButton.Width - ( OkButton.Width ) * 0.25 );
                OkButton.Top = Cancel_Button.Top;
                // The form is sized from the button positions, for example width 461 + 96 + 30 =
                // 587 and height 310 + 20 + 55 = 385, and is then centered on screen.
                this.Width = Cancel_Button.Right + 30;
                this.Height = Cancel_Button.Bottom + 55;
                this.CenterToScreen();

                // Clear all variables
                selectedCriterionList.Items.Clear();
                lstAntibioticCriteriaDisplay.Items.Clear();

                // The chosen panel is made visible only now, after its position and the buttons
                // are settled.
                tempPanel.Visible = true;

                // Add the data field name
                if ( _currentFieldNumber == -1 )
                {
                    // The -1 criterion has no row in the field table, so its name and its
                    // translated description are fixed here.
                    _criteriaFieldName = "LOS_HOSP";
                    displayLine = _criteriaFieldName + " - " + DynamicTranslator.DataField( "Hospital day" );
                }
                else
                {
                    if ( ( _isolateCriteriaDataFields[_currentFieldNumber].dbType ?? "" ) == ( FieldTypes.Antibiotic ?? "" ) )
                    {
                        {
                            string argDrugCodeCompleteDisplay = "";
                            string argdisplayName = string.Empty;
                            string argName = string.Empty;
                            // For antibiotic fields the stored dbName goes through
                            // GetDrugCodeCompleteDisplayFromCalnevioCodeComplete. Its return value
                            // becomes the field name used in the headers and by the checkbox
                            // reload handlers.
                            _criteriaFieldName = modConfigurationRoutines.GetDrugCodeCompleteDisplayFromCalnevioCodeComplete( ref _isolateCriteriaDataFields[_currentFieldNumber].dbName, ref argDrugCodeCompleteDisplay, ref argdisplayName, ref argName );
                        }
                    }
                    else
                    {
                        _criteriaFieldName = _isolateCriteriaDataFields[_currentFieldNumber].dbName;
                    }
                    displayLine = _criteriaFieldName + " - " + DynamicTranslator.DataField( _isolateCriteriaDataFields[_currentFieldNumber].Description );
                }
                // All four header labels get the same text, so the field is named whichever panel
                // is visible.
                MultiValueDataFieldNameLabel.Text = displayLine;
                DateRangeDataFieldNameLabel.Text = displayLine;
                AbxDataFieldNameLabel.Text = displayLine;
                NumericRangeDataFieldNameLabel.Text = displayLine;

                // The caller's Exclude default is applied to every panel. A saved criterion can
                // only switch Exclude on further down, never off.
                DateRangeExcludeRadioButton.Checked = _enableExcludeOption;
                MultiValueExcludeRadioButton.Checked = _enableExcludeOption;
                NumericRangeExcludeRadioButton.Checked = _enableExcludeOption;

                // Find out if this is a new or existing criterion
                _currentCriterionNumber = 0;
                // These defaults mean "new criterion" unless one of the searches below finds a
                // saved one.
                _editMode = false;

                // See if there are criteria for this data field already
                imax = Information.UBound( Globals.s_criteria, 1 );
                // s_criteria is scanned from index 1 to its upper bound, so slot 0 is never
                // treated as a criterion. The first match wins and ends the loop.
                for ( i = 1; i <= imax; i++ )
                {
                    retrieveInfo = false;
                    if ( _currentFieldNumber == -1 )
                    {
                        // Search for this was clicked
                        if ( Globals.s_criteria[i].VariableFieldNumber == -1 )
                        {
                            _currentCriterionNumber = i;
                            _editMode = true;
                            retrieveInfo = true;
                            break;
                        }
                    }
#pragma warning disable IDE0045 // Convert to conditional expression
                    else if ( Globals.s_criteria[i].VariableFieldNumber > 0 )
                    {
                        // There might be an edit screen for this
                        if ( ( _isolateCriteriaDataFields[_currentFieldNumber].dbName ?? "" ) == ( _isolateCriteriaDataFields[Globals.s_criteria[i].VariableFieldNumber].dbName ?? "" ) )
                        {
                            // Matching is by field name, not field index, so a criterion saved
                            // under another index with the same name is still found. Entries with
                            // field number 0 never match because of the > 0 test.
                            _currentCriterionNumber = i;
                            _editMode = true;
                            retrieveInfo = true;
                            break;
                        }
                    }
#pragma warning restore IDE0045 // Convert to conditional expression
                }

                // Retrieve the old criteria for editing, if any
                if ( retrieveInfo )
                {
                    ref var argCriteria = ref Globals.s_criteria[_currentCriterionNumber];
                    if ( argCriteria.VariableFieldNumber == -1 )
                    {
                        // Val reads the leading number of the stored text. A stored 999 is the
                        // open end that cmdOK_Click writes for a blank end box, so that value is
                        // left out of the box rather than shown.
                        if ( Conversion.Val( argCriteria.StartTextRange ) != 999.0d )
                        {
                            txtStartTextRange.Text = argCriteria.StartTextRange;
                        }
                        if ( Conversion.Val( argCriteria.EndTextRange ) != 999.0d )
                        {
                            txtEndTextRange.Text = argCriteria.EndTextRange;
                        }

                        // A saved Exclude choice checks the range Exclude button even when the
                        // caller's default was Include.
                        if ( argCriteria.ExcludeIsolate )
                        {
                            NumericRangeExcludeRadioButton.Checked = true;
                        }
                    }
                    else
                    {
                        // The type comes from the criterion's own field number, which matched the
                        // current field by name during the search.
                        var dataFieldType = _isolateCriteriaDataFields[argCriteria.VariableFieldNumber].dbType ?? "";
                        if ( dataFieldType == ( FieldTypes.Text ?? "" ) )
                        {
                            if ( ( _isolateCriteriaDataFields[_currentFieldNumber].dbName ?? "" ) == ( CommonFields.Origin.Age ?? "" ) )
                            {
                                // 150 is the open upper age that cmdOK_Click writes for a blank
                                // end, so a stored 150 is not shown in either box.
                                if ( Conversion.Val( argCriteria.StartAge ) != 150.0d )
                                {
                                    txtStartTextRange.Text = argCriteria.StartAge;
                                }
                                if ( Conversion.Val( argCriteria.EndAge ) != 150.0d )
                                {
                                    txtEndTextRange.Text = argCriteria.EndAge;
                                }

                                if ( argCriteria.ExcludeIsolate )
                                {
                                    NumericRangeExcludeRadioButton.Checked = true;
                                }
                            }
                            else
                            {
                                // TextValues holds the codes separated by tabs, with a leading and
                                // a trailing tab, as cmdOK_Click builds it. For example
                                // "\tA\tB\t". Empty pieces are skipped below.
                                Extensions.ParseDelimitedLine( argCriteria.TextValues, "\t", false, ref tempNumTxtValues, ref tempArrayTxtValues, 0, true );
                                k = tempNumTxtValues;
                                for ( j = 1; j <= k; j++ )
                                {
                                    if ( !string.IsNullOrEmpty( tempArrayTxtValues[j] ) )
                                    {
                                        // When the candidate list has real entries, each saved
                                        // code is looked up to restore its description. Candidate
                                        // entries have the form code, tab, description.
                                        if ( candidateValueList.Items.Count > 0 && !string.IsNullOrEmpty( candidateValueList.Items[0].ToString() ) )
                                        {
                                            textValueName = tempArrayTxtValues[j];
                                            var imax1 = candidateValueList.Items.Count - 1;
                                            // Reuses i from the criteria search, which is no
                                            // longer needed once that search has finished.
                                            for ( i = 0; i <= imax1; i++ )
                                            {
                                                string tempItem = candidateValueList.Items[i].ToString();
                                                if ( tempItem.Contains( "\t" ) )
                                                {
                                                    string[] tempSplit = tempItem.Split( '\t' );
                                                    // For example, saved code "AB" and candidate
                                                    // "AB\tSome name" give textValueName "Some name". If
                                                    // no candidate matches, textValueName stays the code
                                                    // itself and the selected line reads "AB\tAB".
                                                    if ( string.Equals( tempSplit[0].Trim() ?? "", tempArrayTxtValues[j] ?? "" ) )
                                                    {
                                                        // Skip(1) rejoins everything after the first tab, so
                                                        // a description that itself contains tabs is kept
                                                        // whole.
                                                        textValueName = string.Join( "\t", tempSplit.Skip( 1 ) );
                                                        break;
                                                    }
                                                }
                                            }

                                            selectedCriterionList.Items.Add( tempArrayTxtValues[j] + "\t" + textValueName );
                                        }
                                        else
                                        {
                                            // Without usable candidates, the code is added with
                                            // only a trailing tab and no description.
                                            selectedCriterionList.Items.Add( tempArrayTxtValues[j] + "\t" );
                                        }
                                    }
                                }
                                if ( argCriteria.ExcludeIsolate )
                                {
                                    MultiValueExcludeRadioButton.Checked = true;
                                }
                            }
                        }
                        else if ( dataFieldType == ( FieldTypes.Date_ ?? "" ) )
                        {
                            // Year 100 and year 9999 are the open start and end dates cmdOK_Click
                            // stores for blank boxes, so they are not shown when editing.
                            if ( Information.IsDate( argCriteria.StartDate ) && DateAndTime.Year( argCriteria.StartDate ) != 100 )
                            {
                                // Shown in the same day, abbreviated-month, four-digit-year form
                                // that DateTextBoxFormatHandler produces when Enter is pressed.
                                txtStartDateCriterion.Text = DateTimeExtensions.ToInvarientString( argCriteria.StartDate, "d-MMM-yyyy" );
                            }
                            if ( Information.IsDate( argCriteria.EndDate ) && DateAndTime.Year( argCriteria.EndDate ) != 9999 )
                            {
                                txtEndDateCriterion.Text = DateTimeExtensions.ToInvarientString( argCriteria.EndDate, "d-MMM-yyyy" );
                            }
                            if ( argCriteria.ExcludeIsolate )
                            {
                                DateRangeExcludeRadioButton.Checked = true;
                            }
                        }
                    }
                }

                // Retrieve the old criteria for editing, if any
                k = Information.UBound( Globals.s_drugCriteriaAbridged, 1 );
                // The drug criteria are searched on their own. A match on the drug code overwrites
                // _currentCriterionNumber and _editMode from the earlier search, and the break
                // below stops at the first match.
                for ( i = 1; i <= k; i++ )
                {
                    if ( _currentFieldNumber != -1 )
                    {
                        if ( ( _isolateCriteriaDataFields[_currentFieldNumber].dbName ?? "" ) == ( Globals.s_labDrugs[Globals.s_drugCriteriaAbridged[i].AntibioticNumber].DrugCodeComplete ?? "" ) )
                        {
                            _currentCriterionNumber = i;
                            _editMode = true;

                            // TextValues here is a tab list of code/value pairs. cmdOK_Click
                            // builds it as a leading tab followed by "code\tvalue\t" for each
                            // entry.
                            Extensions.ParseDelimitedLine( Globals.s_drugCriteriaAbridged[_currentCriterionNumber].TextValues, "\t", false, ref tempNumTxtValues, ref tempArrayTxtValues, 0, true );
                            // Pairs are read from pieces 2-3, 4-5 and so on, and n / 2 - 1 of them
                            // are taken from n pieces. For example, 6 pieces give 2 pairs.
                            imax = tempNumTxtValues / 2 - 1;
                            for ( j = 1; j <= imax; j++ )
                            {
                                // The code is the result list index, so it also selects the entry
                                // text used below. A non-numeric piece makes ToShort throw, and
                                // the catch block reports it.
                                abxCode = Conversions.ToShort( tempArrayTxtValues[2 + ( j - 1 ) * 2] );
                                abxValue = Conversions.ToSingle( tempArrayTxtValues[3 + ( j - 1 ) * 2] );
                                // The hidden list keeps the raw "code\tvalue" pair in the same
                                // position as the display line. cmdMoveAbxLeft_Click and
                                // cmdOK_Click depend on the two lists staying aligned.
                                lstAntibioticCriteria.Items.Add( abxCode.ToString() + "\t" + abxValue.ToString() );
                                string tempItem = lstAntibioticValues.Items[abxCode].ToString();
                                int index;

                                // The display name is the entry text before its first space, so an
                                // operator entry reduces to its symbol, such as ">=".
                                if ( tempItem.Contains( " " ) )
                                {
                                    index = tempItem.IndexOf( " " );
                                    antibioticName = tempItem.Substring(0, index);
                                }
                                else
                                {
                                    antibioticName = tempItem;
                                }

                                // Codes 10 and 11 show Tested or NotTested, codes 0-4 show the
                                // result name alone, and codes 5-9 append the value. For example,
                                // code 8 with value 2.5 shows ">=" followed by 2.5.
                                switch ( abxCode )
                                {
                                    case 10:
                                        {
                                            lstAntibioticCriteriaDisplay.Items.Add( TorroTec.TorroTec_Resources.Resources.Tested );
                                            break;
                                        }
                                    case 11:
                                        {
                                            lstAntibioticCriteriaDisplay.Items.Add( TorroTec.TorroTec_Resources.Resources.NotTested );
                                            break;
                                        }
                                    default:
                                        {
                                            if ( abxCode >= 0 && abxCode <= 4 )
                                            {
                                                lstAntibioticCriteriaDisplay.Items.Add( antibioticName );
                                            }
                                            else
                                            {
                                                lstAntibioticCriteriaDisplay.Items.Add( antibioticName + abxValue.ToString() );
                                            }
                                            break;
                                        }
                                }
                            }

                            // Remove the ability to move an item left if there are no other items
                            if ( lstAntibioticCriteriaDisplay.Items.Count == 0 )
                            {
                                // With no displayed results there is nothing to remove, so <-- is
                                // disabled. cmdMoveAbxRight_Click enables it again.
                                cmdMoveAbxLeft.Enabled = false;
                            }

                            // Only the first matching drug criterion is loaded.
                            break;
                        }
                    }
                }
            }
            catch ( Exception exc )
            {
                // Load errors are passed to SystemErrorHandler with the method and form names. The
                // form still opens with whatever was filled before the error.
                var argblnErrorReportMessagebox = false;
                modMiscellaneous.SystemErrorHandler( exc, "Form_Load_Handler", "IsolateCriteriaEditor", false, ref argblnErrorReportMessagebox, false );
            }
            finally { this.Cursor = Cursors.Arrow; }
        }

        /// <summary>
        /// Adds codes to selectedCriterionList. With loadFromListBox true and candidates
        /// highlighted, those candidates are copied. Otherwise the typed code is looked up in the
        /// full list kept in candidateValueList.Tag. Duplicates are refused with a message, and the
        /// entry box is cleared unless the user declines an unknown code.
        /// </summary>
        private void AddTextCriterionToList( bool loadFromListBox )
        {
            string searchText = textCodeEntryBox.Text.Trim();

            // A field without a code list accepts any non-blank typed text as it stands, with no
            // lookup and no duplicate test. The box is cleared either way.
            if ( !FieldHasCodeList )
            {
                if ( !string.IsNullOrWhiteSpace( searchText ) )
                    selectedCriterionList.Items.Add( searchText );

                textCodeEntryBox.Text = string.Empty;
                return;
            }

            // With nothing highlighted, a --> click falls through to the typed-code path and uses
            // the entry box instead.
            if ( loadFromListBox && candidateValueList.SelectedItems.Count > 0 )
            {
                foreach ( object item in candidateValueList.SelectedItems )
                {
                    bool alreadyInList = false;
                    foreach ( object criterion in selectedCriterionList.Items )
                    {
                        // A candidate counts as already chosen when a selected line starts with
                        // its full text. For example, "AB\tName" matches a selected "AB\tName" but
                        // not a selected plain "AB".
                        if ( ( (string)criterion ).StartsWith( Conversions.ToString( item ) ) )
                        {
                            alreadyInList = true;
                            break;
                        }
                    }
                    if ( alreadyInList )
                    {
                        // Each duplicate shows its own message and is skipped. The other
                        // highlighted candidates are still added.
                        MessageBox.Show( Resources.ThisValueHasAlreadyBeenSelected );
                        continue;
                    }

                    selectedCriterionList.Items.Add( item );
                }
            }
            else
            {
                // The Tag has to hold the complete candidate list as strings. Otherwise an
                // exception goes to the caller, because this method has no catch.
                if ( candidateValueList.Tag is List<string> els )
                {
                    // The appended tab makes the test exact on the code: "AB" matches "AB\tName"
                    // but not "ABC\tName".
                    var codeSearchString = searchText + "\t";

                    bool alreadyInList = false;
                    foreach ( object criterion in selectedCriterionList.Items )
                    {
                        // This duplicate test uses the default StartsWith, so it is
                        // case-sensitive, while the lookup below ignores case.
                        if ( ( (string)criterion ).StartsWith( codeSearchString ) )
                        {
                            alreadyInList = true;
                            break;
                        }
                    }
                    if ( alreadyInList )
                    {
                        MessageBox.Show( Resources.ThisValueHasAlreadyBeenSelected );
                    }
                    else
                    {
                        // The first full-list entry that starts with the code is added whole, so
                        // the selected line carries the description as well.
                        var match = els.FirstOrDefault( v => v.StartsWith( codeSearchString, StringComparison.CurrentCultureIgnoreCase ) );
                        if ( !string.IsNullOrEmpty( match ) )
                        {
                            selectedCriterionList.Items.Add( match );
                        }
                        else
                        {
                            // An unknown code can still be added as typed once the user answers
                            // Yes. The typed text is the message box title.
                            if ( MessageBox.Show( Resources.ThisCodeWasNotFoundInYourCodeList + "\r\n\r\n" + Resources.HaveYouEnteredThisCodeCorrectly, searchText, MessageBoxButtons.YesNo ) == DialogResult.Yes )
                            {
                                selectedCriterionList.Items.Add( searchText );
                            }
                            else
                            {
                                // Answering No returns before the box is cleared, so the typed
                                // code stays there for correction.
                                return;
                            }
                        }
                    }
                }
                else
                    throw new Exception( "Missing complete item list." );
            }
            textCodeEntryBox.Text = string.Empty;
        }

        /// <summary>
        /// Reloads the candidate list when the extended-list box changes. The description is the
        /// organism or specimen type resource when _criteriaFieldName is one of those fields, and
        /// empty otherwise.
        /// </summary>
        private void chkExtendedList_CheckStateChanged( object eventSender, EventArgs eventArgs )
        {
            // Get ecodeis list
            string criteriaFieldName = _criteriaFieldName ?? "";
            string tempDataFieldDescription = string.Empty;
            if ( criteriaFieldName == ( CommonFields.Microbiology.Organism ?? "" ) )
            {
                tempDataFieldDescription = Resources.Organism;
            }
            else if ( criteriaFieldName == ( CommonFields.Specimen.SpecimenType ?? "" ) )
            {
                tempDataFieldDescription = Resources.SpecimenType;
            }

            // Field number 0, length 0 and empty country and dictionary values are passed instead
            // of the field's own settings. Only the name, the Text type and the checkbox state
            // describe the list.
            int currentFieldNumber = 0;
            string dataFieldType = FieldTypes.Text;

            int dataFieldLength = 0;
            string countryCode = string.Empty;
            bool showEmptyOption = false;
            string dictionaryType = string.Empty;
            TorroTec.DoubleBufferedDataGridView criteriaDataGridView = null;


            var tempSearchText = _criteriaFieldName ?? "";
            // The group option is on only for the animal species field while Group is checked.
            var tempGroupFlag = tempSearchText == ( VetFields.AnimalSpecies ?? "" ) && GroupCheckbox.Checked;

            // FieldHasCodeList takes the new result, so later --> clicks and Enter presses work
            // against the reloaded list.
            FieldHasCodeList = modConfigurationRoutines.UpdateValueList( ref currentFieldNumber, ref _isolateCriteriaDataFields, ref _criteriaFieldName, ref dataFieldType, ref tempDataFieldDescription, candidateValueList, ( (int)UseExtendedListCheckbox.CheckState ).ToString(), ref dataFieldLength, ref countryCode, ref showEmptyOption, ref dictionaryType, null, ref criteriaDataGridView, tempGroupFlag );
        }

        /// <summary>
        /// Same reload as chkExtendedList_CheckStateChanged, but with the Group resource as the
        /// description. The group flag follows the checkbox for the animal species field.
        /// </summary>
        private void GroupCheckbox_CheckedChanged( object sender, EventArgs e )
        {
            // Get ecodeis list
            int currentFieldNumber = 0;
            string dataFieldType = FieldTypes.Text;
            string tempDataFieldDescription = Resources.Group;

            int dataFieldLength = 0;
            string countryCode = string.Empty;
            bool showEmptyOption = false;
            string dictionaryType = string.Empty;
            TorroTec.DoubleBufferedDataGridView criteriaDataGridView = null;


            var tempSearchText = _criteriaFieldName ?? "";
            var tempGroupFlag = tempSearchText == ( VetFields.AnimalSpecies ?? "" ) && GroupCheckbox.Checked;

            FieldHasCodeList = modConfigurationRoutines.UpdateValueList( ref currentFieldNumber, ref _isolateCriteriaDataFields, ref _criteriaFieldName, ref dataFieldType, ref tempDataFieldDescription, candidateValueList, ( (int)UseExtendedListCheckbox.CheckState ).ToString(), ref dataFieldLength, ref countryCode, ref showEmptyOption, ref dictionaryType, null, ref criteriaDataGridView, tempGroupFlag );
        }

        /// <summary>
        /// Removes the highlighted result from both antibiotic lists at the same index. Nothing is
        /// removed when no line is highlighted.
        /// </summary>
        private void cmdMoveAbxLeft_Click( object eventSender, EventArgs eventArgs )
        {
            var items = lstAntibioticCriteriaDisplay;

            if ( items.SelectedIndex >= 0 )
            {
                // The hidden list is trimmed first. Removing the display line first would change
                // SelectedIndex before the hidden pair at that index is removed.
                lstAntibioticCriteria.Items.RemoveAt( items.SelectedIndex );
                items.Items.RemoveAt( items.SelectedIndex );
            }

            // Remove the ability to move an item left if there are no other items
            if ( items.Items.Count == 0 )
            {
                cmdMoveAbxLeft.Enabled = false;
            }
        }

        /// <summary>
        /// Adds the highlighted result to both antibiotic lists. Results with a number first prompt
        /// for the value. Errors go to SystemErrorHandler.
        /// </summary>
        private void cmdMoveAbxRight_Click( object eventSender, EventArgs eventArgs )
        {
            try
            {
                // Without a code list nothing is added. Antibiotic fields have it set true at
                // load.
                if ( !FieldHasCodeList )
                    return;

                string abxAbbrev, valueEntered, abxAbbrevText, abxCodeComplete;
                int j;
                float abxValue;
                int selectedIndex = lstAntibioticValues.SelectedIndex;

                // Indices 0-4, 10 and 11 carry no number, so they are stored with value 0. For
                // example, index 1 is stored as "1\t0" and shown as its list text.
                if ( ( selectedIndex >= 0 && selectedIndex <= 4 ) || selectedIndex == 10 || selectedIndex == 11 )
                {
                    // Not tested, Susceptible, Resistant, Intermediate, Non-susceptible
                    lstAntibioticCriteriaDisplay.Items.Add( lstAntibioticValues.Text );
                    lstAntibioticCriteria.Items.Add( selectedIndex.ToString() + "\t0" );
                }
                else
                {
                    // Need the numeric criterion
                    abxCodeComplete = Globals.s_labDrugs[_currentAntibioticNumber].DrugCodeComplete;
                    // The drug code from Globals.s_labDrugs at _currentAntibioticNumber is shown
                    // in the value prompt next to the operator.
                    abxAbbrev = string.Empty;
                    abxAbbrevText = string.Empty;

                    // Indices 5-9 map to >, <, =, >= and <=, the same symbols the list entries
                    // start with. The stored code stays the index.
                    switch ( lstAntibioticValues.SelectedIndex )
                    {
                        case 5:
                            {
                                abxAbbrev = ">";
                                abxAbbrevText = Resources.TheResultShouldBeGreaterThanWhatValue;
                                break;
                            }
                        case 6:
                            {
                                abxAbbrev = "<";
                                abxAbbrevText = Resources.TheResultShouldBeLessThanWhatValue;
                                break;
                            }
                        case 7:
                            {
                                abxAbbrev = "=";
                                abxAbbrevText = Resources.TheResultShouldBeEqualToWhatValue;
                                break;
                            }
                        case 8:
                            {
                                abxAbbrev = ">=";
                                abxAbbrevText = Resources.TheResultShouldBeGreaterThanOrEqualToWhatValue;
                                break;
                            }
                        case 9:
                            {
                                abxAbbrev = "<=";
                                abxAbbrevText = Resources.TheResultShouldBeLessThanOrEqualToWhatValue;
                                break;
                            }
                    }

                    // The prompt shows the question, then the drug code, the operator and a
                    // question mark. A blank or cancelled answer returns without adding anything.
                    valueEntered = Strings.Trim( Interaction.InputBox( abxAbbrevText + "\r\n\r\n" + abxCodeComplete + "  " + abxAbbrev + "  ?" ) );
                    if ( string.Equals( valueEntered, string.Empty ) )
                    {
                        //Don't add anything to the lists
                        return;
                    }

                    // The first comma becomes a point because Val reads only a point as the
                    // decimal mark. For example, "2,5" becomes "2.5" and gives 2.5, whereas Val
                    // would stop at the comma and give 2.
                    j = Strings.InStr( valueEntered, "," );
                    if ( j != 0 )
                    {
                        StringType.MidStmtStr( ref valueEntered, j, 1, "." );
                    }

                    // Val returns 0 for text that does not start with a number, so an answer such
                    // as "abc" is stored as 0.
                    abxValue = (float)Conversion.Val( valueEntered );
                    // The display line is the operator plus the value, for example ">=2.5", and
                    // the hidden line is the index plus the value, for example "8\t2.5".
                    lstAntibioticCriteriaDisplay.Items.Add( abxAbbrev + abxValue.ToInvariant().Trim() );
                    lstAntibioticCriteria.Items.Add( selectedIndex.ToString() + "\t" + abxValue.ToInvariant().Trim() );
                }

                // Something was added on this path, so <-- is enabled again. The early returns
                // above skip this line.
                cmdMoveAbxLeft.Enabled = true;
            }
            catch ( Exception exc )
            {
                var argblnErrorReportMessagebox = false;
                modMiscellaneous.SystemErrorHandler( exc, "cmdMoveAbxRight_Click", "IsolateCriteriaEditor", false, ref argblnErrorReportMessagebox, false );
            }
        }

        /// <summary>
        /// Saves in two passes. First it picks the slot: the found one when editing, an appended
        /// one for new input, or none when a new entry is empty, in which case the form just
        /// closes. An emptied existing entry sets _removeThisCriterion instead of being written.
        /// Second it writes values and display text by field type. Validation failures return
        /// before the final Close, so the form stays open for correction.
        /// </summary>
        private void cmdOK_Click( object eventSender, EventArgs eventArgs )
        {
            try
            {
                int currentCriterionNumber = 0;
                bool isNumericCriterion;
                string resultCode = string.Empty;
                string resultCodeString = string.Empty;
                string resultTranslatedString = string.Empty;
                string editTextValues = string.Empty;
                string tempString = string.Empty;
                bool updateRange, updateCriterion;
                string dataFieldType = string.Empty;

                // See of we are removing this criterion
                _removeThisCriterion = false;

                // First, figure out the index to use in the criteria array
                if ( _currentFieldNumber == -1 )
                {
                    // Validate the specimen number
                    if ( _editMode )
                    {
                        // When editing, the found slot is kept, and clearing both range boxes
                        // marks the criterion for removal instead of saving an empty range.
                        currentCriterionNumber = _currentCriterionNumber;
                        if ( string.IsNullOrWhiteSpace( txtStartTextRange.Text ) && string.IsNullOrWhiteSpace( txtEndTextRange.Text ) )
                        {
                            // Remove this criterion
                            _removeThisCriterion = true;
                        }
                    }
                    else
                    {
                        if ( string.IsNullOrWhiteSpace( txtStartTextRange.Text ) && string.IsNullOrWhiteSpace( txtEndTextRange.Text ) )
                        {
                            // A new criterion left empty is dropped: the form closes without
                            // touching the arrays, and _removeThisCriterion stays false.
                            this.Close();
                            return;
                        }
                        // Appending grows s_criteria by one slot. For example, upper bound 3 gives
                        // new index 4 and a resize to length 5, while slot 0 stays unused.
                        currentCriterionNumber = Information.UBound( Globals.s_criteria, 1 ) + 1;
                        Array.Resize( ref Globals.s_criteria, currentCriterionNumber + 1 );
                    }
                }
                else
                {
                    string Data = _isolateCriteriaDataFields[_currentFieldNumber].dbType ?? "";
                    if ( Data == ( FieldTypes.Text ?? "" ) )
                    {
                        if ( ( _isolateCriteriaDataFields[_currentFieldNumber].dbName ?? "" ) == ( CommonFields.Origin.Age ?? "" ) )
                        {
                            if ( _editMode )
                            {
                                currentCriterionNumber = _currentCriterionNumber;
                                if ( string.IsNullOrWhiteSpace( txtStartTextRange.Text ) && string.IsNullOrWhiteSpace( txtEndTextRange.Text ) )
                                {
                                    _removeThisCriterion = true;
                                }
                            }
                            else
                            {
                                if ( string.IsNullOrWhiteSpace( txtStartTextRange.Text ) && string.IsNullOrWhiteSpace( txtEndTextRange.Text ) )
                                {
                                    this.Close();
                                    return;
                                }
                                currentCriterionNumber = Information.UBound( Globals.s_criteria, 1 ) + 1;
                                Array.Resize( ref Globals.s_criteria, currentCriterionNumber + 1 );
                            }
                        }
                        else
                        {
                            if ( _editMode )
                            {
                                currentCriterionNumber = _currentCriterionNumber;
                                // For code lists, emptying the selected list of an existing
                                // criterion marks it for removal.
                                if ( selectedCriterionList.Items.Count == 0 )
                                {
                                    // Remove this criterion
                                    _removeThisCriterion = true;
                                }
                            }
                            else
                            {
                                if ( selectedCriterionList.Items.Count == 0 )
                                {
                                    this.Close();
                                    return;
                                }
                                currentCriterionNumber = Information.UBound( Globals.s_criteria, 1 ) + 1;
                                Array.Resize( ref Globals.s_criteria, currentCriterionNumber + 1 );
                            }
                        }
                    }
                    else if ( Data == ( FieldTypes.Date_ ?? "" ) )
                    {
                        if ( _editMode )
                        {
                            currentCriterionNumber = _currentCriterionNumber;
                            if ( string.IsNullOrWhiteSpace( txtStartDateCriterion.Text ) && string.IsNullOrWhiteSpace( txtEndDateCriterion.Text ) )
                            {
                                _removeThisCriterion = true;
                            }
                        }
                        else
                        {
                            if ( string.IsNullOrWhiteSpace( txtStartDateCriterion.Text ) && string.IsNullOrWhiteSpace( txtEndDateCriterion.Text ) )
                            {
                                this.Close();
                                return;
                            }
                            currentCriterionNumber = Information.UBound( Globals.s_criteria, 1 ) + 1;
                            Array.Resize( ref Globals.s_criteria, currentCriterionNumber + 1 );
                        }
                    }
                    else if ( Data == ( FieldTypes.Antibiotic ?? "" ) )
                    {
                        if ( _editMode )
                        {
                            currentCriterionNumber = _currentCriterionNumber;
                            if ( lstAntibioticCriteria.Items.Count == 0 )
                            {
                                // Remove this criterion
                                _removeThisCriterion = true;
                            }
                        }
                        else
                        {
                            if ( lstAntibioticCriteria.Items.Count == 0 )
                            {
                                this.Close();
                                return;
                            }
                            // Drug criteria go into s_drugCriteriaAbridged. A new slot's
                            // AntibioticNumbers starts as a one-element array holding 0.
                            currentCriterionNumber = Information.UBound( Globals.s_drugCriteriaAbridged, 1 ) + 1;
                            Array.Resize( ref Globals.s_drugCriteriaAbridged, currentCriterionNumber + 1 );
                            Globals.s_drugCriteriaAbridged[currentCriterionNumber].AntibioticNumbers = [0];
                        }
                    }
                }

                if ( !_removeThisCriterion )
                {
                    // Set the exclude flag if the user wants it that way
                    isNumericCriterion = false;
                    // isNumericCriterion is what is written to ExcludeIsolate, so it carries the
                    // Exclude choice. updateRange and updateCriterion choose which of the writes
                    // below run.
                    updateRange = false;
                    updateCriterion = false;

                    if ( _currentFieldNumber == -1 )
                    {
                        // This is a specimen number, use the Exclude option
                        if ( NumericRangeExcludeRadioButton.Checked )
                        {
                            isNumericCriterion = true;
                        }

                        // The -1 criterion writes both the common fields and the numeric range.
                        updateRange = true;
                        updateCriterion = true;
                    }
                    else
                    {
                        dataFieldType = _isolateCriteriaDataFields[_currentFieldNumber].dbType ?? "";
                        if ( dataFieldType == ( FieldTypes.Text ?? "" ) )
                        {
                            updateCriterion = true;

                            if ( ( _isolateCriteriaDataFields[_currentFieldNumber].dbName ?? "" ) == ( CommonFields.Origin.Age ?? "" ) )
                            {
                                // This is age, another range
                                if ( NumericRangeExcludeRadioButton.Checked )
                                {
                                    isNumericCriterion = true;
                                }
                                updateRange = true;
                            }
                            else
                            {
                                resultCodeString = string.Empty;
                                resultTranslatedString = string.Empty;
                                // The code list starts with a tab, and each code is followed by
                                // one. Codes A and B give "\tA\tB\t", the layout Form_Load_Handler
                                // parses back.
                                editTextValues = "\t";
                                tempString = string.Empty;
                                resultCode = string.Empty;

                                var imax = selectedCriterionList.Items.Count - 1;
                                for ( var i = 0; i <= imax; i++ )
                                {
                                    var criterion = selectedCriterionList.Items[i].ToString();
                                    // Only the text before the first tab is kept as the code. A
                                    // typed entry without a tab is used whole after trimming.
                                    if ( criterion.Contains( "\t" ) )
                                    {
                                        var ef = criterion.IndexOf( '\t' );
                                        resultCode = criterion.Substring(0, ef).Trim();
                                    }
                                    else
                                    {
                                        resultCode = criterion.Trim();
                                    }

                                    editTextValues += resultCode + "\t";

                                    // When the field at this index in Globals.s_labDataFields is
                                    // the specimen type, GetSpecimenCodeLanguage supplies the
                                    // English display text. Other codes are used as their own
                                    // display text.
                                    if ( ( Globals.s_labDataFields[_currentFieldNumber].dbName ?? "" ) == ( CommonFields.Specimen.SpecimenType ?? "" ) )
                                    {
                                        var argdictionaryLanguage = "ENGLISH";
                                        tempString = modAnalysisRoutines.GetSpecimenCodeLanguage( ref argdictionaryLanguage, ref resultCode );
                                    }
                                    else
                                    {
                                        tempString = resultCode;
                                    }

                                    // Both display strings list each code through Quote and join
                                    // them with ", ", with no separator after the last one.
                                    resultCodeString += resultCode.Quote( ",", false, "\"\"" );
                                    resultTranslatedString += tempString.Quote( ",", false, "\"\"" );

                                    if ( i != selectedCriterionList.Items.Count - 1 )
                                    {
                                        resultCodeString = resultCodeString + ", ";
                                        resultTranslatedString = resultTranslatedString + ", ";
                                    }
                                }

                                // Save the list of criteria
                                Globals.s_criteria[currentCriterionNumber].TextValues = editTextValues;

                                // The lookup fields are reset to null whenever the code list is
                                // rewritten.
                                Globals.s_criteria[currentCriterionNumber].TextValueLookup = null;
                                Globals.s_criteria[currentCriterionNumber].TextValueLookupPatterns = null;

                                if ( MultiValueExcludeRadioButton.Checked )
                                {
                                    isNumericCriterion = true;
                                }
                            }
                        }
                        else if ( dataFieldType == ( FieldTypes.Date_ ?? "" ) )
                        {
                            updateCriterion = true;

                            var startDateCriterion = this.txtStartDateCriterion;
                            // A blank start is stored as year 100 and a blank end as year 9999.
                            // Form_Load_Handler hides these open bounds when editing.
                            if ( string.IsNullOrWhiteSpace( startDateCriterion.Text ) )
                            {
                                Globals.s_criteria[currentCriterionNumber].StartDate = DateTime.Parse( "0100-01-01" );
                            }
                            else
                            {
                                // An invalid date shows a message, refocuses the box and returns
                                // before Close so the user can correct it. For a new criterion,
                                // the slot appended above is removed first.
                                if ( !Information.IsDate( startDateCriterion.Text ) )
                                {
                                    Interaction.MsgBox( Resources.YouHaveNotEnteredAValidDate + "  " + Resources.PleaseReEnter, MsgBoxStyle.OkOnly );
                                    startDateCriterion.Focus();
                                    if ( !_editMode )
                                    {
                                        // Resizing to the current upper bound drops the last slot.
                                        // For example, upper bound 4 gives length 4, which removes
                                        // slot 4.
                                        Array.Resize( ref Globals.s_criteria, Information.UBound( Globals.s_criteria, 1 ) );
                                    }
                                    return;
                                }
                                else
                                {
                                    Globals.s_criteria[currentCriterionNumber].StartDate = Conversions.ToDate( startDateCriterion.Text );
                                }
                            }

                            var endDateCriterion = this.txtEndDateCriterion;
                            if ( string.IsNullOrWhiteSpace( endDateCriterion.Text ) )
                            {
                                Globals.s_criteria[currentCriterionNumber].EndDate = DateTime.Parse( "9999-12-31" );
                            }
                            else
                            {
                                if ( !Information.IsDate( endDateCriterion.Text ) )
                                {
                                    Interaction.MsgBox( Resources.YouHaveNotEnteredAValidDate + "  " + Resources.PleaseReEnter, MsgBoxStyle.OkOnly );
                                    endDateCriterion.Focus();
                                    if ( !_editMode )
                                    {
                                        Array.Resize( ref Globals.s_criteria, Information.UBound( Globals.s_criteria, 1 ) );
                                    }
                                    return;
                                }
                                else
                                {
                                    Globals.s_criteria[currentCriterionNumber].EndDate = Conversions.ToDate( endDateCriterion.Text );
                                }
                            }
                            // The display text is the two boxes as typed, joined by " -- ". A
                            // blank side stays empty in the text even though an open date was
                            // stored.
                            resultCodeString = txtStartDateCriterion.Text + " -- " + txtEndDateCriterion.Text;
                            resultTranslatedString = resultCodeString;

                            if ( DateRangeExcludeRadioButton.Checked )
                            {
                                isNumericCriterion = true;
                            }
                        }
                        else if ( dataFieldType == ( FieldTypes.Antibiotic ?? "" ) )
                        {
                            // Get the resistance criteria, e.g., R,S,I,NS
                            resultCodeString = string.Empty;
                            resultTranslatedString = string.Empty;
                            editTextValues = "\t";

                            // The display and hidden lists are walked together by index, relying
                            // on them holding matching entries in the same order.
                            var imax = lstAntibioticCriteriaDisplay.Items.Count - 1;
                            for ( var i = 0; i <= imax; i++ )
                            {
                                // For example, hidden lines "0\t0" and "8\t2.5" build
                                // "\t0\t0\t8\t2.5\t", which Form_Load_Handler reads back as two
                                // pairs.
                                editTextValues = editTextValues + lstAntibioticCriteria.Items[i].ToString().Trim() + "\t";
                                resultCodeString += lstAntibioticCriteriaDisplay.Items[i].ToString().Trim();
                                resultTranslatedString = resultCodeString;

                                if ( i != lstAntibioticCriteriaDisplay.Items.Count - 1 )
                                {
                                    resultCodeString += ", ";
                                }
                            }

                            // Save the list of criteria
                            ref var argcriteria = ref Globals.s_drugCriteriaAbridged[currentCriterionNumber];
                            // Drug criteria always store ExcludeIsolate as false, and the English
                            // display text equals the displayed text.
                            argcriteria.AntibioticNumber = _currentAntibioticNumber;
                            argcriteria.ExcludeIsolate = false;
                            argcriteria.DisplayText = resultCodeString;
                            argcriteria.DisplayTextEnglish = resultCodeString;
                            argcriteria.TextValues = editTextValues;
                        }
                    }

                    if ( updateCriterion )
                    {
                        // Specimen number, text and date fields
                        ref var argcriteria1 = ref Globals.s_criteria[currentCriterionNumber];
                        // Specimen range, text and date criteria share these writes.
                        // VariableFieldNumber is what the load search matches on later.
                        argcriteria1.ExcludeIsolate = isNumericCriterion;
                        argcriteria1.VariableFieldNumber = _currentFieldNumber;
                        argcriteria1.DisplayText = resultCodeString;
                        argcriteria1.DisplayTextEnglish = resultTranslatedString;
                    }

                    if ( updateRange )
                    {
                        // For the -1 criterion, a blank start becomes "0" and a blank end becomes
                        // "999". Other input goes through Val, so "12abc" becomes "12" and
                        // negatives become "0". Normalized values are also written back into the
                        // boxes, because the display text is built from the boxes.
                        if ( _currentFieldNumber == -1 )
                        {
                            var txtStartTextRange = this.txtStartTextRange;
                            tempString = txtStartTextRange.Text.Trim();
                            if ( string.IsNullOrEmpty( tempString ) )
                            {
                                Globals.s_criteria[currentCriterionNumber].StartTextRange = "0";
                                txtStartTextRange.Text = "0";
                            }
                            else
                            {
                                tempString = Conversion.Val( tempString ).ToString();
                                if ( Conversion.Val( tempString ) < 0 )
                                {
                                    tempString = "0";
                                }
                                txtStartTextRange.Text = tempString;
                                Globals.s_criteria[currentCriterionNumber].StartTextRange = txtStartTextRange.Text;
                            }

                            var textEndTextrange = this.txtEndTextRange;
                            tempString = textEndTextrange.Text.Trim();
                            if ( string.IsNullOrEmpty( tempString ) )
                            {
                                Globals.s_criteria[currentCriterionNumber].EndTextRange = "999";
                                textEndTextrange.Text = "999";
                            }
                            else
                            {
                                tempString = Conversion.Val( tempString ).ToString();
                                if ( Conversion.Val( tempString ) < 0 )
                                {
                                    tempString = "0";
                                }
                                textEndTextrange.Text = tempString;
                                Globals.s_criteria[currentCriterionNumber].EndTextRange = textEndTextrange.Text;
                            }
                        }
                        else if ( ( _isolateCriteriaDataFields[_currentFieldNumber].dbName ?? "" ) == ( CommonFields.Origin.Age ?? "" ) )
                        {
                            var txtStartTextRange = this.txtStartTextRange;
                            tempString = txtStartTextRange.Text.Trim();
                            if ( string.IsNullOrEmpty( tempString ) )
                            {
                                Globals.s_criteria[currentCriterionNumber].StartAge = "0";
                                txtStartTextRange.Text = "0";
                            }
                            else
                            {
                                // CheckValidAge takes the text by ref, so the value stored is
                                // whatever it leaves in tempString. A failure shows a message,
                                // drops a newly appended slot and returns before Close.
                                if ( !modDatabaseTools.CheckValidAge( ref tempString ) )
                                {
                                    Interaction.MsgBox( Resources.YouHaveNotEnteredAValidAge + "  " + Resources.PleaseReEnter, MsgBoxStyle.OkOnly, null );
                                    txtStartTextRange.Focus();
                                    if ( !_editMode )
                                    {
                                        Array.Resize( ref Globals.s_criteria, Information.UBound( Globals.s_criteria, 1 ) );
                                    }
                                    return;
                                }

                                txtStartTextRange.Text = tempString;
                                Globals.s_criteria[currentCriterionNumber].StartAge = txtStartTextRange.Text;
                            }

                            var txtEndTextRange = this.txtEndTextRange;
                            tempString = txtEndTextRange.Text.Trim();
                            if ( string.IsNullOrEmpty( tempString ) )
                            {
                                // A blank end age becomes "150", the upper bound Form_Load_Handler
                                // hides when editing. A blank start age becomes "0".
                                Globals.s_criteria[currentCriterionNumber].EndAge = "150";
                                txtEndTextRange.Text = "150";
                            }
                            else
                            {
                                if ( !modDatabaseTools.CheckValidAge( ref tempString ) )
                                {
                                    Interaction.MsgBox( Resources.YouHaveNotEnteredAValidAge + "  " + Resources.PleaseReEnter, MsgBoxStyle.OkOnly, null );
                                    txtEndTextRange.Focus();
                                    if ( !_editMode )
                                    {
                                        Array.Resize( ref Globals.s_criteria, Information.UBound( Globals.s_criteria, 1 ) );
                                    }
                                    return;
                                }
                                txtEndTextRange.Text = tempString;
                                Globals.s_criteria[currentCriterionNumber].EndAge = txtEndTextRange.Text;
                            }
                        }
                        // Range display is start and end joined by a hyphen, for example "0-999"
                        // for two blank specimen boxes. It replaces the display text written
                        // above.
                        resultCodeString = txtStartTextRange.Text + "-" + txtEndTextRange.Text;
                        resultTranslatedString = resultCodeString;
                        Globals.s_criteria[currentCriterionNumber].DisplayText = resultCodeString;
                        Globals.s_criteria[currentCriterionNumber].DisplayTextEnglish = resultTranslatedString;
                    }
                }
            }
            catch ( Exception exc )
            {
                // A caught error is reported and then falls through to the Close below, so the
                // form closes even if saving stopped part way.
                var argblnErrorReportMessagebox = false;
                modMiscellaneous.SystemErrorHandler( exc, "cmdOK_Click", "IsolateCriteriaEditor", false, ref argblnErrorReportMessagebox, false );
            }

            // Close the form
            this.Close();
        }


        /// <summary>
        /// Closes without touching the criteria arrays.
        /// </summary>
        private void cmdCancel_Click( object eventSender, EventArgs eventArgs )
        {
            this.Close();
        }

        private void cmdMoveTextLeft_Click( object eventSender, EventArgs eventArgs )
        {
            // The highlighted items are copied into an array first, because removing them from
            // Items changes SelectedItems while it is being read.
            object[] empty = new object[selectedCriterionList.SelectedItems.Count];

            var imax = Enumerable.Count( empty ) - 1;
            for ( var i = 0; i <= imax; i++ )
            {
                empty[i] = selectedCriterionList.SelectedItems[i];
            }
            foreach ( var item in empty )
            {
                selectedCriterionList.Items.Remove( item );
            }
        }

        /// <summary>
        /// --&gt; adds the highlighted candidates, or the typed code when nothing is highlighted.
        /// </summary>
        private void cmdMoveTextRight_Click( object eventSender, EventArgs eventArgs )
        {
            // Add the element to both boxes
            AddTextCriterionToList( true );
        }

        /// <summary>
        /// Read by the caller after the form closes. It is true only when OK emptied an existing
        /// criterion.
        /// </summary>
        public void RetrieveFormOptions( ref bool RemoveThisCriterion )
        {
            RemoveThisCriterion = _removeThisCriterion;
        }

        /// <summary>
        /// Double-clicking a displayed result removes it, the same as &lt;--.
        /// </summary>
        private void lstAntibioticCriteriaDisplay_DoubleClick( object eventSender, EventArgs eventArgs )
        {
            cmdMoveAbxLeft_Click( cmdMoveAbxLeft, new EventArgs() );
        }

        /// <summary>
        /// Double-clicking a result adds it, the same as --&gt;.
        /// </summary>
        private void lstAntibioticValues_DoubleClick( object eventSender, EventArgs eventArgs )
        {
            cmdMoveAbxRight_Click( cmdMoveAbxRight, new EventArgs() );
        }

        /// <summary>
        /// Enter adds the highlighted result, the same as --&gt;. The key is then replaced by
        /// character 0 and marked handled so the list box does not act on it.
        /// </summary>
        private void lstAntibioticValues_KeyPress( object eventSender, KeyPressEventArgs eventArgs )
        {
            int keyAscii = Strings.Asc( eventArgs.KeyChar );
            if ( keyAscii == (int)Keys.Return )
            {
                cmdMoveAbxRight_Click( cmdMoveAbxRight, new EventArgs() );
                keyAscii = 0;
            }

            eventArgs.KeyChar = Strings.Chr( keyAscii );
            if ( keyAscii == 0 )
            {
                eventArgs.Handled = true;
            }
        }

        /// <summary>
        /// Double-clicking a selected code removes all highlighted codes, the same as &lt;--.
        /// </summary>
        private void lstTextCriteria_DoubleClick( object eventSender, EventArgs eventArgs )
        {
            cmdMoveTextLeft_Click( cmdMoveTextLeft, new EventArgs() );
        }

        /// <summary>
        /// Copies the code part of the highlighted candidate into the entry box. InStr gives the
        /// 1-based tab position, so "AB\tName" gives 3 and Left takes 2 characters, "AB".
        /// </summary>
        private void lstTextValues_SelectedIndexChanged( object eventSender, EventArgs eventArgs )
        {
            var index = Strings.InStr( candidateValueList.Text, "\t" );
            if ( !string.IsNullOrWhiteSpace( candidateValueList.Text ) )
            {
                // This is false only when the first item is empty and the current text has no tab.
                // In that case the entry box is left unchanged.
                if ( !string.IsNullOrEmpty( candidateValueList.Items[0].ToString() ) || index > 0 )
                {
                    // If the only item is empty, supress it
                    if ( index != 0 )
                    {
                        textCodeEntryBox.Text = Strings.Left( candidateValueList.Text, index - 1 );
                    }
                    else
                    {
                        textCodeEntryBox.Text = candidateValueList.Text;
                    }
                }
            }
        }

        /// <summary>
        /// Double-clicking a candidate adds the highlighted candidates, the same as --&gt;.
        /// </summary>
        private void lstTextValues_DoubleClick( object eventSender, EventArgs eventArgs )
        {
            cmdMoveTextRight_Click( cmdMoveTextRight, new EventArgs() );
        }

        private void txtEndDateCriterion_Enter( object eventSender, EventArgs eventArgs )
        {
            // Highlights the box's text on entry through HighLightTextBox.
            modMiscellaneous.HighLightTextBox( txtEndDateCriterion );
        }

        /// <summary>
        /// Shared KeyPress handler for both date boxes. Enter is swallowed, and if the text parses
        /// as a date in the current culture it is rewritten in d-MMM-yyyy form with the caret at
        /// the end. Other keys pass through unchanged.
        /// </summary>
        private void DateTextBoxFormatHandler( object s, KeyPressEventArgs e )
        {
            var textBox = (TextBox)s;
            int keyAscII = Strings.Asc( e.KeyChar );
            if ( keyAscII == 13 ) //Enter
            {
                e.KeyChar = '\0';
                e.Handled = true;
                if ( DateTime.TryParse( textBox.Text, out DateTime result ) )
                {
                    textBox.Text = result.ToInvarientString( "d-MMM-yyyy" );
                    textBox.SelectionStart = Strings.Len( textBox.Text );
                }
            }
        }

        private void txtEndDateCriterion_Leave( object eventSender, EventArgs eventArgs )
        {
            // On leaving the box, its text is passed to CheckDateText.
            modMiscellaneous.CheckDateText( txtEndDateCriterion );
        }

        /// <summary>
        /// Runs only for field numbers above 0, so the -1 criterion and field 0 never search. For
        /// the organism field, the extended list is ticked first, which reloads the candidates
        /// through chkExtendedList_CheckStateChanged before SearchValueList runs.
        /// </summary>
        private void txtSearchValue_TextChanged( object eventSender, EventArgs eventArgs )
        {
            if ( _currentFieldNumber > 0 )
            {
                if ( ( _isolateCriteriaDataFields[_currentFieldNumber].dbName ?? "" ) == ( CommonFields.Microbiology.Organism ?? "" ) && !UseExtendedListCheckbox.Checked )
                {
                    UseExtendedListCheckbox.Checked = true;
                }
                var searchString = this.txtSearchValue;
                var criteriaList = this.candidateValueList;
                TorroTec.DoubleBufferedDataGridView criteriaDataGridView = null;

                // All arguments go by ref, and the box and list references it hands back are
                // stored into the form's own fields.
                modDatabaseTools.SearchValueList( ref _previousSearchText, ref searchString, ref criteriaList, ref criteriaDataGridView );

                txtSearchValue = searchString;
                candidateValueList = criteriaList;
            }
        }

        private void txtStartDateCriterion_Enter( object eventSender, EventArgs eventArgs )
        {
            // Highlights the box's text on entry through HighLightTextBox.
            modMiscellaneous.HighLightTextBox( txtStartDateCriterion );
        }

        private void txtStartDateCriterion_Leave( object eventSender, EventArgs eventArgs )
        {
            // On leaving the box, its text is passed to CheckDateText.
            modMiscellaneous.CheckDateText( txtStartDateCriterion );
        }

        private void txtTextCriterion_KeyPress( object eventSender, KeyPressEventArgs eventArgs )
        {
            var textBox = (TextBox)eventSender;
            var keyAscii = Strings.Asc( eventArgs.KeyChar );
            // Enter with non-blank text adds the typed code through the lookup path, and Handled
            // stops the key from reaching the box. With blank text, Enter passes through unhandled
            // and nothing is added.
            if ( keyAscii == (int)Keys.Return && !string.IsNullOrEmpty( textBox.Text.Trim() ) )
            {
                eventArgs.Handled = true;
                AddTextCriterionToList( false );
            }
        }
    }
}
