/*
 * How a Word report lays out a table read from a session file: which columns it shows (a negative
 * last entry n means column |n| and every later one) and which of them are left justified.
 */
using System.Collections.Generic;

namespace CALNEVIO
{
    public class TableInfo
    {
        public TableInfo(SessionFile tableFileName, int[] columns, int[] leftJustifiedColumns)
        {
            TableFileName = tableFileName;
            Columns = new List<int>(columns);
            // The cluster alert tables pass null: no column is left justified.
            LeftJustifiedColumns = new List<int>(leftJustifiedColumns ?? new int[0]);
        }

        public SessionFile TableFileName { get; private set; }
        public List<int> Columns { get; private set; }
        public List<int> LeftJustifiedColumns { get; private set; }
    }
}
