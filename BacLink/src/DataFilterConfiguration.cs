/*
 * Lets the user choose how exported isolates are filtered, by editing the shared Globals.Criteria
 * array in place. Load copies Globals.Criteria into _criteriaOriginal, fills the combo with three
 * choices and sets the saved DataFilter index, which fires the selection handler. Each combo
 * change rebuilds Globals.Criteria and redraws the list through FillIsolateCriteria. The Isolates
 * button opens a modal criteria editor and redraws the list after it closes. OK stores only the
 * chosen index in the config, and Cancel puts a copy of the snapshot back into Globals.Criteria.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace BacLink
{
	[DesignerGenerated]
	internal class DataFilterConfiguration : FormTemplate
	{
		private IContainer components;

		public ToolTip ToolTip1;

		public ComboBox cboIsolateFilter;

		public Button cmdIsolates;

		public ListBox lstIsolates;

		public Label _lblFilenamePrompt_2;

		public GroupBox Frame1;

		public Button _cmdAction_1;

		public Button _cmdAction_0;

		/// <summary>
		/// Copy of Globals.Criteria taken in Load; choice 2 and Cancel both restore fresh copies of
		/// it, so the snapshot itself is never edited.
		/// </summary>
		private Criteria[] _criteriaOriginal;
		[DebuggerNonUserCode]
		public DataFilterConfiguration()
		{
			InitializeComponent();
		}

		[DebuggerNonUserCode]
		protected override void Dispose(bool Disposing)
		{
			if (Disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(Disposing);
		}

		[DebuggerStepThrough]
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
			ToolTip1 = new System.Windows.Forms.ToolTip(components);
			Frame1 = new System.Windows.Forms.GroupBox();
			cboIsolateFilter = new System.Windows.Forms.ComboBox();
			cboIsolateFilter.SelectedIndexChanged += new System.EventHandler(cboIsolateFilter_SelectedIndexChanged);
			cmdIsolates = new System.Windows.Forms.Button();
			cmdIsolates.Click += new System.EventHandler(cmdIsolates_Click);
			lstIsolates = new System.Windows.Forms.ListBox();
			_lblFilenamePrompt_2 = new System.Windows.Forms.Label();
			_cmdAction_1 = new System.Windows.Forms.Button();
			_cmdAction_1.Click += new System.EventHandler(CmdAction_1_Click);
			_cmdAction_0 = new System.Windows.Forms.Button();
			_cmdAction_0.Click += new System.EventHandler(CmdAction_0_Click);
			Frame1.SuspendLayout();
			SuspendLayout();
			Frame1.BackColor = System.Drawing.SystemColors.Control;
			Frame1.Controls.Add(cboIsolateFilter);
			Frame1.Controls.Add(cmdIsolates);
			Frame1.Controls.Add(lstIsolates);
			Frame1.Controls.Add(_lblFilenamePrompt_2);
			Frame1.Font = new System.Drawing.Font("Arial", 8f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			Frame1.ForeColor = System.Drawing.SystemColors.ControlText;
			Frame1.Location = new System.Drawing.Point(12, 3);
			Frame1.Name = "Frame1";
			Frame1.Padding = new System.Windows.Forms.Padding(0);
			Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No;
			Frame1.Size = new System.Drawing.Size(682, 154);
			Frame1.TabIndex = 2;
			Frame1.TabStop = false;
			cboIsolateFilter.BackColor = System.Drawing.SystemColors.Window;
			cboIsolateFilter.Cursor = System.Windows.Forms.Cursors.Default;
			cboIsolateFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			cboIsolateFilter.Font = new System.Drawing.Font("Arial", 8f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			cboIsolateFilter.ForeColor = System.Drawing.SystemColors.WindowText;
			cboIsolateFilter.Location = new System.Drawing.Point(172, 20);
			cboIsolateFilter.Name = "cboIsolateFilter";
			cboIsolateFilter.RightToLeft = System.Windows.Forms.RightToLeft.No;
			cboIsolateFilter.Size = new System.Drawing.Size(322, 22);
			cboIsolateFilter.TabIndex = 6;
			cmdIsolates.BackColor = System.Drawing.SystemColors.Control;
			cmdIsolates.Cursor = System.Windows.Forms.Cursors.Default;
			cmdIsolates.Font = new System.Drawing.Font("Arial", 8f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			cmdIsolates.ForeColor = System.Drawing.SystemColors.ControlText;
			cmdIsolates.Location = new System.Drawing.Point(508, 55);
			cmdIsolates.Name = "cmdIsolates";
			cmdIsolates.RightToLeft = System.Windows.Forms.RightToLeft.No;
			cmdIsolates.Size = new System.Drawing.Size(162, 32);
			cmdIsolates.TabIndex = 5;
			cmdIsolates.Text = "&Isolates";
			cmdIsolates.UseVisualStyleBackColor = true;
			lstIsolates.BackColor = System.Drawing.SystemColors.Window;
			lstIsolates.Cursor = System.Windows.Forms.Cursors.Default;
			lstIsolates.Font = new System.Drawing.Font("Arial", 8f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			lstIsolates.ForeColor = System.Drawing.SystemColors.WindowText;
			lstIsolates.ItemHeight = 14;
			lstIsolates.Location = new System.Drawing.Point(172, 54);
			lstIsolates.Name = "lstIsolates";
			lstIsolates.RightToLeft = System.Windows.Forms.RightToLeft.No;
			lstIsolates.Size = new System.Drawing.Size(322, 88);
			lstIsolates.TabIndex = 4;
			_lblFilenamePrompt_2.BackColor = System.Drawing.SystemColors.Control;
			_lblFilenamePrompt_2.Cursor = System.Windows.Forms.Cursors.Default;
			_lblFilenamePrompt_2.Font = new System.Drawing.Font("Arial", 8f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			_lblFilenamePrompt_2.ForeColor = System.Drawing.SystemColors.ControlText;
			_lblFilenamePrompt_2.Location = new System.Drawing.Point(20, 20);
			_lblFilenamePrompt_2.Name = "_lblFilenamePrompt_2";
			_lblFilenamePrompt_2.RightToLeft = System.Windows.Forms.RightToLeft.No;
			_lblFilenamePrompt_2.Size = new System.Drawing.Size(140, 20);
			_lblFilenamePrompt_2.TabIndex = 3;
			_lblFilenamePrompt_2.Text = "Isolates";
			_cmdAction_1.BackColor = System.Drawing.SystemColors.Control;
			_cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default;
			_cmdAction_1.Font = new System.Drawing.Font("Arial", 8f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			_cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText;
			_cmdAction_1.Location = new System.Drawing.Point(539, 162);
			_cmdAction_1.Name = "_cmdAction_1";
			_cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
			_cmdAction_1.Size = new System.Drawing.Size(152, 32);
			_cmdAction_1.TabIndex = 1;
			_cmdAction_1.Text = "&Cancel";
			_cmdAction_1.UseVisualStyleBackColor = true;
			_cmdAction_0.BackColor = System.Drawing.SystemColors.Control;
			_cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default;
			_cmdAction_0.Font = new System.Drawing.Font("Arial", 8f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			_cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText;
			_cmdAction_0.Location = new System.Drawing.Point(378, 163);
			_cmdAction_0.Name = "_cmdAction_0";
			_cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
			_cmdAction_0.Size = new System.Drawing.Size(152, 32);
			_cmdAction_0.TabIndex = 0;
			_cmdAction_0.Text = "&OK";
			_cmdAction_0.UseVisualStyleBackColor = true;
			base.AutoScaleDimensions = new System.Drawing.SizeF(6f, 14f);
			base.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			BackColor = System.Drawing.SystemColors.Control;
			base.ClientSize = new System.Drawing.Size(704, 197);
			base.Controls.Add(Frame1);
			base.Controls.Add(_cmdAction_1);
			base.Controls.Add(_cmdAction_0);
			Cursor = System.Windows.Forms.Cursors.Default;
			Font = new System.Drawing.Font("Arial", 8f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			base.Location = new System.Drawing.Point(5, 29);
			base.Name = "DataFilterConfiguration";
			base.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			Text = "DataFilter";
			Frame1.ResumeLayout(false);
			Load += new System.EventHandler(frmConfigDataFilter_Load);
			ResumeLayout(false);
		}

		/// <summary>
		/// Each list line is built as "&lt;field description&gt; = &lt;DisplayText&gt;", with the
		/// description found through the criterion's VariableFieldNumber in Globals.BacLinkFields.
		/// </summary>
		private void FillIsolateCriteria()
		{
			ListBox listBox = lstIsolates;
			listBox.Items.Clear();
			// Criteria is used 1-based with slot 0 unused, so an upper bound of 0 means no
			// criteria and the list shows the all-isolates entry.
			if (Information.UBound(Globals.Criteria) == 0)
			{
				listBox.Items.Add(TorroTec.TorroTec_Resources.Resources.AllIsolates);
				return;
			}
			int num = Information.UBound(Globals.Criteria);
			for (int i = 1; i <= num; i++)
			{
				ref Criteria reference = ref Globals.Criteria[i];
				lstIsolates.Items.Add(Globals.BacLinkFields[reference.VariableFieldNumber].ExportField.Description + " = " + reference.DisplayText);
			}
		}

		private void cboIsolateFilter_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
		{
			int num = 0;
			int selectedIndex = cboIsolateFilter.SelectedIndex;
			switch (selectedIndex)
			{
			// A one-slot array has upper bound 0, which FillIsolateCriteria shows as the single
			// all-isolates entry.
			case 0:
				Globals.Criteria = new Criteria[1];
				break;
			case 1:
			{
				// Three slots give the two preset criteria at indexes 1 and 2.
				Globals.Criteria = new Criteria[3];
				ref Criteria reference2 = ref Globals.Criteria[1];
				// Scans fields from index 1 for the one whose dbName equals the organism field
				// name; the ?? "" turns a null name into an empty string for the comparison.
				int num3 = Information.UBound(Globals.BacLinkFields);
				for (int j = 1; j <= num3; j++)
				{
					if ((Globals.BacLinkFields[j].ExportField.dbName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
					{
						num = j;
						break;
					}
				}
				reference2.VariableFieldNumber = num;
				reference2.TextValues = "sau^efa^efm^ent";
				// Entries are caret-separated; "sau^efa^efm^ent" displays as "sau, efa, efm, ent".
				reference2.DisplayText = reference2.TextValues.Replace("^", ", ");
				// The second preset criterion sets only its field and DisplayText, so the list
				// shows it as "<ward field description> = CDC locations".
				ref Criteria reference3 = ref Globals.Criteria[2];
				int num4 = Information.UBound(Globals.BacLinkFields);
				for (int j = 1; j <= num4; j++)
				{
					if ((Globals.BacLinkFields[j].ExportField.dbName ?? "") == (CommonFields.Location.Ward ?? ""))
					{
						num = j;
						break;
					}
				}
				reference3.VariableFieldNumber = num;
				reference3.DisplayText = "CDC locations";
				break;
			}
			case 2:
				// Choice 2 brings back the criteria held at Load, so switching to a preset and
				// back does not lose the earlier criteria.
				if (_criteriaOriginal != null)
				{
					Globals.Criteria = new Criteria[Information.UBound(_criteriaOriginal) + 1];
					_criteriaOriginal.CopyTo(Globals.Criteria, 0);
				}
				break;
			}
			// Reached by every branch, including SelectedIndex -1, which leaves Globals.Criteria
			// unchanged before the list is redrawn.
			FillIsolateCriteria();
		}

		private void cmdIsolates_Click(object eventSender, EventArgs eventArgs)
		{
			try
			{
				using (IsolateCriteriaList form = new IsolateCriteriaList())
				{
					FormHelper.ShowModalChild(this, form, false, System.Windows.Forms.FormStartPosition.CenterParent);
				}
				// Refresh after the modal child closes so the list shows criteria edited there.
				FillIsolateCriteria();
			}
			catch (Exception ex)
			{
				Exception ex2 = ex;
				bool resume = false;
				MainModule.SystemErrorHandler(ex2, "cmdIsolates_Click", "DataFilterConfiguration", showAlert: false, ref resume);
			}
		}

		private void frmConfigDataFilter_Load(object eventSender, EventArgs eventArgs)
		{
			try
			{
				// Take the snapshot before setting SelectedIndex: that assignment fires
				// cboIsolateFilter_SelectedIndexChanged, which replaces Globals.Criteria, so a
				// later copy would keep the rebuilt array, not the earlier criteria.
				_criteriaOriginal = new Criteria[Information.UBound(Globals.Criteria) + 1];
				Globals.Criteria.CopyTo(_criteriaOriginal, 0);
				ComboBox comboBox = cboIsolateFilter;
				comboBox.Items.Add(TorroTec.TorroTec_Resources.Resources.AllIsolates);
				comboBox.Items.Add(TorroTec.TorroTec_Resources.Resources.CDCMPSCMRSAPreventionInitiative);
				comboBox.Items.Add(TorroTec.TorroTec_Resources.Resources.UserDefinedCriteria);
				// The saved DataFilter must be -1 or 0 to 2; any other value makes the
				// SelectedIndex setter throw ArgumentOutOfRangeException, which the catch below
				// receives.
				comboBox.SelectedIndex = Globals.BaclinkConfig.ExportFile.DataFilter;
				// the format's own criteria are shown and kept, not the ones the handler made for the selection
				Globals.Criteria = (Criteria[])_criteriaOriginal.Clone();
				FillIsolateCriteria();
			}
			catch (Exception ex)
			{
				Exception ex2 = ex;
				bool resume = false;
				MainModule.SystemErrorHandler(ex2, "frmConfigDataFilter_Load", "DataFilterConfiguration", showAlert: false, ref resume);
			}
		}

		private void CmdAction_0_Click(object sender, EventArgs e)
		{
			// Only the preset choice is saved here; the criteria already live in Globals.Criteria.
			Globals.BaclinkConfig.ExportFile.DataFilter = cboIsolateFilter.SelectedIndex;
			// Setting DialogResult before Close lets the caller tell OK apart from Cancel, which
			// closes without setting it.
			DialogResult = DialogResult.OK;
			Close();
		}

		private void CmdAction_1_Click(object sender, EventArgs e)
		{
			if (_criteriaOriginal != null)
			{
				// Cancel restores a fresh copy, so later edits to Globals.Criteria cannot change
				// the snapshot; the null check covers a Load that failed before taking it.
				Globals.Criteria = new Criteria[Information.UBound(_criteriaOriginal) + 1];
				_criteriaOriginal.CopyTo(Globals.Criteria, 0);
			}
			Close();
		}

		/// <summary>
		/// Replaces the designer captions with resource strings; the combo items are not set here
		/// because Load adds them from resources.
		/// </summary>
		protected override void ApplyTranslations()
		{
			cmdIsolates.Text = TorroTec.TorroTec_Resources.Resources.Isolates;
			_lblFilenamePrompt_2.Text = TorroTec.TorroTec_Resources.Resources.Isolates;
			_cmdAction_1.Text = TorroTec.TorroTec_Resources.Resources.Cancel1;
			_cmdAction_0.Text = TorroTec.TorroTec_Resources.Resources.OK1;
			Text = TorroTec.TorroTec_Resources.Resources.DataFilter;
		}
	}
}
