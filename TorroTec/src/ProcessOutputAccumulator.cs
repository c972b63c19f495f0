/*
 * Gathers a process's redirected output: DataReceived appends each line under a shared lock, and
 * ReadAllData returns everything appended so far.
 */
using System.Diagnostics;
using System.Text;

namespace TorroTec
{
    public class ProcessOutputAccumulator
    {
        private StringBuilder Data { get; set; } = new StringBuilder();
        private readonly object _lockObject = new object();
        public void DataReceived(object s, DataReceivedEventArgs e)
        {
            lock (_lockObject)
            {
                // No newline is added between lines, and a null Data appends nothing.
                Data.Append(e.Data);
            }
        }

        public string ReadAllData()
        {
            lock (_lockObject)
            {
                return Data.ToString();
            }
        }
    }
}
