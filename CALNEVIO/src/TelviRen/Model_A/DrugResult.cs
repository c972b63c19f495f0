using AMR_Engine;
using TorroTec;

namespace CALNEVIO.TelviRen.Model_A
{
    /// <summary>
    /// A drug's result.
    /// </summary>
    public class DrugResult
    {
        private const string GreaterThanOrEqualTo = ">=";
        private const string GreaterThan = ">";
        private const string LessThanOrEqualTo = "<=";
        private const string LessThan = "<";

        /// <summary>
        /// Creates an instance of the "DrugResult" class.
        /// </summary>
        /// <param name="measurement_">The drug measurement.</param>
        /// <param name="exportableInterpretation_">The exportable interpretation.</param>
        /// <param name="rawInterpretation_">The raw interpretation.</param>
        /// <param name="testMethod_">The test method.</param>
        public DrugResult(string measurement_, string exportableInterpretation_, string rawInterpretation_, Drug.TestCodes testMethod_)
        {
            Measurement = measurement_;
            Interpretation = exportableInterpretation_;
            RawInterpretation = rawInterpretation_;
            TestMethod = testMethod_;
        }

        /// <summary>
        /// Gets the drug's measurement.
        /// </summary>
        /// <returns>
        /// The drug's measurement.
        /// </returns>
        private string Measurement { get; set; }

        /// <summary>
        /// Gets the drug's exportable interpretation.
        /// </summary>
        /// <returns>
        /// The drug's exportable interpretation.
        /// </returns>
        private string Interpretation { get; set; }

        /// <summary>
        /// Gets the drug's raw interpretation.
        /// </summary>
        /// <returns>
        /// The drug's raw interpretation.
        /// </returns>
        public string RawInterpretation { get; private set; }

        /// <summary>
        /// Gets the drug's test method.
        /// </summary>
        /// <returns>
        /// The drug's test method.
        /// </returns>
        private Drug.TestCodes TestMethod { get; set; }

        /// <summary>
        /// Gets the drug's interpretation.
        /// </summary>
        /// <returns>
        /// The drug's interpretation.
        /// </returns>
        public string GetInterpretation()
        {
            return Interpretation.NullSafeString();
        }

        /// <summary>
        /// Formats the drug's measurement.
        /// </summary>
        /// <returns>
        /// The formatted drug measurement.
        /// </returns>
        public string FormatMeasurement()
        {
            // Measurements listed as ignored export as an empty value, whatever the test method.
            if (ExportLibrary.IgnoredMeasurements.Contains(Measurement))
            {
                return string.Empty;
            }
            else
            {
                string measurement = Measurement.NullSafeString();
                // Round MIC measurements to the nearest acceptible MIC
                if (!string.IsNullOrEmpty(measurement))
                {
                    // Only broth microdilution and gradient results are snapped to the usual MIC
                    // list; disk and other methods pass through unchanged apart from null becoming
                    // empty.
                    if (TestMethod == Drug.TestCodes.BrothMicrodilutionTest || TestMethod == Drug.TestCodes.GradientConcentrationTest)
                    {
                        var greater = false;
                        var less = false;

                        // The two-character prefixes must be tested before their one-character
                        // forms, or ">=" would be read as ">" and leave "=" in front of the
                        // number.
                        if (measurement.StartsWith(GreaterThanOrEqualTo))
                        {
                            // An inclusive bound keeps its number as is, so ">=8" rounds like "8"
                            // and loses its prefix.
                            measurement = measurement.Remove(0, 2);
                        }
                        else if (measurement.StartsWith(GreaterThan))
                        {
                            measurement = measurement.Remove(0, 1);
                            // A strict bound moves the value away from the parsed number, so ">8"
                            // exports a higher usual value and drops the ">".
                            greater = true;
                        }
                        else if (measurement.StartsWith(LessThanOrEqualTo))
                        {
                            measurement = measurement.Remove(0, 2);
                        }
                        else if (measurement.StartsWith(LessThan))
                        {
                            measurement = measurement.Remove(0, 1);
                            less = true;
                        }

                        // When parsing fails the stripped text is still returned, so "<abc"
                        // exports as "abc".
                        float mic = 0f;
                        if (NumericExtensions.TryToInvariantSingle(measurement, ref mic))
                        {
                            var nearestIndex = modAnalysisRoutines.FindNearestAcceptibleMicIndex(mic);
                            // Just take next up/down if coming from a > /< symbol
                            if (greater)
                            {
                                // The step is two positions in the usual value list; if that runs
                                // past the end, the stripped measurement is kept unrounded.
                                if ((nearestIndex + 2) < Globals.s_micUsualValues.Length)
                                {
                                    measurement = Globals.s_micUsualValues[nearestIndex + 2].Trim();
                                }
                            }
                            else if (less)
                            {
                                // Same rule downward: if two positions below the nearest index is
                                // before the start, the unrounded stripped value is kept.
                                if ((nearestIndex - 2) >= 0)
                                {
                                    measurement = Globals.s_micUsualValues[nearestIndex - 2].Trim();
                                }
                            }
                            else
                            {
                                measurement = Globals.s_micUsualValues[nearestIndex].Trim();
                            }
                            // Letters "L" and "G" inside the usual value entries are removed so
                            // that only the number is exported.
                            measurement = measurement.Replace("L", string.Empty).Replace("G", string.Empty);
                        }
                    }
                }
                return measurement;
            }
        }
    }
}
