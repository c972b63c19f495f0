using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// Which data fields the laboratory uses (opened from DataFieldConfiguration): the fields of CALNEVIO's field list
    /// (FIELDLST, all modules) and the laboratory's own user-defined fields, ticked when the laboratory has them; new
    /// user-defined fields through frmUserDefinedField. OK rebuilds the non-antibiotic part of Globals.s_labDataFields:
    /// fields kept stay in their order, fields added come after them, and the clinical report's field numbers follow.
    /// </summary>
    internal class frmConfigFieldsAdd : FormTemplate
    {
        private readonly List<DataField> m_Fields = new List<DataField>();

        public frmConfigFieldsAdd()
        {
            InitializeComponent();
        }

        private void frmConfigFieldsAdd_Load(object sender, EventArgs e)
        {
            var labFields = Enumerable.Range(1, Globals.s_numLabDataFieldsWithoutAbx).Select(k => Globals.s_labDataFields[k]).ToList();
            var listFields = new DataField[1];
            if (Globals.s_dataFieldsTable != null)
            {
                foreach (string module in Globals.s_dataFieldsTable.Rows.Cast<DataRow>().Select(r => DatabaseHelper.NullSafeString(r["Module"])).Distinct())
                    modDatabaseTools.ReadModuleFields(Globals.s_dataFieldsTable, module, ref listFields, true);
            }
            // the laboratory's fields first (its own definitions), then the other fields of the list, each name once
            foreach (var field in labFields.Concat(listFields.Skip(1)))
            {
                if (string.IsNullOrEmpty(field.dbName) || m_Fields.Any(f => f.dbName == field.dbName)) continue;
                m_Fields.Add(field);
                lstFields.Items.Add(DynamicTranslator.DataField(field.Description) + "  (" + field.dbName + ")", labFields.Any(f => f.dbName == field.dbName));
            }
        }

        private void cmdUserDefinedField_Click(object sender, EventArgs e)
        {
            string fieldName = string.Empty;
            string fieldDescription = string.Empty;
            string fieldType = string.Empty;
            int fieldLength = 0;
            using (var frm = new frmUserDefinedField())
            {
                FormHelper.ShowModalChild(this, frm);
                frm.RetrieveFormOptions(ref fieldName, ref fieldDescription, ref fieldType, ref fieldLength);
            }
            if (string.IsNullOrEmpty(fieldName) || m_Fields.Any(f => f.dbName == fieldName)) return;
            m_Fields.Add(new DataField { dbName = fieldName, Description = fieldDescription, dbType = fieldType, dbLength = fieldLength, Category = "OTHER", Human = true });
            lstFields.Items.Add(fieldDescription + "  (" + fieldName + ")", true);
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            var chosen = new List<DataField>();
            for (int i = 0; i < m_Fields.Count; i++)
                if (lstFields.GetItemChecked(i)) chosen.Add(m_Fields[i]);
            UpdateLaboratoryFields(chosen);
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Makes the chosen fields the laboratory's non-antibiotic fields: those it had keep their order and definition,
        /// new ones follow; antibiotic fields stay behind them. Clinical report entries of dropped fields go; the others
        /// take the new field numbers.
        /// </summary>
        internal static void UpdateLaboratoryFields(List<DataField> chosen)
        {
            int oldCount = Globals.s_numLabDataFieldsWithoutAbx;
            var oldFields = Globals.s_labDataFields;
            var kept = Enumerable.Range(1, oldCount).Where(k => chosen.Any(f => f.dbName == oldFields[k].dbName)).ToList();
            var added = chosen.Where(f => !kept.Any(k => oldFields[k].dbName == f.dbName)).ToList();
            int newCount = kept.Count + added.Count;

            var newIndex = new Dictionary<int, int>();
            var newFields = new List<DataField> { oldFields[0] };
            foreach (int k in kept)
            {
                newFields.Add(oldFields[k]);
                newIndex[k] = newFields.Count - 1;
            }
            newFields.AddRange(added);
            for (int k = oldCount + 1; k < oldFields.Length; k++)
            {
                newFields.Add(oldFields[k]);
                newIndex[k] = newFields.Count - 1;
            }
            Globals.s_labDataFields = newFields.ToArray();
            Globals.s_numLabDataFieldsWithoutAbx = newCount;

            ref var format = ref Globals.s_clinicalReportFormat;
            format.DataFieldsClinical1 = Renumber(format.DataFieldsClinical1, newIndex);
            format.DataFieldsClinical2 = Renumber(format.DataFieldsClinical2, newIndex);
            format.DataFieldsResults = Renumber(format.DataFieldsResults, newIndex);
        }

        // report field lists are 1-based; entries of fields no longer there are dropped
        private static int[] Renumber(int[] reportFields, Dictionary<int, int> newIndex)
        {
            if (reportFields == null) return null;
            return new[] { 0 }.Concat(reportFields.Skip(1).Where(newIndex.ContainsKey).Select(k => newIndex[k])).ToArray();
        }

        #region Designer

        private CheckedListBox lstFields;
        private Button cmdUserDefinedField;
        private Button cmdOK;
        private Button cmdCancel;

        private void InitializeComponent()
        {
            lstFields = new CheckedListBox { Name = "lstFields", CheckOnClick = true, Location = new Point(12, 12), Size = new Size(420, 364) };
            cmdUserDefinedField = new Button { Name = "cmdUserDefinedField", Text = TorroTec_Resources.Resources.UserDefinedField, Location = new Point(12, 386), Size = new Size(200, 25) };
            cmdOK = new Button { Name = "cmdOK", Text = TorroTec_Resources.Resources.OK, Location = new Point(256, 386), Size = new Size(84, 25) };
            cmdCancel = new Button { Name = "cmdCancel", Text = TorroTec_Resources.Resources.Cancel, Location = new Point(348, 386), Size = new Size(84, 25), DialogResult = DialogResult.Cancel };
            SuspendLayout();
            cmdUserDefinedField.Click += cmdUserDefinedField_Click;
            cmdOK.Click += cmdOK_Click;
            //
            // frmConfigFieldsAdd
            //
            CancelButton = cmdCancel;
            ClientSize = new Size(444, 423);
            Controls.AddRange(new Control[] { lstFields, cmdUserDefinedField, cmdOK, cmdCancel });
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmConfigFieldsAdd";
            Text = "Data fields";
            Load += frmConfigFieldsAdd_Load;
            ResumeLayout(false);
        }

        #endregion
    }
}
