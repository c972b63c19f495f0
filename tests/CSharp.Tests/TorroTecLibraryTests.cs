using System;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using TorroTec;
using Xunit;

namespace CSharp.Tests
{
    // Line parsing, organism types and the SQLite schema round trip of the shared library.
    public class TorroTecLibraryTests
    {
        [Fact]
        public void QuotedDelimiterStaysInsideItsField()
        {
            int count = 0;
            string[] fields = null;
            Misc.ParseDelimitedLine("eco,\"Smith, John\",12", ",", true, ref count, ref fields, 0, false);
            Assert.Equal(3, count);
            Assert.Equal(new[] { "eco", "Smith, John", "12" }, fields);
        }

        [Fact]
        public void FieldsBeyondTheMaximumAreDroppedOneBased()
        {
            int count = 0;
            string[] fields = null;
            Misc.ParseDelimitedLine("a|b|c|d|e", "|", false, ref count, ref fields, 3);
            Assert.Equal(3, count);
            Assert.Equal(new[] { "a", "b", "c" }, fields.Skip(1));
        }

        [Fact]
        public void OrganismTypeFromNumberOrLetter()
        {
            int value = 0;
            string type = "5";
            CodeLookup.GetOrganismType(ref value, ref type);
            Assert.Equal((OrganismGroups.GramPositiveOrganisms.TypeValue, "+"), (value, type));

            type = "30";
            CodeLookup.GetOrganismType(ref value, ref type);
            Assert.Equal((OrganismGroups.GramNegativeOrganisms.TypeValue, "-"), (value, type));

            type = "mycobacterium";
            CodeLookup.GetOrganismType(ref value, ref type);
            Assert.Equal((OrganismGroups.Mycobacteria.TypeValue, "m"), (value, type));

            type = "x";
            CodeLookup.GetOrganismType(ref value, ref type);
            Assert.Equal((-1, " "), (value, type));
        }

        // The species type is read without regard to case, as the other types are: only the species' own codes come back.
        [Fact]
        public void LowercaseSpeciesTypeGivesOnlyTheSpeciesCodes()
        {
            var organisms = new System.Data.DataTable();
            organisms.Columns.Add("ORG", typeof(string));
            organisms.Rows.Add("eco");
            organisms.Rows.Add("sau");
            string code = "HIN", type = "species";
            Assert.Equal("hin\thxt\thxb\thib\t", CodeLookup.FindSpecies(ref code, ref type, organisms, false));
        }

        [Fact]
        public void SQLiteTableKeepsItsFieldTypes()
        {
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".sqlite");
            try
            {
                var fields = new DataField[]
                {
                    default,
                    new DataField { dbName = "ORGANISM", dbType = FieldTypes.Text, dbLength = 20 },
                    new DataField { dbName = "SPEC_DATE", dbType = FieldTypes.Date_ },
                    new DataField { dbName = "AMP_ND10", dbType = FieldTypes.Antibiotic, dbLength = 6 },
                    new DataField { dbName = "AGE", dbType = FieldTypes.Numeric },
                };
                SQLite_Database.CreateDatabase(file);
                SQLite_Database.CreateSQLiteTableDef(file, "Isolates", fields);

                using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(file)))
                {
                    connection.Open();
                    var read = SQLite_Database.GetTableSchema_DataField(connection, "Isolates", false);
                    Assert.Equal(new[] { "ORGANISM", "SPEC_DATE", "AMP_ND10", "AGE" }, read.Skip(1).Select(f => f.dbName));
                    Assert.Equal(new[] { FieldTypes.Text, FieldTypes.Date_, FieldTypes.Antibiotic, FieldTypes.Double_ }, read.Skip(1).Select(f => f.dbType));
                    Assert.Equal(3, read[3].dbLength);
                }
            }
            finally
            {
                SQLiteConnection.ClearAllPools();
                File.Delete(file);
            }
        }

        // A protected value one character long (a field of length 1, underscores on, as by
        // default) is hashed to one character instead of failing.
        [Fact]
        public void HashOfLengthOneWithUnderscores()
        {
            using (var hasher = new Hashing("secret"))
                Assert.Equal(1, hasher.HashString("M", 1, '0').Length);
        }

        // A name with the subspecies marker straight after the genus keeps its text instead of
        // failing; a repeated species is still dropped.
        [Fact]
        public void OrganismNameWithNoSpeciesBeforeSubspecies()
        {
            Assert.Equal("Salmonella ss. enterica", Misc.FormatOrganismName("Salmonella ss. enterica"));
            Assert.Equal("Staphylococcus aureus", Misc.FormatOrganismName("Staphylococcus aureus ss. aureus"));
        }

        // The About window shows the build date of the resources, also under a culture of another
        // calendar (Thai: the year 2026 read as a Buddhist year gave 1483) or date separator.
        [Fact]
        public void AboutWindowShowsTheBuildDateUnderAThaiCulture()
        {
            var saved = System.Threading.Thread.CurrentThread.CurrentCulture;
            System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("th-TH");
            try
            {
                using (var about = new SoftwareInformation("CALNEVIO"))
                {
                    about.Show();
                    Assert.EndsWith(" " + TorroTec.Properties.Resources.NonTranslatedResources.BuildDate.Replace('/', '-'), about.BuildDateLabel.Text);
                }
            }
            finally
            {
                System.Threading.Thread.CurrentThread.CurrentCulture = saved;
            }
        }

        // A lab that tests one drug by several methods (AMP by disk and by MIC) gets one of them
        // in its suggested profile, the MIC, as GetPreferedDrug prefers, not every variant.
        [Fact]
        public void PriorityProfileIncludesOneVariantPerDrug()
        {
            var data = new System.Data.DataTable();
            data.Columns.Add(ProfileGenerator.ProfileSchema.DrugCode, typeof(string));
            data.Columns.Add(ProfileGenerator.ProfileSchema.PercentTested, typeof(double));
            var drugs = new System.Collections.Generic.Dictionary<string, Drug>();
            foreach (var (code, name, method) in new[] { ("AMP_ND10", "Ampicillin", Drug.TestCodes.Zone), ("AMP_NM", "Ampicillin", Drug.TestCodes.MIC), ("CIP_ND5", "Ciprofloxacin", Drug.TestCodes.Zone) })
            {
                data.Rows.Add(code, 100.0);
                var drug = new Drug();
                drug.Initialize();
                drug.DrugCodeComplete = code;
                drug.DrugNameEnglish = name;
                drug.TestMethod = method;
                drugs.Add(code, drug);
            }
            string included = "", excluded = "", priority = "";

            PriorityAlgorithm.GenerateGroupedPriorities(data.Select().ToList(), "Gram negative", ref included, ref excluded, ref priority, drugs);

            Assert.Equal("AMP_NM,CIP_ND5", included);
        }
    }
}
