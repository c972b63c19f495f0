/*
 * The organism list and the index into it that the organism lookups of modAnalysisRoutines share.
 */
using TorroTec;

namespace CALNEVIO
{
    internal struct OrganismListScope
    {
        public Organism[] organisms;
    }

    internal struct OrganismIndexScope
    {
        public int x;
    }
}
