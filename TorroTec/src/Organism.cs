/*
 * Value type holding one organism record's codes, names, type and group set. Initialize gives
 * every field an empty string, an empty set or -1, and the constructor starts from those defaults.
 * Groups creates the set lazily on first read, and SetGroups replaces it wholesale.
 */
using System.Collections.Generic;

namespace TorroTec
{
    public struct Organism
    {
        public string Code { get; set; }
        public string ReplacedBy { get; set; }
        public string Name { get; set; }
        public string GenusCode { get; set; }
        public int TypeValue { get; set; }
        public string TypeString { get; set; }
        /// <summary>
        /// Backing set for Groups; it stays null in a default-constructed struct until Groups,
        /// SetGroups or Initialize runs.
        /// </summary>
        private HashSet<string> Internal_Groups { get; set; }
        public HashSet<string> Groups
        {
            get
            {
                // default(Organism) leaves the set null, so the first read creates an empty set
                // rather than returning null.
                if (this.Internal_Groups == null)
                {
                    this.Internal_Groups = new HashSet<string>();
                }
                
                return this.Internal_Groups;
            }
        }
        public string SnomedCode { get; set; }
        public string SnomedText { get; set; }
        public string DynamicGroupCode { get; set; }

        public void SetGroups(HashSet<string> groups)
        {
            // A null argument clears the groups to an empty set instead of storing null.
            if (groups == null) { this.Internal_Groups = new HashSet<string>(); return; }
            // Copies into a fresh set so later changes to the caller's set do not reach this
            // organism.
            HashSet<string> _groups = new();

            foreach (var group in groups)
            {
                _groups.Add(group);
            }

            this.Internal_Groups = _groups;
        }

        public void Initialize()
        {
            this.Code = string.Empty;
            this.ReplacedBy = string.Empty;
            this.Name = string.Empty;
            this.GenusCode = string.Empty;
            this.TypeValue = -1;
            this.TypeString = string.Empty;
            this.Internal_Groups = new HashSet<string>();
            this.SnomedCode = string.Empty;
            this.SnomedText = string.Empty;
            this.DynamicGroupCode = string.Empty;
        }

        public Organism(string code_, string typeString_, int typeValue_, string name_, string dynamicGroupCode_ = "", string replacedBy_ = "") : this()
        {
            // Sets the defaults first so GenusCode, SnomedCode, SnomedText and the group set,
            // which no parameter covers, are not left null.
            this.Initialize();
            this.Code = code_;
            this.ReplacedBy = replacedBy_;
            this.TypeString = typeString_;
            this.TypeValue = typeValue_;
            this.Name = name_;
            this.DynamicGroupCode = dynamicGroupCode_;
        }
    }
}
