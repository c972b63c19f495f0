/*
 * Each test writes files into its own temporary folder, created by the constructor and deleted
 * with its contents by Dispose, then checks what SelectLaboratory.ReadLaboratoryList lists from
 * them.
 */
using System;
using System.IO;
using System.Linq;
using CALNEVIO;
using Xunit;

namespace CSharp.Tests
{
    // The laboratory selection of the main window: which configuration files of the folder it lists.
    public class MainWindowTests : IDisposable
    {
        /// <summary>
        /// The trailing separator lets Write and the tests join file names by plain concatenation.
        /// </summary>
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "labs_" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;

        public MainWindowTests() => Directory.CreateDirectory(_dir);

        public void Dispose() => Directory.Delete(_dir, true);

        private void Write(string fileName, params string[] lines) => File.WriteAllLines(_dir + fileName, lines);

        [Fact]
        public void AConfigurationFileGivesItsCodesFromTheNameAndItsLaboratoryNameFromTheFile()
        {
            Write("labESP.H1", "[CALNEVIO Configuration File]", "Configuration Version = G", "Laboratory name = Hospital Uno", "Laboratory Name = second line");
            Write("LABARG.A", "[CALNEVIO Configuration File]", "Laboratory Name=Centro");

            var list = SelectLaboratory.ReadLaboratoryList(_dir);

            // LABARG.A is expected first although it was written second, so the list is not in the
            // order the files were written.
            Assert.Equal(new[] { "LABARG.A", "labESP.H1" }, list.Select(e => e.FileName));
            // The name LABARG.A gives country ARG (the letters after LAB) and laboratory code A
            // (after the dot).
            Assert.Equal("ARG", list[0].CountryCode);
            Assert.Equal("A", list[0].LaboratoryCode);
            Assert.Equal("Centro", list[0].LaboratoryName);
            // the first name line counts, whatever its case
            Assert.Equal("Hospital Uno", list[1].LaboratoryName);
        }

        [Fact]
        public void FilesThatAreNoLaboratoryConfigurationAreLeftOut()
        {
            Write("notes.txt", "[CALNEVIO Configuration File]", "Laboratory Name = Not a lab file");
            // A single letter after LAB is too short for a country code.
            Write("LABX.ABC", "[CALNEVIO Configuration File]", "Laboratory Name = Country code too short");
            Write("LABFRA.P", "some other header", "Laboratory Name = No header");
            // The header is right but there is no laboratory name line.
            Write("LABDEU.B", "[CALNEVIO Configuration File]", "Configuration Version = G");
            File.WriteAllText(_dir + "LABITA.C", string.Empty);

            Assert.Empty(SelectLaboratory.ReadLaboratoryList(_dir));
            // A folder that does not exist gives an empty list, not an exception.
            Assert.Empty(SelectLaboratory.ReadLaboratoryList(_dir + "missing" + Path.DirectorySeparatorChar));
        }
    }
}
