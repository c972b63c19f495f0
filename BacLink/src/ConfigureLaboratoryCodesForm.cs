/*
 * Lets the user edit the laboratory code settings held in Globals.BaclinkConfig: sex codes,
 * beta-lactamase codes, antibiotic interpretation codes, how a disk-diffusion zero is read, date
 * formats, and where the four code dictionaries are and how they are encoded. Load copies the
 * configuration into the controls, and OkButton_Click copies it back and closes. Several handlers
 * do not wait for OK. The file origin, code page and dictionary path handlers write to the global
 * configuration as soon as they fire. The date Leave handlers write into Globals.BacLinkFields.
 * The View buttons may create a missing dictionary file, import its codes and open a modal
 * CodeDictionaryEditor.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Windows.Forms;
using System.Data.SQLite;
using System.Linq;
using System.Text;
using Microsoft.VisualBasic.FileIO;
using System.IO.Compression;
using TorroTec;

namespace BacLink
{
	internal partial class ConfigureLaboratoryCodesForm : FormTemplate
    {
        /// <summary>
        /// Re-entry flag for ViewOrganismDictionaryButton_Click. It is set while the handler runs
        /// and cleared in its finally block.
        /// </summary>
        private bool _viewOrganismDictionaryButtonClickLCommandHit;
        /// <summary>
        /// Re-entry flag for ViewAntibioticDictionaryButton_Click, handled the same way as the
        /// organism flag.
        /// </summary>
        private bool _viewAntibioticDictionaryButtonClickLCommandHit;

        /// <summary>
        /// Only prepares the two encoding combo boxes. The code page list gets no items here; it is
        /// filled when a file origin is selected.
        /// </summary>
        public ConfigureLaboratoryCodesForm()
        {

            InitializeComponent();
            var enc = Encoding.GetEncodings().First();
            // DisplayMember and ValueMember are set before any DataSource is bound, so each bound
            // encoding shows DisplayName and yields CodePage as SelectedValue.
            // DictionaryCodePageChanged relies on that integer.
            CodeDictionaries_CodePageComboBox.DisplayMember = "DisplayName";
            CodeDictionaries_CodePageComboBox.ValueMember = "CodePage";
            // The item order is fixed: DOS at 0, Windows at 1, Unicode at 2. The switch statements
            // in Load and DictionaryFileOriginChanged test these indexes, so reordering the items
            // breaks them.
            CodeDictionaries_FileOriginComboBox.Items.Add("DOS (ASCII)");
            CodeDictionaries_FileOriginComboBox.Items.Add("Windows (ANSI)");
            CodeDictionaries_FileOriginComboBox.Items.Add("Unicode");
        } // New


        /// <summary>
        /// The order of steps matters. Setting the file origin index fires
        /// DictionaryFileOriginChanged, which binds the code page list. Only then can the stored
        /// code page be selected.
        /// </summary>
        private void frmConfigCodes_Load(object eventSender, EventArgs eventArgs)
        {
            {
                // LoadDateFormats takes the combo box by ref, so each box goes through a local and
                // is assigned back afterwards.
                var withBlock = Dates_SpecimenDateComboBox;
                MainModule.LoadDateFormats(ref withBlock, false);
                Dates_SpecimenDateComboBox = withBlock;
            }

            {
                var withBlock1 = Dates_DobComboBox;
                MainModule.LoadDateFormats(ref withBlock1, false);
                Dates_DobComboBox = withBlock1;
            }

            // A field number of zero disables the matching date format box.
            Dates_SpecimenDateComboBox.Enabled = Globals.FieldNumber.SpecimenDate != 0;
            Dates_DobComboBox.Enabled = Globals.FieldNumber.DateOfBirth != 0;
            {
                // The ref local aliases the global configuration, so every read in this block sees
                // the live values.
                ref var withBlock2 = ref Globals.BaclinkConfig;
                Dates_SpecimenDateComboBox.Text = withBlock2.SpecimenDate.DateFormat;
                Dates_DobComboBox.Text = withBlock2.BirthDate.DateFormat;
                // The stored flag is converted to an integer and its absolute value is tested.
                // With Visual Basic conversion, true becomes -1, its absolute value is 1, and the
                // "6 mm" button is checked. False becomes 0, which checks "Not tested".
                if (Conversions.ToBoolean(Operators.ConditionalCompareObjectGreater(Math.Abs(Conversions.ToInteger(withBlock2.DiskZeroIsSixMM)), 0, false)))
                {
                    AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton.Checked = true;
                }
                else
                {
                    AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton.Checked = true;
                }

                AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton.Text = "\"0\" = " + TorroTec.TorroTec_Resources.Resources.NotTested;
                // The code page is read before any combo box selection changes. Selecting a file
                // origin below can overwrite DictionaryFileCodePage through the change handlers.
                var coding = withBlock2.DictionaryFileCodePage;
                var codingType = withBlock2.DictionaryFileOrigin ?? "";
                // If the stored origin matches none of the three file types, SelectedIndex stays
                // -1. No code page list is then bound and none of the fallback cases below apply.
                if (codingType == (EncodingHelper.FileTypes.ASCII ?? ""))
                    CodeDictionaries_FileOriginComboBox.SelectedIndex = 0;
                else if (codingType == (EncodingHelper.FileTypes.ANSI ?? ""))
                    CodeDictionaries_FileOriginComboBox.SelectedIndex = 1;
                else if (codingType == (EncodingHelper.FileTypes.Unicode ?? ""))
                    CodeDictionaries_FileOriginComboBox.SelectedIndex = 2;
                // This reselects the stored code page in the list that the origin change just
                // bound. If that page is not in the list, SelectedIndex becomes -1 and the
                // fallback switch chooses a default.
                CodeDictionaries_CodePageComboBox.SelectedValue = coding;
                if (CodeDictionaries_CodePageComboBox.SelectedIndex == -1)
                {
                    // Fallback defaults: DOS uses the system OEM encoding for the configured
                    // country code, Windows uses the ANSI encoding for that country, and Unicode
                    // uses UTF-8.
                    switch (CodeDictionaries_FileOriginComboBox.SelectedIndex)
                    {
                        case 0:
                            {
                                CodeDictionaries_CodePageComboBox.SelectedValue = MainModule.WindowsSystemDefaultOemEncoding(Globals.BaclinkConfig.CountryCode).CodePage;
                                break;
                            }

                        case 1:
                            {
                                CodeDictionaries_CodePageComboBox.SelectedValue = MainModule.WindowsSystemDefaultAnsiEncoding(Globals.BaclinkConfig.CountryCode).CodePage;
                                break;
                            }

                        case 2:
                            {
                                CodeDictionaries_CodePageComboBox.SelectedValue = Encoding.UTF8.CodePage;
                                break;
                            }
                    }
                }

                // Each box is filled only when a file name is stored. The path and name are
                // concatenated directly, so DictFilePath must already end in a separator for the
                // text to be a full path.
                if (!string.IsNullOrEmpty(withBlock2.LocationDictionary.DictFileName))
                    CodeDict_LocationTextBox.Text = withBlock2.LocationDictionary.DictFilePath + withBlock2.LocationDictionary.DictFileName;
                if (!string.IsNullOrEmpty(withBlock2.SpecimenDictionary.DictFileName))
                    CodeDict_SpecimenTypeTextBox.Text = withBlock2.SpecimenDictionary.DictFilePath + withBlock2.SpecimenDictionary.DictFileName;
                if (!string.IsNullOrEmpty(withBlock2.OrganismDictionary.DictFileName))
                    CodeDict_OrganismTextBox.Text = withBlock2.OrganismDictionary.DictFilePath + withBlock2.OrganismDictionary.DictFileName;
                if (!string.IsNullOrEmpty(withBlock2.AntibioticDictionary.DictFileName))
                    CodeDict_AntibioticTextBox.Text = withBlock2.AntibioticDictionary.DictFilePath + withBlock2.AntibioticDictionary.DictFileName;
            }

            // Fills the sex, beta-lactamase and interpretation code boxes. The same method
            // refreshes them after the unrecognized-codes window closes.
            LoadSettingsFromMemory();
            AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton.Text = "\"0\" = " + TorroTec.TorroTec_Resources.Resources.NotTested;
        }

        /// <summary>
        /// Each Enter handler selects the whole text so that typing replaces the existing code
        /// list. This one is wired to the beta-lactamase "unknown" box.
        /// </summary>
        private void TxtBetaLactamaseCode_0_Enter(object sender, EventArgs e)
        {
            AbxResults_BLactUnknownTextBox.SelectAll();
        }

        private void TxtBetaLactamaseCode_1_Enter(object sender, EventArgs e)
        {
            AbxResults_BLact_PositiveTextBox.SelectAll();
        }

        private void TxtBetaLactamaseCode_2_Enter(object sender, EventArgs e)
        {
            AbxResults_BLact_NegativeTextBox.SelectAll();
        }

        /// <summary>
        /// Commits every control back to Globals.BaclinkConfig, then closes. The dictionary fields
        /// are recomputed from the text boxes here, which overrides anything the Leave or Browse
        /// handlers wrote earlier.
        /// </summary>
        private void OkButton_Click(object sender, EventArgs e)
        {
            string newPath, newName, workingDictionaryPath;
            newPath = string.Empty;
            newName = string.Empty;
            {
                // Through the ref local, these assignments change the global configuration itself.
                ref var withBlock = ref Globals.BaclinkConfig;
                withBlock.SpecimenDate.DateFormat = Dates_SpecimenDateComboBox.Text;
                withBlock.BirthDate.DateFormat = Dates_DobComboBox.Text;
                withBlock.MaleCodes = Sex_MaleTextBox.Text;
                withBlock.FemaleCodes = Sex_FemaleTextBox.Text;
                withBlock.OtherSexCodes = Sex_OtherTextBox.Text;
                withBlock.UnknownSexCodes = Sex_UnknownTextBox.Text;
                withBlock.IgnoredSexCodes = Sex_IgnoredTextBox.Text;
                withBlock.BetaPositiveCodes = AbxResults_BLact_PositiveTextBox.Text;
                withBlock.BetaNegativeCodes = AbxResults_BLact_NegativeTextBox.Text;
                withBlock.IgnoredBetaLactamaseCodes = AbxResults_BLact_IgnoredTextBox.Text;
                withBlock.ResistantCodes = AbxResults_ResistantTextBox.Text;
                withBlock.IntermediateCodes = AbxResults_IntermediateTextBox.Text;
                withBlock.SusceptibleCodes = AbxResults_SusceptibleTextBox.Text;
				withBlock.SusceptibleDoseDependentCodes = AbxResults_SusceptibleDDTextBox.Text;
				withBlock.NonSusceptibleCodes = AbxResults_NonSusceptibleTextBox.Text;
				withBlock.WildTypeCodes = AbxResults_WildTypeTextBox.Text;
				withBlock.NonWildTypeCodes = AbxResults_NonWildTypeTextBox.Text;
				withBlock.IgnoredInterpretationCodes = AbxResults_IgnoredResultTextBox.Text;
                // Only the "6 mm" radio button is read; a false value means "Not tested". This is
                // the boolean that Load turns back into a button choice.
                withBlock.DiskZeroIsSixMM = AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton.Checked;
                workingDictionaryPath = CodeDict_LocationTextBox.Text;
                // newPath and newName are reused for all four dictionaries. Each call overwrites
                // both before they are copied into that dictionary's DictFilePath and
                // DictFileName.
                modDatabaseRoutines.ExtractFileNamePath(ref workingDictionaryPath, ref newPath, ref newName, ref Globals.BaclinkConfig.ConfigurationFilePath);
                withBlock.LocationDictionary.DictFilePath = newPath;
                withBlock.LocationDictionary.DictFileName = newName;
                workingDictionaryPath = CodeDict_SpecimenTypeTextBox.Text;
                modDatabaseRoutines.ExtractFileNamePath(ref workingDictionaryPath, ref newPath, ref newName, ref Globals.BaclinkConfig.ConfigurationFilePath);
                withBlock.SpecimenDictionary.DictFilePath = newPath;
                withBlock.SpecimenDictionary.DictFileName = newName;
                workingDictionaryPath = CodeDict_OrganismTextBox.Text;
                modDatabaseRoutines.ExtractFileNamePath(ref workingDictionaryPath, ref newPath, ref newName, ref Globals.BaclinkConfig.ConfigurationFilePath);
                withBlock.OrganismDictionary.DictFilePath = newPath;
                withBlock.OrganismDictionary.DictFileName = newName;
                workingDictionaryPath = CodeDict_AntibioticTextBox.Text;
                modDatabaseRoutines.ExtractFileNamePath(ref workingDictionaryPath, ref newPath, ref newName, ref Globals.BaclinkConfig.ConfigurationFilePath);
                withBlock.AntibioticDictionary.DictFilePath = newPath;
                withBlock.AntibioticDictionary.DictFileName = newName;
            }

            Close();
        } // OkButton_Click()

        /// <summary>
        /// Select-all on entry for the location dictionary path box.
        /// </summary>
        private void TxtCodeDictionary_0_Enter(object sender, EventArgs e)
        {
            CodeDict_LocationTextBox.SelectAll();
        }

        private void TxtCodeDictionary_1_Enter(object sender, EventArgs e)
        {
            CodeDict_SpecimenTypeTextBox.SelectAll();
        }

        private void TxtCodeDictionary_2_Enter(object sender, EventArgs e)
        {
            CodeDict_OrganismTextBox.SelectAll();
        }

        private void TxtCodeDictionary_3_Enter(object sender, EventArgs e)
        {
            CodeDict_AntibioticTextBox.SelectAll();
        }

        /// <summary>
        /// Select-all on entry for the resistant codes box. The interpretation handlers that follow
        /// do the same for their own boxes.
        /// </summary>
        private void TxtInterpretationCode_0_Enter(object sender, EventArgs e)
        {
            AbxResults_ResistantTextBox.SelectAll();
        }

        private void TxtInterpretationCode_1_Enter(object sender, EventArgs e)
        {
            AbxResults_IntermediateTextBox.SelectAll();
        }

        private void TxtInterpretationCode_2_Enter(object sender, EventArgs e)
        {
            AbxResults_SusceptibleTextBox.SelectAll();
        }

        /// <summary>
        /// Select-all on entry for the "susceptible, dose dependent" codes box.
        /// </summary>
        private void EnteringSDD_Box(object s, EventArgs e)
        {
            AbxResults_SusceptibleDDTextBox.SelectAll();
        }

        private void TxtInterpretationCode_3_Enter(object sender, EventArgs e)
        {
            AbxResults_UnknownTextBox.SelectAll();
        }

        /// <summary>
        /// Select-all on entry for the sex code boxes. Only male, female and unknown have these
        /// handlers; "other" and "ignored" do not.
        /// </summary>
        private void TxtSexCode_0_Enter(object sender, EventArgs e)
        {
            Sex_MaleTextBox.SelectAll();
        }

        private void TxtSexCode_1_Enter(object sender, EventArgs e)
        {
            Sex_FemaleTextBox.SelectAll();
        }

        private void TxtSexCode_2_Enter(object sender, EventArgs e)
        {
            Sex_UnknownTextBox.SelectAll();
        }

		/// <summary>
		/// Select-all on entry for the specimen date format box.
		/// </summary>
		private void CmbDateFormat_0_Enter(object sender, EventArgs e)
		{
			Dates_SpecimenDateComboBox.SelectAll();
		}

		/// <summary>
		/// Checks the typed specimen date format as soon as focus leaves the box.
		/// </summary>
		private void CmbDateFormat_0_Leave(object sender, EventArgs e)
		{
			Type_ImportDate udtDateFormat = new Type_ImportDate();
			string tempString = Dates_SpecimenDateComboBox.Text;
			// DefineDateFormat fills udtDateFormat, and its ValidFormat flag decides whether the
			// text is accepted. The third argument is true here and false for the date-of-birth
			// box.
			ImportRoutines.DefineDateFormat(tempString, ref udtDateFormat, true);
			// An empty box passes this check and is stored as an empty format. Only non-empty text
			// that fails parsing is rejected.
			if (!udtDateFormat.ValidFormat & !string.IsNullOrEmpty(tempString))
			{
				Interaction.MsgBox(TorroTec.TorroTec_Resources.Resources.YouHaveNotEnteredAValidDateFormat + "\r\r" + TorroTec.TorroTec_Resources.Resources.PleaseReEnter, MsgBoxStyle.OkOnly);
				// Focus is forced back and the method returns, so nothing is stored until the
				// format is valid or the box is cleared.
				Dates_SpecimenDateComboBox.Focus();
				return;
			}
			// The format is written into the import field for the specimen date right away. The OK
			// handler writes the same text into BaclinkConfig.SpecimenDate instead.
			Globals.BacLinkFields[Globals.FieldNumber.SpecimenDate].ImportField.DateField.DateFormat = tempString;
		}

		private void CmbDateFormat_1_Enter(object sender, EventArgs e)
		{
			Dates_DobComboBox.SelectAll();
		}

		/// <summary>
		/// Same check as the specimen date, for the date-of-birth box and its import field.
		/// </summary>
		private void CmbDateFormat_1_Leave(object sender, EventArgs e)
		{
			string tempString = Dates_DobComboBox.Text;
			Type_ImportDate udtDateFormat = new Type_ImportDate();
			ImportRoutines.DefineDateFormat(tempString, ref udtDateFormat, false);
			if (!udtDateFormat.ValidFormat & !string.IsNullOrEmpty(tempString))
			{
				Interaction.MsgBox(TorroTec.TorroTec_Resources.Resources.YouHaveNotEnteredAValidDateFormat + "\r\r" + TorroTec.TorroTec_Resources.Resources.PleaseReEnter, MsgBoxStyle.OkOnly);
				Dates_DobComboBox.Focus();
				return;
			}
			Globals.BacLinkFields[Globals.FieldNumber.DateOfBirth].ImportField.DateField.DateFormat = tempString;
		}


		/// <summary>
		/// Opens the data field editor as a modal child and disposes it when it closes.
		/// </summary>
		private void ModifyDataFieldsButton_Click(object sender, EventArgs e)
		{
			using (EditDataFieldsForm EditDataFields = new EditDataFieldsForm())
			{
				FormHelper.ShowModalChild(this, EditDataFields);
			}
		} // ModifyDataFieldsButton_Click()

		/// <summary>
		/// Opens the unrecognized-codes summary only if the SQLite log file exists under the
		/// application path. Otherwise it only shows a message.
		/// </summary>
		private void UnrecognizedCodesButton_Click(object sender, EventArgs e)
		{
			string LogFilePath = Globals.ApplicationPath; 
			bool tempRefParam = true;
			bool tempRefParam1 = true;
			if (modDatabaseRoutines.FileExists(LogFilePath, Globals.BacLinkLogSQLiteFileName, ref tempRefParam, ref tempRefParam1))
			{
				Cursor = Cursors.WaitCursor;
				// Start showing the form
				using (NewCodeSummary frmCodesImported = new NewCodeSummary(false, this))
				{
					// NewCodeSummary receives this form as an argument and is shown modally, so
					// the next line runs only after it closes.
					FormHelper.ShowModalChild(this, frmCodesImported);
				}
				// Reloads the code text boxes from the configuration so that codes assigned in the
				// summary window appear here.
				LoadSettingsFromMemory();
				Cursor = Cursors.Arrow;
			}
			else
			{
				MessageBox.Show(TorroTec.TorroTec_Resources.Resources.NoModificationsAreRequired);
			}
		}

		/// <summary>
		/// Stores the chosen file origin in the configuration and binds the matching list of
		/// encodings to the code page box.
		/// </summary>
		private void DictionaryFileOriginChanged(object s, EventArgs e)
		{
			ComboBox comboBoxSender = (ComboBox)s;
			// The current code page is saved first. Binding a new DataSource can move the
			// selection and fire DictionaryCodePageChanged, which would overwrite
			// DictionaryFileCodePage with the new list's first entry.
			var originalCoding = Globals.BaclinkConfig.DictionaryFileCodePage;
			switch (comboBoxSender.SelectedIndex)
			{
				case 0:
					{
						Globals.BaclinkConfig.DictionaryFileOrigin = EncodingHelper.FileTypes.ASCII;
						CodeDictionaries_CodePageComboBox.DataSource = EncodingHelper.DOS_Encodings.ToList();
						break;
					}

				case 1:
					{
						Globals.BaclinkConfig.DictionaryFileOrigin = EncodingHelper.FileTypes.ANSI;
						CodeDictionaries_CodePageComboBox.DataSource = EncodingHelper.ANSI_Encodings.ToList();
						break;
					}

				case 2:
					{
						Globals.BaclinkConfig.DictionaryFileOrigin = EncodingHelper.FileTypes.Unicode;
						CodeDictionaries_CodePageComboBox.DataSource = EncodingHelper.Unicode_Encodings.ToList();
						break;
					}
			}

			// Tries to keep the user's code page under the new origin. If the saved page is not in
			// the new list, the index is -1 and the origin's default is chosen. For example, a
			// page absent from the DOS list is replaced by the OEM default for the configured
			// country code.
			CodeDictionaries_CodePageComboBox.SelectedValue = originalCoding;
			if (CodeDictionaries_CodePageComboBox.SelectedIndex == -1)
			{
				switch (CodeDictionaries_FileOriginComboBox.SelectedIndex)
				{
					case 0:
						{
							CodeDictionaries_CodePageComboBox.SelectedValue = MainModule.WindowsSystemDefaultOemEncoding(Globals.BaclinkConfig.CountryCode).CodePage;
							break;
						}

					case 1:
						{
							CodeDictionaries_CodePageComboBox.SelectedValue = MainModule.WindowsSystemDefaultAnsiEncoding(Globals.BaclinkConfig.CountryCode).CodePage;
							break;
						}

					case 2:
						{
							CodeDictionaries_CodePageComboBox.SelectedValue = Encoding.UTF8.CodePage;
							break;
						}
				}
			}
		} // DictionaryFileOriginChanged()

		/// <summary>
		/// Writes the selected code page number to the configuration. It runs whenever the
		/// selection changes, including while the list is being rebound.
		/// </summary>
		private void DictionaryCodePageChanged(object s, EventArgs e)
		{
			ComboBox comboBoxSender = (ComboBox)s;
			// Index -1 means nothing is selected, so the stored code page is left untouched.
			if (comboBoxSender.SelectedIndex == -1)
				return;
			Globals.BaclinkConfig.DictionaryFileCodePage = Conversions.ToInteger(comboBoxSender.SelectedValue);
		} // DictionaryCodePageChanged()

		/// <summary>
		/// Read-only copy of the code settings into the text boxes. The date format, disk-diffusion
		/// and dictionary controls are handled in Load instead.
		/// </summary>
		private void LoadSettingsFromMemory()
			{
				var withBlock = Globals.BaclinkConfig;
				Sex_MaleTextBox.Text = withBlock.MaleCodes;
				Sex_FemaleTextBox.Text = withBlock.FemaleCodes;
				Sex_OtherTextBox.Text = withBlock.OtherSexCodes;
				Sex_UnknownTextBox.Text = withBlock.UnknownSexCodes;
				Sex_IgnoredTextBox.Text = withBlock.IgnoredSexCodes;
				AbxResults_BLact_PositiveTextBox.Text = withBlock.BetaPositiveCodes;
				AbxResults_BLact_NegativeTextBox.Text = withBlock.BetaNegativeCodes;
				AbxResults_BLact_IgnoredTextBox.Text = withBlock.IgnoredBetaLactamaseCodes;
				AbxResults_ResistantTextBox.Text = withBlock.ResistantCodes;
				AbxResults_IntermediateTextBox.Text = withBlock.IntermediateCodes;
				AbxResults_SusceptibleTextBox.Text = withBlock.SusceptibleCodes;
				AbxResults_SusceptibleDDTextBox.Text = withBlock.SusceptibleDoseDependentCodes;
				AbxResults_NonSusceptibleTextBox.Text = withBlock.NonSusceptibleCodes;
				AbxResults_WildTypeTextBox.Text = withBlock.WildTypeCodes;
				AbxResults_NonWildTypeTextBox.Text = withBlock.NonWildTypeCodes;
				AbxResults_IgnoredResultTextBox.Text = withBlock.IgnoredInterpretationCodes;
			}


			/// <summary>
			/// Commits one dictionary path from its text box to the configuration immediately.
			/// Index 0 is location, 1 is specimen type, 2 is organism and 3 is antibiotic. The
			/// array order and the switch cases must stay in this order, and an index outside 0 to
			/// 3 throws when the array is indexed.
			/// </summary>
			private void DefineDictionaryFile(ref int index)
			{
				string filePath, workingDictionaryPath, fileName;
				filePath = string.Empty; workingDictionaryPath = string.Empty; fileName = string.Empty;
				string ApplicationPath = Globals.ApplicationPath;
				workingDictionaryPath = new[] { CodeDict_LocationTextBox, CodeDict_SpecimenTypeTextBox, CodeDict_OrganismTextBox, CodeDict_AntibioticTextBox }[index].Text;
				// The application path is passed by ref and whatever comes back is written to
				// Globals.ApplicationPath.
				modDatabaseRoutines.ExtractFileNamePath(ref workingDictionaryPath, ref filePath, ref fileName, ref ApplicationPath);
				Globals.ApplicationPath = ApplicationPath;
				switch (index)
				{
					case 0:
						{
							workingDictionaryPath = CodeDict_LocationTextBox.Text;
							Globals.BaclinkConfig.LocationDictionary.DictFileName = fileName;
							Globals.BaclinkConfig.LocationDictionary.DictFilePath = filePath;
							break;
						}

					case 1:
						{
							workingDictionaryPath = CodeDict_SpecimenTypeTextBox.Text;
							Globals.BaclinkConfig.SpecimenDictionary.DictFileName = fileName;
							Globals.BaclinkConfig.SpecimenDictionary.DictFilePath = filePath;
							break;
						}

					case 2:
						{
							workingDictionaryPath = CodeDict_OrganismTextBox.Text;
							Globals.BaclinkConfig.OrganismDictionary.DictFileName = fileName;
							Globals.BaclinkConfig.OrganismDictionary.DictFilePath = filePath;
							break;
						}

					case 3:
						{
							workingDictionaryPath = CodeDict_AntibioticTextBox.Text;
							Globals.BaclinkConfig.AntibioticDictionary.DictFileName = fileName;
							Globals.BaclinkConfig.AntibioticDictionary.DictFilePath = filePath;
							break;
						}
				}
			}

			/// <summary>
			/// Lets the user pick the location dictionary file with the shared open dialog. The
			/// wait cursor is always restored by the finally block.
			/// </summary>
			private void CmdBrowse_0_Click(object sender, EventArgs e)
			{
				string sFileOpen = string.Empty;
				string sFile = string.Empty;
				bool OrgCodeDict = false;
				try
				{
					Cursor = Cursors.WaitCursor;
					string ApplicationPath = Globals.ApplicationPath;
					MainModule.FileOpenDialog(ref sFileOpen, ref sFile, ref ApplicationPath, "All files (*.*)|*.*", ref OrgCodeDict);
					Globals.ApplicationPath = ApplicationPath;

				}
				finally
				{
					Cursor = Cursors.Arrow;
				}

				// Both the folder and the file name must be non-empty, so an empty result leaves
				// the box and the configuration unchanged. The folder is concatenated straight
				// onto the name.
				if (!string.IsNullOrEmpty(sFileOpen) & !string.IsNullOrEmpty(sFile))
				{
					CodeDict_LocationTextBox.Text = sFileOpen + sFile;
					int tempRefParam = 0;
					// Commits the new path at once rather than waiting for OK.
					DefineDictionaryFile(ref tempRefParam);
				}
			}

			/// <summary>
			/// Same as the location browse, for the specimen type dictionary (index 1).
			/// </summary>
			private void CmdBrowse_1_Click(object sender, EventArgs e)
			{
				string sFileOpen = string.Empty;
				string sFile = string.Empty;
				bool OrgCodeDict = false;
				try
				{
					Cursor = Cursors.WaitCursor;
					string ApplicationPath = Globals.ApplicationPath;
					MainModule.FileOpenDialog(ref sFileOpen, ref sFile, ref ApplicationPath, "All files (*.*)|*.*", ref OrgCodeDict);
					Globals.ApplicationPath = ApplicationPath;

				}
				finally
				{
					Cursor = Cursors.Arrow;
				}

				if (!string.IsNullOrEmpty(sFileOpen) & !string.IsNullOrEmpty(sFile))
				{
					CodeDict_SpecimenTypeTextBox.Text = sFileOpen + sFile;
					int tempRefParam = 1;
					DefineDictionaryFile(ref tempRefParam);
				}
			}

			/// <summary>
			/// Same as the location browse, for the organism dictionary (index 2).
			/// </summary>
			private void CmdBrowse_2_Click(object sender, EventArgs e)
			{
				string sFileOpen = string.Empty;
				string sFile = string.Empty;
				bool OrgCodeDict = false;
				try
				{
					Cursor = Cursors.WaitCursor;
					string ApplicationPath = Globals.ApplicationPath;
					MainModule.FileOpenDialog(ref sFileOpen, ref sFile, ref ApplicationPath, "All files (*.*)|*.*", ref OrgCodeDict);
					Globals.ApplicationPath = ApplicationPath;

				}
				finally
				{
					Cursor = Cursors.Arrow;
				}

				if (!string.IsNullOrEmpty(sFileOpen) & !string.IsNullOrEmpty(sFile))
				{
					CodeDict_OrganismTextBox.Text = sFileOpen + sFile;
					int tempRefParam = 2;
					DefineDictionaryFile(ref tempRefParam);
				}
			}

			/// <summary>
			/// Same as the location browse, for the antibiotic dictionary (index 3).
			/// </summary>
			private void CmdBrowse_3_Click(object sender, EventArgs e)
			{
				string sFileOpen = string.Empty;
				string sFile = string.Empty;
				bool OrgCodeDict = false;
				try
				{
					Cursor = Cursors.WaitCursor;
					string ApplicationPath = Globals.ApplicationPath;
					MainModule.FileOpenDialog(ref sFileOpen, ref sFile, ref ApplicationPath, "All files (*.*)|*.*", ref OrgCodeDict);
					Globals.ApplicationPath = ApplicationPath;

				}
				finally
				{
					Cursor = Cursors.Arrow;
				}

				if (!string.IsNullOrEmpty(sFileOpen) & !string.IsNullOrEmpty(sFile))
				{
					CodeDict_AntibioticTextBox.Text = sFileOpen + sFile;
					int tempRefParam = 3;
					DefineDictionaryFile(ref tempRefParam);
				}
			}

			/// <summary>
			/// Leaving a dictionary path box commits its text to the configuration immediately. The
			/// other three Leave handlers do the same with their own index.
			/// </summary>
			private void TxtCodeDictionary_0_Leave(object sender, EventArgs e)
			{
				int tempRefParam = 0;
				DefineDictionaryFile(ref tempRefParam);
			}

			private void TxtCodeDictionary_1_Leave(object sender, EventArgs e)
			{
				int tempRefParam = 1;
				DefineDictionaryFile(ref tempRefParam);
			}

			private void TxtCodeDictionary_2_Leave(object sender, EventArgs e)
			{
				int tempRefParam = 2;
				DefineDictionaryFile(ref tempRefParam);
			}

			private void TxtCodeDictionary_3_Leave(object sender, EventArgs e)
			{
				int tempRefParam = 3;
				DefineDictionaryFile(ref tempRefParam);
			}

			/// <summary>
			/// Opens the location dictionary for viewing, creating the file first if it does not
			/// exist. Any exception is passed to SystemErrorHandler along with this method's name
			/// and the form name.
			/// </summary>
			private void ViewLocationDictionaryButton_Click(object sender, EventArgs e)
			{
				bool Abort = false;
				try
				{
					string workingDictionaryPath = CodeDict_LocationTextBox.Text;
					string ApplicationPath = Globals.ApplicationPath;
					// The path and name outputs go directly into the configuration fields by ref.
					// The box text is also passed by ref and written back, so whatever the call
					// leaves in it becomes the box text.
					modDatabaseRoutines.ExtractFileNamePath(ref workingDictionaryPath, ref Globals.BaclinkConfig.LocationDictionary.DictFilePath, ref Globals.BaclinkConfig.LocationDictionary.DictFileName, ref ApplicationPath);
					CodeDict_LocationTextBox.Text = workingDictionaryPath;
					Globals.ApplicationPath = ApplicationPath;
					bool tempRefParam = false;
					bool tempRefParam1 = false;
					// If the file is missing, a new user code file is created with the configured
					// dictionary code page. If creation fails, the method returns without opening
					// the viewer.
					if (!modDatabaseRoutines.FileExists(Globals.BaclinkConfig.LocationDictionary.DictFilePath, Globals.BaclinkConfig.LocationDictionary.DictFileName, ref tempRefParam, ref tempRefParam1))
					{
						CodeListDictionaryConfiguration.FormModes usesFor = CodeListDictionaryConfiguration.FormModes.CodeDictionary;
						var success = CodeFileLibrary.CreateUserCodeFile(ref Globals.BaclinkConfig.LocationDictionary, ref usesFor, Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage));
						if (!success)
							return;
						CodeDict_LocationTextBox.Text = Globals.BaclinkConfig.LocationDictionary.DictFilePath + Globals.BaclinkConfig.LocationDictionary.DictFileName;
					}

					var temp = Array.Empty<string>();
					var udtLabelInfo = new DictionaryInfoEntry[1];
					int TempCodeTypes = 2;
					int TempCountryCode = 0;
					bool TempImportLabIds = true;
					// Imports the dictionary codes into temp using mode 2. When the import sets
					// Abort, UpdateDictionaries runs on the same dictionary entry before the
					// viewer opens.
					ImportRoutines.ImportCodesFromFile((CodeListDictionaryConfiguration.FormModes)TempCodeTypes, ref Globals.BaclinkConfig.LocationDictionary, ref temp, ref udtLabelInfo, ref TempCountryCode, ref TempImportLabIds, ref Abort);
					if (Abort)
						ImportRoutines.UpdateDictionaries(ref Globals.BaclinkConfig.LocationDictionary);
                    {
                        var withBlock = Globals.BaclinkConfig.LocationDictionary;
                        // The first element of temp is skipped before the codes reach the editor.
                        // The viewer gets the OEM encoding for the country code, not
                        // DictionaryFileCodePage. The location viewer also receives the live
                        // configuration, the field list and the field numbers.
                        using (var CodeDictionaryViewer = new CodeDictionaryEditor(withBlock, Globals.TempFiles, Globals.TemporaryFilesPath, Globals.ApplicationCodePath, temp.Skip(1).ToArray(), MainModule.WindowsSystemDefaultOemEncoding(Globals.BaclinkConfig.CountryCode), Globals.BaclinkConfig, Globals.BacLinkFields, default, Globals.FieldNumber, default, default, default, default))
                        {
                            FormHelper.ShowModalChild(this, CodeDictionaryViewer);
                        }
                    }
                }
				catch (Exception ex)
				{
					bool errorAbort = false;
					MainModule.SystemErrorHandler(ex, "ViewLocationDictionaryButton_Click", this.Name, false, ref errorAbort);
				}
			}


			/// <summary>
			/// Same sequence as the location viewer, for the specimen type dictionary. There is no
			/// re-entry guard here.
			/// </summary>
			private void ViewSpecimenDictionaryButton_Click(object sender, EventArgs e)
			{
				bool Abort = false;
				try
				{
					string workingDictionaryPath = CodeDict_SpecimenTypeTextBox.Text;
					string ApplicationPath = Globals.ApplicationPath;
					modDatabaseRoutines.ExtractFileNamePath(ref workingDictionaryPath, ref Globals.BaclinkConfig.SpecimenDictionary.DictFilePath, ref Globals.BaclinkConfig.SpecimenDictionary.DictFileName, ref ApplicationPath);
					CodeDict_SpecimenTypeTextBox.Text = workingDictionaryPath;
					Globals.ApplicationPath = ApplicationPath;
					bool tempRefParam = false;
					bool tempRefParam1 = false;
					if (!modDatabaseRoutines.FileExists(Globals.BaclinkConfig.SpecimenDictionary.DictFilePath, Globals.BaclinkConfig.SpecimenDictionary.DictFileName, ref tempRefParam, ref tempRefParam1))
					{
						CodeListDictionaryConfiguration.FormModes usesFor = CodeListDictionaryConfiguration.FormModes.CodeDictionary;
						var success = CodeFileLibrary.CreateUserCodeFile(ref Globals.BaclinkConfig.SpecimenDictionary, ref usesFor, Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage));
						if (!success)
							return;
						CodeDict_SpecimenTypeTextBox.Text = Globals.BaclinkConfig.SpecimenDictionary.DictFilePath + Globals.BaclinkConfig.SpecimenDictionary.DictFileName;
					}

					var temp = Array.Empty<string>();
					var udtLabelInfo = new DictionaryInfoEntry[1];
					int TempCodeTypes = 2;
					int TempCountryCode = 0;
					bool TempImportLabIds = true;
					ImportRoutines.ImportCodesFromFile((CodeListDictionaryConfiguration.FormModes)TempCodeTypes, ref Globals.BaclinkConfig.SpecimenDictionary, ref temp, ref udtLabelInfo, ref TempCountryCode, ref TempImportLabIds, ref Abort);
					if (Abort)
						ImportRoutines.UpdateDictionaries(ref Globals.BaclinkConfig.SpecimenDictionary);
					{
                        var withBlock = Globals.BaclinkConfig.SpecimenDictionary;
						System.Text.Encoding TempCodePage = MainModule.WindowsSystemDefaultOemEncoding(Globals.BaclinkConfig.CountryCode);
                        // Unlike the location viewer, this editor gets a fresh
                        // Type_BacLinkConfiguration and Type_StandardFields instead of the
                        // globals, plus the specimen list Globals.CalnevioSpecimens.
                        using (var CodeDictionaryViewer = new CodeDictionaryEditor(withBlock, Globals.TempFiles, Globals.TemporaryFilesPath, Globals.ApplicationCodePath, temp.Skip(1).ToArray(), TempCodePage, new Type_BacLinkConfiguration() , default, default, new Type_StandardFields(), default, Globals.CalnevioSpecimens, default, default))
                        {
                            FormHelper.ShowModalChild(this, CodeDictionaryViewer);
                        }
                    }
                }
				catch (Exception ex)
				{
					bool errorAbort = false;
					MainModule.SystemErrorHandler(ex, "ViewSpecimenDictionaryButton_Click", this.Name, false, ref errorAbort);
				}
			}


			/// <summary>
			/// Same sequence as the location viewer, for the organism dictionary. The handler
			/// returns at once if it is already running.
			/// </summary>
			private void ViewOrganismDictionaryButton_Click(object sender, EventArgs e)
			{
				bool Abort = false;
				if (_viewOrganismDictionaryButtonClickLCommandHit)
					return;
				_viewOrganismDictionaryButtonClickLCommandHit = true;
				try
				{
					string workingDictionaryPath = CodeDict_OrganismTextBox.Text;
					string ApplicationPath = Globals.ApplicationPath;
					modDatabaseRoutines.ExtractFileNamePath(ref workingDictionaryPath, ref Globals.BaclinkConfig.OrganismDictionary.DictFilePath, ref Globals.BaclinkConfig.OrganismDictionary.DictFileName, ref ApplicationPath);
					CodeDict_OrganismTextBox.Text = workingDictionaryPath;
					Globals.ApplicationPath = ApplicationPath;
					bool tempRefParam = false;
					bool tempRefParam1 = false;
					if (!modDatabaseRoutines.FileExists(Globals.BaclinkConfig.OrganismDictionary.DictFilePath, Globals.BaclinkConfig.OrganismDictionary.DictFileName, ref tempRefParam, ref tempRefParam1))
					{
						CodeListDictionaryConfiguration.FormModes usesFor = CodeListDictionaryConfiguration.FormModes.CodeDictionary;
						var success = CodeFileLibrary.CreateUserCodeFile(ref Globals.BaclinkConfig.OrganismDictionary, ref usesFor, Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage));
						if (!success)
							return;
						CodeDict_OrganismTextBox.Text = Globals.BaclinkConfig.OrganismDictionary.DictFilePath + Globals.BaclinkConfig.OrganismDictionary.DictFileName;
					}

					var temp = Array.Empty<string>();
					// Here the label info starts as an empty array, while the location and
					// specimen viewers pass a one-element array.
					var udtLabelInfo = Array.Empty<DictionaryInfoEntry>();
					int TempCodeTypes = 2;
					int TempCountryCode = 0;
					bool TempImportLabIds = true;
					ImportRoutines.ImportCodesFromFile((CodeListDictionaryConfiguration.FormModes)TempCodeTypes, ref Globals.BaclinkConfig.OrganismDictionary, ref temp, ref udtLabelInfo, ref TempCountryCode, ref TempImportLabIds, ref Abort);
					if (Abort)
						ImportRoutines.UpdateDictionaries(ref Globals.BaclinkConfig.OrganismDictionary);
					{
						var withBlock = Globals.BaclinkConfig.OrganismDictionary;
						System.Text.Encoding TempCodePage = MainModule.WindowsSystemDefaultOemEncoding(Globals.BaclinkConfig.CountryCode);
						var withBlock1 = Globals.BaclinkConfig;
						var withBlock2 = Globals.FieldNumber;
						// The organism editor also receives the organism list, the criteria and
						// the imported drug list.
						using (var CodeDictionaryViewer = new CodeDictionaryEditor(withBlock, Globals.TempFiles, Globals.TemporaryFilesPath, Globals.ApplicationCodePath, temp.Skip(1).ToArray(), TempCodePage, withBlock1, Globals.BacLinkFields, default, withBlock2, Globals.CalnevioOrganisms, default, Globals.Criteria, Globals.ImportFileDrugs))
						{
							FormHelper.ShowModalChild(this, CodeDictionaryViewer);
						}

					}

				}
				catch (Exception ex)
				{
					bool errorAbort = false;
					MainModule.SystemErrorHandler(ex, "ViewOrganismDictionaryButton_Click", this.Name, false, ref errorAbort);
				}
				finally
				{
					// The flag is cleared in finally, so an early return after a failed file
					// creation, or an exception, still lets the button work again.
					_viewOrganismDictionaryButtonClickLCommandHit = false;
				}
			} // ViewOrganismDictionaryButton_Click()


			/// <summary>
			/// Same guarded sequence as the organism viewer, for the antibiotic dictionary.
			/// </summary>
			private void ViewAntibioticDictionaryButton_Click(object sender, EventArgs e)
			{
				bool Abort = false;
				if (_viewAntibioticDictionaryButtonClickLCommandHit)
					return;
				_viewAntibioticDictionaryButtonClickLCommandHit = true;
				try
				{
					string workingDictionaryPath = CodeDict_AntibioticTextBox.Text;
					string ApplicationPath = Globals.ApplicationPath;
					modDatabaseRoutines.ExtractFileNamePath(ref workingDictionaryPath, ref Globals.BaclinkConfig.AntibioticDictionary.DictFilePath, ref Globals.BaclinkConfig.AntibioticDictionary.DictFileName, ref ApplicationPath);
					CodeDict_AntibioticTextBox.Text = workingDictionaryPath;
					Globals.ApplicationPath = ApplicationPath;
					bool tempRefParam = false;
					bool tempRefParam1 = false;
					if (!modDatabaseRoutines.FileExists(Globals.BaclinkConfig.AntibioticDictionary.DictFilePath, Globals.BaclinkConfig.AntibioticDictionary.DictFileName, ref tempRefParam, ref tempRefParam1))
					{
						CodeListDictionaryConfiguration.FormModes usesFor = CodeListDictionaryConfiguration.FormModes.CodeDictionary;
						var success = CodeFileLibrary.CreateUserCodeFile(ref Globals.BaclinkConfig.AntibioticDictionary, ref usesFor, Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage));
						if (!success)
							return;
						CodeDict_AntibioticTextBox.Text = Globals.BaclinkConfig.AntibioticDictionary.DictFilePath + Globals.BaclinkConfig.AntibioticDictionary.DictFileName;
					}

					var temp = Array.Empty<string>();
					var udtLabelInfo = Array.Empty<DictionaryInfoEntry>();
					int TempCodeTypes = 2;
					int TempCountryCode = 0;
					bool TempImportLabIds = true;
					ImportRoutines.ImportCodesFromFile((CodeListDictionaryConfiguration.FormModes)TempCodeTypes, ref Globals.BaclinkConfig.AntibioticDictionary, ref temp, ref udtLabelInfo, ref TempCountryCode, ref TempImportLabIds, ref Abort);
					if (Abort)
						ImportRoutines.UpdateDictionaries(ref Globals.BaclinkConfig.AntibioticDictionary);
					{
						var withBlock = Globals.BaclinkConfig.AntibioticDictionary;
						System.Text.Encoding TempCodePage = MainModule.WindowsSystemDefaultOemEncoding(Globals.BaclinkConfig.CountryCode);
						var withBlock1 = Globals.BaclinkConfig;
						// The antibiotic editor receives Globals.AntibioticsTable, and the
						// organism-specific arguments are left at their defaults.
						using (var CodeDictionaryViewer = new CodeDictionaryEditor(withBlock, Globals.TempFiles, Globals.TemporaryFilesPath, Globals.ApplicationCodePath, temp.Skip(1).ToArray(), TempCodePage, withBlock1, Globals.BacLinkFields, Globals.AntibioticsTable, default, default, default, default, default))
						{
							FormHelper.ShowModalChild(this, CodeDictionaryViewer);
						}
					}

				}
				catch (Exception ex)
				{
					bool errorAbort = false;
					MainModule.SystemErrorHandler(ex, "ViewAntibioticDictionaryButton_Click", this.Name, false, ref errorAbort);
				}
				finally
				{
					_viewAntibioticDictionaryButtonClickLCommandHit = false;
				}
			} // ViewAntibioticDictionaryButton_Click()
		}
	} 
