/*
 * The NHSN multidrug-resistant organism groups a quick analysis adds to its organism list
 * (MRSA/MSSA, VRE, MDR Klebsiella, MDR Acinetobacter, C. difficile).
 */
namespace CALNEVIO
{
    internal struct NHSN_MDRO
    {
        public bool IncludeMRSA;
        public bool IncludeMSSA;
        public bool IncludeVRE;
        public bool IncludeMDRkpn;
        public bool IncludeMDRAcinetobacter;
        public bool IncludeCdifficile;
    }
}
