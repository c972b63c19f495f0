using System;
using System.IO;
using System.Linq;
using System.Reflection;
using CALNEVIO;
using Xunit;

namespace CSharp.Tests
{
    public class LabConfigTests : IDisposable
    {
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "labcfg_" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;

        public LabConfigTests()
        {
            Directory.CreateDirectory(_dir);
            Globals.s_batchMode = true;
            Globals.s_errorEncounteredDuringAnalysis = false;
            Globals.Laboratory = new LaboratoryInfo();
            string bin = Path.GetDirectoryName(typeof(LabConfigTests).Assembly.Location) + Path.DirectorySeparatorChar;
            Globals.s_applicationCodePath = bin + "Codes" + Path.DirectorySeparatorChar;
            Globals.s_applicationLanguagePath = bin + "Language" + Path.DirectorySeparatorChar;
            Globals.s_applicationConfigPath = _dir;
            var main = typeof(CALNEVIO_Main);
            Assert.True((bool)main.GetMethod("ReadCodeFiles", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, null));
            main.GetMethod("SetGlobalVariables", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, null);
            modConfigurationRoutines.SetGlobalVariablesWithLanguage();
        }

        public void Dispose()
        {
            Globals.s_batchMode = false;
            Directory.Delete(_dir, true);
        }

        [Fact]
        public void Scratch()
        {
            modConfigurationRoutines.CreateNewLabDefault();
            Globals.Laboratory.CountryCode = "ESP";
            Globals.Laboratory.LaboratoryCode = "H1";
            Globals.Laboratory.LaboratoryName = "Hospital Uno";
            modConfigurationRoutines.SaveConfigurationFile();
            Console.WriteLine(File.ReadAllText(_dir + "LABESP.H1"));
            Globals.Laboratory = new LaboratoryInfo();
            Globals.Laboratory.ConfigurationFile = "LABESP.H1";
            Assert.True(modConfigurationRoutines.ReadConfigurationFile());
            Assert.Equal("Hospital Uno", Globals.Laboratory.LaboratoryName);
            Assert.False(Globals.s_errorEncounteredDuringAnalysis);
        }
    }
}
