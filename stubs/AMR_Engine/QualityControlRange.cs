// Stand-in for the product maker's AMR interpretation engine (not to be had): quality-control ranges.
using System.Collections.Generic;

namespace AMR_Engine
{
    /// <summary>One row of AMR_Engine/QualityControlRanges.txt: the acceptable result range of a QC strain for a test.</summary>
    public class QualityControlRange
    {
        public int YEAR { get; private set; }
        public string STRAIN { get; private set; } = string.Empty;
        public string CALNEVIO_ORG_CODE { get; private set; } = string.Empty;
        public string ABX_TEST { get; private set; } = string.Empty;
        public decimal? MINIMUM { get; private set; }
        public decimal? MAXIMUM { get; private set; }

        protected QualityControlRange()
        {
        }

        public static List<QualityControlRange> QualityControlRanges =>
            s_qualityControlRanges ??= CodeTables.Load<QualityControlRange>(CodeTables.PathOf("QualityControlRanges.txt"));

        private static List<QualityControlRange> s_qualityControlRanges;
    }
}
