using TorroTec;

namespace CALNEVIO
{
    /// <summary>
    /// One set of antibiotic criteria of an expert rule: the full criteria and their abridged form.
    /// </summary>
    internal struct CriteriaSet
    {
        public Criteria[] DrugCriteria;
        public Criteria[] DrugCriteriaAbridged;
    }
}
