/*
 * An output file format: its DataFileFormats code and the name shown to the user.
 */
namespace CALNEVIO
{
    internal struct OutputFormat
    {
        public string Name;
        public string DisplayName;
    }
}
