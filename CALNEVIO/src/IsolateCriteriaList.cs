/*
 * Shows a dialog listing the data fields that isolates can be filtered on, with the current
 * criterion beside each field, and lets the user define a criterion, clear one or clear all.
 * GetIsolateCriteria supplies the field definitions that ReloadCriteria walks, and ReloadCriteria
 * runs from the Load handler, so GetIsolateCriteria has to be called first. The criteria
 * themselves live in shared global arrays, which the form edits in place. Globals.s_criteria holds
 * text, date and hospital day criteria, and Globals.s_drugCriteriaAbridged holds antibiotic
 * criteria. After each change, ReloadCriteria rebuilds the list and the map from list positions to
 * field numbers. Editing goes through a modal IsolateCriteriaEditor; the exclusion check boxes
 * write to Globals.Analysis on every change, while the all/any choice is written only when the
 * form closes.
 */
using Microsoft.VisualBasic;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
	/// <summary>
	/// Criteria list dialog built on FormTemplate; ApplyTranslations overrides a FormTemplate hook
	/// to supply localized captions.
	/// </summary>
	internal class IsolateCriteriaList : FormTemplate
	{

		// constructor
		[DebuggerNonUserCode]
		public IsolateCriteriaList()
		{
			// Builds the controls and wires every event handler; the list stays empty until the
			// Load handler runs ReloadCriteria.
			InitializeComponent();
		}

		[DebuggerNonUserCode]
		protected override void Dispose(bool Disposing)
		{
			// Releases the component container, which owns ToolTip1, only on an explicit dispose
			// and not during finalization.
			if (Disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(Disposing);
		}

		private System.ComponentModel.IContainer components;
		public System.Windows.Forms.ToolTip ToolTip1;
		public System.Windows.Forms.CheckBox chkExcludeScreening;
		/// <summary>
		/// Both radio buttons sit in IncludeIsolatesPanel, so checking one unchecks the other; Load
		/// sets one from Globals.Analysis.OrCriteria and FormClosed reads the choice back.
		/// </summary>
		public System.Windows.Forms.RadioButton IncludeIsolatesWhichSatisfyAllCriteria;
		public System.Windows.Forms.RadioButton IncludeIsolatesThatSatisfyAnyCriterion;
		public System.Windows.Forms.CheckBox chkExcludeQC;
		/// <summary>
		/// List positions map to field numbers through _listItemFieldNumbers rather than directly,
		/// because a hospital day entry may be inserted after the admission date field.
		/// </summary>
		public System.Windows.Forms.ListBox lstSelectionCriteria;
		public System.Windows.Forms.GroupBox Frame1;
		public System.Windows.Forms.Button cmdClearAll;
		public System.Windows.Forms.Button cmdClose;
		public System.Windows.Forms.Button cmdEdit;
		public System.Windows.Forms.Button cmdClearItem;
		public System.Windows.Forms.Label InstructionsLabel;
		internal System.Windows.Forms.Panel IncludeIsolatesPanel;

		/// <summary>
		/// Frame1, the list and the bottom buttons are anchored so the list grows with the
		/// resizable form, down to MinimumSize; AcceptButton makes Enter open the editor for the
		/// selected field.
		/// </summary>
		[DebuggerStepThrough]
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(IsolateCriteriaList));
			this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.Frame1 = new System.Windows.Forms.GroupBox();
			this.chkExcludeScreening = new System.Windows.Forms.CheckBox();
			this.IncludeIsolatesWhichSatisfyAllCriteria = new System.Windows.Forms.RadioButton();
			this.IncludeIsolatesThatSatisfyAnyCriterion = new System.Windows.Forms.RadioButton();
			this.chkExcludeQC = new System.Windows.Forms.CheckBox();
			this.lstSelectionCriteria = new System.Windows.Forms.ListBox();
			this.cmdClearAll = new System.Windows.Forms.Button();
			this.cmdClose = new System.Windows.Forms.Button();
			this.cmdEdit = new System.Windows.Forms.Button();
			this.cmdClearItem = new System.Windows.Forms.Button();
			this.InstructionsLabel = new System.Windows.Forms.Label();
			this.IncludeIsolatesPanel = new System.Windows.Forms.Panel();
			this.Frame1.SuspendLayout();
			this.IncludeIsolatesPanel.SuspendLayout();
			this.SuspendLayout();
			//
			// Frame1
			//
			this.Frame1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.Frame1.BackColor = System.Drawing.SystemColors.Control;
			this.Frame1.Controls.Add(this.IncludeIsolatesPanel);
			this.Frame1.Controls.Add(this.chkExcludeScreening);
			this.Frame1.Controls.Add(this.chkExcludeQC);
			this.Frame1.Controls.Add(this.lstSelectionCriteria);
			this.Frame1.Font = this.Font;
			this.Frame1.ForeColor = System.Drawing.SystemColors.ControlText;
			this.Frame1.Location = new System.Drawing.Point(7, 30);
			this.Frame1.Name = "Frame1";
			this.Frame1.Padding = new System.Windows.Forms.Padding(0);
			this.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.Frame1.Size = new System.Drawing.Size(598, 307);
			this.Frame1.TabIndex = 0;
			this.Frame1.TabStop = false;
			//
			// chkExcludeScreening
			//
			this.chkExcludeScreening.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.chkExcludeScreening.BackColor = System.Drawing.SystemColors.Control;
			this.chkExcludeScreening.Cursor = System.Windows.Forms.Cursors.Default;
			this.chkExcludeScreening.Font = this.Font;
			this.chkExcludeScreening.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkExcludeScreening.Location = new System.Drawing.Point(3, 234);
			this.chkExcludeScreening.Name = "chkExcludeScreening";
			this.chkExcludeScreening.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.chkExcludeScreening.Size = new System.Drawing.Size(589, 17);
			this.chkExcludeScreening.TabIndex = 10;
			this.chkExcludeScreening.Text = "Exclude screening isolates";
			this.chkExcludeScreening.UseVisualStyleBackColor = true;
			this.chkExcludeScreening.CheckStateChanged += new System.EventHandler(this.chkExcludeScreening_CheckStateChanged);
			//
			// IncludeIsolatesWhichSatisfyAllCriteria
			//
			this.IncludeIsolatesWhichSatisfyAllCriteria.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.IncludeIsolatesWhichSatisfyAllCriteria.BackColor = System.Drawing.SystemColors.Control;
			this.IncludeIsolatesWhichSatisfyAllCriteria.Cursor = System.Windows.Forms.Cursors.Default;
			this.IncludeIsolatesWhichSatisfyAllCriteria.Font = this.Font;
			this.IncludeIsolatesWhichSatisfyAllCriteria.ForeColor = System.Drawing.SystemColors.ControlText;
			this.IncludeIsolatesWhichSatisfyAllCriteria.Location = new System.Drawing.Point(3, 3);
			this.IncludeIsolatesWhichSatisfyAllCriteria.Name = "_optAndOr_0";
			this.IncludeIsolatesWhichSatisfyAllCriteria.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.IncludeIsolatesWhichSatisfyAllCriteria.Size = new System.Drawing.Size(586, 21);
			this.IncludeIsolatesWhichSatisfyAllCriteria.TabIndex = 8;
			this.IncludeIsolatesWhichSatisfyAllCriteria.TabStop = true;
			this.IncludeIsolatesWhichSatisfyAllCriteria.Text = "Include isolates that satisfy all of the selection criteria.";
			this.IncludeIsolatesWhichSatisfyAllCriteria.UseVisualStyleBackColor = true;
			//
			// IncludeIsolatesThatSatisfyAnyCriterion
			//
			this.IncludeIsolatesThatSatisfyAnyCriterion.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.IncludeIsolatesThatSatisfyAnyCriterion.BackColor = System.Drawing.SystemColors.Control;
			this.IncludeIsolatesThatSatisfyAnyCriterion.Cursor = System.Windows.Forms.Cursors.Default;
			this.IncludeIsolatesThatSatisfyAnyCriterion.Font = this.Font;
			this.IncludeIsolatesThatSatisfyAnyCriterion.ForeColor = System.Drawing.SystemColors.ControlText;
			this.IncludeIsolatesThatSatisfyAnyCriterion.Location = new System.Drawing.Point(3, 24);
			this.IncludeIsolatesThatSatisfyAnyCriterion.Name = "_optAndOr_1";
			this.IncludeIsolatesThatSatisfyAnyCriterion.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.IncludeIsolatesThatSatisfyAnyCriterion.Size = new System.Drawing.Size(586, 20);
			this.IncludeIsolatesThatSatisfyAnyCriterion.TabIndex = 7;
			this.IncludeIsolatesThatSatisfyAnyCriterion.TabStop = true;
			this.IncludeIsolatesThatSatisfyAnyCriterion.Text = "Include isolates that satisfy at least one of the selection criteria.";
			this.IncludeIsolatesThatSatisfyAnyCriterion.UseVisualStyleBackColor = true;
			//
			// chkExcludeQC
			//
			this.chkExcludeQC.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.chkExcludeQC.BackColor = System.Drawing.SystemColors.Control;
			this.chkExcludeQC.Cursor = System.Windows.Forms.Cursors.Default;
			this.chkExcludeQC.Font = this.Font;
			this.chkExcludeQC.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkExcludeQC.Location = new System.Drawing.Point(3, 213);
			this.chkExcludeQC.Name = "chkExcludeQC";
			this.chkExcludeQC.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.chkExcludeQC.Size = new System.Drawing.Size(589, 17);
			this.chkExcludeQC.TabIndex = 6;
			this.chkExcludeQC.Text = "Exclude specimen type";
			this.chkExcludeQC.UseVisualStyleBackColor = true;
			this.chkExcludeQC.CheckStateChanged += new System.EventHandler(this.chkExcludeQC_CheckStateChanged);
			//
			// lstSelectionCriteria
			//
			this.lstSelectionCriteria.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.lstSelectionCriteria.BackColor = System.Drawing.SystemColors.Window;
			this.lstSelectionCriteria.Cursor = System.Windows.Forms.Cursors.Default;
			this.lstSelectionCriteria.Font = this.Font;
			this.lstSelectionCriteria.ForeColor = System.Drawing.SystemColors.WindowText;
			this.lstSelectionCriteria.ItemHeight = 14;
			this.lstSelectionCriteria.Location = new System.Drawing.Point(7, 14);
			this.lstSelectionCriteria.Name = "lstSelectionCriteria";
			this.lstSelectionCriteria.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lstSelectionCriteria.Size = new System.Drawing.Size(588, 186);
			this.lstSelectionCriteria.TabIndex = 1;
			this.lstSelectionCriteria.DoubleClick += new System.EventHandler(this.lstSelectionCriteria_DoubleClick);
			//
			// cmdClearAll
			//
			this.cmdClearAll.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.cmdClearAll.BackColor = System.Drawing.SystemColors.Control;
			this.cmdClearAll.Cursor = System.Windows.Forms.Cursors.Default;
			this.cmdClearAll.Font = this.Font;
			this.cmdClearAll.ForeColor = System.Drawing.SystemColors.ControlText;
			this.cmdClearAll.Location = new System.Drawing.Point(297, 343);
			this.cmdClearAll.Name = "cmdClearAll";
			this.cmdClearAll.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.cmdClearAll.Size = new System.Drawing.Size(153, 22);
			this.cmdClearAll.TabIndex = 4;
			this.cmdClearAll.Text = "Clear &all criteria";
			this.cmdClearAll.UseVisualStyleBackColor = true;
			this.cmdClearAll.Click += new System.EventHandler(this.cmdClearAll_Click);
			//
			// cmdClose
			//
			this.cmdClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.cmdClose.BackColor = System.Drawing.SystemColors.Control;
			this.cmdClose.Cursor = System.Windows.Forms.Cursors.Default;
			this.cmdClose.Font = this.Font;
			this.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText;
			this.cmdClose.Location = new System.Drawing.Point(518, 343);
			this.cmdClose.Name = "cmdClose";
			this.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.cmdClose.Size = new System.Drawing.Size(96, 22);
			this.cmdClose.TabIndex = 5;
			this.cmdClose.Text = "&OK";
			this.cmdClose.UseVisualStyleBackColor = true;
			this.cmdClose.Click += new System.EventHandler(this.cmdClose_Click);
			//
			// cmdEdit
			//
			this.cmdEdit.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.cmdEdit.BackColor = System.Drawing.SystemColors.Control;
			this.cmdEdit.Cursor = System.Windows.Forms.Cursors.Default;
			this.cmdEdit.Font = this.Font;
			this.cmdEdit.ForeColor = System.Drawing.SystemColors.ControlText;
			this.cmdEdit.Location = new System.Drawing.Point(7, 343);
			this.cmdEdit.Name = "cmdEdit";
			this.cmdEdit.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.cmdEdit.Size = new System.Drawing.Size(137, 22);
			this.cmdEdit.TabIndex = 2;
			this.cmdEdit.Text = "&Define criteria";
			this.cmdEdit.UseVisualStyleBackColor = true;
			this.cmdEdit.Click += new System.EventHandler(this.cmdEdit_Click);
			//
			// cmdClearItem
			//
			this.cmdClearItem.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.cmdClearItem.BackColor = System.Drawing.SystemColors.Control;
			this.cmdClearItem.Cursor = System.Windows.Forms.Cursors.Default;
			this.cmdClearItem.Font = this.Font;
			this.cmdClearItem.ForeColor = System.Drawing.SystemColors.ControlText;
			this.cmdClearItem.Location = new System.Drawing.Point(145, 343);
			this.cmdClearItem.Name = "cmdClearItem";
			this.cmdClearItem.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.cmdClearItem.Size = new System.Drawing.Size(150, 22);
			this.cmdClearItem.TabIndex = 3;
			this.cmdClearItem.Text = "Clear this criterion";
			this.cmdClearItem.UseVisualStyleBackColor = true;
			this.cmdClearItem.Click += new System.EventHandler(this.cmdClearItem_Click);
			//
			// InstructionsLabel
			//
			this.InstructionsLabel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.InstructionsLabel.BackColor = System.Drawing.SystemColors.Control;
			this.InstructionsLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.InstructionsLabel.Font = this.Font;
			this.InstructionsLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.InstructionsLabel.Location = new System.Drawing.Point(14, 12);
			this.InstructionsLabel.Name = "Label1";
			this.InstructionsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.InstructionsLabel.Size = new System.Drawing.Size(591, 18);
			this.InstructionsLabel.TabIndex = 9;
			this.InstructionsLabel.Text = "To define selection criteria, choose a data field and click on 'Define criteria'.";
			//
			// IncludeIsolatesPanel
			//
			this.IncludeIsolatesPanel.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.IncludeIsolatesPanel.Controls.Add(this.IncludeIsolatesWhichSatisfyAllCriteria);
			this.IncludeIsolatesPanel.Controls.Add(this.IncludeIsolatesThatSatisfyAnyCriterion);
			this.IncludeIsolatesPanel.Location = new System.Drawing.Point(3, 257);
			this.IncludeIsolatesPanel.Name = "IncludeIsolatesPanel";
			this.IncludeIsolatesPanel.Size = new System.Drawing.Size(592, 47);
			this.IncludeIsolatesPanel.TabIndex = 11;
			//
			// IsolateCriteriaList
			//
			this.AcceptButton = this.cmdEdit;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 14f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.SystemColors.Control;
			this.ClientSize = new System.Drawing.Size(617, 373);
			this.Controls.Add(this.Frame1);
			this.Controls.Add(this.cmdClearAll);
			this.Controls.Add(this.cmdClose);
			this.Controls.Add(this.cmdEdit);
			this.Controls.Add(this.cmdClearItem);
			this.Controls.Add(this.InstructionsLabel);
			this.Cursor = System.Windows.Forms.Cursors.Default;
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
			this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
			this.Location = new System.Drawing.Point(39, 58);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(554, 313);
			this.Name = "frmCriteriaList";
			this.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Isolates";
			this.Frame1.ResumeLayout(false);
			this.IncludeIsolatesPanel.ResumeLayout(false);
			this.Load += new System.EventHandler(this.frmCriteriaList_Load);
			this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmCriteriaList_FormClosed);
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Replaces each designer caption with its localized resource string; the Load handler also
		/// sets the two check box captions, adding specimen codes to them.
		/// </summary>
		protected override void ApplyTranslations()
		{
			this.Text = TorroTec_Resources.Resources.Isolates;
			chkExcludeScreening.Text = TorroTec_Resources.Resources.ExcludeScreeningIsolates;
			IncludeIsolatesWhichSatisfyAllCriteria.Text = TorroTec_Resources.Resources.IncludeIsolatesThatSatisfyAllOfTheSelectionCriteria;
			IncludeIsolatesThatSatisfyAnyCriterion.Text = TorroTec_Resources.Resources.IncludeIsolatesThatSatisfyAtLeastOneOfTheSelectionCriteria;
			chkExcludeQC.Text = TorroTec_Resources.Resources.ExcludeSpecimenType;
			cmdClearAll.Text = TorroTec_Resources.Resources.ClearAllCriteria1;
			cmdClose.Text = TorroTec_Resources.Resources.OK1;
			cmdEdit.Text = TorroTec_Resources.Resources.DefineCriteria1;
			cmdClearItem.Text = TorroTec_Resources.Resources.ClearThisCriterion;
			InstructionsLabel.Text = TorroTec_Resources.Resources.ToDefineSelectionCriteriaChooseADataFieldAndClickOnDefineCriteria;
		}


		// private instance variables
		private int _currentFieldNumber;
		// current data field being edited
		private DataField[] _isolateCriteriaDataFields;
		// array of database fields arranged in the order they must be evaluated against
		private int[] _listItemFieldNumbers;
		// corresponding array of field numbers - (-1 if item is hospital day entry)
		private int _hospitalDayListPosition;
		// DataField position containing the admission date - if available

		private void EditCriterion()
		{

			// edit selected selection criterion

			string[] loadedTextCriteriaDisplayNames = Array.Empty<string>();
			// These four arrays are passed by reference to PutDataFieldInfoInArrays and then on to
			// the editor's LoadForm.
			string[] loadedShortTextCriteria = Array.Empty<string>();
			int[] loadedCriteriaIDs = Array.Empty<int>();
			string[] loadedTextCriteriaActualValues = Array.Empty<string>();
			int indexInDrugTable;
			// Passed to RetrieveFormOptions by reference; when it comes back true, the criterion
			// is removed after the dialog closes.
			bool blnDeleted = false;

			try
			{

				// figure out which identification number corresponds
				// to currently selected item in criteria list box
				if (lstSelectionCriteria.SelectedIndex < 0)
					return;
				// Maps the selected list position to a field number: a positive index into
				// _isolateCriteriaDataFields, or -1 for the hospital day entry.
				_currentFieldNumber = _listItemFieldNumbers[lstSelectionCriteria.SelectedIndex];

				// now determine if this is a drug selection criterion (abridged criteria for retained drugs)
				// and set variables accordingly
				if ((_currentFieldNumber > Globals.s_numLabDataFieldsWithoutAbx))
				{
					// Fields numbered past s_numLabDataFieldsWithoutAbx are antibiotic fields, and
					// the offset gives their drug table position; e.g. with 20 non-antibiotic
					// fields, field 23 gives index 3. Hospital day (-1) and ordinary fields get 0.
					indexInDrugTable = _currentFieldNumber - Globals.s_numLabDataFieldsWithoutAbx;
				}
				else
				{
					indexInDrugTable = 0;
				}

				// convert data field information from structure to string arrays to send to IsolateCriteriaEditor form
				modDatabaseTools.PutDataFieldInfoInArrays(ref _isolateCriteriaDataFields,
																					 ref loadedTextCriteriaDisplayNames,
																					 ref loadedShortTextCriteria,
																					 ref loadedCriteriaIDs,
																					 ref loadedTextCriteriaActualValues);

				// create new IsolateCriteriaEditor instance
				using (var frmEdit = new IsolateCriteriaEditor())
				{
					// fill IsolateCriteriaEditor controls with loaded criteria information
					bool LoadCriteriaFields = false;
					// _currentFieldNumber and indexInDrugTable go by reference, so the code below
					// uses whatever values they hold after LoadForm and the modal dialog.
					frmEdit.LoadForm(ref loadedTextCriteriaDisplayNames, ref loadedShortTextCriteria, ref loadedCriteriaIDs, ref loadedTextCriteriaActualValues, ref _currentFieldNumber, ref indexInDrugTable, ref LoadCriteriaFields);
					// show IsolateCriteriaEditor as a modal window
					FormHelper.ShowModalChild(this, frmEdit, false, System.Windows.Forms.FormStartPosition.CenterParent);
					// get current criteria from IsolateCriteriaEditor if it was not deleted
					frmEdit.RetrieveFormOptions(ref blnDeleted);
				}
				// now update the SelectionCriteria structure with the retrieved form options
				if (_currentFieldNumber > 0)
				{

					// check for exclusion of whole numbers for specimen types containing lab testing
					// or of whole numbers for specimen types containing screening modes
					if ((_isolateCriteriaDataFields[_currentFieldNumber].dbName ?? "") == (CommonFields.Specimen.SpecimenType ?? ""))
					{
						// After a specimen type criterion is edited, this loop finds the stored
						// specimen type criterion and brings the two exclusion check boxes in line
						// with it; the scan starts at 1 because slot 0 of s_criteria is unused.
						for (int i = 1; i <= Information.UBound(Globals.s_criteria, 1); i++)
						{
							// Only entries tied to a field (number above 0) can be looked up in
							// _isolateCriteriaDataFields.
							if (Globals.s_criteria[i].VariableFieldNumber > 0)
							{
								if ((_isolateCriteriaDataFields[Globals.s_criteria[i].VariableFieldNumber].dbName ?? "") == (CommonFields.Specimen.SpecimenType ?? ""))
								{
									// InStr returns 0 when a code is absent. If the criterion's
									// text values contain any of the three codes listed in the QC
									// caption, that exclusion is turned off; unchecking fires
									// chkExcludeQC_CheckStateChanged, which clears
									// Globals.Analysis.ExcludeQC.
									if ((Strings.InStr(Globals.s_criteria[i].TextValues, Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[99]].SpecimenCode, CompareMethod.Binary) != 0) || (Strings.InStr(Globals.s_criteria[i].TextValues, Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[74]].SpecimenCode, CompareMethod.Binary) != 0) || (Strings.InStr(Globals.s_criteria[i].TextValues, Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[75]].SpecimenCode, CompareMethod.Binary) != 0))
									{
										chkExcludeQC.CheckState = System.Windows.Forms.CheckState.Unchecked;
									}
									// If none of the three screening codes appear, the screening
									// box is left alone; otherwise it is unchecked. Either way
									// only the first specimen type criterion is examined.
									if ((Strings.InStr(Globals.s_criteria[i].TextValues, Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[70]].SpecimenCode, CompareMethod.Binary) == 0) && (Strings.InStr(Globals.s_criteria[i].TextValues, Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[71]].SpecimenCode, CompareMethod.Binary) == 0) && (Strings.InStr(Globals.s_criteria[i].TextValues, Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[72]].SpecimenCode, CompareMethod.Binary) == 0))
									{
										break;
									}
									chkExcludeScreening.CheckState = System.Windows.Forms.CheckState.Unchecked;
									break;
								}
							}
						}
					}
				}

				// first remove the field from the selection criteria
				if (blnDeleted == true)
				{
					// Removal uses the field number left by the editor, matching the hospital day
					// marker or the field's name or drug code.
					RemoveCriterion(ref _currentFieldNumber);
				}

				// now reload the selection criteria listbox
				ReloadCriteria(ref _currentFieldNumber);
				// restore focus to the selection criteria listbox
				lstSelectionCriteria.Focus();
			}
			catch (Exception ex)
			{
				bool blnOutputReport = false;
				// Errors go to the shared handler with blnOutputReport false; the list is then not
				// reloaded.
				modMiscellaneous.SystemErrorHandler(ex, "EditCriterion", "IsolateCriteriaList", false, ref blnOutputReport, false);
			}
		}



		// Public instance procedures

		public void GetIsolateCriteria(ref string[] TheDataFieldNames, ref string[] TheDataFieldTypes, ref int[] TheDataFieldLengths, ref string[] TheDataFieldDescriptions)
		{
			// The four input arrays are read as parallel and 1-based: index 0 is skipped, and each
			// needs at least the UBound of TheDataFieldNames. E.g. names with UBound 5 give a
			// 6-slot array whose slots 1 to 5 are filled while slot 0 keeps default values.
			int i;

			// fill structure with information from the source text file
			this._isolateCriteriaDataFields = new DataField[(Information.UBound(TheDataFieldNames, 1) + 1)];
			for (i = 1; i <= Information.UBound(this._isolateCriteriaDataFields, 1); i++)
			{
				this._isolateCriteriaDataFields[i].dbName = TheDataFieldNames[i];
				this._isolateCriteriaDataFields[i].dbType = TheDataFieldTypes[i];
				this._isolateCriteriaDataFields[i].dbLength = TheDataFieldLengths[i];
				this._isolateCriteriaDataFields[i].Description = TheDataFieldDescriptions[i];
			}

			// 0 means no field is being edited.
			this._currentFieldNumber = 0;

		}


		// reload the selection criteria listview

		private void ReloadCriteria(ref int theCurrentFieldNumber)
		{
			// Rebuilds lstSelectionCriteria and _listItemFieldNumbers from the field definitions
			// and the global criteria. It then selects the item for theCurrentFieldNumber: a field
			// index, -1 for hospital day, or 0 for the first item.
			int criteriaNumber;
			string strCriteriaText = string.Empty;
			int iSpecimendateFieldNumber = 0;
			int iAdmissiondateFieldNumber = 0;
			int intListItemIndex = 0;

			// find position of current specimen date field and admission date field
			iSpecimendateFieldNumber = 0;
			iAdmissiondateFieldNumber = 0;
			// _hospitalDayListPosition becomes the 1-based list position of the hospital day
			// entry, which is the admission field index + 1 because that entry follows the
			// admission field. It stays 0, meaning no such entry, unless both a specimen date
			// field and an admission date field exist; e.g. admission date at field 2 gives 3.
			_hospitalDayListPosition = 0;
			for (int i = 1, loopTo = Information.UBound(this._isolateCriteriaDataFields, 1); i <= loopTo; i++)
			{
				string field = this._isolateCriteriaDataFields[i].dbName ?? "";
				if (field == (CommonFields.Specimen.SpecimenDate ?? ""))
				{
					iSpecimendateFieldNumber = i;
				}
				else if (field == (CommonFields.Location.DateOfAdmission ?? ""))
				{
					iAdmissiondateFieldNumber = i;
				}
				if (iSpecimendateFieldNumber > 0 && iAdmissiondateFieldNumber > 0)
				{
					this._hospitalDayListPosition = iAdmissiondateFieldNumber + 1;
					break;
				}
			}

			// get new listbox contents ordered according to the std_data_fields.txt 
			lstSelectionCriteria.Items.Clear();
			// Holds one slot per field plus slot 0. With a hospital day entry, the N fields and
			// that entry fill positions 0 to N; without it, position N stays 0.
			this._listItemFieldNumbers = new int[(Information.UBound(this._isolateCriteriaDataFields, 1) + 1)] ; // new field will occupy the last array position

			for (int i = 1, loopTo1 = Information.UBound(this._isolateCriteriaDataFields, 1); i <= loopTo1; i++)
			{
				criteriaNumber = 0;
				// Text and date fields take their criterion from s_criteria, matched by field name
				// rather than by number; the first match wins.
				if ((this._isolateCriteriaDataFields[i].dbType ?? "") == (FieldTypes.Text ?? "") || (this._isolateCriteriaDataFields[i].dbType ?? "") == (FieldTypes.Date_ ?? ""))
				{
					for (int j = 1, loopTo2 = Information.UBound(Globals.s_criteria, 1); j <= loopTo2; j++)
					{
						// Entries marked -1 are hospital day criteria and have no field to
						// compare.
						if (Globals.s_criteria[j].VariableFieldNumber != -1)
						{
							if ((this._isolateCriteriaDataFields[i].dbName ?? "") == (this._isolateCriteriaDataFields[Globals.s_criteria[j].VariableFieldNumber].dbName ?? ""))
							{
								criteriaNumber = j;
								break;
							}
						}
					}

					string strItemText = string.Empty;

					// make the text to post in the listbox
					if (criteriaNumber != 0)
					{
						ref Criteria SelectionCriteriaTmp = ref Globals.s_criteria[criteriaNumber];
						if ((this._isolateCriteriaDataFields[i].dbType ?? "") == (FieldTypes.Text ?? ""))
						{
							strItemText = SelectionCriteriaTmp.DisplayText;
							if (SelectionCriteriaTmp.ExcludeIsolate == true)
							{
								strItemText += "  (" + TorroTec_Resources.Resources.Exclude + ")";
							}
						}
						else if ((this._isolateCriteriaDataFields[i].dbType ?? "") == (FieldTypes.Date_ ?? ""))
						{
							strItemText = SelectionCriteriaTmp.DisplayText;
							if (SelectionCriteriaTmp.ExcludeIsolate == true)
							{
								strItemText += "  (" + TorroTec_Resources.Resources.Exclude + ")";
							}
						}

						// need this for list of criteria
						strCriteriaText = " --> " + TorroTec.DynamicTranslator.DataField(this._isolateCriteriaDataFields[i].Description) + "  =  " + strItemText;
					}
					else
					{
						// Fields without a criterion show only their translated description;
						// fields with one show an arrow prefix and the criterion text.
						strCriteriaText = TorroTec.DynamicTranslator.DataField(this._isolateCriteriaDataFields[i].Description);
					}
				}
				else if ((this._isolateCriteriaDataFields[i].dbType ?? "") == (FieldTypes.Antibiotic ?? ""))
				{
					// search for antibiotic criteria associated with this field (antibiotics) 
					for (int j = 1, loopTo3 = Information.UBound(Globals.s_drugCriteriaAbridged, 1); j <= loopTo3; j++)
					{
						// An antibiotic field matches when its name equals the full drug code of
						// the lab drug that the abridged criterion points to.
						if ((this._isolateCriteriaDataFields[i].dbName ?? "") == (Globals.s_labDrugs[Globals.s_drugCriteriaAbridged[j].AntibioticNumber].DrugCodeComplete ?? ""))
						{
							criteriaNumber = j;
							break;
						}
					}

					// make the text to post for the list item
					if (criteriaNumber != 0)
					{
						// need this for list of criteria
						strCriteriaText = " --> " + TorroTec.DynamicTranslator.DataField(this._isolateCriteriaDataFields[i].Description) + " :   " + Globals.s_drugCriteriaAbridged[criteriaNumber].DisplayText;
					}
					else
					{
						strCriteriaText = TorroTec.DynamicTranslator.DataField(this._isolateCriteriaDataFields[i].Description);
					}
				}


				// The list index is i-1 before the hospital day entry and i after it. E.g. with
				// admission date at field 2, positions 0 and 1 hold fields 1 and 2, position 2 is
				// hospital day, and positions 3 and 4 hold fields 3 and 4.
				this._listItemFieldNumbers[i - 1 + intListItemIndex] = i;
				lstSelectionCriteria.Items.Add((object)strCriteriaText);

				// check for hospital day entry
				if ((this._isolateCriteriaDataFields[i].dbName ?? "") == (CommonFields.Location.DateOfAdmission ?? "") && this._hospitalDayListPosition > 0)
				{
					// Position i is the hospital day item added just below; -1 routes edits and
					// clears there to the hospital day criterion.
					this._listItemFieldNumbers[i] = -1;
					intListItemIndex = 1;

					// search for hospital day criteria
					bool blnFirstIndex = false;
					for (int j = 1, loopTo4 = Information.UBound(Globals.s_criteria, 1); j <= loopTo4; j++)
					{
						// Only the first hospital day criterion is shown.
						if (Globals.s_criteria[j].VariableFieldNumber == -1)
						{
							ref Criteria HospitalDayCriteria = ref Globals.s_criteria[j];
							string strItemText = HospitalDayCriteria.DisplayText;
							if (HospitalDayCriteria.ExcludeIsolate == true)
							{
								strItemText += "  (" + TorroTec_Resources.Resources.Exclude + ")";
							}

							// make the text to post for the list item
							strCriteriaText = " --> " + TorroTec_Resources.Resources.HospitalDay + "  =  " + strItemText;
							lstSelectionCriteria.Items.Add((object)strCriteriaText);
							blnFirstIndex = true;
							break;
						}
					}
					if (blnFirstIndex == false)
					{
						// With no hospital day criterion, the bare label is still added so that it
						// can be selected and defined.
						lstSelectionCriteria.Items.Add(TorroTec.TorroTec_Resources.Resources.HospitalDay);
					}
				}
			}

			// highlight currently displayed selection criterion (if it exists)
			switch (theCurrentFieldNumber)
			{
				case -1 // current field is hospital day test
					:
					{
						// The hospital day item's 0-based index is one below its 1-based position.
						lstSelectionCriteria.SelectedIndex = _hospitalDayListPosition - 1;
						break;
					}

				case 0:
					{
						// new criterion being created set focus to top of listbox
						if (Information.UBound(this._isolateCriteriaDataFields, 1) > 0)
						{
							// Selects the first item when at least one field exists.
							lstSelectionCriteria.SelectedIndex = 0;
						}
						break;
					}

				// Fields at or past the hospital day position are pushed down a row by that entry,
				// so their field index is also their list index; earlier fields sit at index - 1.
				// E.g. with position 3, field 3 is at index 3 and field 2 at index 1.
				default:
					{
						// check is currentFieldNumber within hospitaldayregion
						if (theCurrentFieldNumber >= this._hospitalDayListPosition && this._hospitalDayListPosition > 0)
						{
							// theCurrentFieldNumber is a field after Hospital day in the 
							// SelectionCriteriaDataFields all the following object positions are 1 
							// less than the SelectionCriteriaDataFields positions due to hospital day addition 
							// TheCurrentFieldNumber is index of field in m_SelectionCriteriaDataFields 
							lstSelectionCriteria.SelectedIndex = theCurrentFieldNumber;
						}
						else
						{
							lstSelectionCriteria.SelectedIndex = theCurrentFieldNumber - 1;
						}
						break;
					}
			}

			// enable or disable clear related buttons
			cmdClearItem.Enabled = (Information.UBound(Globals.s_criteria, 1) != 0) || (Information.UBound(Globals.s_drugCriteriaAbridged, 1) != 0);
			// Slot 0 of each global array is unused, so UBound 0 means no criteria; both clear
			// buttons are enabled when either array holds at least one.
			cmdClearAll.Enabled = cmdClearItem.Enabled;

		}


		// remove current criteria from selection criteria structure

		private void RemoveCriterion(ref int currentVariableNumber)
		{
			// Deletes the first criterion that matches currentVariableNumber, shifting later
			// entries down a slot and shrinking the array; nothing changes when there is no match.
			// -1 targets the hospital day criterion, text and date fields search s_criteria by
			// name, and antibiotic fields search s_drugCriteriaAbridged by drug code.
			int j, i, upper;
			int referenceIndex = 0;

			// compare field number to see which selection criterion to remove
			if (currentVariableNumber == -1)
			{
				// remove hospital day criterion

				// begin search for hospital day entry
				upper = Information.UBound(Globals.s_criteria, 1);
				for (i = 1; i <= upper; i++)
				{
					if (Globals.s_criteria[i].VariableFieldNumber == -1)
					{
						referenceIndex = i;
						break;
					}
				}

				// if corresponding criteria found remove it
				if (referenceIndex != 0)
				{
					// move everything back to cover up hole
					upper = Information.UBound(Globals.s_criteria, 1) - 1;
					// E.g. with UBound 3 and a match at 1, entries 2 and 3 move to 1 and 2, and
					// the resize to length 3 drops the last slot, leaving UBound 2.
					for (i = referenceIndex; i <= upper; i++)
					{
						Globals.s_criteria[i] = Globals.s_criteria[i + 1];
					}

					// size down array
					j = (Information.UBound(Globals.s_criteria, 1) - 1);
					Array.Resize(ref Globals.s_criteria, j + 1);
				}
			}
			else
			{
				// test for general lab criteria or an antibiotic

				// test for general lab criteria (not antibiotic type)
				string field = this._isolateCriteriaDataFields[currentVariableNumber].dbType ?? "";
				if (field == (FieldTypes.Text ?? "") || field == (FieldTypes.Date_ ?? ""))
				{
					// begin search for full selection criteria
					upper = Information.UBound(Globals.s_criteria, 1);
					for (i = 1; i <= upper; i++)
					{
						// Skips hospital day entries (-1), whose field number cannot index
						// _isolateCriteriaDataFields.
						if (Globals.s_criteria[i].VariableFieldNumber >= 0)
						{
							if ((this._isolateCriteriaDataFields[currentVariableNumber].dbName ?? "") == (this._isolateCriteriaDataFields[Globals.s_criteria[i].VariableFieldNumber].dbName ?? ""))
							{
								referenceIndex = i;
								break;
							}
						}
					}

					// if corresponding criteria found remove it
					if (referenceIndex != 0)
					{
						// move everything back to cover up hole
						upper = Information.UBound(Globals.s_criteria, 1) - 1;
						for (i = referenceIndex; i <= upper; i++)
						{
							Globals.s_criteria[i] = Globals.s_criteria[i + 1];
						}

						// size down array
						j = (Information.UBound(Globals.s_criteria, 1) - 1);
						Array.Resize(ref Globals.s_criteria, j + 1);
					}

				}
				// test for Antibiotic type criteria
				else if ((this._isolateCriteriaDataFields[currentVariableNumber].dbType ?? "") == (FieldTypes.Antibiotic ?? ""))
				{
					// search for antibiotic criteria associated with this field (antibiotics) 
					upper = Information.UBound(Globals.s_drugCriteriaAbridged, 1);
					for (i = 1; i <= upper; i++)
					{
						if ((this._isolateCriteriaDataFields[currentVariableNumber].dbName ?? "") == (Globals.s_labDrugs[Globals.s_drugCriteriaAbridged[i].AntibioticNumber].DrugCodeComplete ?? ""))
						{
							referenceIndex = i;
							break;
						}
					}

					// if corresponding criteria found remove it
					if (referenceIndex != 0)
					{
						// move everything back to cover up hole
						upper = Information.UBound(Globals.s_drugCriteriaAbridged, 1) - 1;
						for (i = referenceIndex; i <= upper; i++)
						{
							Globals.s_drugCriteriaAbridged[i] = Globals.s_drugCriteriaAbridged[i + 1];
						}

						// size down array
						j = (Information.UBound(Globals.s_drugCriteriaAbridged, 1) - 1);
						Array.Resize(ref Globals.s_drugCriteriaAbridged, j + 1);
					}
				}

			}
		}


		// event handlers

		private void chkExcludeQC_CheckStateChanged(object eventSender, EventArgs eventArgs)
		{
			// Writes the flag to the shared analysis settings on every change, including changes
			// made from code in Load and EditCriterion.
			Globals.Analysis.ExcludeQC = chkExcludeQC.CheckState == System.Windows.Forms.CheckState.Checked;
		}

		private void chkExcludeScreening_CheckStateChanged(object eventSender, EventArgs eventArgs)
		{
			Globals.Analysis.ExcludeScreening = chkExcludeScreening.CheckState == System.Windows.Forms.CheckState.Checked;
		}

		/// <summary>
		/// Both arrays are replaced with only an unused slot 0, so UBound is 0 and no criteria
		/// remain; reloading with 0 selects the first item and disables both clear buttons.
		/// </summary>
		private void cmdClearAll_Click(object eventSender, EventArgs eventArgs)
		{
			// clear all selection criteria after confirmation
			if (Interaction.MsgBox(TorroTec_Resources.Resources.DoYouWantToClearAllOfTheSelectionCriteria, MsgBoxStyle.YesNo | MsgBoxStyle.Question) == MsgBoxResult.Yes)
			{
				Globals.s_criteria = new Criteria[1];
				Globals.s_drugCriteriaAbridged = new Criteria[1];
				int fieldNumber = 0;
				ReloadCriteria(ref fieldNumber);
			}
		}

		private void cmdClose_Click(object eventSender, EventArgs eventArgs)
		{
			// The all/any choice is saved by the FormClosed handler, not here.
			this.Close();
		}

		private void cmdClearItem_Click(object eventSender, EventArgs eventArgs)
		{
			// With nothing selected there is no field number to remove.
			if (lstSelectionCriteria.SelectedIndex < 0)
				return;

			if (Interaction.MsgBox(TorroTec_Resources.Resources.DoYouWantToClearThisSelectionCriteria, MsgBoxStyle.YesNo | MsgBoxStyle.Question) == MsgBoxResult.No)
				return;

			// The same field number goes to ReloadCriteria, so the cleared field stays selected.
			int fieldNumber = _listItemFieldNumbers[lstSelectionCriteria.SelectedIndex];
			RemoveCriterion(ref fieldNumber);
			ReloadCriteria(ref fieldNumber);
			lstSelectionCriteria.Focus();
		}

		private void cmdEdit_Click(object eventSender, EventArgs eventArgs)
		{
			EditCriterion();
		}

		private void frmCriteriaList_Load(object eventSender, EventArgs eventArgs)
		{
			// build text for laboratory isolate exclusion
			string strText = TorroTec_Resources.Resources.ExcludeLaboratoryIsolates + ":  " + TorroTec_Resources.Resources.SpecimenType;
			// The captions list the specimen codes found at fixed positions of
			// s_specimenTypeNumberListPositions; EditCriterion tests the same positions, so the
			// captions and that check refer to the same codes.
			strText = strText + " = '" + Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[99]].SpecimenCode + "' , '";
			strText = strText + Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[74]].SpecimenCode + "' , '";
			strText = strText + Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[75]].SpecimenCode + "' ; ";
			strText = strText + TorroTec_Resources.Resources.Department + " = 'lab'";
			// Both exclusion boxes are hidden in the LABORATORY CONFIGURATION section, but their
			// stored flags are still loaded.
			chkExcludeQC.Visible = Globals.s_calnevioSection != "LABORATORY CONFIGURATION";
			// A change of CheckState raises CheckStateChanged, whose handler writes the same value
			// back to Globals.Analysis.
			chkExcludeQC.CheckState = Globals.Analysis.ExcludeQC ? System.Windows.Forms.CheckState.Checked : System.Windows.Forms.CheckState.Unchecked;
			chkExcludeQC.Text = strText;

			// build text for screening isolate exclusion
			strText = TorroTec_Resources.Resources.ExcludeScreeningIsolates + ":  " + TorroTec_Resources.Resources.SpecimenType;
			strText = strText + " = '" + Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[70]].SpecimenCode + "' , '";
			strText = strText + Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[71]].SpecimenCode + "' , '";
			strText = strText + Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[72]].SpecimenCode + "'";
			chkExcludeScreening.Visible = Globals.s_calnevioSection != "LABORATORY CONFIGURATION";
			chkExcludeScreening.CheckState = Globals.Analysis.ExcludeScreening ? System.Windows.Forms.CheckState.Checked : System.Windows.Forms.CheckState.Unchecked;
			chkExcludeScreening.Text = strText;

			// OrCriteria false selects the all-criteria option.
			if (!Globals.Analysis.OrCriteria)
			{
				IncludeIsolatesWhichSatisfyAllCriteria.Checked = true;
			}
			else
			{
				IncludeIsolatesThatSatisfyAnyCriterion.Checked = true;
			}

			int fieldNumber = 0;
			// Reloading with 0 selects the first field.
			ReloadCriteria(ref fieldNumber);
		}

		private void frmCriteriaList_FormClosed(object eventSender, FormClosedEventArgs eventArgs)
		{
			// Saves the radio choice on any close, whether by OK or from the title bar.
			Globals.Analysis.OrCriteria = IncludeIsolatesThatSatisfyAnyCriterion.Checked;
		}

		private void lstSelectionCriteria_DoubleClick(object eventSender, EventArgs eventArgs)
		{
			// A double-click opens the editor for the selected item, the same as Define criteria.
			EditCriterion();
		}
	}
}
