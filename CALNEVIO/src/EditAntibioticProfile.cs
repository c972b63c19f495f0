/*
 * A Windows Forms dialog that edits one row of a two-dimensional profile table, holding an ordered
 * primary (profile) list of drugs followed by an ordered supplementary list. The constructor keeps
 * references to the caller's drug array and table, and FormLoad builds the left list from the
 * drugs and both right-hand lists from the row. The add, remove, move and clear handlers change
 * only the list boxes. Nothing is written back until the caller runs RetrieveFormOptions after the
 * dialog closes. That method rewrites the row from the list contents and returns the counts.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
	internal class EditAntibioticProfile : FormTemplate
	{
		internal Label LabelIndicateWhichAntibiotics;
		internal Label LabelYouMayAlsoInclude;
		internal Button OK_Button;
		internal Button Cancel_Button;
		internal Button ProfileAddButton;
		internal Button ProfileRemoveButton;
		internal Button ProfileMoveUp;
		internal Button ProfileMoveDown;
		internal Button SupplementaryMoveDown;
		internal Button SupplementaryMoveUp;
		internal Button SupplementaryRemoveButton;
		internal Button SupplementaryAddButton;
		internal Label LabelLocalAntibioticList;
		internal Label LabelProfileAntibiotics;
		internal Label LabelSupplementaryAntibiotics;
		internal ListBox AllAntibioticsList;
		internal ListBox PrimaryProfileList;
		internal ListBox SupplementaryProfileList;
		internal Button ClearPrimaryAntibioticsButton;
		internal Button ClearSupplementaryAntibioticsButton;

		private Drug[] AllDrugs { get; set; }
		private int CurrentProfileNumber { get; set; }
		/// <summary>
		/// Each row is one profile, and columns from 1 upward hold AllDrugs indices, primary
		/// entries first and then supplementary ones. Column 0 is never read or written here, and
		/// RetrieveFormOptions writes 0 into unused trailing columns.
		/// </summary>
		private int[,] ProfileDrugs { get; set; }
		private int PrimaryDrugCount { get; set; }
		private int SecondaryDrugCount { get; set; }

		/// <summary>
		/// Equality is by reference, so the single instance made per drug in FormLoad is that
		/// drug's identity across all three list boxes.
		/// </summary>
		private class ListItem
		{
			public ListItem(string Text_, int DrugIndex_)
			{
				Text = Text_;
				DrugIndex = DrugIndex_;
			}

			public string Text { get; private set; }
			public int DrugIndex { get; private set; }

		} // ListItem

		public EditAntibioticProfile()
		{
			InitializeComponent();
		}

		/// <summary>
		/// The arrays are stored, not copied, so RetrieveFormOptions later writes into the caller's
		/// own table.
		/// </summary>
		public EditAntibioticProfile(string ProfileName, Drug[] AllDrugs_, int CurrentProfileNumber_, int[,] ProfileDrugs_, int PrimaryDrugCount_, int SecondaryDrugCount_)
		{
			InitializeComponent();
			Text = string.Format("{0}: {1}", Resources.EditAntibioticProfiles, DynamicTranslator.Organism(ProfileName));
			AllDrugs = AllDrugs_;
			CurrentProfileNumber = CurrentProfileNumber_;
			ProfileDrugs = ProfileDrugs_;
			PrimaryDrugCount = PrimaryDrugCount_;
			SecondaryDrugCount = SecondaryDrugCount_;
		}


		/// <summary>
		/// Double-clicking the left list adds the drug as primary, and double-clicking either right
		/// list removes the clicked entry from it.
		/// </summary>
		private void InitializeComponent()
		{
			LabelIndicateWhichAntibiotics = new Label();
			LabelYouMayAlsoInclude = new Label();
			OK_Button = new Button();
			Cancel_Button = new Button();
			ProfileAddButton = new Button();
			ProfileRemoveButton = new Button();
			ProfileMoveUp = new Button();
			ProfileMoveDown = new Button();
			SupplementaryMoveDown = new Button();
			SupplementaryMoveUp = new Button();
			SupplementaryRemoveButton = new Button();
			SupplementaryAddButton = new Button();
			LabelLocalAntibioticList = new Label();
			LabelProfileAntibiotics = new Label();
			LabelSupplementaryAntibiotics = new Label();
			AllAntibioticsList = new ListBox();
			PrimaryProfileList = new ListBox();
			SupplementaryProfileList = new ListBox();
			ClearPrimaryAntibioticsButton = new Button();
			ClearSupplementaryAntibioticsButton = new Button();
			SuspendLayout();

			OK_Button.Click += OK_Button_Click;
			Cancel_Button.Click += CancelButton_Click;
			ProfileAddButton.Click += PrimaryProfileAdd;
			ProfileRemoveButton.Click += PrimaryProfileRemove;
			ProfileMoveUp.Click += Primary_MoveItemUp;
			ProfileMoveDown.Click += Primary_MoveItemDown;
			SupplementaryMoveDown.Click += Supplementary_MoveItemDown;
			SupplementaryMoveUp.Click += Supplementary_MoveItemUp;
			SupplementaryRemoveButton.Click += SupplementaryRemoveButton_Click;
			SupplementaryAddButton.Click += SupplementaryProfileAdd;
			AllAntibioticsList.DoubleClick += PrimaryProfileAdd;
			PrimaryProfileList.DoubleClick += PrimaryProfileRemove;
			SupplementaryProfileList.DoubleClick += SupplementaryRemoveButton_Click;
			ClearPrimaryAntibioticsButton.Click += ClearPrimaryAntibioticsButton_Click;
			ClearSupplementaryAntibioticsButton.Click += ClearSecondaryAntibioticsButton_Click;

			// LabelIndicateWhichAntibiotics
			LabelIndicateWhichAntibiotics.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			LabelIndicateWhichAntibiotics.Location = new Point(13, 13);
			LabelIndicateWhichAntibiotics.Name = "LabelIndicateWhichAntibiotics";
			LabelIndicateWhichAntibiotics.Size = new Size(833, 13);
			LabelIndicateWhichAntibiotics.TabIndex = 0;
			LabelIndicateWhichAntibiotics.Text = "Indicate which antibiotics to use in the resistance profile (profile antibiotics).";

			// LabelYouMayAlsoInclude
			LabelYouMayAlsoInclude.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			LabelYouMayAlsoInclude.Location = new Point(12, 40);
			LabelYouMayAlsoInclude.Name = "LabelYouMayAlsoInclude";
			LabelYouMayAlsoInclude.Size = new Size(834, 13);
			LabelYouMayAlsoInclude.TabIndex = 1;
			LabelYouMayAlsoInclude.Text = "You may also include additional antibiotics which will appear in the resistance profile listing (supplementary antibiotics).";

			// OK_Button
			OK_Button.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			OK_Button.Location = new Point(568, 485);
			OK_Button.Name = "OK_Button";
			OK_Button.Size = new Size(136, 23);
			OK_Button.TabIndex = 2;
			OK_Button.Text = "&OK";
			OK_Button.UseVisualStyleBackColor = true;

			// Cancel_Button
			Cancel_Button.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			Cancel_Button.DialogResult = DialogResult.Cancel;
			Cancel_Button.Location = new Point(710, 485);
			Cancel_Button.Name = "Cancel_Button";
			Cancel_Button.Size = new Size(136, 23);
			Cancel_Button.TabIndex = 3;
			Cancel_Button.Text = "&Cancel";
			Cancel_Button.UseVisualStyleBackColor = true;

			// ProfileAddButton
			ProfileAddButton.Location = new Point(405, 109);
			ProfileAddButton.Name = "ProfileAddButton";
			ProfileAddButton.Size = new Size(42, 23);
			ProfileAddButton.TabIndex = 7;
			ProfileAddButton.Text = "-->";
			ProfileAddButton.UseVisualStyleBackColor = true;

			// ProfileRemoveButton
			ProfileRemoveButton.Location = new Point(405, 163);
			ProfileRemoveButton.Name = "ProfileRemoveButton";
			ProfileRemoveButton.Size = new Size(42, 23);
			ProfileRemoveButton.TabIndex = 8;
			ProfileRemoveButton.Text = "<--";
			ProfileRemoveButton.UseVisualStyleBackColor = true;

			// ProfileMoveUp
			ProfileMoveUp.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			ProfileMoveUp.Location = new Point(468, 218);
			ProfileMoveUp.Name = "ProfileMoveUp";
			ProfileMoveUp.Size = new Size(136, 23);
			ProfileMoveUp.TabIndex = 9;
			ProfileMoveUp.Text = "Move up";
			ProfileMoveUp.UseVisualStyleBackColor = true;

			// ProfileMoveDown
			ProfileMoveDown.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			ProfileMoveDown.Location = new Point(710, 218);
			ProfileMoveDown.Name = "ProfileMoveDown";
			ProfileMoveDown.Size = new Size(136, 23);
			ProfileMoveDown.TabIndex = 10;
			ProfileMoveDown.Text = "Move down";
			ProfileMoveDown.UseVisualStyleBackColor = true;

			// SupplementaryMoveDown
			SupplementaryMoveDown.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			SupplementaryMoveDown.Location = new Point(710, 444);
			SupplementaryMoveDown.Name = "SupplementaryMoveDown";
			SupplementaryMoveDown.Size = new Size(136, 23);
			SupplementaryMoveDown.TabIndex = 12;
			SupplementaryMoveDown.Text = "Move down";
			SupplementaryMoveDown.UseVisualStyleBackColor = true;

			// SupplementaryMoveUp
			SupplementaryMoveUp.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			SupplementaryMoveUp.Location = new Point(468, 444);
			SupplementaryMoveUp.Name = "SupplementaryMoveUp";
			SupplementaryMoveUp.Size = new Size(136, 23);
			SupplementaryMoveUp.TabIndex = 11;
			SupplementaryMoveUp.Text = "Move up";
			SupplementaryMoveUp.UseVisualStyleBackColor = true;

			// SupplementaryRemoveButton
			SupplementaryRemoveButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
			SupplementaryRemoveButton.Location = new Point(405, 386);
			SupplementaryRemoveButton.Name = "SupplementaryRemoveButton";
			SupplementaryRemoveButton.Size = new Size(42, 23);
			SupplementaryRemoveButton.TabIndex = 14;
			SupplementaryRemoveButton.Text = "<--";
			SupplementaryRemoveButton.UseVisualStyleBackColor = true;

			// SupplementaryAddButton
			SupplementaryAddButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
			SupplementaryAddButton.Location = new Point(405, 336);
			SupplementaryAddButton.Name = "SupplementaryAddButton";
			SupplementaryAddButton.Size = new Size(42, 23);
			SupplementaryAddButton.TabIndex = 13;
			SupplementaryAddButton.Text = "-->";
			SupplementaryAddButton.UseVisualStyleBackColor = true;

			// LabelLocalAntibioticList
			LabelLocalAntibioticList.AutoSize = true;
			LabelLocalAntibioticList.Location = new Point(12, 73);
			LabelLocalAntibioticList.Name = "LabelLocalAntibioticList";
			LabelLocalAntibioticList.Size = new Size(93, 13);
			LabelLocalAntibioticList.TabIndex = 15;
			LabelLocalAntibioticList.Text = "Local antibiotic list";

			// LabelProfileAntibiotics
			LabelProfileAntibiotics.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			LabelProfileAntibiotics.AutoSize = true;
			LabelProfileAntibiotics.Location = new Point(465, 73);
			LabelProfileAntibiotics.Name = "LabelProfileAntibiotics";
			LabelProfileAntibiotics.Size = new Size(86, 13);
			LabelProfileAntibiotics.TabIndex = 16;
			LabelProfileAntibiotics.Text = "Profile antibiotics";

			// LabelSupplementaryAntibiotics
			LabelSupplementaryAntibiotics.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			LabelSupplementaryAntibiotics.AutoSize = true;
			LabelSupplementaryAntibiotics.Location = new Point(465, 303);
			LabelSupplementaryAntibiotics.Name = "LabelSupplementaryAntibiotics";
			LabelSupplementaryAntibiotics.Size = new Size(127, 13);
			LabelSupplementaryAntibiotics.TabIndex = 17;
			LabelSupplementaryAntibiotics.Text = "Supplementary antibiotics";

			// AllAntibioticsList
			AllAntibioticsList.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
			AllAntibioticsList.DisplayMember = "Text";
			AllAntibioticsList.FormattingEnabled = true;
			AllAntibioticsList.Location = new Point(13, 90);
			AllAntibioticsList.Name = "AllAntibioticsList";
			AllAntibioticsList.Size = new Size(371, 368);
			AllAntibioticsList.TabIndex = 18;
			AllAntibioticsList.ValueMember = "DrugIndex";

			// PrimaryProfileList
			PrimaryProfileList.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			PrimaryProfileList.DisplayMember = "Text";
			PrimaryProfileList.FormattingEnabled = true;
			PrimaryProfileList.Location = new Point(468, 90);
			PrimaryProfileList.Name = "PrimaryProfileList";
			PrimaryProfileList.Size = new Size(378, 108);
			PrimaryProfileList.TabIndex = 19;
			PrimaryProfileList.ValueMember = "DrugIndex";

			// SupplementaryProfileList
			SupplementaryProfileList.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			SupplementaryProfileList.DisplayMember = "Text";
			SupplementaryProfileList.FormattingEnabled = true;
			SupplementaryProfileList.Location = new Point(468, 319);
			SupplementaryProfileList.Name = "SupplementaryProfileList";
			SupplementaryProfileList.Size = new Size(378, 108);
			SupplementaryProfileList.TabIndex = 20;
			SupplementaryProfileList.ValueMember = "DrugIndex";

			// ClearPrimaryAntibioticsButton
			ClearPrimaryAntibioticsButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			ClearPrimaryAntibioticsButton.Location = new Point(710, 61);
			ClearPrimaryAntibioticsButton.Name = "ClearPrimaryAntibioticsButton";
			ClearPrimaryAntibioticsButton.Size = new Size(136, 23);
			ClearPrimaryAntibioticsButton.TabIndex = 21;
			ClearPrimaryAntibioticsButton.Text = "Clear list";
			ClearPrimaryAntibioticsButton.UseVisualStyleBackColor = true;

			// ClearSupplementaryAntibioticsButton
			ClearSupplementaryAntibioticsButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			ClearSupplementaryAntibioticsButton.Location = new Point(710, 290);
			ClearSupplementaryAntibioticsButton.Name = "ClearSupplementaryAntibioticsButton";
			ClearSupplementaryAntibioticsButton.Size = new Size(136, 23);
			ClearSupplementaryAntibioticsButton.TabIndex = 22;
			ClearSupplementaryAntibioticsButton.Text = "Clear list";
			ClearSupplementaryAntibioticsButton.UseVisualStyleBackColor = true;

			// EditAntibioticProfile
			AutoScaleDimensions = new SizeF(6f, 13f);
			AutoScaleMode = AutoScaleMode.Font;
			CancelButton = Cancel_Button;
			ClientSize = new Size(858, 520);
			Controls.Add(ClearSupplementaryAntibioticsButton);
			Controls.Add(ClearPrimaryAntibioticsButton);
			Controls.Add(SupplementaryProfileList);
			Controls.Add(PrimaryProfileList);
			Controls.Add(AllAntibioticsList);
			Controls.Add(LabelSupplementaryAntibiotics);
			Controls.Add(LabelProfileAntibiotics);
			Controls.Add(LabelLocalAntibioticList);
			Controls.Add(SupplementaryRemoveButton);
			Controls.Add(SupplementaryAddButton);
			Controls.Add(SupplementaryMoveDown);
			Controls.Add(SupplementaryMoveUp);
			Controls.Add(ProfileMoveDown);
			Controls.Add(ProfileMoveUp);
			Controls.Add(ProfileRemoveButton);
			Controls.Add(ProfileAddButton);
			Controls.Add(Cancel_Button);
			Controls.Add(OK_Button);
			Controls.Add(LabelYouMayAlsoInclude);
			Controls.Add(LabelIndicateWhichAntibiotics);
			MaximizeBox = false;
			MinimumSize = new Size(866, 519);
			Name = "EditAntibioticProfile";
			Text = "Edit antibiotic profile";
			Load += FormLoad;
			ResumeLayout(false);
			PerformLayout();
		} // InitializeComponent()


		/// <summary>
		/// The arrow buttons have no resource text and keep their designer labels.
		/// </summary>
		protected override void ApplyTranslations()
		{
			LabelIndicateWhichAntibiotics.Text = Resources.IndicateWhichAntibioticsToUseInTheResistanceProfileProfileAntibiotics;
			LabelYouMayAlsoInclude.Text = Resources.YouMayAlsoIncludeAdditionalAntibioticsWhichWillAppear;
			OK_Button.Text = Resources.OK1;
			Cancel_Button.Text = Resources.Cancel1;
			ProfileMoveUp.Text = Resources.MoveUp;
			ProfileMoveDown.Text = Resources.MoveDown;
			SupplementaryMoveDown.Text = Resources.MoveDown;
			SupplementaryMoveUp.Text = Resources.MoveUp;
			LabelLocalAntibioticList.Text = Resources.LocalAntibioticlist;
			LabelProfileAntibiotics.Text = Resources.ProfileAntibiotics;
			LabelSupplementaryAntibiotics.Text = Resources.SupplementaryAntibiotics;
			ClearPrimaryAntibioticsButton.Text = Resources.ClearList;
			ClearSupplementaryAntibioticsButton.Text = Resources.ClearList;

			Text = Resources.EditAntibioticProfile;
		}  // ApplyTranslations()


		private void FormLoad(object s, EventArgs e)
		{
			// AllDrugs[0] is skipped, so the item at list position p has DrugIndex p+1; for
			// example, AllDrugs[5] sits at position 4.
			for (int DrugIndex = 1; DrugIndex <= AllDrugs.Count() - 1; DrugIndex++)
			{
				ListItem DrugToAdd = new ListItem(AllDrugs[DrugIndex].DrugNameComplete, DrugIndex);
				AllAntibioticsList.Items.Add(DrugToAdd);
			}

			for (int PrimaryDrugIndex = 1; PrimaryDrugIndex <= PrimaryDrugCount; PrimaryDrugIndex++)
			{
				// Subtracting 1 turns a stored drug index into a list position (stored 5 gives
				// position 4). Reusing that same instance lets the Contains checks in the add
				// handlers recognise it.
				int CurrentDrugIndex = ProfileDrugs[CurrentProfileNumber, PrimaryDrugIndex] - 1;
				PrimaryProfileList.Items.Add(AllAntibioticsList.Items[CurrentDrugIndex]);
			}

			// Supplementary drugs follow the primary ones in the same row; with 3 primary and 2
			// supplementary, this reads columns 4 and 5.
			for (int SecondaryDrugIndex = PrimaryDrugCount + 1; SecondaryDrugIndex <= (PrimaryDrugCount + SecondaryDrugCount); SecondaryDrugIndex++)
			{
				int CurrentDrugIndex = ProfileDrugs[CurrentProfileNumber, SecondaryDrugIndex] - 1;
				SupplementaryProfileList.Items.Add(AllAntibioticsList.Items[CurrentDrugIndex]);
			}
		} // FormLoad()





		private void PrimaryProfileAdd(object s, EventArgs e)
        {
			ListItem ItemToAdd = (ListItem)AllAntibioticsList.SelectedItem;

			if (ItemToAdd != null)
			{
				// A drug may appear at most once across both right-hand lists, whichever list it
				// is being added to.
				if (PrimaryProfileList.Items.Contains(ItemToAdd) || SupplementaryProfileList.Items.Contains(ItemToAdd))
                {
					MessageBox.Show(Resources.ThisAntibioticHasAlreadyBeenSelected);
					return;
				}
				
				PrimaryProfileList.Items.Add(ItemToAdd);
			}
		} // PrimaryProfileAdd()


		private void SupplementaryProfileAdd(object sender, EventArgs e)
        {
			ListItem ItemToAdd = (ListItem)AllAntibioticsList.SelectedItem;

			if (ItemToAdd != null)
			{
				// This applies the same single-occurrence rule as the primary add.
				if (PrimaryProfileList.Items.Contains(ItemToAdd) || SupplementaryProfileList.Items.Contains(ItemToAdd))
				{
					MessageBox.Show(Resources.ThisAntibioticHasAlreadyBeenSelected);
					return;
				}

				SupplementaryProfileList.Items.Add(ItemToAdd);
			}
		} // SupplementaryProfileAdd()

	

		/// <summary>
		/// The left list is never changed, so a removed drug can be added again.
		/// </summary>
		private void PrimaryProfileRemove(object sender, EventArgs e)
        {
			ListItem ItemToRemove = (ListItem)PrimaryProfileList.SelectedItem;

			if (ItemToRemove != null)
				PrimaryProfileList.Items.Remove(ItemToRemove);
		} // PrimaryProfileRemove()




		private void SupplementaryRemoveButton_Click(object sender, EventArgs e)
		{
			ListItem ItemToRemove = (ListItem)SupplementaryProfileList.SelectedItem;

			if (ItemToRemove != null)
				SupplementaryProfileList.Items.Remove(ItemToRemove);
		} // SupplementaryRemoveButton_Click()


		private void Primary_MoveItemUp(object sender, EventArgs e)
        {
			MoveItemUp(PrimaryProfileList);
		} // Primary_MoveItemUp()




		private void Supplementary_MoveItemUp(object sender, EventArgs e)
		{
			MoveItemUp(SupplementaryProfileList);
		} // Supplementary_MoveItemUp()



		private void Primary_MoveItemDown(object sender, EventArgs e)
        {
			MoveItemDown(PrimaryProfileList);
		} // Primary_MoveItemDown()
		




		private void Supplementary_MoveItemDown(object sender, EventArgs e)
		{
			MoveItemDown(SupplementaryProfileList);
		} // Supplementary_MoveItemDown()


		private void CancelButton_Click(object sender, EventArgs e)
		{
			// Cancel_Button also carries DialogResult.Cancel and is the form's CancelButton, so
			// Escape ends the dialog the same way.
			DialogResult = DialogResult.Cancel;
			Close();
		}


		private void OK_Button_Click(object sender, EventArgs e)
		{
			DialogResult = DialogResult.OK;
			Close();
		}



		private void ClearPrimaryAntibioticsButton_Click(object sender, EventArgs e)
        {
			// Only a Yes answer clears the list; No leaves it untouched.
			if (MessageBox.Show(Resources.DoYouWantToClearTheCurrentInformation, Resources.Confirm, MessageBoxButtons.YesNo) == DialogResult.Yes)
			{
				PrimaryProfileList.Items.Clear();
			}
		}

		private void ClearSecondaryAntibioticsButton_Click(object sender, EventArgs e)
		{
			if (MessageBox.Show(Resources.DoYouWantToClearTheCurrentInformation, Resources.Confirm, MessageBoxButtons.YesNo) == DialogResult.Yes)
			{
				SupplementaryProfileList.Items.Clear();
			}

		}

		/// <summary>
		/// This fills columns 1 to GetLength(1)-1 of the current row in three stages: primary
		/// items, then supplementary items, then zeros. With 2 primary, 1 supplementary and 6
		/// columns, it writes columns 1–2 from primary, column 3 from supplementary, and columns
		/// 4–5 as 0.
		/// </summary>
		public void RetrieveFormOptions(
				ref int[,] ProfileDrugs_,
				ref int PrimaryDrugCount_,
				ref int TotalDrugCount)
		{
			for (int CurrentDrugIndex = 1; CurrentDrugIndex <= ProfileDrugs.GetLength(1) - 1; CurrentDrugIndex++)
			{
				if (CurrentDrugIndex <= PrimaryProfileList.Items.Count)
				{
					ListItem tmp = (ListItem)PrimaryProfileList.Items[CurrentDrugIndex - 1];
					ProfileDrugs[CurrentProfileNumber, CurrentDrugIndex] = tmp.DrugIndex;
				}
				else if (CurrentDrugIndex <= PrimaryProfileList.Items.Count + SupplementaryProfileList.Items.Count)
				{
					ListItem tmp = (ListItem)SupplementaryProfileList.Items[CurrentDrugIndex - 1 - PrimaryProfileList.Items.Count];
					ProfileDrugs[CurrentProfileNumber, CurrentDrugIndex] = tmp.DrugIndex;
				}
				else
				{
					ProfileDrugs[CurrentProfileNumber, CurrentDrugIndex] = 0;
				}
			}

			ProfileDrugs_ = ProfileDrugs;
			PrimaryDrugCount_ = PrimaryProfileList.Items.Count;
			// This value is the sum of both lists, not the supplementary count that the
			// constructor takes.
			TotalDrugCount = PrimaryProfileList.Items.Count + SupplementaryProfileList.Items.Count;
		} // RetrieveFormOptions()



		/// <summary>
		/// The selected item is removed and reinserted one place higher, then reselected so that
		/// repeated clicks keep moving it. The first item, or no selection, leaves the list
		/// unchanged.
		/// </summary>
		private void MoveItemUp(ListBox list)
        {
			ListItem SelectedItem = (ListItem)list.SelectedItem;

			if (SelectedItem == null || list.Items.IndexOf(SelectedItem) == 0)
				return;


			// The index is taken before Remove; inserting at old index minus 1 puts the item above
			// its former upper neighbour.
			int NewIndex = list.Items.IndexOf(SelectedItem) - 1;

			list.Items.Remove(SelectedItem);
			list.Items.Insert(NewIndex, SelectedItem);
			// Reselecting keeps the selection on the moved item for the next click.
			list.SelectedItem = SelectedItem;
		} // MoveItemUp()


		private void MoveItemDown(ListBox list)
		{
			ListItem SelectedItem = (ListItem)list.SelectedItem;

			if (SelectedItem == null || list.Items.IndexOf(SelectedItem) == (list.Items.Count - 1))
				return;

			// After Remove the next item slides into the old index, so inserting at old+1 places
			// the item below it; for [A,B,C], moving A gives [B,A,C].
			int NewIndex = list.Items.IndexOf(SelectedItem) + 1;

			list.Items.Remove(SelectedItem);
			list.Items.Insert(NewIndex, SelectedItem);
			list.SelectedItem = SelectedItem;
		} // MoveItemDown()
	}
}
