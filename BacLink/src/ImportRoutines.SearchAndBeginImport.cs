/*
 * Holds import helpers for a program that converts an input data file into an output database. Two
 * static helpers work on text: one turns characters or byte values into a string by writing them
 * as raw bytes to a scratch file and reading a line back, and one finds a character that is not
 * inside double quotes. A list-box filter narrows a code list as the user types, using a search
 * remembered between calls. The background-worker handler resolves the input and output paths,
 * checks them and sets the date range. It then times the run of ImportMain, with Globals as the
 * shared state throughout.
 */
using Microsoft.VisualBasic.FileIO;
using System;
using System.Windows.Forms;
using TorroTec;

namespace BacLink
{
    internal static partial class ImportRoutines
    {
        /// <summary>
        /// Builds a string from raw bytes by round-tripping them through a temporary file in the
        /// application folder, so each value 0–255 becomes one character under the platform's
        /// default text decoding. Returns an empty string for an unrecognised mode and null when an
        /// exception is caught.
        /// </summary>
        static string MakeDoubleByteString(string theMode, string theWord, int[] theByteIntegers, int[] theByteIntegerArray)
        {
            string returnValue = null;

            int myCounter;

            string myFileName = string.Empty;
            string myReturnValue = string.Empty;
            // -1 marks "no file open" so the catch block knows whether a handle needs closing.
            int myFile = -1;
            Byte myByte = 0;

            try
            {
                switch (theMode ?? "")
                {
                    case "CONCATENATEBYTES":
                        myReturnValue = string.Empty;
                        for (myCounter = 1; myCounter <= Microsoft.VisualBasic.Information.UBound(theByteIntegerArray, 1); myCounter++)
                        {

                        }
                        break;

                    case "PARSEWORD":
                       case "PRINTBYTES":
                        // Both file-based modes share the same scratch file, so it is removed
                        // first to keep bytes from an earlier call from being read back.
                        myFileName = "~TwoByteText.txt";
                        myFile = Microsoft.VisualBasic.FileSystem.FreeFile();
                        bool exists = false;
                        bool hasExtension = false;
                        if (modDatabaseRoutines.FileExists(Globals.ApplicationPath, myFileName, ref exists, ref hasExtension))
                            FileHelper.ReplaceFile(Globals.ApplicationPath, myFileName, false);
                        Microsoft.VisualBasic.FileSystem.FileOpen(myFile, Globals.ApplicationPath + myFileName, Microsoft.VisualBasic.OpenMode.Binary, Microsoft.VisualBasic.OpenAccess.Default, Microsoft.VisualBasic.OpenShare.Default, -1);

                        switch (theMode ?? "")
                        {
                            case "PARSEWORD":
                                // Mid and Len are 1-based, so the loop visits every character of
                                // theWord. An empty word writes nothing and LineInput then hits
                                // end of file, which throws and lands in the catch.
                                for (myCounter = 1; myCounter <= Microsoft.VisualBasic.Strings.Len(theWord); myCounter++)
                                {
                                    // Asc values outside 0–255 make Convert.ToByte throw, so such
                                    // characters end the call through the catch block.
                                    myByte = System.Convert.ToByte(Microsoft.VisualBasic.Strings.Asc(Microsoft.VisualBasic.Strings.Mid(theWord, myCounter, 1)));
                                    Microsoft.VisualBasic.FileSystem.FilePut(myFile, myByte, -1);
                                }
                                break;
                            case "PRINTBYTES":
                                // The loop starts at index 1, so theByteIntegers[0] is never
                                // written; callers must fill the array from index 1 up to its
                                // upper bound.
                                for (myCounter = 1; myCounter <= Microsoft.VisualBasic.Information.UBound(theByteIntegers, 1); myCounter++)
                                {
                                    myByte = System.Convert.ToByte(theByteIntegers[myCounter]);
                                    Microsoft.VisualBasic.FileSystem.FilePut(myFile, myByte, -1);
                                }
                                break;
                        }
                        // The file must be closed and reopened in Input mode because a Binary
                        // handle cannot be read with LineInput.
                        Microsoft.VisualBasic.FileSystem.FileClose(myFile);
                        myFile = Microsoft.VisualBasic.FileSystem.FreeFile();
                        Microsoft.VisualBasic.FileSystem.FileOpen(myFile, Globals.ApplicationPath + myFileName, Microsoft.VisualBasic.OpenMode.Input, Microsoft.VisualBasic.OpenAccess.Default, Microsoft.VisualBasic.OpenShare.Default, -1);
                        // Only the first line is returned: a byte value of 10 or 13 ends the line,
                        // and anything after it is dropped.
                        myReturnValue = Microsoft.VisualBasic.FileSystem.LineInput(myFile);
                        Microsoft.VisualBasic.FileSystem.FileClose(myFile);
                        hasExtension = false;
                        if (modDatabaseRoutines.FileExists(Globals.ApplicationPath, myFileName, ref exists, ref hasExtension))
                            Microsoft.VisualBasic.FileSystem.Kill(Globals.ApplicationPath + myFileName);
                        break;
                }
                returnValue = myReturnValue;
            }
            catch (Exception ex)
            {
                bool cancelConversion = false;
                MainModule.SystemErrorHandler(ex, "MakeDoubleByteString", ModuleName, false, ref cancelConversion);
                Globals.UserCancelConversion = cancelConversion;
                // FreeFile numbers start at 1, so a positive value means a handle was assigned and
                // may still be open.
                if (myFile > 0)
                    Microsoft.VisualBasic.FileSystem.FileClose(myFile);
                return returnValue;
            }

            return returnValue;
        }

