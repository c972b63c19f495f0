using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;

namespace CALNEVIO
{
	partial class frmUserDefinedAntibiotic
	{
		private string _antibioticName;
		private string _diskPotency;
		private bool _cancelAbx;
		private string _originalDrugName;
		private string _originalDiskPotency;
		public void EditAntibiotic(ref string TheDrugCode, ref string TheDrugName, ref string TheDiskPotency, ref TorroTec.Drug.TestCodes TheTestMethod)
		{
			//set original values in case we cancel
			_originalDrugName = TheDrugName;
			_originalDiskPotency = TheDiskPotency;
			// Treat any close other than OK as a cancel; OK clears this flag.
			_cancelAbx = true;
			txtAntibioticCode.Enabled = false;
			txtAntibioticCode.Text = TheDrugCode;

			//Hide the antibiotic code. You cannot edit it
			txtAntibioticCode.BackColor = BackColor;


			txtAntibioticName.Text = TheDrugName;

            //X antibiotics start with an X
            if (Strings.Left(TheDrugCode, 1) == "X") {
				txtAntibioticName.Enabled = true;

            } else {
				txtAntibioticName.Enabled = false;
            }

			txtDiskPotency.Text = TheDiskPotency;
			//disable the disk potency field if the test method is something other disk 
			if (TheTestMethod != default(TorroTec.Drug.TestCodes)) {
				txtDiskPotency.Enabled = false;
				txtDiskPotency.BackColor = BackColor;
            } else {
				txtDiskPotency.Enabled = true;
            }
		}

		/// <summary>
		/// Call only after the form has closed. The OK branch reads strings captured in the
		/// FormClosed handler, which are null before then. Cancel returns the originals, with disk
		/// content lowercased.
		/// </summary>
		public void RetrieveFormOptions(ref string DrugName, ref string DiskPotency)
		{
			if (_cancelAbx == false) {
				// Underscores become spaces, so "10_ug" is returned as "10 ug".
				DrugName = _antibioticName.Replace("_", " ");
				DiskPotency = _diskPotency.Replace("_", " ");
            } else {
				DrugName = _originalDrugName;
				DiskPotency = _originalDiskPotency.NullSafeLowerInvariant();
            }
		}

		private void cmdCancel_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			_cancelAbx = true;
			Close();
		}

		private void cmdOK_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			if (string.IsNullOrEmpty(txtAntibioticName.Text)) {
				MessageBox.Show(TorroTec.TorroTec_Resources.Resources.YouMustEnterTheNameOfTheAntibiotic);
				txtAntibioticName.Focus();
            } else {
				_cancelAbx = false;
				this.Close();
			}
        }

		// Not joined to Load: it would run after EditAntibiotic (a VB6 form loaded before it) and empty what that set;
		// for the same reason ApplyTranslations puts no placeholder into the code box.
		private void frmUserDefinedAntibiotic_Load(System.Object eventSender, System.EventArgs eventArgs)
		{
			txtAntibioticCode.Text = string.Empty;
			txtAntibioticName.Text = string.Empty;
			txtDiskPotency.Text = string.Empty;
		}

		private void frmUserDefinedAntibiotic_FormClosed(System.Object eventSender, System.Windows.Forms.FormClosedEventArgs eventArgs)
		{
			// RetrieveFormOptions reads these fields rather than the controls.
			_antibioticName = txtAntibioticName.Text;
			_diskPotency = txtDiskPotency.Text;

		}
	}
}
