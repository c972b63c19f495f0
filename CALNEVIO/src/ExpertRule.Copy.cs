/*
 * Describes one expert rule: its identity and display text, the organisms and criteria it applies
 * to, two drug criteria sets, selective-reporting arrays, and a group of alert and action flags.
 * Because ExpertRule is a struct, a default instance has null strings and arrays, RuleEnabled
 * false and a null RulePriority, so Initialize must run before the rule is filled or read.
 * Priorities are instances of the nested RulePriorities class rather than enum values. That class
 * exposes a fixed Low, Medium and High set and converts stored codes or numbers back into those
 * instances, throwing on anything unknown.
 */
using TorroTec;

namespace CALNEVIO
{
    /// <summary>
    /// Arrays are reference types, so copying an ExpertRule copies only the array references. The
    /// copy and the original share Organisms, Criteria, DrugCriteriaSets and the int arrays until
    /// one of them is given a new array.
    /// </summary>
    internal struct ExpertRule
    {
        private int _ID;
        private string _RuleSource;
        private string _RuleSourceDisplay;
        private int _RuleNumber;
        private string _RuleDescriptionEnglish;
        private string _RuleDescriptionDisplay;
        private string _RuleDescriptionShort;
        private bool _RuleEnabled;
        private RulePriorities _RulePriority;
        private string _OrganismNames;
        /// <summary>
        /// Organisms, Criteria, DrugCriteriaSets and the two int arrays are public fields with no
        /// property wrapper, so callers index or replace them directly; Initialize gives each at
        /// least one element.
        /// </summary>
        public Organism[] Organisms;
        public Criteria[] Criteria;
        public CriteriaSet[] DrugCriteriaSets;
        private bool _ExcludeQC;
        private bool _ExcludeScreening;
        private bool _UseOrOperator;
        private string _MicrobiologistMessage;
        private string _ClinicalReportMessage;
        private int _AbxSelectivePanel;
        public int[] AbxSelectiveReporting;
        private bool _AbxSelectiveReportingExclude;
        public int[] AbxChangeInterpretation;
        private bool _QualityControlAlert;
        private int _QualityControlProblem;
        private bool _ImportantSpecies;
        private bool _ImportantAbxResistance;
        private bool _SaveIsolate;
        private bool _SendToReferenceLaboratory;
        private bool _InfectionControlAlert;
        private bool _TherapyComment;
        private bool _OtherAlert;

        /// <summary>
        /// Sentinel ID of -1, which Initialize assigns to a rule that has not yet been given a real
        /// ID. The private setter keeps code outside this struct from changing it.
        /// </summary>
        public static int InvalidID { get; private set; } = -1;

