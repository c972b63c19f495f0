// Stand-in for the product maker's AMR interpretation engine (not to be had): one breakpoint row.
using System;
using System.Collections.Generic;
using System.Linq;

namespace AMR_Engine
{
    /// <summary>
    /// One row of a breakpoint table (tab-delimited, one column per property, header first).
    /// R and S are inclusive limits: an MIC is R at or above R and S at or below S; a disk zone is
    /// R at or below R and S at or above S. I and SDD hold the range between, as text ("16", "14-16").
    /// A value of 0 means the limit is not given.
    /// </summary>
    public class Breakpoint
    {
        public string GUIDELINES { get; private set; } = string.Empty;
        public int YEAR { get; private set; }
        public string TEST_METHOD { get; private set; } = string.Empty;
        public string POTENCY { get; private set; } = string.Empty;
        public string ORGANISM_CODE { get; private set; } = string.Empty;
        public string ORGANISM_CODE_TYPE { get; private set; } = string.Empty;
        public string BREAKPOINT_TYPE { get; private set; } = string.Empty;
        public string HOST { get; private set; } = string.Empty;
        public string SITE_OF_INFECTION { get; private set; } = string.Empty;
        public string REFERENCE_TABLE { get; private set; } = string.Empty;
        public string REFERENCE_SEQUENCE { get; private set; } = string.Empty;
        public string CALNEVIO_ABX_CODE { get; private set; } = string.Empty;
        public string CALNEVIO_TEST { get; private set; } = string.Empty;
        public decimal R { get; private set; }
        public string I { get; private set; } = string.Empty;
        public string SDD { get; private set; } = string.Empty;
        public decimal S { get; private set; }
        public decimal ECV_ECOFF { get; private set; }
        public bool ECV_ECOFF_TENTATIVE { get; private set; }
        public DateTime DATE_ENTERED { get; private set; }
        public string COMMENTS { get; private set; } = string.Empty;

        /// <summary>The sites of infection in SITE_OF_INFECTION (comma-separated); empty when it applies to all.</summary>
        public List<string> SITES_OF_INFECTION =>
            SITE_OF_INFECTION.Split(',').Select(s => s.Trim()).Where(s => s.Length > 0).ToList();

        protected Breakpoint()
        {
        }

        /// <summary>A breakpoint made in the program; the date it was modified is not kept (nothing reads it).</summary>
        public Breakpoint(string guidelines, int year, string testMethod, string potency, string organismCode, string organismCodeType,
                          string breakpointType, string host, string siteOfInfection, string referenceTable, string referenceSequence,
                          string calnevioAbxCode, string calnevioTest, decimal r, string i, string sdd, decimal s, decimal ecvEcoff,
                          bool ecvEcoffTentative, DateTime dateEntered, DateTime dateModified, string comments)
        {
            GUIDELINES = guidelines ?? string.Empty;
            YEAR = year;
            TEST_METHOD = testMethod ?? string.Empty;
            POTENCY = potency ?? string.Empty;
            ORGANISM_CODE = organismCode ?? string.Empty;
            ORGANISM_CODE_TYPE = organismCodeType ?? string.Empty;
            BREAKPOINT_TYPE = breakpointType ?? string.Empty;
            HOST = host ?? string.Empty;
            SITE_OF_INFECTION = siteOfInfection ?? string.Empty;
            REFERENCE_TABLE = referenceTable ?? string.Empty;
            REFERENCE_SEQUENCE = referenceSequence ?? string.Empty;
            CALNEVIO_ABX_CODE = calnevioAbxCode ?? string.Empty;
            CALNEVIO_TEST = calnevioTest ?? string.Empty;
            R = r;
            I = i ?? string.Empty;
            SDD = sdd ?? string.Empty;
            S = s;
            ECV_ECOFF = ecvEcoff;
            ECV_ECOFF_TENTATIVE = ecvEcoffTentative;
            DATE_ENTERED = dateEntered;
            COMMENTS = comments ?? string.Empty;
        }

        /// <summary>The engine's own breakpoint table (AMR_Engine/Breakpoints.txt beside the program).</summary>
        public static List<Breakpoint> Breakpoints => s_breakpoints ??= LoadBreakpoints(CodeTables.PathOf("Breakpoints.txt"), true);

        private static List<Breakpoint> s_breakpoints;

        /// <summary>
        /// Reads a breakpoint file such as the user-defined breakpoints. A missing file gives an empty
        /// list; a row that does not parse throws when throwOnError is set and is skipped otherwise.
        /// </summary>
        public static List<Breakpoint> LoadBreakpoints(string file, bool throwOnError) => CodeTables.Load<Breakpoint>(file, throwOnError);
    }
}
