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
        // 1-based like the other selections: a one-element array is an empty selection.
        public static Criteria[] s_criteria = new Criteria[1];
        public static Criteria[] s_drugCriteria = new Criteria[1];
        public static Criteria[] s_drugCriteriaAbridged = new Criteria[1];
    }
}
