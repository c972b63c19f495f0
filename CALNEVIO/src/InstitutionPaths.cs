/*
 * The data, output and macro folders of one institution, from the institution INI file.
 */
namespace CALNEVIO
{
    internal struct InstitutionPaths
    {
        public string Institution;
        public string DataPath;
        public string OutputPath;
        public string MacrosPath;
    }
}
