/*
 * Gives fixed short codes for antibiotic drug classes as static read-only properties. Each
 * property name starts with its code, followed by the class name.
 */
namespace CALNEVIO
{
    public class DrugClassCodes
    {
        /// <summary>
        /// Callers should compare data against these values, such as "CEPH3", and not against the
        /// property names. Each setter is private, so outside code can read a code but cannot
        /// change it.
        /// </summary>
        public static string AMCYCL_Aminocyclitols { get; private set; } = "AMCYCL";
        public static string AMINO_Aminoglycosides { get; private set; } = "AMINO";
        public static string BL_BetaLactams { get; private set; } = "BL";
        public static string CARB_Carbapenems { get; private set; } = "CARB";
        public static string CEPH2_CephalosporinII { get; private set; } = "CEPH2";
        public static string CEPH3_CephalosporinIII { get; private set; } = "CEPH3";
        public static string CEPH4_CephalosporinIV { get; private set; } = "CEPH4";
        public static string FQ_Fluoroquinolones { get; private set; } = "FQ";
        public static string MACRO_Macrolides { get; private set; } = "MACRO";
        public static string POLY_Polymyxins { get; private set; } = "POLY";
        public static string SULF_Sulfonamides { get; private set; } = "SULF";
        public static string TETRA_Tetracyclines { get; private set; } = "TETRA";
    }
}
