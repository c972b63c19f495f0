/*
 * Merges one database file into another. When the output file does not exist, the input is simply
 * copied to it; otherwise table modifications are applied and then table data is copied through
 * ManipulationLibrary. The constructor strips double quotes from both paths, and an optional
 * archive callback is passed through to the modification step.
 */
using System;
using System.IO;
using System.Text;
using System.Data.Common;

using System.Data.SQLite;
using System.Data.OleDb;


namespace TorroTec.DataManipulation
{
    public class Concatenator
    {
        public Concatenator(string inputFile_, string outputFile_,  Encoding dBaseEncoding_, Action<string,string,string> createArchive_ = null)
        {
            InputFile = inputFile_.Replace("\"", string.Empty);
            OutputFile = outputFile_.Replace("\"", string.Empty);
            dBaseEncoding = dBaseEncoding_;


            CreateArchive = createArchive_;
        }

        private string InputFile { get; set; }
        private string OutputFile { get; set; }
        private Action<string, string, string> CreateArchive { get; set; }

        private Encoding dBaseEncoding { get; set; }

        #region File Concatenation Code
        /// <summary>
        /// Calls DoWork directly, so the work runs on whatever thread calls this method.
        /// </summary>
        public void RunInThread()
        {
            DoWork();
        }


        private void DoWork()
        {
            // A missing input only prints a message and returns; nothing is thrown.
            if (!File.Exists(InputFile))
            {
                Console.WriteLine($"Missing input file! '{InputFile}'");
                return;
            }

            if (File.Exists(OutputFile))
            {
                // Stays null unless the output path is SQLite, in which case a connection is
                // opened from the input file's connection string. It is disposed in finally
                // whether the two library calls succeed or throw.
                SQLiteConnection returnSqlConnection = null;

                try
                {
                    //create a nullable sql connection that will only have value if we were converting to SQLite
                    if (String_Ext.IsSQLite(OutputFile))
                    {
                        returnSqlConnection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(InputFile, false));
                        returnSqlConnection.Open();
                    }

                    ManipulationLibrary.MakeTableModifications(returnSqlConnection, InputFile, OutputFile,  dBaseEncoding, CreateArchive, Path.GetDirectoryName(OutputFile), Path.GetFileName(OutputFile));
                    ManipulationLibrary.CopyTableData(returnSqlConnection, InputFile, OutputFile,  dBaseEncoding, false, "", "");
                }
                finally
                {
                    if (returnSqlConnection != null)
                        returnSqlConnection.Dispose();
                }


            }
            else
            {
                File.Copy(InputFile, OutputFile);
            }
        }

        #endregion
    }
}
