/*
 * Turns a drug's test code into a short method code, and records that method with its display name
 * for a lookup file. Read is called once per test result and fills a static, case-insensitive
 * dictionary. After reading, GenerateOutputFile writes a header and one row per method, and Reset
 * clears the dictionary between runs. The display names come from non-translated resources, not
 * from the record.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using TorroTec;

namespace CALNEVIO.GARRARIX
{
    /// <summary>
    /// SMR AK02112 v0.3 18.2 Test methods
    /// </summary>
    class ResistanceTestMethod
    {
        #region "Fields"

        private const string FileNamePattern = "ResMeth-{0}.dat";
        private static readonly Dictionary<string, string> s_testMethodLookup = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);

        public class DataFields
        {
            #region "Fields"

            public static ExportDataFieldMap resistance_test_method_id { get; private set; } = new ExportDataFieldMap(string.Empty, "RES-id", 50, "", "", "", "");
            public static ExportDataFieldMap resistance_test_method_name { get; private set; } = new ExportDataFieldMap(string.Empty, "RES-name", 255, "", "", "", "");

            #endregion "Fields"
        }

        #endregion "Fields"

        #region "Methods"

        public static void Reset()
        {
            s_testMethodLookup.Clear();
        }

        /// <summary>
        /// Maps a test code to a method code and adds it to the lookup; Zone gives "Zone", MIC gives
        /// "MIC", ETest gives "ETest".
        /// </summary>
        public static string Read(Drug.TestCodes thisTestCode)
        {
            // Test methods for Human: "Zone", "MIC", "ETest"
            string outTestMethod_code = string.Empty;
            string outTestMethod_name = string.Empty;

            // Any test code other than the three handled here leaves both strings empty, so an
            // empty code is stored with an empty name and returned.
            switch (thisTestCode)
            {
                case Drug.TestCodes.Zone:
                    outTestMethod_code = "Zone";
                    // The Zone code is shown under the disk diffusion name and ETest under the
                    // gradient diffusion name, so code and name differ.
                    outTestMethod_name = TorroTec.Properties.Resources.NonTranslatedResources.DiskDiffusion;
                    break;
                case Drug.TestCodes.MIC:
                    outTestMethod_code = "MIC";
                    outTestMethod_name = TorroTec.Properties.Resources.NonTranslatedResources.MIC;
                    break;
                case Drug.TestCodes.ETest:
                    outTestMethod_code = "ETest";
                    outTestMethod_name = TorroTec.Properties.Resources.NonTranslatedResources.GradientDiffusion;
                    break;
            }

            // Each code is stored once. A code always maps to the same resource name, so a
            // repeated add would carry nothing new.
            if (!s_testMethodLookup.ContainsKey(outTestMethod_code)) { s_testMethodLookup.Add(outTestMethod_code, outTestMethod_name); }

            // Only the code is returned; the name reaches the output solely through the lookup
            // file.
            return outTestMethod_code;
        }

        public static void GenerateOutputFile(string outputFilePath, DateTime plannedDeliveryDate)
        {
            // When no methods were recorded, no file is opened, unlike the mechanism lookup, which
            // always writes its header.
            if (s_testMethodLookup.Count > 0)
            {
                using (StreamWriter sw = Library.OutputFileStreamGenerator(outputFilePath, FileNamePattern, plannedDeliveryDate))
                {
                    string headerLine = new List<string> { DataFields.resistance_test_method_id.Export_Name,
                        DataFields.resistance_test_method_name.Export_Name
                    }.ToLine(Conversions.ToString(Constants.FieldDelimiter), false, Constants.QuoteEscapeSequence);
                    sw.WriteLine(headerLine);

                    foreach (var kvp in s_testMethodLookup)
                    {
                        string dataLine = new List<string> { kvp.Key, kvp.Value }.ToLine(Conversions.ToString(Constants.FieldDelimiter), false, Constants.QuoteEscapeSequence);
                        sw.WriteLine(dataLine);
                    }
                }
            }
        }

        #endregion "Methods"
    }
}
