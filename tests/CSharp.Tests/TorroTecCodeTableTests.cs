using System.Data;
using System.IO;
using System.Linq;
using TorroTec;
using Xunit;

namespace CSharp.Tests
{
    // The code tables shipped in Codes\ beside the program, read by CodeLookup.
    public class TorroTecCodeTableTests
    {
        private static readonly string s_codePath = Path.Combine(Path.GetDirectoryName(typeof(CodeLookup).Assembly.Location), "Codes") + Path.DirectorySeparatorChar;

        // Each table of CountryColumns, ExpertRuleColumns and MIC_PanelsColumns can be made once per
        // process (they share their columns), so the shipped tables are all read in this one test,
        // into the program's own (Globals), unless a test that starts the program has read them.
        [Fact]
        public void ShippedCodeTablesLoad()
        {
            DataTable dataFields = null, antibiotics = null;
            if (CALNEVIO.Globals.s_countryTable == null) Assert.True(CodeLookup.LoadCountryTable(s_codePath, ref CALNEVIO.Globals.s_countryTable));
            Assert.True(CodeLookup.LoadDataFields(s_codePath, CodeLookup.CodeFiles.DataFieldTable, ref dataFields));
            Assert.True(CodeLookup.LoadAntibiotics(s_codePath, ref antibiotics));
            if (CALNEVIO.Globals.s_expertRulesTable == null) Assert.True(CodeLookup.LoadExpertRules(s_codePath, ref CALNEVIO.Globals.s_expertRulesTable));
            if (CALNEVIO.Globals.s_micPanelsTable == null) Assert.True(CodeLookup.LoadMIC_Panels(s_codePath, ref CALNEVIO.Globals.s_micPanelsTable));
            DataTable countries = CALNEVIO.Globals.s_countryTable;

            Assert.True(antibiotics.Rows.Count > 0);
            Assert.NotEqual(0, CodeLookup.LookupDefaultANSICodePage(countries, (string)countries.Rows[0][CodeLookup.CountryColumns.ISO3_97]));
        }

        [Fact]
        public void MissingCodeFileLoadsNothing()
        {
            DataTable dataFields = null;
            Assert.False(CodeLookup.LoadDataFields(s_codePath, "NOFILE.txt", ref dataFields));
            Assert.Equal(0, dataFields.Rows.Count);
        }

        // The translation files (one column per supported language) give the code list texts in the chosen language.
        [Fact]
        public void CodeListTextsFollowTheCodeListLanguage()
        {
            string folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(folder);
            try
            {
                var languages = DynamicTranslator.AvailableLanguages.Keys.ToList();
                string spanish = DynamicTranslator.LookupLanguage("es");
                string header = string.Join("\t", languages);
                string dairy = string.Join("\t", languages.Select(l => l == spanish ? "Lechero" : l == DynamicTranslator.LookupLanguage("en") ? "Dairy" : ""));
                foreach (var table in new[] { "DataFields", "Antibiotics", "Countries", "ExpertRules", "Organisms", "Reports" })
                {
                    File.WriteAllText(folder + table + ".txt", header + "\n");
                }
                File.WriteAllText(folder + "CodeLists.txt", header + "\n" + dairy + "\n");

                DynamicTranslator.LoadAllDynamicTranslations(folder);
                DynamicTranslator.SetCodeListLanguage("es");
                AnimalTypes.ResetLanguage();
                var types = AnimalTypes.DefaultList(s_codePath);

                Assert.Equal("Lechero", types.Single(c => c.Code == "dai").Text);
                Assert.Equal("Beef", types.Single(c => c.Code == "bee").Text);
            }
            finally
            {
                DynamicTranslator.CodeListLanguage = null;
                AnimalTypes.ResetLanguage();
                Directory.Delete(folder, true);
            }
        }
    }
}
