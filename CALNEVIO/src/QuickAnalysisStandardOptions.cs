/*
 * Sections chosen for the standard quick analysis report and the range of valid dates.
 */
using System;

namespace CALNEVIO
{
    internal struct QuickAnalysisStandardOptions
    {
        public bool SectionA;
        public bool SectionB;
        public bool SectionC;
        public bool SectionD;
        public bool SectionE;
        public bool SectionF;
        public bool SectionG, SectionH, SectionI, SectionJ; // the later sections, chosen in frmQuickAnalysisStandardOptions (VB)
        public DateTime StartValidDate;
        public DateTime EndValidDate;
    }
}
