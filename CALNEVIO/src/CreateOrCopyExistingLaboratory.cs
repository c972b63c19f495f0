/*
 * Shows a modal form for describing a new laboratory and hands the entered values back through
 * public fields. The caller sets p_CopyOrCreate, and Load then hides or moves the three group
 * boxes, sets the title and seeds the four type checkboxes from Globals.Laboratory, overriding
 * human and animal for animal programmes. When the user picks a country or leaves the code box,
 * DisplayNewConfigFileName copies the control values into private fields and previews the
 * configuration file name. OK reruns that copy, validates in a fixed order, asks before replacing
 * an existing configuration file, and only then fills the p_ fields and closes with OK.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;


namespace CALNEVIO
{
	/// <summary>
	/// Dialog that collects country, name, code and laboratory type for a new laboratory. It
	/// handles copying the current laboratory, the special programme types and building from sample
	/// data files. Callers read the p_ fields after an OK result.
	/// </summary>
	internal class CreateOrCopyExistingLaboratory : FormTemplate
	{

		/// <summary>
		/// Must be set to a SpecialLabTypes value before the form loads. Any value not listed in
		/// Load gets none of the layout changes.
		/// </summary>
		public string p_CopyOrCreate = string.Empty;
		/// <summary>
		/// Set only by OkButton_Click after every check passes. The name arrives trimmed, and the
		/// code arrives upper-cased and trimmed.
		/// </summary>
		public string p_NewLaboratoryName = string.Empty;
		public string p_NewCountryCode = string.Empty;
		public string p_NewLaboratoryCode = string.Empty;
		/// <summary>
		/// Starts with one element because file entries are 1-based. Index 0 is a placeholder, and
		/// the selector replaces the whole array by ref.
		/// </summary>
		public FileNameInfo[] p_DataFiles = new FileNameInfo[1];

		/// <summary>
		/// Working copies that DisplayNewConfigFileName refreshes from the controls; they reach the
		/// p_ fields only on a successful OK.
		/// </summary>
		private string _newLaboratoryName = string.Empty;
		private string _newCountryCode = string.Empty;
		private string _newLaboratoryCode = string.Empty;

		/// <summary>
		/// Used as the form's Name in InitializeComponent.
		/// </summary>
		private const string ModuleName = "CreateOrCopyExistingLaboratory";

		// Return values

		public bool p_MakeNewLaboratory;

		/// <summary>
		/// Defaults only. OK overwrites all four from the checkboxes.
		/// </summary>
		public bool p_HumanLab = true;
		/// <summary>
		/// Default false, like the food and environmental flags below.
		/// </summary>
		public bool p_AnimalLab;
		public bool p_FoodLab;
		public bool p_EnvironmentalLab;

		/// <summary>
		/// InitializeComponent has to run first so the country combo box exists before
		/// FillCountryLists fills it.
		/// </summary>
		public CreateOrCopyExistingLaboratory()
		{
			InitializeComponent();
			modConfigurationRoutines.FillCountryLists(CountryNameDropDownBox);
		}
		private void CreateOrCopyExistingLaboratory_Load(object eventSender, EventArgs eventArgs)
		{
			// Local copies let the special-lab block below force the type without writing back to
			// Globals.Laboratory.
			bool humanLab = Globals.Laboratory.HumanLab;
			bool animalLab = Globals.Laboratory.AnimalLab;

			// p_CopyOrCreate is a string, so each comparison in Load is an ordinal value match
			// against a SpecialLabTypes member.
			if (p_CopyOrCreate == SpecialLabTypes.Copy)
			{
				CountryNameLabel.Text = Globals.Laboratory.CountryName;
				LaboratoryNameDisplayLabel.Text = Globals.Laboratory.LaboratoryName;
				LaboratoryCodeDisplayLabel.Text = Globals.Laboratory.LaboratoryCode;
				modConfigurationRoutines.SetCountryCodeDisplay(Globals.Laboratory.CountryCode, CountryNameDropDownBox);
				DataFilesContainer.Visible = false;
				// Copy mode needs no sample files, so the data-file box is hidden and the form
				// shrinks by its height.
				Height -= DataFilesContainer.Height;
			}
			else if (p_CopyOrCreate == SpecialLabTypes.LabFromData || p_CopyOrCreate == SpecialLabTypes.EarssLab || p_CopyOrCreate == SpecialLabTypes.EARS_Net_CAESAR_Lab || p_CopyOrCreate == SpecialLabTypes.ElretiaLab || p_CopyOrCreate == SpecialLabTypes.GLASS_AMR || p_CopyOrCreate == SpecialLabTypes.GLASS_Fungi || p_CopyOrCreate == SpecialLabTypes.GLASS_EGASP || p_CopyOrCreate == SpecialLabTypes.CaldaTixLab || p_CopyOrCreate == SpecialLabTypes.QUARIVAN || p_CopyOrCreate == SpecialLabTypes.TelviRen || p_CopyOrCreate == SpecialLabTypes.CYRETIX || p_CopyOrCreate == SpecialLabTypes.WHO_GLASS_ESBL_TriCycle || p_CopyOrCreate == SpecialLabTypes.EARSVet || p_CopyOrCreate == SpecialLabTypes.AMRIS)
			{
				// Special labs
				bool setAnimalLab = false;
				// Read only when setAnimalLab is true, and only the CYRETIX branch sets it to
				// true.
				bool isHealth = false;
				// The info box shows the current laboratory, which means nothing for a programme
				// lab, so the entry box takes its place at the top (y 18 instead of 143).
				LaboratoryInfoContainer.Visible = false;
				NewLabDescriptionContainer.Top = LaboratoryInfoContainer.Top;
				// With the designer layout this moves the data-file box from 419 up by 115 + 18,
				// to 286, closing the gap left by the hidden info box.
				DataFilesContainer.Top -= (LaboratoryInfoContainer.Height + LaboratoryInfoContainer.Top);

				if (p_CopyOrCreate == SpecialLabTypes.LabFromData)
				{
					// NewLabDescriptionContainer.Top was set to LaboratoryInfoContainer.Top just
					// above. With the designer sizes this removes 115 + 18 + 18 = 151 pixels and
					// keeps the data-file box.
					Height -= (LaboratoryInfoContainer.Height + LaboratoryInfoContainer.Top + NewLabDescriptionContainer.Top);
				}
				else
				{
					DataFilesContainer.Visible = false;
					// With the designer sizes this removes 115 + 18 + 216 = 349 pixels, dropping
					// both the info box and the data-file box.
					Height -= (LaboratoryInfoContainer.Height + LaboratoryInfoContainer.Top + DataFilesContainer.Height);
				}

				// Title per programme; EarssLab passes the outer test but has no title branch in
				// this chain.
				if (p_CopyOrCreate == SpecialLabTypes.LabFromData)
				{
					Text = TorroTec.TorroTec_Resources.Resources.CreateALaboratoryFromADataFile;
				}
				else if (p_CopyOrCreate == SpecialLabTypes.EARS_Net_CAESAR_Lab)
				{
					Text = TorroTec.TorroTec_Resources.Resources.CreateANewEARSNetCAESARLaboratory;
				}
				else if (p_CopyOrCreate == SpecialLabTypes.ElretiaLab)
				{
					Text = TorroTec.TorroTec_Resources.Resources.CreateANewCALNEVIOElretiaLab;
					// Preselects the country for this programme. The user can still change it.
					modConfigurationRoutines.SetCountryCodeDisplay("ARG", CountryNameDropDownBox);
				}
				else if (p_CopyOrCreate == SpecialLabTypes.GLASS_AMR)
				{
					Text = TorroTec.TorroTec_Resources.Resources.CreateANewGlassLaboratory;
				}
				else if (p_CopyOrCreate == SpecialLabTypes.GLASS_Fungi)
				{
					Text = TorroTec.TorroTec_Resources.Resources.CreateANewWhoBloodCultureStudyLaboratory;
				}
				else if (p_CopyOrCreate == SpecialLabTypes.GLASS_EGASP)
				{
					Text = TorroTec.TorroTec_Resources.Resources.CreateANewCalteLioLaboratory;
				}
				else if (p_CopyOrCreate == SpecialLabTypes.CaldaTixLab)
				{
					setAnimalLab = true;
					isHealth = false;
					Text = TorroTec.TorroTec_Resources.Resources.NewLaboratory + TorroTec.TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.CaldaTix;
					modConfigurationRoutines.SetCountryCodeDisplay("VNM", CountryNameDropDownBox);
				}
				else if (p_CopyOrCreate == SpecialLabTypes.QUARIVAN)
				{
					setAnimalLab = true;
					isHealth = false;
					Text = TorroTec.TorroTec_Resources.Resources.NewLaboratory + TorroTec.TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.QUARIVANAnimalHealth;
				}
				else if (p_CopyOrCreate == SpecialLabTypes.TelviRen)
				{
					setAnimalLab = true;
					isHealth = false;
					Text = TorroTec.TorroTec_Resources.Resources.NewLaboratory + TorroTec.TextConstants.HyphenSpacer + TorroTec.Properties.Resources.NonTranslatedResources.PrilaLia;
				}
				else if (p_CopyOrCreate == SpecialLabTypes.CYRETIX)
				{
					setAnimalLab = true;
					isHealth = true;
					Text = TorroTec.TorroTec_Resources.Resources.NewLaboratory + TorroTec.TextConstants.HyphenSpacer + TorroTec.Properties.Resources.NonTranslatedResources.CYRETIX;
				}
				else if (p_CopyOrCreate == SpecialLabTypes.WHO_GLASS_ESBL_TriCycle)
				{
					setAnimalLab = true;
					isHealth = false;
					Text = TorroTec.TorroTec_Resources.Resources.NewLaboratory + TorroTec.TextConstants.HyphenSpacer + TorroTec.TorroTec_Resources.Resources.WHO_GLASS_Ecoli_TriCycle_Project;
				}
				else if (p_CopyOrCreate == SpecialLabTypes.EARSVet)
				{
					setAnimalLab = true;
					isHealth = false;
					Text = TorroTec.TorroTec_Resources.Resources.NewLaboratory + TorroTec.TextConstants.HyphenSpacer + TorroTec.Properties.Resources.NonTranslatedResources.EARSVet;
				}
				else if (p_CopyOrCreate == SpecialLabTypes.AMRIS)
				{
					setAnimalLab = true;
					isHealth = false;
					// The AMRIS title also carries a translated country name in parentheses after
					// the programme name.
					Text = TorroTec.TorroTec_Resources.Resources.NewLaboratory + TorroTec.TextConstants.HyphenSpacer + TorroTec.Properties.Resources.NonTranslatedResources.AMRIS + string.Format(" ({0})", DynamicTranslator.Country("Nigeria"));
				}
				// Only the animal-programme branches force the laboratory type. CYRETIX gets HumanLab
				// true and AnimalLab false; every other branch here gets the reverse. Only the
				// checkbox defaults change; the shared Globals.Laboratory is left as it is.
				if (setAnimalLab)
				{
					humanLab = isHealth;
					animalLab = !isHealth;
				}
			}
			// Must run after the special-lab block so the checkboxes show the type it just forced.
			HumanCheckbox.Checked = humanLab;
			AnimalCheckbox.Checked = animalLab;
			// Food and environmental always start from the current laboratory, since no programme
			// branch overrides them.
			FoodCheckbox.Checked = Globals.Laboratory.FoodLab;
			EnvironmentalCheckbox.Checked = Globals.Laboratory.EnvironmentalLab;
		}

		/// <summary>
		/// Replaces the designer's English captions with resource strings. The form title set here
		/// is the copy title.
		/// </summary>
		protected override void ApplyTranslations()
		{

			Cancel_Button.Text = TorroTec.TorroTec_Resources.Resources.Cancel1;
			OkButton.Text = TorroTec.TorroTec_Resources.Resources.OK1;
			CountryLabel.Text = TorroTec.TorroTec_Resources.Resources.Country;
			LaboratoryNameLabel.Text = TorroTec.TorroTec_Resources.Resources.LaboratoryName;
			LaboratoryCodeLabel.Text = TorroTec.TorroTec_Resources.Resources.LaboratoryCode;
			FormInstructionsLabel.Text = TorroTec.TorroTec_Resources.Resources.EnterTheNameCodeAndCountryOfTheNewLaboratory;
			CountryLabel2.Text = TorroTec.TorroTec_Resources.Resources.Country;
			LaboratoryCodeLabel2.Text = TorroTec.TorroTec_Resources.Resources.LaboratoryCode;
			LaboratoryNameLabel2.Text = TorroTec.TorroTec_Resources.Resources.LaboratoryName;
			ConfigurationFileDisplayLabel.Text = TorroTec.TorroTec_Resources.Resources.ConfigurationFile;
			LaboratoryTypeLabel.Text = TorroTec.TorroTec_Resources.Resources.LaboratoryType;
			HumanCheckbox.Text = TorroTec.TorroTec_Resources.Resources.Human;
			AnimalCheckbox.Text = TorroTec.TorroTec_Resources.Resources.Animal;
			FoodCheckbox.Text = TorroTec.TorroTec_Resources.Resources.Food;
			EnvironmentalCheckbox.Text = TorroTec.TorroTec_Resources.Resources.Environment;
			Text = TorroTec.TorroTec_Resources.Resources.CopyLaboratory;

		}

		/// <summary>
		/// Shared refresh used by the country handler, the code box's Leave and OK, so the private
		/// fields always mirror the controls at those moments.
		/// </summary>
		private void DisplayNewConfigFileName()
		{
			_newCountryCode = CountryCodeLabel.Text;
			// MaxLength limits the name to 50 characters before trimming.
			_newLaboratoryName = LaboratoryNameTextBox.Text.Trim();
			// The code is upper-cased and then trimmed. Its text box caps input at 10 characters.
			_newLaboratoryCode = modDatabaseTools.SmartUpperCase(LaboratoryCodeTextBox.Text).Trim();

			// The label only shows this name. For country "ARG" and code "ABC" it builds
			// "labARG.ABC" before SmartLowerCase. The file actually checked comes from
			// MakeConfigFileName.
			string configName = string.Format("lab{0}.{1}", _newCountryCode, _newLaboratoryCode);

			ConfigurationFileDisplayLabel.Text = string.Format("{0}: {1}", TorroTec.TorroTec_Resources.Resources.ConfigurationFile, modDatabaseTools.SmartLowerCase(configName));
		}

		private void CountryList_Leave(object s, EventArgs e)
		{
			// Closing an open drop-down as focus leaves can change the highlighted item, so the
			// item held before closing is put back.
			if (CountryNameDropDownBox.DroppedDown)
			{
				// The item is captured before DroppedDown is cleared, because closing the list may
				// move the selection.
				var selectedItem = (Tuple<string, string, int>)CountryNameDropDownBox.SelectedItem;
				CountryNameDropDownBox.DroppedDown = false;
				CountryNameDropDownBox.SelectedItem = selectedItem;
			}

		}
		/// <summary>
		/// SelectedValueChanged fires both for user picks and for selection changes made from code.
		/// </summary>
		private void CountryList_SelectedValueChanged(object eventSender, EventArgs eventArgs)
		{
			var cbo = (ComboBox)eventSender;

			// When the selection is cleared, the code label and the preview keep their previous
			// values.
			if (cbo.SelectedItem != null)
			{
				// The items are Tuple<string, string, int>. Item2 is read late-bound as the
				// country code and shown in CountryCodeLabel, where DisplayNewConfigFileName reads
				// it.
				CountryCodeLabel.Text = Conversions.ToString(Interaction.CallByName(cbo.SelectedItem, "Item2", CallType.Get));
				DisplayNewConfigFileName();
			}
		}

		/// <summary>
		/// The checks run in the order country, name, code, data files (LabFromData only), type,
		/// then the overwrite prompt.
		/// </summary>
		private void OkButton_Click(object s, EventArgs e)
		{
			// Re-reads all fields because clicking OK straight from the name box fires no handler
			// that would refresh them.
			DisplayNewConfigFileName();

			// Each check stops at the first failure and focuses the field at fault, leaving the
			// dialog open.
			if (string.IsNullOrEmpty(_newCountryCode))
			{
				modMiscellaneous.WarningMsg(TorroTec.TorroTec_Resources.Resources.YouMustEnterACountryCode, "");
				CountryNameDropDownBox.Focus();
				return;
			}

			if (string.IsNullOrEmpty(_newLaboratoryName))
			{
				modMiscellaneous.WarningMsg(TorroTec.TorroTec_Resources.Resources.YouMustEnterALaboratoryName, "");
				LaboratoryNameTextBox.Focus();
				return;
			}

			if (string.IsNullOrEmpty(_newLaboratoryCode))
			{
				modMiscellaneous.WarningMsg(TorroTec.TorroTec_Resources.Resources.YouMustEnterALaboratoryCode, "");
				LaboratoryCodeTextBox.Focus();
				return;
			}

			// Slot 0 of p_DataFiles never holds a chosen file, so a length of 1 means no data
			// files have been picked yet.
			if (p_CopyOrCreate == SpecialLabTypes.LabFromData && p_DataFiles.Count() == 1)
			{
				modMiscellaneous.WarningMsg(TorroTec.TorroTec_Resources.Resources.SelectDataFiles, "");
				SelectDataFilesButton.Focus();
				return;
			}

			// At least one of the four laboratory types has to be ticked.
			if (!HumanCheckbox.Checked && !AnimalCheckbox.Checked && !FoodCheckbox.Checked && !EnvironmentalCheckbox.Checked)
			{
				modMiscellaneous.WarningMsg(TorroTec.TorroTec_Resources.Resources.PleaseChooseAtLeastOneOption, TorroTec.TorroTec_Resources.Resources.LaboratoryType);
				HumanCheckbox.Focus();
				return;
			}

			// Check to see if the file exists...
			bool boolArchiveFile = false;
			// The existence check uses MakeConfigFileName's result, not the preview text shown in
			// ConfigurationFileDisplayLabel.
			string newConfigFileName = modConfigurationRoutines.MakeConfigFileName(_newCountryCode, _newLaboratoryCode);

			// Declining the overwrite returns without setting any p_ output, so
			// p_MakeNewLaboratory stays false.
			if (modDatabaseTools.FileExists(Globals.s_applicationConfigPath, newConfigFileName, true, ref boolArchiveFile))
			{
				// A false result means the user declined the replacement, so the dialog stays open
				// with its fields unchanged.
				bool replaceFile = FileHelper.ReplaceFile(Globals.s_applicationConfigPath, newConfigFileName, true);
				if (!replaceFile)
				{
					return;
				}
			}

			// Outputs are copied only once every check has passed and any overwrite is confirmed.
			p_NewCountryCode = _newCountryCode;
			p_NewLaboratoryName = _newLaboratoryName;
			p_NewLaboratoryCode = _newLaboratoryCode;
			p_MakeNewLaboratory = true;
			p_HumanLab = HumanCheckbox.Checked;
			p_AnimalLab = AnimalCheckbox.Checked;
			p_FoodLab = FoodCheckbox.Checked;
			p_EnvironmentalLab = EnvironmentalCheckbox.Checked;
			// DialogResult is set before Close, so the caller's show call returns OK.
			DialogResult = DialogResult.OK;
			Close();
		}

		private void Cancel_Button_Click(object s, EventArgs e)
		{
			// Cancel_Button carries DialogResult.Cancel, so callers see Cancel and
			// p_MakeNewLaboratory stays false.
			Close();
		}
		/// <summary>
		/// Highlights the existing text on entry so typing replaces it.
		/// </summary>
		private void LaboratoryCodeTextBox_Enter(object eventSender, EventArgs eventArgs)
		{
			modMiscellaneous.HighLightTextBox(LaboratoryCodeTextBox);
		}

		/// <summary>
		/// The code box is the only text box with a Leave handler; the name box is refreshed only
		/// by a country change, by leaving the code box, or by OK.
		/// </summary>
		private void LaboratoryCodeTextBox_Leave(object eventSender, EventArgs eventArgs)
		{
			DisplayNewConfigFileName();
		}

		private void LaboratoryNameTextBox_Enter(object eventSender, EventArgs eventArgs)
		{
			modMiscellaneous.HighLightTextBox(LaboratoryNameTextBox);
		}

		/// <summary>
		/// Only reachable when DataFilesContainer is visible, which Load allows for LabFromData and
		/// for any value it does not list.
		/// </summary>
		private void SelectDataFilesButton_Click(object sender, EventArgs e)
		{

			// Receives the selector's path-changed flag through the ref call below.
			bool pathChanged = false;

			// The selector may replace p_DataFiles, the session's last path and the favourites
			// through the ref arguments. Cancelling it leaves all of them unchanged.
			using (var dataFileSelector = new FileSelection(p_DataFiles, DataFileFormats.CALNEVIO, Globals.s_sessionLastPath, Globals.Laboratory.LaboratoryName, Globals.Laboratory.LaboratoryCode, false, false, true, Globals.s_dataFileFavorites))
			{
				// The selector opens modally, centred on this dialog; nothing is read back unless
				// it returns OK.
				if (FormHelper.ShowModalChild(this, dataFileSelector, false, FormStartPosition.CenterParent) == DialogResult.OK)
				{
					dataFileSelector.RetrieveFormOptions(ref p_DataFiles, ref Globals.s_sessionLastPath,
						ref pathChanged, ref Globals.s_dataFileFavorites);

					// Add the filenames to the listbox
					DataFilesListBox.Items.Clear();
					// Because the list is cleared first, each confirmed selection replaces the
					// listed paths rather than adding to them.
					var count = p_DataFiles.Count() - 1;
					// Runs from 1 to Length - 1 inclusive, skipping slot 0. For example, three
					// chosen files give a length of 4 and indices 1 to 3.
					for (var i = 1; i <= count; i++)
					{
						// The list box only displays the full paths (SelectionMode None);
						// p_DataFiles remains the data the caller reads.
						var fullPath = p_DataFiles[i].FullPath;
						DataFilesListBox.Items.Add(fullPath);
					}
				}
			}

		}

		/// <summary>
		/// Owns the tooltip and is disposed in Dispose.
		/// </summary>
		private IContainer components;
		public ToolTip FormToolTip;
		public Button Cancel_Button;
		public Button OkButton;
		public Label CountryLabel;
		public Label LaboratoryNameLabel;
		public Label LaboratoryCodeLabel;
		public Label CountryNameLabel;
		public Label LaboratoryNameDisplayLabel;
		public Label LaboratoryCodeDisplayLabel;
		/// <summary>
		/// Read-only display of the current laboratory, filled by Load in Copy mode and hidden for
		/// the special types.
		/// </summary>
		public GroupBox LaboratoryInfoContainer;
		public ComboBox CountryNameDropDownBox;
		public TextBox LaboratoryCodeTextBox;
		public TextBox LaboratoryNameTextBox;
		public Label FormInstructionsLabel;
		/// <summary>
		/// Holds the selected country code; DisplayNewConfigFileName reads the code from here, not
		/// from the combo box.
		/// </summary>
		public Label CountryCodeLabel;
		public Label CountryLabel2;
		public Label LaboratoryCodeLabel2;
		public Label LaboratoryNameLabel2;
		public Label ConfigurationFileDisplayLabel;
		/// <summary>
		/// Holds every entry control, including the country combo, both text boxes and the four
		/// type checkboxes.
		/// </summary>
		public GroupBox NewLabDescriptionContainer;
		internal Button SelectDataFilesButton;
		internal ListBox DataFilesListBox;
		/// <summary>
		/// Hidden by Load for Copy and for every listed special type except LabFromData.
		/// </summary>
		internal GroupBox DataFilesContainer;
		internal CheckBox AnimalCheckbox;
		internal CheckBox HumanCheckbox;
		internal CheckBox EnvironmentalCheckbox;
		internal CheckBox FoodCheckbox;
		internal Label LaboratoryTypeLabel;

		/// <summary>
		/// Disposes the component container (and with it the tooltip) only on explicit disposal,
		/// then lets the base form release its controls.
		/// </summary>
		[System.Diagnostics.DebuggerNonUserCode]
		protected override void Dispose(bool Disposing)
		{
			if (Disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(Disposing);
		}

		/// <summary>
		/// Designer layout: the boxes sit at y 18, 143 and 419 with heights 115, 266 and 216, which
		/// are the figures Load's height arithmetic relies on. Cancel_Button carries
		/// DialogResult.Cancel and is the form's CancelButton, so Esc also cancels. The Load
		/// handler is attached last.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponent()
		{
			components = new Container();
			ComponentResourceManager resources = new ComponentResourceManager(typeof(CreateOrCopyExistingLaboratory));
			FormToolTip = new ToolTip(components);
			SelectDataFilesButton = new Button();
			SelectDataFilesButton.Click += new EventHandler(SelectDataFilesButton_Click);
			Cancel_Button = new Button();
			Cancel_Button.Click += new EventHandler(Cancel_Button_Click);
			OkButton = new Button();
			OkButton.Click += new EventHandler(OkButton_Click);
			LaboratoryInfoContainer = new GroupBox();
			CountryLabel = new Label();
			LaboratoryNameLabel = new Label();
			LaboratoryCodeLabel = new Label();
			CountryNameLabel = new Label();
			LaboratoryNameDisplayLabel = new Label();
			LaboratoryCodeDisplayLabel = new Label();
			NewLabDescriptionContainer = new GroupBox();
			LaboratoryTypeLabel = new Label();
			EnvironmentalCheckbox = new CheckBox();
			FoodCheckbox = new CheckBox();
			AnimalCheckbox = new CheckBox();
			HumanCheckbox = new CheckBox();
			CountryNameDropDownBox = new ComboBox();
			CountryNameDropDownBox.Leave += new EventHandler(CountryList_Leave);
			CountryNameDropDownBox.SelectedValueChanged += new EventHandler(CountryList_SelectedValueChanged);
			LaboratoryCodeTextBox = new TextBox();
			LaboratoryCodeTextBox.Enter += new EventHandler(LaboratoryCodeTextBox_Enter);
			LaboratoryCodeTextBox.Leave += new EventHandler(LaboratoryCodeTextBox_Leave);
			LaboratoryNameTextBox = new TextBox();
			LaboratoryNameTextBox.Enter += new EventHandler(LaboratoryNameTextBox_Enter);
			FormInstructionsLabel = new Label();
			CountryCodeLabel = new Label();
			CountryLabel2 = new Label();
			LaboratoryCodeLabel2 = new Label();
			LaboratoryNameLabel2 = new Label();
			ConfigurationFileDisplayLabel = new Label();
			DataFilesListBox = new ListBox();
			DataFilesContainer = new GroupBox();
			LaboratoryInfoContainer.SuspendLayout();
			NewLabDescriptionContainer.SuspendLayout();
			DataFilesContainer.SuspendLayout();
			SuspendLayout();
			//
			// SelectDataFilesButton
			//
			SelectDataFilesButton.Location = new Point(9, 15);
			SelectDataFilesButton.Margin = new Padding(4, 5, 4, 5);
			SelectDataFilesButton.Name = "SelectDataFilesButton";
			SelectDataFilesButton.Size = new Size(273, 35);
			SelectDataFilesButton.TabIndex = 0;
			SelectDataFilesButton.Text = "Data files";
			FormToolTip.SetToolTip(SelectDataFilesButton, "Select sample CALNEVIO files.");
			SelectDataFilesButton.UseVisualStyleBackColor = true;
			//
			// Cancel_Button
			//
			Cancel_Button.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			Cancel_Button.DialogResult = DialogResult.Cancel;
			Cancel_Button.Font = Font;
			Cancel_Button.Location = new Point(550, 669);
			Cancel_Button.Margin = new Padding(4, 5, 4, 5);
			Cancel_Button.Name = "Cancel_Button";
			Cancel_Button.RightToLeft = RightToLeft.No;
			Cancel_Button.Size = new Size(194, 35);
			Cancel_Button.TabIndex = 4;
			Cancel_Button.Text = "&Cancel";
			Cancel_Button.UseVisualStyleBackColor = true;
			//
			// OkButton
			//
			OkButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			OkButton.Font = Font;
			OkButton.Location = new Point(348, 669);
			OkButton.Margin = new Padding(4, 5, 4, 5);
			OkButton.Name = "OkButton";
			OkButton.RightToLeft = RightToLeft.No;
			OkButton.Size = new Size(194, 35);
			OkButton.TabIndex = 3;
			OkButton.Text = "&OK";
			OkButton.UseVisualStyleBackColor = true;
			//
			// LaboratoryInfoContainer
			//
			LaboratoryInfoContainer.BackColor = SystemColors.Control;
			LaboratoryInfoContainer.Controls.Add(CountryLabel);
			LaboratoryInfoContainer.Controls.Add(LaboratoryNameLabel);
			LaboratoryInfoContainer.Controls.Add(LaboratoryCodeLabel);
			LaboratoryInfoContainer.Controls.Add(CountryNameLabel);
			LaboratoryInfoContainer.Controls.Add(LaboratoryNameDisplayLabel);
			LaboratoryInfoContainer.Controls.Add(LaboratoryCodeDisplayLabel);
			LaboratoryInfoContainer.Font = Font;
			LaboratoryInfoContainer.ForeColor = SystemColors.ControlText;
			LaboratoryInfoContainer.Location = new Point(18, 18);
			LaboratoryInfoContainer.Margin = new Padding(4, 5, 4, 5);
			LaboratoryInfoContainer.Name = "LaboratoryInfoContainer";
			LaboratoryInfoContainer.Padding = new Padding(0);
			LaboratoryInfoContainer.RightToLeft = RightToLeft.No;
			LaboratoryInfoContainer.Size = new Size(726, 115);
			LaboratoryInfoContainer.TabIndex = 0;
			LaboratoryInfoContainer.TabStop = false;
			//
			// CountryLabel
			//
			CountryLabel.BackColor = SystemColors.Control;
			CountryLabel.Cursor = Cursors.Default;
			CountryLabel.Font = Font;
			CountryLabel.ForeColor = SystemColors.ControlText;
			CountryLabel.Location = new Point(15, 23);
			CountryLabel.Margin = new Padding(4, 0, 4, 0);
			CountryLabel.Name = "CountryLabel";
			CountryLabel.RightToLeft = RightToLeft.No;
			CountryLabel.Size = new Size(230, 25);
			CountryLabel.TabIndex = 1;
			CountryLabel.Text = "Country";
			//
			// LaboratoryNameLabel
			//
			LaboratoryNameLabel.BackColor = SystemColors.Control;
			LaboratoryNameLabel.Cursor = Cursors.Default;
			LaboratoryNameLabel.Font = Font;
			LaboratoryNameLabel.ForeColor = SystemColors.ControlText;
			LaboratoryNameLabel.Location = new Point(15, 49);
			LaboratoryNameLabel.Margin = new Padding(4, 0, 4, 0);
			LaboratoryNameLabel.Name = "LaboratoryNameLabel";
			LaboratoryNameLabel.RightToLeft = RightToLeft.No;
			LaboratoryNameLabel.Size = new Size(230, 25);
			LaboratoryNameLabel.TabIndex = 3;
			LaboratoryNameLabel.Text = "Laboratory name";
			//
			// LaboratoryCodeLabel
			//
			LaboratoryCodeLabel.BackColor = SystemColors.Control;
			LaboratoryCodeLabel.Cursor = Cursors.Default;
			LaboratoryCodeLabel.Font = Font;
			LaboratoryCodeLabel.ForeColor = SystemColors.ControlText;
			LaboratoryCodeLabel.Location = new Point(15, 80);
			LaboratoryCodeLabel.Margin = new Padding(4, 0, 4, 0);
			LaboratoryCodeLabel.Name = "LaboratoryCodeLabel";
			LaboratoryCodeLabel.RightToLeft = RightToLeft.No;
			LaboratoryCodeLabel.Size = new Size(230, 25);
			LaboratoryCodeLabel.TabIndex = 5;
			LaboratoryCodeLabel.Text = "Laboratory code";
			//
			// CountryNameLabel
			//
			CountryNameLabel.BackColor = SystemColors.Control;
			CountryNameLabel.Cursor = Cursors.Default;
			CountryNameLabel.Font = Font;
			CountryNameLabel.ForeColor = SystemColors.ControlText;
			CountryNameLabel.Location = new Point(252, 22);
			CountryNameLabel.Margin = new Padding(4, 0, 4, 0);
			CountryNameLabel.Name = "CountryNameLabel";
			CountryNameLabel.RightToLeft = RightToLeft.No;
			CountryNameLabel.Size = new Size(470, 25);
			CountryNameLabel.TabIndex = 2;
			CountryNameLabel.Text = "[Country name]";
			//
			// LaboratoryNameDisplayLabel
			//
			LaboratoryNameDisplayLabel.BackColor = SystemColors.Control;
			LaboratoryNameDisplayLabel.Cursor = Cursors.Default;
			LaboratoryNameDisplayLabel.Font = Font;
			LaboratoryNameDisplayLabel.ForeColor = SystemColors.ControlText;
			LaboratoryNameDisplayLabel.Location = new Point(252, 51);
			LaboratoryNameDisplayLabel.Margin = new Padding(4, 0, 4, 0);
			LaboratoryNameDisplayLabel.Name = "LaboratoryNameDisplayLabel";
			LaboratoryNameDisplayLabel.RightToLeft = RightToLeft.No;
			LaboratoryNameDisplayLabel.Size = new Size(470, 25);
			LaboratoryNameDisplayLabel.TabIndex = 4;
			LaboratoryNameDisplayLabel.Text = "[Lab name]";
			//
			// LaboratoryCodeDisplayLabel
			//
			LaboratoryCodeDisplayLabel.BackColor = SystemColors.Control;
			LaboratoryCodeDisplayLabel.Cursor = Cursors.Default;
			LaboratoryCodeDisplayLabel.Font = Font;
			LaboratoryCodeDisplayLabel.ForeColor = SystemColors.ControlText;
			LaboratoryCodeDisplayLabel.Location = new Point(252, 80);
			LaboratoryCodeDisplayLabel.Margin = new Padding(4, 0, 4, 0);
			LaboratoryCodeDisplayLabel.Name = "LaboratoryCodeDisplayLabel";
			LaboratoryCodeDisplayLabel.RightToLeft = RightToLeft.No;
			LaboratoryCodeDisplayLabel.Size = new Size(470, 25);
			LaboratoryCodeDisplayLabel.TabIndex = 6;
			LaboratoryCodeDisplayLabel.Text = "[Lab code]";
			//
			// NewLabDescriptionContainer
			//
			NewLabDescriptionContainer.BackColor = SystemColors.Control;
			NewLabDescriptionContainer.Controls.Add(LaboratoryTypeLabel);
			NewLabDescriptionContainer.Controls.Add(EnvironmentalCheckbox);
			NewLabDescriptionContainer.Controls.Add(FoodCheckbox);
			NewLabDescriptionContainer.Controls.Add(AnimalCheckbox);
			NewLabDescriptionContainer.Controls.Add(HumanCheckbox);
			NewLabDescriptionContainer.Controls.Add(CountryNameDropDownBox);
			NewLabDescriptionContainer.Controls.Add(LaboratoryCodeTextBox);
			NewLabDescriptionContainer.Controls.Add(LaboratoryNameTextBox);
			NewLabDescriptionContainer.Controls.Add(FormInstructionsLabel);
			NewLabDescriptionContainer.Controls.Add(CountryCodeLabel);
			NewLabDescriptionContainer.Controls.Add(CountryLabel2);
			NewLabDescriptionContainer.Controls.Add(LaboratoryCodeLabel2);
			NewLabDescriptionContainer.Controls.Add(LaboratoryNameLabel2);
			NewLabDescriptionContainer.Controls.Add(ConfigurationFileDisplayLabel);
			NewLabDescriptionContainer.Font = Font;
			NewLabDescriptionContainer.ForeColor = SystemColors.ControlText;
			NewLabDescriptionContainer.Location = new Point(18, 143);
			NewLabDescriptionContainer.Margin = new Padding(4, 5, 4, 5);
			NewLabDescriptionContainer.Name = "NewLabDescriptionContainer";
			NewLabDescriptionContainer.Padding = new Padding(0);
			NewLabDescriptionContainer.RightToLeft = RightToLeft.No;
			NewLabDescriptionContainer.Size = new Size(726, 266);
			NewLabDescriptionContainer.TabIndex = 1;
			NewLabDescriptionContainer.TabStop = false;
			//
			// LaboratoryTypeLabel
			//
			LaboratoryTypeLabel.AutoSize = true;
			LaboratoryTypeLabel.Location = new Point(12, 197);
			LaboratoryTypeLabel.Name = "LaboratoryTypeLabel";
			LaboratoryTypeLabel.Size = new Size(119, 20);
			LaboratoryTypeLabel.TabIndex = 20;
			LaboratoryTypeLabel.Text = "Laboratory type";
			//
			// EnvironmentalCheckbox
			//
			EnvironmentalCheckbox.AutoSize = true;
			EnvironmentalCheckbox.Location = new Point(464, 226);
			EnvironmentalCheckbox.Name = "EnvironmentalCheckbox";
			EnvironmentalCheckbox.Size = new Size(124, 24);
			EnvironmentalCheckbox.TabIndex = 7;
			EnvironmentalCheckbox.Text = "Environment";
			EnvironmentalCheckbox.UseVisualStyleBackColor = true;
			//
			// FoodCheckbox
			//
			FoodCheckbox.AutoSize = true;
			FoodCheckbox.Location = new Point(464, 196);
			FoodCheckbox.Name = "FoodCheckbox";
			FoodCheckbox.Size = new Size(72, 24);
			FoodCheckbox.TabIndex = 6;
			FoodCheckbox.Text = "Food";
			FoodCheckbox.UseVisualStyleBackColor = true;
			//
			// AnimalCheckbox
			//
			AnimalCheckbox.AutoSize = true;
			AnimalCheckbox.Location = new Point(240, 226);
			AnimalCheckbox.Name = "AnimalCheckbox";
			AnimalCheckbox.Size = new Size(83, 24);
			AnimalCheckbox.TabIndex = 5;
			AnimalCheckbox.Text = "Animal";
			AnimalCheckbox.UseVisualStyleBackColor = true;
			//
			// HumanCheckbox
			//
			HumanCheckbox.AutoSize = true;
			HumanCheckbox.Location = new Point(240, 196);
			HumanCheckbox.Name = "HumanCheckbox";
			HumanCheckbox.Size = new Size(87, 24);
			HumanCheckbox.TabIndex = 4;
			HumanCheckbox.Text = "Human";
			HumanCheckbox.UseVisualStyleBackColor = true;
			//
			// CountryNameDropDownBox
			//
			CountryNameDropDownBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
			CountryNameDropDownBox.AutoCompleteSource = AutoCompleteSource.ListItems;
			CountryNameDropDownBox.BackColor = Color.White;
			CountryNameDropDownBox.Cursor = Cursors.Default;
			CountryNameDropDownBox.DropDownStyle = ComboBoxStyle.DropDownList;
			CountryNameDropDownBox.Font = Font;
			CountryNameDropDownBox.ForeColor = SystemColors.WindowText;
			CountryNameDropDownBox.Location = new Point(240, 69);
			CountryNameDropDownBox.Margin = new Padding(4, 5, 4, 5);
			CountryNameDropDownBox.Name = "CountryNameDropDownBox";
			CountryNameDropDownBox.RightToLeft = RightToLeft.No;
			CountryNameDropDownBox.Size = new Size(312, 28);
			CountryNameDropDownBox.TabIndex = 1;
			//
			// LaboratoryCodeTextBox
			//
			LaboratoryCodeTextBox.AcceptsReturn = true;
			LaboratoryCodeTextBox.BackColor = Color.White;
			LaboratoryCodeTextBox.Cursor = Cursors.IBeam;
			LaboratoryCodeTextBox.Font = Font;
			LaboratoryCodeTextBox.ForeColor = SystemColors.WindowText;
			LaboratoryCodeTextBox.Location = new Point(240, 151);
			LaboratoryCodeTextBox.Margin = new Padding(4, 5, 4, 5);
			LaboratoryCodeTextBox.MaxLength = 10;
			LaboratoryCodeTextBox.Name = "LaboratoryCodeTextBox";
			LaboratoryCodeTextBox.RightToLeft = RightToLeft.No;
			LaboratoryCodeTextBox.Size = new Size(148, 26);
			LaboratoryCodeTextBox.TabIndex = 3;
			//
			// LaboratoryNameTextBox
			//
			LaboratoryNameTextBox.AcceptsReturn = true;
			LaboratoryNameTextBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			LaboratoryNameTextBox.BackColor = Color.White;
			LaboratoryNameTextBox.Cursor = Cursors.IBeam;
			LaboratoryNameTextBox.Font = Font;
			LaboratoryNameTextBox.ForeColor = SystemColors.WindowText;
			LaboratoryNameTextBox.Location = new Point(240, 111);
			LaboratoryNameTextBox.Margin = new Padding(4, 5, 4, 5);
			LaboratoryNameTextBox.MaxLength = 50;
			LaboratoryNameTextBox.Name = "LaboratoryNameTextBox";
			LaboratoryNameTextBox.RightToLeft = RightToLeft.No;
			LaboratoryNameTextBox.Size = new Size(480, 26);
			LaboratoryNameTextBox.TabIndex = 2;
			//
			// FormInstructionsLabel
			//
			FormInstructionsLabel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			FormInstructionsLabel.BackColor = SystemColors.Control;
			FormInstructionsLabel.Cursor = Cursors.Default;
			FormInstructionsLabel.Font = Font;
			FormInstructionsLabel.ForeColor = SystemColors.ControlText;
			FormInstructionsLabel.Location = new Point(6, 20);
			FormInstructionsLabel.Margin = new Padding(4, 0, 4, 0);
			FormInstructionsLabel.Name = "FormInstructionsLabel";
			FormInstructionsLabel.RightToLeft = RightToLeft.No;
			FormInstructionsLabel.Size = new Size(716, 35);
			FormInstructionsLabel.TabIndex = 19;
			FormInstructionsLabel.Text = "Enter the name, code, and country of the new laboratory.";
			//
			// CountryCodeLabel
			//
			CountryCodeLabel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			CountryCodeLabel.BackColor = SystemColors.Control;
			CountryCodeLabel.Cursor = Cursors.Default;
			CountryCodeLabel.Font = Font;
			CountryCodeLabel.ForeColor = SystemColors.ControlText;
			CountryCodeLabel.Location = new Point(562, 74);
			CountryCodeLabel.Margin = new Padding(4, 0, 4, 0);
			CountryCodeLabel.Name = "CountryCodeLabel";
			CountryCodeLabel.RightToLeft = RightToLeft.No;
			CountryCodeLabel.Size = new Size(159, 25);
			CountryCodeLabel.TabIndex = 10;
			CountryCodeLabel.Text = "[Country code]";
			//
			// CountryLabel2
			//
			CountryLabel2.BackColor = SystemColors.Control;
			CountryLabel2.Cursor = Cursors.Default;
			CountryLabel2.Font = Font;
			CountryLabel2.ForeColor = SystemColors.ControlText;
			CountryLabel2.Location = new Point(12, 74);
			CountryLabel2.Margin = new Padding(4, 0, 4, 0);
			CountryLabel2.Name = "CountryLabel2";
			CountryLabel2.RightToLeft = RightToLeft.No;
			CountryLabel2.Size = new Size(218, 25);
			CountryLabel2.TabIndex = 8;
			CountryLabel2.Text = "Country";
			//
			// LaboratoryCodeLabel2
			//
			LaboratoryCodeLabel2.BackColor = SystemColors.Control;
			LaboratoryCodeLabel2.Cursor = Cursors.Default;
			LaboratoryCodeLabel2.Font = Font;
			LaboratoryCodeLabel2.ForeColor = SystemColors.ControlText;
			LaboratoryCodeLabel2.Location = new Point(12, 155);
			LaboratoryCodeLabel2.Margin = new Padding(4, 0, 4, 0);
			LaboratoryCodeLabel2.Name = "LaboratoryCodeLabel2";
			LaboratoryCodeLabel2.RightToLeft = RightToLeft.No;
			LaboratoryCodeLabel2.Size = new Size(218, 25);
			LaboratoryCodeLabel2.TabIndex = 13;
			LaboratoryCodeLabel2.Text = "Laboratory code";
			//
			// LaboratoryNameLabel2
			//
			LaboratoryNameLabel2.BackColor = SystemColors.Control;
			LaboratoryNameLabel2.Cursor = Cursors.Default;
			LaboratoryNameLabel2.Font = Font;
			LaboratoryNameLabel2.ForeColor = SystemColors.ControlText;
			LaboratoryNameLabel2.Location = new Point(12, 115);
			LaboratoryNameLabel2.Margin = new Padding(4, 0, 4, 0);
			LaboratoryNameLabel2.Name = "LaboratoryNameLabel2";
			LaboratoryNameLabel2.RightToLeft = RightToLeft.No;
			LaboratoryNameLabel2.Size = new Size(218, 25);
			LaboratoryNameLabel2.TabIndex = 11;
			LaboratoryNameLabel2.Text = "Laboratory name";
			//
			// ConfigurationFileDisplayLabel
			//
			ConfigurationFileDisplayLabel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			ConfigurationFileDisplayLabel.BackColor = SystemColors.Control;
			ConfigurationFileDisplayLabel.Cursor = Cursors.Default;
			ConfigurationFileDisplayLabel.Font = Font;
			ConfigurationFileDisplayLabel.ForeColor = SystemColors.ControlText;
			ConfigurationFileDisplayLabel.Location = new Point(399, 155);
			ConfigurationFileDisplayLabel.Margin = new Padding(4, 0, 4, 0);
			ConfigurationFileDisplayLabel.Name = "ConfigurationFileDisplayLabel";
			ConfigurationFileDisplayLabel.RightToLeft = RightToLeft.No;
			ConfigurationFileDisplayLabel.Size = new Size(322, 25);
			ConfigurationFileDisplayLabel.TabIndex = 16;
			ConfigurationFileDisplayLabel.Text = "[Configuration file]";
			//
			// DataFilesListBox
			//
			DataFilesListBox.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			DataFilesListBox.FormattingEnabled = true;
			DataFilesListBox.ItemHeight = 20;
			DataFilesListBox.Location = new Point(9, 60);
			DataFilesListBox.Margin = new Padding(4, 5, 4, 5);
			DataFilesListBox.Name = "DataFilesListBox";
			DataFilesListBox.SelectionMode = SelectionMode.None;
			DataFilesListBox.Size = new Size(706, 144);
			DataFilesListBox.TabIndex = 1;
			//
			// DataFilesContainer
			//
			DataFilesContainer.Controls.Add(SelectDataFilesButton);
			DataFilesContainer.Controls.Add(DataFilesListBox);
			DataFilesContainer.Location = new Point(18, 419);
			DataFilesContainer.Margin = new Padding(4, 5, 4, 5);
			DataFilesContainer.Name = "DataFilesContainer";
			DataFilesContainer.Padding = new Padding(4, 5, 4, 5);
			DataFilesContainer.Size = new Size(726, 216);
			DataFilesContainer.TabIndex = 2;
			DataFilesContainer.TabStop = false;
			//
			// CreateOrCopyExistingLaboratory
			//
			AutoScaleDimensions = new SizeF(9f, 20f);
			AutoScaleMode = AutoScaleMode.Font;
			BackColor = SystemColors.Control;
			CancelButton = Cancel_Button;
			ClientSize = new Size(762, 723);
			Controls.Add(DataFilesContainer);
			Controls.Add(Cancel_Button);
			Controls.Add(OkButton);
			Controls.Add(LaboratoryInfoContainer);
			Controls.Add(NewLabDescriptionContainer);
			Cursor = Cursors.Default;
			Icon = (Icon)resources.GetObject("$this.Icon");
			Location = new Point(4, 23);
			Margin = new Padding(4, 5, 4, 5);
			Name = ModuleName;
			StartPosition = FormStartPosition.CenterScreen;
			Text = "Copy laboratory";
			LaboratoryInfoContainer.ResumeLayout(false);
			NewLabDescriptionContainer.ResumeLayout(false);
			NewLabDescriptionContainer.PerformLayout();
			DataFilesContainer.ResumeLayout(false);
			Load += new EventHandler(CreateOrCopyExistingLaboratory_Load);
			ResumeLayout(false);
		}
	}
}