        /// <summary>
        /// Sets every member explicitly. Call it on each new ExpertRule, including the elements of
        /// a new ExpertRule[n] array, since those start with null strings, null arrays, false flags
        /// and a null RulePriority. Calling it again on a used rule restores all of these defaults.
        /// </summary>
        public void Initialize()
        {
            ID = InvalidID;
            RuleEnabled = true;
            RuleNumber = 0;
            RuleSource = string.Empty;
            RuleSourceDisplay = string.Empty;
            RuleDescriptionDisplay = string.Empty;
            RuleDescriptionEnglish = string.Empty;
            RuleDescriptionShort = string.Empty;
            RulePriority = RulePriorities.Medium;
            OrganismNames = string.Empty;
            // code that initializes arrays of organisms and criteria
            Organisms = new Organism[1];
            Criteria = new Criteria[1];
            // code that initializes a pair of drug criteria sets
            DrugCriteriaSets = new CriteriaSet[2];
            {
                // ref makes withBlock an alias for DrugCriteriaSets[0], so the assignments below
                // change the element stored in the array rather than a local copy.
                ref var withBlock = ref DrugCriteriaSets[0];
                // Builds the same nested shape in each set: one DrugCriteria entry and one
                // DrugCriteriaAbridged entry, each already holding a one-element AntibioticNumbers
                // array. As a result, DrugCriteria[0].AntibioticNumbers[0] is readable straight
                // away.
                withBlock.DrugCriteria = new Criteria[1];
                withBlock.DrugCriteria[0].AntibioticNumbers = new int[1];
                withBlock.DrugCriteriaAbridged = new Criteria[1];
                withBlock.DrugCriteriaAbridged[0].AntibioticNumbers = new int[1];
            }

            {
                // Second set, built identically, so after Initialize DrugCriteriaSets has exactly
                // two entries with matching shapes.
                ref var withBlock1 = ref DrugCriteriaSets[1];
                withBlock1.DrugCriteria = new Criteria[1];
                withBlock1.DrugCriteria[0].AntibioticNumbers = new int[1];
                withBlock1.DrugCriteriaAbridged = new Criteria[1];
                withBlock1.DrugCriteriaAbridged[0].AntibioticNumbers = new int[1];
            }

            // ExcludeQC and ExcludeScreening start true while UseOrOperator starts false, so these
            // two exclude flags are the only ones here that differ from a default struct.
            ExcludeQC = true;
            ExcludeScreening = true;
            UseOrOperator = false;
            ClinicalReportMessage = string.Empty;
            MicrobiologistMessage = string.Empty;
            // AbxSelectivePanel starts at 0, and both int arrays start with one element holding 0
            // rather than being empty, so a length check on a fresh rule sees 1.
            AbxSelectivePanel = 0;
            AbxSelectiveReporting = new int[1];
            AbxSelectiveReportingExclude = false;
            AbxChangeInterpretation = new int[1];
            // Every alert and action flag starts false and QualityControlProblem starts at 0, so
            // re-running Initialize on a used rule clears them all.
            QualityControlAlert = false;
            QualityControlProblem = 0;
            ImportantSpecies = false;
            ImportantAbxResistance = false;
            SaveIsolate = false;
            SendToReferenceLaboratory = false;
            InfectionControlAlert = false;
            TherapyComment = false;
            OtherAlert = false;
        }

        public int ID
        {
            get
            {
                return _ID;
            }

            set
            {
                _ID = value;
            }
        }

        public string RuleSource
        {
            get
            {
                return _RuleSource;
            }

            set
            {
                _RuleSource = value;
            }
        }

        public string RuleSourceDisplay
        {
            get
            {
                return _RuleSourceDisplay;
            }

            set
            {
                _RuleSourceDisplay = value;
            }
        }

        public int RuleNumber
        {
            get
            {
                return _RuleNumber;
            }

            set
            {
                _RuleNumber = value;
            }
        }

        public string RuleDescriptionEnglish
        {
            get
            {
                return _RuleDescriptionEnglish;
            }

            set
            {
                _RuleDescriptionEnglish = value;
            }
        }

        public string RuleDescriptionDisplay
        {
            get
            {
                return _RuleDescriptionDisplay;
            }

            set
            {
                _RuleDescriptionDisplay = value;
            }
        }

        public string RuleDescriptionShort
        {
            get
            {
                return _RuleDescriptionShort;
            }

            set
            {
                _RuleDescriptionShort = value;
            }
        }

        public bool RuleEnabled
        {
            get
            {
                return _RuleEnabled;
            }

            set
            {
                _RuleEnabled = value;
            }
        }

        public RulePriorities RulePriority
        {
            get
            {
                return _RulePriority;
            }

            set
            {
                _RulePriority = value;
            }
        }

        /// <summary>
        /// A class with a private constructor and three static instances, so Low, Medium and High
        /// are the only priorities and can be compared by reference. Code and Value are the two
        /// keys that the lookups below match on.
        /// </summary>
        internal class RulePriorities
        {
            /// <summary>
            /// The code is passed through NullSafeUpperInvariant and then compared with the
            /// uppercase codes LOW, MEDIUM and HIGH. A result matching none of them throws
            /// ArgumentException, quoting the caller's original text.
            /// </summary>
            public static RulePriorities LookupByCode(string code)
            {
                string UppercaseCode = code.NullSafeUpperInvariant() ?? "";
                if (UppercaseCode == (Low.Code ?? ""))
                {
                    return Low;
                }
                else if (UppercaseCode == (Medium.Code ?? ""))
                {
                    return Medium;
                }
                else if (UppercaseCode == (High.Code ?? ""))
                {
                    return High;
                }
                else
                {
                    throw new System.ArgumentException($"Unknown priority code: '{code}'");
                }
            }

