/*
 * Bundles an input file name, input table name, output file name and a form into one object; the
 * constructor sets all four and they are read-only from outside.
 */
using System.Windows;
using System.Windows.Forms;

namespace BacLink
{
    internal class AnalysisLaunchOptions
    {
        // Define the Input File Name property
        public string InputFileName { get; private set; }
        public string InputTableName { get; private set; }
        public string OutputFileName { get; private set; }
        /// <summary>
        /// The form is stored as passed, and no name or form is checked for null.
        /// </summary>
        public Form FormInstance { get; private set; }

        // Constructor
        public AnalysisLaunchOptions(string inputFileName_, string inputTableName_, string outputFileName_, Form formInstance_)
        {
            InputFileName = inputFileName_;
            InputTableName = inputTableName_;
            OutputFileName = outputFileName_;
            FormInstance = formInstance_;
        }
    }
}
