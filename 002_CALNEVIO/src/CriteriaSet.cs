/*
 * One set of drug criteria of an expert rule: the criteria as configured and their abridged form
 * (the criteria reduced to the antibiotics of the current data file).
 */
namespace CALNEVIO
{
    internal struct CriteriaSet
    {
        public TorroTec.Criteria[] DrugCriteria;
        public TorroTec.Criteria[] DrugCriteriaAbridged;
    }
}