        /// <summary>
        /// Returns the 1-based position of theCharacter at or after theStartPosition that lies
        /// outside a double-quoted run, or 0 if there is none. For example, with a"b,c",d and a
        /// comma, the first comma at 4 follows the quote at 2. The search resumes at the closing
        /// quote at 6 and finds the comma at 7, which is returned.
        /// </summary>
        static int SmartInstr(int theStartPosition, string theWord, string theCharacter)
        {
            string myQuote;
            int myQuotePosition, myCharacterPosition, myCounter2;

            myQuote = "\"";
            myCharacterPosition = Microsoft.VisualBasic.Strings.InStr(theStartPosition, theWord, theCharacter, Microsoft.VisualBasic.CompareMethod.Binary);
            myQuotePosition = Microsoft.VisualBasic.Strings.InStr(theStartPosition, theWord, myQuote, Microsoft.VisualBasic.CompareMethod.Binary);
            // Only when a quote opens before the first hit can that hit be inside quotes;
            // otherwise the plain InStr result stands.
            if (myQuotePosition > 0 && myCharacterPosition > 0 && myQuotePosition < myCharacterPosition)
            {
                do
                {
                    if (myQuotePosition >= myCharacterPosition)
                        break;

                    // myCounter2 is the closing quote. If there is none, the quote is unbalanced
                    // and every later hit is treated as quoted, so the result is 0.
                    myCounter2 = Microsoft.VisualBasic.Strings.InStr(myQuotePosition + 1, theWord, myQuote, Microsoft.VisualBasic.CompareMethod.Binary);
                    if (myCounter2 == 0)
                    {
                        myCharacterPosition = 0;
                        break;
                    }
                    myCharacterPosition = Microsoft.VisualBasic.Strings.InStr(myCounter2, theWord, theCharacter, Microsoft.VisualBasic.CompareMethod.Binary);
                    myQuotePosition = Microsoft.VisualBasic.Strings.InStr(myCounter2 + 1, theWord, myQuote, Microsoft.VisualBasic.CompareMethod.Binary);
                    // With no further opening quote, the hit found after the closing quote cannot
                    // be quoted and is kept.
                    if (myQuotePosition == 0)
                        break;
                }
                while (myCharacterPosition != 0);
            }

            return myCharacterPosition;
        }
        /// <summary>
        /// Filters a list box of tab-separated "description&lt;TAB&gt;code" entries against the
        /// text typed in a search box. PreviousSearchText holds the upper-cased, trimmed text of
        /// the last call, so typing that only extends it narrows the current list instead of
        /// reloading it.
        /// </summary>
        public static void SearchValueList(string TheFieldName, int TheFieldNumber, ref string PreviousSearchText, TextBox TheSearchTextBox, ListBox TheSearchListBox, string[] TheCodeListCodes, string[] TheCodeListDescriptions)
        {
            int myPosition;
            var myWord1 = string.Empty;
            var myWord2 = string.Empty;
            int i;
            int myWhichPosition = 0;
            var myWord = string.Empty;
            var myWordKey = string.Empty;
            var myWordBackup = string.Empty;
            var mySearchText = string.Empty;
            var myTitle = string.Empty;
            bool foundDefaultArrayMember = false;
            int myTabPosition;
            var myListFieldType = string.Empty;
            string[] myHoldArray = Array.Empty<string>();

            if (string.IsNullOrEmpty(PreviousSearchText))
            {
                PreviousSearchText = "";
            }
            try
            {
                // The full list is reloaded through UpdateValueList when the text got shorter, no
                // longer begins with the previous search, or the list is empty, because earlier
                // narrowing may have removed entries that now match.
                if (Microsoft.VisualBasic.Strings.Len(TheSearchTextBox.Text) < Microsoft.VisualBasic.Strings.Len(PreviousSearchText) || (Microsoft.VisualBasic.Strings.Left(Microsoft.VisualBasic.Strings.UCase(TheSearchTextBox.Text), Microsoft.VisualBasic.Strings.Len(PreviousSearchText)) ?? "") != (PreviousSearchText ?? "") || TheSearchListBox.Items.Count == 0)
                {
                    if (TheFieldName == "ANTIBIOTIC" || TheFieldName == "ANTIBIOTIC RESULT")
                    {
                        myListFieldType = TheFieldName;
                    }
                    else
                    {
                        // Antibiotic lists are keyed by the field name itself; other fields take
                        // their list type from the export field's database type.
                        myListFieldType = Globals.BacLinkFields[TheFieldNumber].ExportField.dbType;
                    }
                    UpdateValueList(0, TheFieldName, myListFieldType, "", ref TheSearchListBox, 1, string.Empty, false, TheCodeListCodes, TheCodeListDescriptions);
                }
                mySearchText = Microsoft.VisualBasic.Strings.Trim(Microsoft.VisualBasic.Strings.UCase(TheSearchTextBox.Text));
                PreviousSearchText = mySearchText;
                if (!string.IsNullOrEmpty(mySearchText))
                {
                    // The hold array is 1-based and caps the number of kept matches at 2000. Slot
                    // 0 stays null so the duplicate check below has a predecessor for the first
                    // match.
                    myHoldArray = new string[2001];
                    // Only the first space splits the search. "AMP CLAV" gives word1 AMP and word2
                    // CLAV, and a key must start with AMP and contain " CLAV".
                    myPosition = Microsoft.VisualBasic.Strings.InStr(mySearchText, " ", Microsoft.VisualBasic.CompareMethod.Binary);
                    if (myPosition != 0)
                    {
                        myWord1 = Microsoft.VisualBasic.Strings.Trim(Microsoft.VisualBasic.Strings.Left(mySearchText, myPosition - 1));
                        myWord2 = Microsoft.VisualBasic.Strings.Trim(Microsoft.VisualBasic.Strings.Mid(mySearchText, myPosition + 1));
                    }
                    else
                    {
                        myWord1 = mySearchText;
                        myWord2 = "";
                    }
                    while (true)
                    {
                        for (i = 0; i <= TheSearchListBox.Items.Count - 1; i++)
                        {
                            myTabPosition = Microsoft.VisualBasic.Strings.InStr(TheSearchListBox.Items[i].ToString(), "\t", Microsoft.VisualBasic.CompareMethod.Binary);
                            if (myTabPosition > 0)
                            {
                                // The description left of the tab is lower-cased for the
                                // exact-title test, and the code right of the tab becomes the key
                                // that is matched. An entry without a tab uses its whole text for
                                // both.
                                myWord = Microsoft.VisualBasic.Strings.LCase(Microsoft.VisualBasic.Strings.Trim(Microsoft.VisualBasic.Strings.Left(TheSearchListBox.Items[i].ToString(), Microsoft.VisualBasic.Strings.InStr(TheSearchListBox.Items[i].ToString(), "\t", Microsoft.VisualBasic.CompareMethod.Binary) - 1)));
                                myWordKey = Microsoft.VisualBasic.Strings.Trim(Microsoft.VisualBasic.Strings.Mid(TheSearchListBox.Items[i].ToString(), myTabPosition + 1));
                            }
                            else
                            {
                                myWord = TheSearchListBox.Items[i].ToString();
                                myWordKey = "";
                            }
                            // The first entry whose description equals the whole search, ignoring
                            // case, is remembered so it can be shown even if it is not the first
                            // prefix match.
                            if (!foundDefaultArrayMember
                                    && myWord == Microsoft.VisualBasic.Strings.LCase(mySearchText))
                            {
                                foundDefaultArrayMember = true;
                                myWordBackup = myWordKey;
                                myTitle = myWord;
                            }
                            if (string.IsNullOrEmpty(myWordKey))
                            {
                                myWordKey = myWord;
                            }
                            if (Microsoft.VisualBasic.Strings.InStr(myWordKey.ToUpper(), myWord1, Microsoft.VisualBasic.CompareMethod.Binary) == 1)
                            {
                                if (string.IsNullOrEmpty(myWord2) || Microsoft.VisualBasic.Strings.InStr(myWordKey.ToUpper(), " " + myWord2, Microsoft.VisualBasic.CompareMethod.Binary) != 0)
                                {
                                    myWhichPosition = myWhichPosition + 1;
                                    myHoldArray[myWhichPosition] = TheSearchListBox.Items[i].ToString();
                                    // This break only leaves the scan of items; the outer loop
                                    // then ends because at least one match exists.
                                    if (myWhichPosition >= 2000)
                                        break;
                                }
                            }
                        }
                        // When nothing matched, the search is loosened one character at a time,
                        // trimming word2 before word1. InStr gives 1 for an empty search string,
                        // so once word1 is empty every key matches and the loop ends on the next
                        // scan.
                        if (myWhichPosition >= 1 || string.IsNullOrEmpty(myWord1) && string.IsNullOrEmpty(myWord2))
                            break;

                        if (!string.IsNullOrEmpty(myWord2))
                        {
                            myWord2 = Microsoft.VisualBasic.Strings.Left(myWord2, Microsoft.VisualBasic.Strings.Len(myWord2) - 1);
                        }
                        else
                        {
                            myWord1 = Microsoft.VisualBasic.Strings.Left(myWord1, Microsoft.VisualBasic.Strings.Len(myWord1) - 1);
                        }
                    }
                    if (myWhichPosition >= 1)
                    {
                        // The list is rebuilt from the kept matches. Antibiotic lists first get a
                        // user-defined entry with an empty description.
                        TheSearchListBox.Items.Clear();
                        if (TheFieldName == "ANTIBIOTIC")
                        {
                            TheSearchListBox.Items.Add("\t(User-defined antibiotic)");
                            myTitle = Microsoft.VisualBasic.Strings.UCase(myTitle);
                        }

                        // The exact-title entry is added ahead of the matches only when it differs
                        // from the first match, so it does not appear twice at the top.
                        if (Microsoft.VisualBasic.Strings.InStr(myHoldArray[1], "\t", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
                        {
                            if (foundDefaultArrayMember && Microsoft.VisualBasic.Strings.UCase(myTitle) != Microsoft.VisualBasic.Strings.UCase(Microsoft.VisualBasic.Strings.Left(myHoldArray[1], Microsoft.VisualBasic.Strings.InStr(myHoldArray[1], "\t", Microsoft.VisualBasic.CompareMethod.Binary) - 1)))
                                TheSearchListBox.Items.Add(myTitle + "\t" + myWordBackup);
                        }
                        else if ((foundDefaultArrayMember && Microsoft.VisualBasic.Strings.UCase(myTitle) != Microsoft.VisualBasic.Strings.UCase(myHoldArray[1])))
                            TheSearchListBox.Items.Add(myTitle + "\t" + myWordBackup);

                        for (i = 1; i <= myWhichPosition; i++)
                        {
                            // Only adjacent duplicates are skipped, which removes repeated entries
                            // when the source list is sorted.
                            if ((myHoldArray[i] ?? "") != (myHoldArray[i - 1] ?? ""))
                                TheSearchListBox.Items.Add(myHoldArray[i]);
                        }
                        // A single remaining item is selected automatically. For antibiotics the
                        // extra user-defined entry keeps the count above one.
                        if (TheSearchListBox.Items.Count == 1)
                            TheSearchListBox.SelectedIndex = 0;
                    }
                }
                // The hold array is cleared in every path, including when the search text was
                // empty and the list was only reloaded.
                Array.Clear(myHoldArray, 0, myHoldArray.Length);
            }
            catch (Exception ex)
            {
                bool cancelConversion = false;
                MainModule.SystemErrorHandler(ex, "SearchValueList", ModuleName, false, ref cancelConversion);
            }
        }

        /// <summary>
        /// DoWork handler for a BackgroundWorker. e.Argument must be an AnalysisLaunchOptions. The
        /// handler sets e.Cancel when validation fails and otherwise puts ImportMain's (bool, long)
        /// tuple in e.Result.
        /// </summary>
        public static void BeginImport(object s, System.ComponentModel.DoWorkEventArgs e)
        {
            string InputPath = string.Empty, InputFile = string.Empty, OutputPath = string.Empty, OutputFile = string.Empty;
            var startDate = default(DateTime);
            var EndDate = default(DateTime);
            AnalysisLaunchOptions options = (AnalysisLaunchOptions)(e.Argument);
            // The code cache is reset before anything else, so a cancelled run still starts the
            // next one from an empty cache.
            CodeLookup.Reset();
            if (string.IsNullOrEmpty(Globals.BaclinkConfig.ConfigurationFileName))
            {
                Microsoft.VisualBasic.Interaction.MsgBox(TorroTec_Resources.Resources.YouHaveNotSelectedAFileConfiguration);
                e.Cancel = true;
                return;
            }
            // UsePath takes its argument by ref, so a local copy is passed to leave
            // Globals.ApplicationDataPath untouched. The output default below passes the
            // configuration field itself.
            string localUsePath() { string dataPath = Globals.ApplicationDataPath; return MainModule.UsePath(ref dataPath); }

            // get input file
            string inputDataFile = options.InputFileName; // full path provided by user
            string defaultInputPath = localUsePath();
            modDatabaseRoutines.ExtractFileNamePath(ref inputDataFile, ref InputPath, ref InputFile, ref defaultInputPath);
            // A bare file name resolved to the data folder falls back to the application folder,
            // but only when the file is missing from the data folder and present in the
            // application folder.
            if (InputPath == Globals.ApplicationDataPath)
            {
                if (Globals.ApplicationDataPath != Globals.ApplicationPath)
                {
                    bool exists = false;
                    bool withExtension = false;
                    if (!modDatabaseRoutines.FileExists(InputPath, InputFile, ref exists, ref withExtension)
                        && modDatabaseRoutines.FileExists(Globals.ApplicationPath, InputFile, ref exists, ref withExtension))
                    {
                        InputPath = Globals.ApplicationPath;
                    }
                }
            }

            // determine output file
            string outputDataFile = options.OutputFileName;
            string defaultOutputPath = MainModule.UsePath(ref Globals.BaclinkConfig.ExportFile.DataFileLocation);
            modDatabaseRoutines.ExtractFileNamePath(ref outputDataFile, ref OutputPath, ref OutputFile, ref defaultOutputPath);
            // A trailing dot is added to an extensionless input name, while an extensionless
            // output name gets the SQLite extension.
            if (Microsoft.VisualBasic.Strings.InStr(InputFile, ".", Microsoft.VisualBasic.CompareMethod.Binary) == 0)
                InputFile = InputFile + ".";
            if (Microsoft.VisualBasic.Strings.InStr(OutputFile, ".", Microsoft.VisualBasic.CompareMethod.Binary) == 0)
                OutputFile = OutputFile + FileExtensions.SQLite;

            bool exists1 = false;
            bool withExtension1 = false;
            // confirm that the output file name follows the correct syntax with the proper extension
            if (!modDatabaseRoutines.FileExists(OutputPath, OutputFile, ref exists1, ref withExtension1))
            {
                string errorMessage;
                // Outside batch mode, a name that fails the check with exists1 false stops the
                // run. In batch mode the run goes on.
                if (!Globals.BatchMode && !exists1)
                {
                    errorMessage = TorroTec_Resources.Resources.OutputDataFile + " = ";
                    errorMessage = errorMessage + OutputPath + OutputFile + "\r\r";
                    errorMessage = errorMessage + TorroTec_Resources.Resources.ThisIsNotAValidFileName;
                    if (!(Globals.BatchMode))
                        MessageBox.Show(errorMessage);
                    else
                        Console.WriteLine(errorMessage);
                    e.Cancel = true;
                    return;
                }
            }
            Globals.OutputFileName = OutputFile;

            // determine input date range
            string fileFormat = Globals.BaclinkConfig.ImportFile.FileFormat ?? "";
            // For NARMS input the table name must be a year, giving 1 January to 31 December of
            // that year; a non-numeric value makes int.Parse throw.
            if (fileFormat == (BacLinkInputFileFormats.NARMS ?? ""))
            {
                startDate = Microsoft.VisualBasic.DateAndTime.DateSerial(int.Parse(options.InputTableName), 1, 1);
                EndDate = Microsoft.VisualBasic.DateAndTime.DateSerial(int.Parse(options.InputTableName), 12, 31);
            }
            else if (fileFormat == (BacLinkInputFileFormats.MIKRA_Croatia ?? ""))
            {
                if (!Globals.InputDatesDefineRange)
                {
                    // MinValue for both ends means no date range. Other formats keep the default
                    // DateTime, which is the same value.
                    startDate = DateTime.MinValue;
                    EndDate = DateTime.MinValue;
                }
                else
                {
                    startDate = Globals.InputDataStartDate;
                    EndDate = Globals.InputDataEndDate;
                }
            }
            // The names are compared without regard to case so that the import cannot overwrite
            // its own input file, since Windows paths ignore case.
            if (StringComparer.InvariantCultureIgnoreCase.Equals(InputPath + InputFile, OutputPath + OutputFile))
            {
                var errorMessage = InputPath + InputFile + "\r\n\r\n" + TorroTec_Resources.Resources.YouCannotGiveTheSameNameToBothFiles;
                if (!Globals.BatchMode)
                    MessageBox.Show(errorMessage);
                else
                    Console.WriteLine(errorMessage);
                e.Cancel = true;
                return;
            }
            // The timer is restarted, not started, so the elapsed time covers only this ImportMain
            // run.
            Globals.ConversionTimer.Restart();
            string inputTable = options.InputTableName;
            Tuple<bool, long> importResult = ImportMain(ref InputPath, ref InputFile, ref inputTable, ref startDate, ref EndDate, ref OutputPath, ref OutputFile, options.FormInstance);
            Globals.ConversionTimer.Stop();
            e.Result = importResult;
        }
    }
}
