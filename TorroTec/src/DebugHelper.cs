using System.Collections.Generic;
using System.Data;
using System.IO;

namespace TorroTec
{
    public class DebugHelper
    {
        /// <summary>
        /// Write the data table contents to an ASCII tab delimited file.
        /// </summary>
        /// <param name="inputTable">The CALNEVIO_Data table structure to dump to file</param>
        /// <param name="outputFile">The name of the output file</param>
        public static void DumpDataTableToFile(DataTable inputTable, string outputFile)
        {
            // StreamWriter overwrites an existing file and writes UTF-8, not strictly ASCII.
            using (var output = new StreamWriter(outputFile))
            {
                // Output the header
                var headerList = new List<string>();
                for (int col = 0, colMax = inputTable.Columns.Count - 1; col <= colMax; col++)
                    headerList.Add(inputTable.Columns[col].ColumnName);
                output.WriteLine(string.Join("\t", headerList));

                // Output the rows
                var valueList = new List<string>();
                foreach (DataRow row in inputTable.Rows)
                {
                    // DBNull values write as empty text; values holding tabs or newlines are
                    // written unescaped and will break the column layout.
                    foreach (var i in row.ItemArray) valueList.Add(i.ToString());
                    output.WriteLine(string.Join("\t", valueList));
                    valueList.Clear();
                }
            }
        }
    }
}
