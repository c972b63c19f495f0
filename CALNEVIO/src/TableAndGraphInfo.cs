/*
 * One table and its graphs in a Word report section: the analysis output it reads, the filtered file
 * it writes, the pattern of its graph images and the table layout.
 */
namespace CALNEVIO
{
    public class TableAndGraphInfo
    {
        public TableAndGraphInfo(string translatedOrganismName, SessionFile inputFile, SessionFile outputFile, string imagePattern,
            bool secondVariableIsOrganismCode, TableInfo tableFormattingInfo)
        {
            TranslatedOrganismName = translatedOrganismName;
            InputFile = inputFile;
            OutputFile = outputFile;
            ImagePattern = imagePattern;
            SecondVariableIsOrganismCode = secondVariableIsOrganismCode;
            TableFormattingInfo = tableFormattingInfo;
        }

        public string TranslatedOrganismName { get; private set; }
        public SessionFile InputFile { get; private set; }
        public SessionFile OutputFile { get; private set; }
        public string ImagePattern { get; private set; }
        public bool SecondVariableIsOrganismCode { get; private set; }
        public TableInfo TableFormattingInfo { get; private set; }
    }
}