            /// <summary>
            /// Maps 1 to Low, 2 to Medium and 3 to High; any other number, such as 0 or 4, throws
            /// ArgumentException.
            /// </summary>
            public static RulePriorities LookupByValue(int value)
            {
                int Value = value;
                if (Value == Low.Value)
                {
                    return Low;
                }
                else if (Value == Medium.Value)
                {
                    return Medium;
                }
                else if (Value == High.Value)
                {
                    return High;
                }
                else
                {
                    throw new System.ArgumentException($"Unknown priority value: '{value}'");
                }
            }

            /// <summary>
            /// Private, so no code outside this class can add a priority; each instance fixes its
            /// Code, Value and DisplayText once, at creation.
            /// </summary>
            private RulePriorities(string code, int value, string displayText)
            {
                Code = code;
                Value = value;
                DisplayText = displayText;
            }

            public int Value
            {
                get;
                private set;
            }

            public string Code
            {
                get;
                private set;
            }

            public string DisplayText
            {
                get;
                private set;
            }

            /// <summary>
            /// Static initializers run in textual order when the class is first used. DisplayText
            /// is read from the resources once at that point and is kept as that string afterwards.
            /// </summary>
            public static RulePriorities Low { get; private set; } = new RulePriorities("LOW", 1, TorroTec.TorroTec_Resources.Resources.LowPriority);
            public static RulePriorities Medium { get; private set; } = new RulePriorities("MEDIUM", 2, TorroTec.TorroTec_Resources.Resources.MediumPriority);
            public static RulePriorities High { get; private set; } = new RulePriorities("HIGH", 3, TorroTec.TorroTec_Resources.Resources.HighPriority);
        }

        public string OrganismNames
        {
            get
            {
                return _OrganismNames;
            }

            set
            {
                _OrganismNames = value;
            }
        }

        public bool ExcludeQC
        {
            get
            {
                return _ExcludeQC;
            }

            set
            {
                _ExcludeQC = value;
            }
        }

        public bool ExcludeScreening
        {
            get
            {
                return _ExcludeScreening;
            }

            set
            {
                _ExcludeScreening = value;
            }
        }

        public bool UseOrOperator
        {
            get
            {
                return _UseOrOperator;
            }

            set
            {
                _UseOrOperator = value;
            }
        }

        public string MicrobiologistMessage
        {
            get
            {
                return _MicrobiologistMessage;
            }

            set
            {
                _MicrobiologistMessage = value;
            }
        }

        public string ClinicalReportMessage
        {
            get
            {
                return _ClinicalReportMessage;
            }

            set
            {
                _ClinicalReportMessage = value;
            }
        }

        public int AbxSelectivePanel
        {
            get
            {
                return _AbxSelectivePanel;
            }

            set
            {
                _AbxSelectivePanel = value;
            }
        }

        public bool AbxSelectiveReportingExclude
        {
            get
            {
                return _AbxSelectiveReportingExclude;
            }

            set
            {
                _AbxSelectiveReportingExclude = value;
            }
        }

        public bool QualityControlAlert
        {
            get
            {
                return _QualityControlAlert;
            }

            set
            {
                _QualityControlAlert = value;
            }
        }

        public int QualityControlProblem
        {
            get
            {
                return _QualityControlProblem;
            }

            set
            {
                _QualityControlProblem = value;
            }
        }

        public bool ImportantSpecies
        {
            get
            {
                return _ImportantSpecies;
            }

            set
            {
                _ImportantSpecies = value;
            }
        }

        public bool ImportantAbxResistance
        {
            get
            {
                return _ImportantAbxResistance;
            }

            set
            {
                _ImportantAbxResistance = value;
            }
        }

        public bool SaveIsolate
        {
            get
            {
                return _SaveIsolate;
            }

            set
            {
                _SaveIsolate = value;
            }
        }

        public bool SendToReferenceLaboratory
        {
            get
            {
                return _SendToReferenceLaboratory;
            }

            set
            {
                _SendToReferenceLaboratory = value;
            }
        }

        public bool InfectionControlAlert
        {
            get
            {
                return _InfectionControlAlert;
            }

            set
            {
                _InfectionControlAlert = value;
            }
        }

        public bool TherapyComment
        {
            get
            {
                return _TherapyComment;
            }

            set
            {
                _TherapyComment = value;
            }
        }

        public bool OtherAlert
        {
            get
            {
                return _OtherAlert;
            }

            set
            {
                _OtherAlert = value;
            }
        }
    }
}
