/*
 * Turns one antibiotic test's raw codes into the text AMRIS expects. The constructor stores the
 * antibiotic name, guideline code, test method, measurement and interpretation code unchanged, and
 * the getters translate them each time they are read. Guideline and interpretation translations
 * are cached in static dictionaries shared by every instance and filled the first time a given
 * code is seen, while the test method is mapped by a switch on every call. Blank guideline and
 * interpretation codes are answered before the cache is consulted and are never stored.
 */
namespace CALNEVIO.AMRIS
{
    using AMRIE.Library;
    using System;
    using System.Collections.Generic;
	using TorroTec;

    /// <summary>
    /// Holds the measurements, interpretation, and method used for the antibiotic presented in the AMRIS row
    /// </summary>
    public class DrugResult
    {
        #region Private Members

        private readonly string _guideline;
        private readonly Drug.TestCodes _testMethod;
        private readonly string _measurement;
        private readonly string _interpretation;

        /// <summary>
        /// Maps a guideline code to its display text; shared across instances and compared ignoring
        /// case.
        /// </summary>
        private static readonly Dictionary<string, string> s_guidelineLookup
            = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);

        /// <summary>
        /// Maps an interpretation code to its display text, shared like the guideline cache but
        /// with case-sensitive keys to match the exact code comparisons.
        /// </summary>
        private static readonly Dictionary<string, string> s_interpretationLookup
            = new Dictionary<string, string>(StringComparer.Ordinal);

        #endregion Private Members

        #region Constructors

        /// <summary>
        /// Constructs a <see cref="CALNEVIO.AMRIS.DrugResult"/> instance.
        /// </summary>
        /// <param name="antibioticName_">
        /// The name of the antibiotic as it would be exported to the .txt file.
        /// </param>
        /// <param name="guideline_">
        /// The code for the guideline to be displayed in the AMRIS .txt file for this set of results.
        /// </param>
        /// <param name="testMethod_">
        /// The method used to test the organisms against this drug.
        /// </param>
        /// <param name="measurement_">
        /// String representation of the measurement value of the test, if available.
        /// </param>
        /// <param name="interpretation_">
        /// The value for Interpretation display in the AMRIS .txt file.
        /// </param>
        public DrugResult(
            string antibioticName_,
            string guideline_,
            Drug.TestCodes testMethod_,
            string measurement_,
            string interpretation_)
        {
            // No validation or translation happens here; null or blank codes are kept and handled
            // by the getters.
            AntibioticName = antibioticName_;
            _guideline = guideline_;
            _testMethod = testMethod_;
            _measurement = measurement_;
            _interpretation = interpretation_;
        }

        #endregion Constructors

        #region Properties - Public

        /// <summary>
        /// Gets the name of the antibiotic as it would be exported to the AMRIS .txt file.
        /// </summary>
        public string AntibioticName { get; private set; }

        /// <summary>
        /// Gets the guideline to display in the AMRIS .txt file.
        /// </summary>
        public string Guideline
        {
            get
            {
                // A null, empty or whitespace guideline yields an empty column rather than
                // "Other".
                if (string.IsNullOrWhiteSpace(_guideline))
                {
                    return string.Empty;
                }

                // The first read of a code computes its text and stores it, and later reads from
                // any instance return the stored text. For example, the CLSI code maps once to the
                // full institute name, while any other non-blank code maps to "Other".
                if (!s_guidelineLookup.ContainsKey(_guideline))
                {
                    string guideline;

                    // Compared with == against the library's guideline name constants, so only an
                    // exact match counts.
                    if (_guideline == AMRIE.Library.Antibiotic.GuidelineNames.CLSI)
                    {
                        guideline = "Clinical and Laboratory Standards Institute";
                    }
                    else if (_guideline == AMRIE.Library.Antibiotic.GuidelineNames.EUCAST)
                    {
                        guideline = "European Committee for Antimicrobial Susceptibility Testing";
                    }
                    else
                    {
                        guideline = "Other";
                    }

                    s_guidelineLookup.Add(_guideline, guideline);
                }

                return s_guidelineLookup[_guideline];
            }
        }

        /// <summary>
        /// Gets the test method to display in the AMRIS .txt file.
        /// </summary>
        public string TestMethod
        {
            get
            {
                // Only the disk diffusion, microdilution and gradient test codes have AMRIS names;
                // any other test code gives an empty string, not an error.
                switch (_testMethod)
                {
                    case Drug.TestCodes.DD:
                        return "Disk diffusion";
                    case Drug.TestCodes.MD:
                        return "Broth microdilution (Sensititre, MicroScan)";
                    case Drug.TestCodes.ET:
                        return "Concentration gradient test (ETEST)";
                    default:
                        return string.Empty;
                }
            }
        }

        /// <summary>
        /// Gets the measurement of the test to display in the AMRIS .txt file.
        /// </summary>
        public string Measurement
        { get { return TorroTec.DatabaseHelper.NullSafeString(_measurement); } }

        /// <summary>
        /// Gets the interpretation the test results to display in the AMRIS .txt file.
        /// </summary>
        public string Interpretation
        {
            get
            {
                // A missing interpretation is reported as "no interpretation", which stays
                // distinct from "invalid", the text used for non-blank codes that match none of
                // the known ones.
                if (string.IsNullOrWhiteSpace(_interpretation))
                {
                    return "no interpretation";
                }

                // Each known code is compared in turn and the result is cached; for example, the
                // Resistant code becomes "resistant" on first read and is looked up from the cache
                // after that.
                if (!s_interpretationLookup.ContainsKey(_interpretation))
                {
                    string value;

                    if (_interpretation == AMRIE.Library.Constants.InterpretationCodes.Resistant)
                    {
                        value = "resistant";
                    }
                    else if (_interpretation == AMRIE.Library.Constants.InterpretationCodes.Intermediate)
                    {
                        value = "intermediate";
                    }
                    else if (_interpretation == AMRIE.Library.Constants.InterpretationCodes.SusceptibleDoseDependent)
                    {
                        value = "susceptible-dose dependent";
                    }
                    else if (_interpretation == AMRIE.Library.Constants.InterpretationCodes.Susceptible)
                    {
                        value = "susceptible";
                    }
                    else if (_interpretation == AMRIE.Library.Constants.InterpretationCodes.NonSusceptible)
                    {
                        value = "non-susceptible";
                    }
                    else if (_interpretation == AMRIE.Library.Constants.InterpretationCodes.WildType)
                    {
                        value = "wild-type";
                    }
                    else if (_interpretation == AMRIE.Library.Constants.InterpretationCodes.NonWildType)
                    {
                        value = "non-wild-type";
                    }
                    else
                    {
                        // Unrecognized codes are cached as "invalid" too, so later reads skip the
                        // comparisons.
                        value = "invalid";
                    }

                    s_interpretationLookup.Add(_interpretation, value);
                }

                return s_interpretationLookup[_interpretation];
            }
        }

        #endregion Properties - Public
    }
}
