/*
 * Column names shared by the lookup queries and used to read each field from result rows by name.
 */
namespace CALNEVIO.DalmeRix.Library
{
    public class DalmeRix_Columns
    {
        public static string CALNEVIO_Code { get; private set; }          = "CALNEVIO_Code";
        public static string DalmeRix_Code { get; private set; }      = "DalmeRix_Code";
        public static string CALNEVIO_Country { get; private set; }       = "CALNEVIO_Country";
    }
}
