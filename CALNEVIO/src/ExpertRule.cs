/*
 * Holds one expert rule as a mutable value type: its descriptive text, enable flag, priority,
 * organism and criteria arrays, antibiotic selective-reporting settings and a group of boolean
 * alert-category flags. A default ExpertRule has null strings, null arrays and a null
 * RulePriority, so Initialize must run before the rule is read. Initialize sets the ID to
 * InvalidID and the priority to Medium, and allocates small arrays so their first elements exist.
 * Priorities come from the nested RulePriorities class, which exposes exactly three shared
 * instances and maps stored codes or numbers back to them through LookupByCode and LookupByValue.
 */
using System;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// Represents an "expert" rule that is used to generate automatic alerts and add comments to isolate records.
    /// </summary>
    internal struct ExpertRule
    {
        #region Private Members

        /// <summary>
        /// Backing field for ID; after Initialize it holds InvalidID (-1) until a real identifier
        /// is assigned.
        /// </summary>
        private int pID;
        private string pRuleSource;
        private string pRuleSourceDisplay;
        private int pRuleNumber;
        private string pRuleDescriptionEnglish;
        private string pRuleDescriptionDisplay;
        private string pRuleDescriptionShort;
        private bool pRuleEnabled;
        /// <summary>
        /// Refers to one of the three shared RulePriorities instances, or is null in a default
        /// struct that has not been initialized.
        /// </summary>
        private RulePriorities pRulePriority;
        private string pOrganismNames;
        private bool pExcludeQC;
        private bool pExcludeScreening;
        private bool pUseOrOperator;
        private string pMicrobiologistMessage;
        private string pClinicalReportMessage;
        private int pAbxSelectivePanel;
        private bool pAbxSelectiveReportingExclude;
        private bool pQualityControlAlert;
        /// <summary>
        /// Unlike the boolean alert fields around it, this is an int; Initialize sets it to 0.
        /// </summary>
        private int pQualityControlProblem;
        private bool pImportantSpecies;
        private bool pImportantAbxResistance;
        private bool pSaveIsolate;
        private bool pSendToReferenceLaboratory;
        private bool pInfectionControlAlert;
        private bool pTherapyComment;
        private bool pOtherAlert;

        #endregion //Private Members

        #region Public Fields

        /// <summary>
        /// Because ExpertRule is a struct, copying a rule copies these array references rather than
        /// the arrays, so element changes made through one copy are visible through the other.
        /// </summary>
        public TorroTec.Organism[] Organisms;
        public TorroTec.Criteria[] Criteria;
        /// <summary>
        /// Initialize allocates exactly two sets here, and each set gets its own nested criteria
        /// arrays.
        /// </summary>
        public CriteriaSet[] DrugCriteriaSets;
        public int[] AbxSelectiveReporting;
        public int[] AbxChangeInterpretation;

        #endregion //Public Fields

        #region Initialization

        /// <summary>
        /// Resets all properties to their defaults.
        /// </summary>
        public void Initialize()
        {
            // Because ExpertRule is a value type, calling this on a copy, such as a value read out
            // of a collection, resets only that copy.
            this.ID = InvalidID;
            // New rules start enabled; this differs from the default struct, where the flag is
            // false.
            this.RuleEnabled = true;
            this.RuleNumber = 0;
            this.RuleSource = string.Empty;
            this.RuleSourceDisplay = string.Empty;
            this.RuleDescriptionDisplay = string.Empty;
            this.RuleDescriptionEnglish = string.Empty;
            this.RuleDescriptionShort = string.Empty;
            // Medium (value 2) is the default priority; without this line the field would stay
            // null.
            this.RulePriority = RulePriorities.Medium;
            this.OrganismNames = string.Empty;
            // Each array gets a single element, so index 0 exists for code that reads the first
            // entry; the element itself holds its type's default value.
            this.Organisms = new TorroTec.Organism[1];
            this.Criteria = new TorroTec.Criteria[1];
            // Both criteria sets receive one-element DrugCriteria and DrugCriteriaAbridged arrays,
            // and the first entry of each gets a one-element AntibioticNumbers array, so paths
            // such as DrugCriteriaSets[1].DrugCriteria[0].AntibioticNumbers[0] can be indexed.
            this.DrugCriteriaSets = new CriteriaSet[2];
            this.DrugCriteriaSets[0].DrugCriteria = new TorroTec.Criteria[1];
            this.DrugCriteriaSets[0].DrugCriteria[0].AntibioticNumbers = new int[1];
            this.DrugCriteriaSets[0].DrugCriteriaAbridged = new TorroTec.Criteria[1];
            this.DrugCriteriaSets[0].DrugCriteriaAbridged[0].AntibioticNumbers = new int[1];
            this.DrugCriteriaSets[1].DrugCriteria = new TorroTec.Criteria[1];
            this.DrugCriteriaSets[1].DrugCriteria[0].AntibioticNumbers = new int[1];
            this.DrugCriteriaSets[1].DrugCriteriaAbridged = new TorroTec.Criteria[1];
            this.DrugCriteriaSets[1].DrugCriteriaAbridged[0].AntibioticNumbers = new int[1];
            // QC and screening isolates are excluded by default, and UseOrOperator starts false.
            this.ExcludeQC = true;
            this.ExcludeScreening = true;
            this.UseOrOperator = false;
            this.ClinicalReportMessage = string.Empty;
            this.MicrobiologistMessage = string.Empty;
            this.AbxSelectivePanel = 0;
            // Like the criteria arrays, these two int arrays start with one element whose value is
            // 0.
            this.AbxSelectiveReporting = new int[1];
            this.AbxSelectiveReportingExclude = false;
            this.AbxChangeInterpretation = new int[1];
            // Every alert flag starts false, and QualityControlProblem starts at 0, so a freshly
            // initialized rule has no alert category set.
            this.QualityControlAlert = false;
            this.QualityControlProblem = 0;
            this.ImportantSpecies = false;
            this.ImportantAbxResistance = false;
            this.SaveIsolate = false;
            this.SendToReferenceLaboratory = false;
            this.InfectionControlAlert = false;
            this.TherapyComment = false;
            this.OtherAlert = false;
        }

        #endregion //Initialization

        #region Instance Properties

        public int ID
        {
            get { return pID; }
            set { pID = value; }
        }

        public string RuleSource
        {
            get { return pRuleSource; }
            set { pRuleSource = value; }
        }

        public string RuleSourceDisplay
        {
            get { return pRuleSourceDisplay; }
            set { pRuleSourceDisplay = value; }
        }

        public int RuleNumber
        {
            get { return pRuleNumber; }
            set { pRuleNumber = value; }
        }

        public string RuleDescriptionEnglish
        {
            get { return pRuleDescriptionEnglish; }
            set { pRuleDescriptionEnglish = value; }
        }

        public string RuleDescriptionDisplay
        {
            get { return pRuleDescriptionDisplay; }
            set { pRuleDescriptionDisplay = value; }
        }

        public string RuleDescriptionShort
        {
            get { return pRuleDescriptionShort; }
            set { pRuleDescriptionShort = value; }
        }

        public bool RuleEnabled
        {
            get { return pRuleEnabled; }
            set { pRuleEnabled = value; }
        }

        /// <summary>
        /// Assigning null here is possible, since RulePriorities is a reference type.
        /// </summary>
        public RulePriorities RulePriority
        {
            get { return pRulePriority; }
            set { pRulePriority = value; }
        }

        public string OrganismNames
        {
            get { return pOrganismNames; }
            set { pOrganismNames = value; }
        }

        public bool ExcludeQC
        {
            get { return pExcludeQC; }
            set { pExcludeQC = value; }
        }

        public bool ExcludeScreening
        {
            get { return pExcludeScreening; }
            set { pExcludeScreening = value; }
        }

        public bool UseOrOperator
        {
            get { return pUseOrOperator; }
            set { pUseOrOperator = value; }
        }

        public string MicrobiologistMessage
        {
            get { return pMicrobiologistMessage; }
            set { pMicrobiologistMessage = value; }
        }

        public string ClinicalReportMessage
        {
            get { return pClinicalReportMessage; }
            set { pClinicalReportMessage = value; }
        }

        public int AbxSelectivePanel
        {
            get { return pAbxSelectivePanel; }
            set { pAbxSelectivePanel = value; }
        }

        public bool AbxSelectiveReportingExclude
        {
            get { return pAbxSelectiveReportingExclude; }
            set { pAbxSelectiveReportingExclude = value; }
        }

        public bool QualityControlAlert
        {
            get { return pQualityControlAlert; }
            set { pQualityControlAlert = value; }
        }

        public int QualityControlProblem
        {
            get { return pQualityControlProblem; }
            set { pQualityControlProblem = value; }
        }

        public bool ImportantSpecies
        {
            get { return pImportantSpecies; }
            set { pImportantSpecies = value; }
        }

        public bool ImportantAbxResistance
        {
            get { return pImportantAbxResistance; }
            set { pImportantAbxResistance = value; }
        }

        public bool SaveIsolate
        {
            get { return pSaveIsolate; }
            set { pSaveIsolate = value; }
        }

        public bool SendToReferenceLaboratory
        {
            get { return pSendToReferenceLaboratory; }
            set { pSendToReferenceLaboratory = value; }
        }

        public bool InfectionControlAlert
        {
            get { return pInfectionControlAlert; }
            set { pInfectionControlAlert = value; }
        }

        public bool TherapyComment
        {
            get { return pTherapyComment; }
            set { pTherapyComment = value; }
        }

        public bool OtherAlert
        {
            get { return pOtherAlert; }
            set { pOtherAlert = value; }
        }

        #endregion //Instance Properties

        /// <summary>
        /// Shared by every ExpertRule. Its value is -1, and Initialize writes it into ID; the
        /// private setter means only code inside ExpertRule can change it.
        /// </summary>
        public static int InvalidID { get; private set; } = -1;

        /// <summary>
        /// Represents a priority where lower values indicate lower (or less-urgent) priorities.
        /// </summary>
        internal class RulePriorities
        {
            #region Static Methods

            /// <summary>
            /// Returns the instance of the specified code's rule priority.
            /// </summary>
            /// <param name="code">The code that identifies a priority.</param>
            /// <returns>An instance of <see cref="RulePriorities"/></returns>
            public static RulePriorities LookupByCode(string code)
            {
                // The input goes through NullSafeUpperInvariant, and a null result becomes an
                // empty string, which matches none of the three codes below and so ends in the
                // exception.
                var c = String_Ext.NullSafeUpperInvariant(code) ?? "";

                // Matching uses ordinal string equality against LOW, MEDIUM and HIGH, and the
                // result is always one of the three shared instances, so callers can compare
                // priorities by reference.
                if (c == (Low.Code ?? "")) return Low;
                if (c == (Medium.Code ?? "")) return Medium;
                if (c == (High.Code ?? "")) return High;
                // Any other code throws ArgumentException; the message shows the code as it was
                // passed, before normalization.
                throw new ArgumentException($"Unknown priority code: '{code}'");
            }

            /// <summary>
            /// Returns the instance of the specified value's rule priority.
            /// </summary>
            /// <param name="value">The value that identifies a priority.</param>
            /// <returns>An instance of <see cref="RulePriorities"/></returns>
            public static RulePriorities LookupByValue(int value)
            {
                // Example: a stored value of 2 returns Medium, while 0 or 4 matches nothing and
                // throws. Values run 1, 2, 3 from Low to High, so comparing Value orders
                // priorities by urgency.
                if (value == Low.Value) return Low;
                if (value == Medium.Value) return Medium;
                if (value == High.Value) return High;
                throw new ArgumentException($"Unknown priority value: '{value}'");
            }

            #endregion //Static Methods

            /// <summary>
            /// Private, so the three static instances below are the only RulePriorities objects
            /// that can exist, and each lookup returns one of them.
            /// </summary>
            private RulePriorities(string code, int value, string displayText)
            {
                Code = code;
                Value = value;
                DisplayText = displayText;
            }

            #region Instance Properties

            /// <summary>
            /// Gets a code representing this priority.
            /// </summary>
            public string Code { get; private set; }

            /// <summary>
            /// Gets an integer representing this priority. For comparison purposes, lower numbers represent lower (i.e. less urgent) priorities.
            /// </summary>
            public int Value { get; private set; }

            /// <summary>
            /// Gets a string that may be displayed in a user interface to represent this priority.
            /// </summary>
            /// <remarks>The value returned may or may not be the same as <see cref="Code"/>.</remarks>
            public string DisplayText { get; private set; }

            #endregion //Instance Properties

            #region Built-In Priorities

            /// <summary>
            /// Gets the low priority.
            /// </summary>
            public static RulePriorities Low { get; private set; } = new RulePriorities("LOW", 1, Resources.LowPriority);

            /// <summary>
            /// Gets the medium priority.
            /// </summary>
            public static RulePriorities Medium { get; private set; } = new RulePriorities("MEDIUM", 2, Resources.MediumPriority);

            /// <summary>
            /// Gets the high priority.
            /// </summary>
            public static RulePriorities High { get; private set; } = new RulePriorities("HIGH", 3, Resources.HighPriority);

            #endregion //Built-In Priorities
        }
    }
}
