/*
 * Base dialog for column filters, where three radio buttons pick a sort order and OK or Cancel
 * closes the form. The sort order travels as the strings "NotSorted", "ASC" and "DESC": the public
 * constructor reads it and RetrieveFormOptions produces it again. Click handlers are attached
 * through the button property setters. Because OkButton_Click is virtual, a derived form can
 * override it to validate input before closing.
 */
using System;
using System.Windows.Forms;

namespace TorroTec
{
	public class FilterFormBase : FormTemplate
	{
		private RadioButton _DescendingRadioButton;
		private RadioButton _AscendingRadioButton;
		private RadioButton _NotSortedRadioButton;
		private Button _Cancel_Button;
		private Button _OkButton;

		protected virtual RadioButton DescendingRadioButton
		{
			get { return _DescendingRadioButton; }
			set { _DescendingRadioButton = value; }
		}

		protected virtual RadioButton AscendingRadioButton
		{
			get { return _AscendingRadioButton; }
			set { _AscendingRadioButton = value; }
		}

		protected virtual RadioButton NotSortedRadioButton
		{
			get { return _NotSortedRadioButton; }
			set { _NotSortedRadioButton = value; }
		}

		protected virtual Button Cancel_Button
		{
			get { return _Cancel_Button; }
			// Unhooks the old button before hooking the new one. When the constructor assigns the
			// same button again, the handler added in InitializeComponent is removed and added
			// back, leaving exactly one Click subscription.
			set
			{
				if (_Cancel_Button != null)
				{
					_Cancel_Button.Click -= Cancel_Button_Click;
				}

				_Cancel_Button = value;
				if (_Cancel_Button != null)
				{
					_Cancel_Button.Click += Cancel_Button_Click;
				}
			}
		}

		protected virtual Button OkButton
		{
			get { return _OkButton; }
			set
			{
				if (_OkButton != null)
				{
					_OkButton.Click -= OkButton_Click;
				}

				_OkButton = value;
				if (_OkButton != null)
				{
					_OkButton.Click += OkButton_Click;
				}
			}
		}

		protected FilterFormBase() 
		{
			this.InitializeComponent();
			this.DescendingRadioButton = this._DescendingRadioButton;
			this.AscendingRadioButton = this._AscendingRadioButton;
			this.NotSortedRadioButton = this._NotSortedRadioButton;
			this.Cancel_Button = this._Cancel_Button;
			this.OkButton = this._OkButton;
			// Replaces the designer names, which carry a leading underscore, with the property
			// names.
			this._DescendingRadioButton.Name = "DescendingRadioButton";
			this._AscendingRadioButton.Name = "AscendingRadioButton";
			this._NotSortedRadioButton.Name = "NotSortedRadioButton";
			this._Cancel_Button.Name = "Cancel_Button";
			this._OkButton.Name = "OkButton";
		}

		public FilterFormBase(string columnName, string columnSorting)
			: this()
		{
			this.Text = columnName;
			// Any other value, including null, leaves the designer default of NotSorted checked.
			if (columnSorting == "NotSorted")
			{
				this.NotSortedRadioButton.Checked = true;
			}
			else if (columnSorting == "ASC")
			{
				this.AscendingRadioButton.Checked = true;
			}
			else if (columnSorting == "DESC")
			{
				this.DescendingRadioButton.Checked = true;
			}
		}

