/*
 * The part of the shared state whose types TorroTec is still to supply (DataField, Criteria, Drug,
 * CodeText).
 */
using TorroTec;

namespace CALNEVIO
{
    internal static partial class Globals
    {
        public static DataField[] s_labDataFields;
        public static CodeText[] s_institutions;
        public static CodeText[] s_departments;
        public static Drug[] s_labDrugs;
        public static Criteria[] s_criteria;
        public static Criteria[] s_drugCriteria;
        public static Criteria[] s_drugCriteriaAbridged;
    }
}
