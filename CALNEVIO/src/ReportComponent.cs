/*
 * One part of a report: a macro or report file with its type.
 */
namespace CALNEVIO
{
    internal struct ReportComponent
    {
        public string ComponentName;
        public string ComponentType;
        public string ComponentFilePath;
        public string ComponentFileName;
    }
}
