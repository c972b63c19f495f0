using TorroTec;

namespace CALNEVIO
{
    /// <summary>
    /// One set of antibiotic criteria of an expert rule (ExpertRule.DrugCriteriaSets): the criteria as entered
    /// and their abridged form (one criterion per antibiotic number) that the rule checks read.
    /// </summary>
    internal struct CriteriaSet
    {
        public Criteria[] DrugCriteria;
        public Criteria[] DrugCriteriaAbridged;
    }
}
