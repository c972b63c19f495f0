// Placeholder, NOT the editor: TorroTec.CodeDictionaryEditor is written by another group in
// 003_TorroTec/src/CodeDictionaryEditor.cs. BacLink.csproj compiles this file only while that file is
// absent, so BacLink's screens that open the editor can be built meanwhile; it has the constructor they
// call and shows that the editor is not in this build.
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Windows.Forms;

namespace TorroTec
{
    public class CodeDictionaryEditor : FormTemplate
    {
        public CodeDictionaryEditor(DictionaryInfo dictionaryInformation, Dictionary<string, bool> tempFiles, string tempFolderPath, string applicationCodePath,
            string[] codes, Encoding fileEncoding, Type_BacLinkConfiguration bacLinkConfig = default, Type_ImportExportFields[] bacLinkFields = null,
            DataTable antibioticsTable = null, Type_StandardFields fieldNumber = default, Type_CalnevioOrganism[] calnevioOrganisms = null,
            Specimen[] calnevioSpecimens = null, Criteria[] criteria = null, Type_ImportAntibioticFields[] importFileDrugs = null)
        {
            Text = "CodeDictionaryEditor";
            Controls.Add(new Label { Dock = DockStyle.Fill, Text = "The code dictionary editor is not in this build." });
        }
    }
}