		private void InitializeComponent()
		{
			this._DescendingRadioButton = new RadioButton();
			this._AscendingRadioButton = new RadioButton();
			this._NotSortedRadioButton = new RadioButton();
			this._Cancel_Button = new Button();
			this._Cancel_Button.Click += Cancel_Button_Click;
			this._OkButton = new Button();
			this._OkButton.Click += OkButton_Click;
			this.SuspendLayout();
			// 
			// DescendingRadioButton
			// 
			this._DescendingRadioButton.AutoSize = true;
			this._DescendingRadioButton.Location = new System.Drawing.Point(12, 58);
			this._DescendingRadioButton.Name = "_DescendingRadioButton";
			this._DescendingRadioButton.Size = new System.Drawing.Size(82, 17);
			this._DescendingRadioButton.TabIndex = 2;
			this._DescendingRadioButton.Text = "Descending";
			this._DescendingRadioButton.UseVisualStyleBackColor = true;
			// 
			// AscendingRadioButton
			// 
			this._AscendingRadioButton.AutoSize = true;
			this._AscendingRadioButton.Location = new System.Drawing.Point(12, 35);
			this._AscendingRadioButton.Name = "_AscendingRadioButton";
			this._AscendingRadioButton.Size = new System.Drawing.Size(75, 17);
			this._AscendingRadioButton.TabIndex = 1;
			this._AscendingRadioButton.Text = "Ascending";
			this._AscendingRadioButton.UseVisualStyleBackColor = true;
			// 
			// NotSortedRadioButton
			// 
			this._NotSortedRadioButton.AutoSize = true;
			this._NotSortedRadioButton.Checked = true;
			this._NotSortedRadioButton.Location = new System.Drawing.Point(12, 12);
			this._NotSortedRadioButton.Name = "_NotSortedRadioButton";
			this._NotSortedRadioButton.Size = new System.Drawing.Size(74, 17);
			this._NotSortedRadioButton.TabIndex = 0;
			this._NotSortedRadioButton.TabStop = true;
			this._NotSortedRadioButton.Text = "Not sorted";
			this._NotSortedRadioButton.UseVisualStyleBackColor = true;
			// 
			// Cancel_Button
			// 
			this._Cancel_Button.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			this._Cancel_Button.DialogResult = DialogResult.Cancel;
			this._Cancel_Button.Location = new System.Drawing.Point(141, 83);
			this._Cancel_Button.Name = "_Cancel_Button";
			this._Cancel_Button.Size = new System.Drawing.Size(131, 23);
			this._Cancel_Button.TabIndex = 99;
			this._Cancel_Button.Text = "&Cancel";
			this._Cancel_Button.UseVisualStyleBackColor = true;
			// 
			// OkButton
			// 
			this._OkButton.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			this._OkButton.Location = new System.Drawing.Point(9, 83);
			this._OkButton.Name = "_OkButton";
			this._OkButton.Size = new System.Drawing.Size(126, 23);
			this._OkButton.TabIndex = 98;
			this._OkButton.Text = "&OK";
			this._OkButton.UseVisualStyleBackColor = true;
			// 
			// FilterFormBase
			// 
			this.CancelButton = this._Cancel_Button;
			this.ClientSize = new System.Drawing.Size(284, 118);
			this.Controls.Add(this._Cancel_Button);
			this.Controls.Add(this._OkButton);
			this.Controls.Add(this._DescendingRadioButton);
			this.Controls.Add(this._AscendingRadioButton);
			this.Controls.Add(this._NotSortedRadioButton);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FilterFormBase";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.StartPosition = FormStartPosition.Manual;
			this.Text = "[Column name]";
			this.TopMost = true;
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		protected override void ApplyTranslations()
		{
			this.OkButton.Text = TorroTec_Resources.Resources.OK1;
			this.Cancel_Button.Text = TorroTec_Resources.Resources.Cancel1;
			this.NotSortedRadioButton.Text = TorroTec_Resources.Resources.NotSorted;
			this.AscendingRadioButton.Text = TorroTec_Resources.Resources.Ascending;
			this.DescendingRadioButton.Text = TorroTec_Resources.Resources.Descending;
		}

		public string RetrieveFormOptions()
		{
			if (this.NotSortedRadioButton.Checked)
			{
				return "NotSorted";
			}

			if (this.AscendingRadioButton.Checked)
			{
				return "ASC";
			}

			// Fallback when neither NotSorted nor Ascending is checked.
			return "DESC";
		}

		protected virtual void OkButton_Click(object sender, EventArgs e)
		{
			this.DialogResult = DialogResult.OK;
			this.Close();
		}

		/// <summary>
		/// The button also carries DialogResult.Cancel and is the form's CancelButton, so Esc
		/// closes the form as well.
		/// </summary>
		private void Cancel_Button_Click(object sender, EventArgs e)
		{
			this.Close();
		}
	}
}
