/*
 * Loads saved application settings into shared Globals state, reports errors, and supplies small
 * form, date, font and laboratory-configuration helpers. LoadApplicationSettings first calls
 * SetDefaultApplicationPaths to reset every folder path and the recent-file arrays. It then
 * replaces each path with the saved setting when that folder exists, and pushes the saved screen
 * font onto the open forms through AdjustScreenFonts and UpdateToolStripItemFont. Most methods
 * catch exceptions and route them to SystemErrorHandler, which appends a report to a per-minute
 * log file and then shows a dialog or, in batch mode, writes to the batch log and sets a nonzero
 * exit code. The laboratory helpers edit the shared laboratory, location and institution records
 * and then save or delete configuration files.
 */
using System;
using System.ComponentModel;
using System.Data.Common;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using CALNEVIO;
using TorroTec;
using TorroTec.TorroTec_Resources;
using static Microsoft.VisualBasic.Strings;

namespace CALNEVIO;

internal static class modMiscellaneous
{
    /// <summary>
    /// Passed as the program-file label in each error report raised here; inside SystemErrorHandler
    /// its own ModuleName parameter hides this constant.
    /// </summary>
    private const string ModuleName = "modMiscellaneous";

    /// <summary>
    /// Applies the right-to-left layout and the given screen font to a form's top-level controls,
    /// their direct children, and the menu items reachable from a MenuStrip; controls nested more
    /// deeply keep their fonts.
    /// </summary>
    private static void AdjustScreenFonts(FormTemplate theForm, FontInfo theScreenFont)
    {
        // Make any dialog box be right or left aligned, as prescribed
        theForm.ApplyRightToLeftSettings();

        // Makes any strings in the program show up with the screen font
        var font_Other_converter = TypeDescriptor.GetConverter(typeof(Font));
        // For a font named Arial at size 9.5 this builds "Arial,9.5pt", which the converter on the
        // next line parses into one Font shared by all the controls below.
        var font_other_text = string.Format("{0},{1}pt", theScreenFont.TheFontName, theScreenFont.TheFontSize);
        var fntOther = (Font)font_Other_converter.ConvertFromString(font_other_text);

        foreach (Control ctrlOther in theForm.Controls)
        {
            // A blank font name or a size of exactly zero leaves the control's font unchanged.
            if (!string.IsNullOrEmpty(theScreenFont.TheFontName) && theScreenFont.TheFontSize != 0.0f)
            {
                ctrlOther.Font = fntOther;
            }

            // Only one level of nesting is visited, so a control inside a panel that sits inside a
            // group box is not updated.
            foreach (Control ctrlOther2 in ctrlOther.Controls)
            {
                if (!string.IsNullOrEmpty(theScreenFont.TheFontName) && theScreenFont.TheFontSize != 0.0f)
                {
                    ctrlOther2.Font = fntOther;
                }
            }

            // Exact type comparison, so a class derived from MenuStrip is not matched. A matched
            // menu strip receives the font even when the name and size guard above rejected it.
            if (ctrlOther.GetType() == typeof(MenuStrip))
            {
                var mstrip = (MenuStrip)ctrlOther;
                mstrip.Font = fntOther;

                foreach (ToolStripItem tsitem in mstrip.Items)
                {
                    UpdateToolStripItemFont(tsitem, fntOther);
                }
            }
        }

        // Forces a redraw so the new fonts show at once.
        theForm.Refresh();
    }

    // We need this for two-levels because some buttons are directly called right after a
    // parent but some are called after a child button is opened. We can have a child of a
    // child. So we need to check for that.
    private static void UpdateToolStripItemFont(ToolStripItem item, Font newFont)
    {
        // The item's own font is always set; recursion then walks its drop-down list to any depth.
        item.Font = newFont;
        if (item.GetType() == typeof(ToolStripMenuItem))
        {
            foreach (ToolStripItem newItem in ((ToolStripMenuItem)item).DropDownItems)
            {
                // Only ToolStripMenuItem children are visited, so separators, text boxes or combo
                // boxes inside a drop-down keep their old font.
                if (newItem.GetType() == typeof(ToolStripMenuItem))
                {
                    UpdateToolStripItemFont(newItem, newFont);
                }
            }
        }
    }

    public static void HighLightTextBox(TextBox TheTextBox)
    {
        // Selecting from position 0 over the whole text length means the next keystroke replaces
        // the entire contents.
        TheTextBox.SelectionStart = 0;
        TheTextBox.SelectionLength = Len(TheTextBox.Text);
    }

    /// <summary>
    /// Visual separator between the exception message and its stack trace in error reports.
    /// </summary>
    private static readonly string s_lineOfDashes = new('-', 100);

    /// <summary>
    /// Reports error number 0 with the message, a blank line, the dash line and the stack trace as
    /// one description, then forwards every other argument unchanged.
    /// </summary>
    public static void SystemErrorHandler(Exception ex, string SubName, string ModuleName, bool AskCancel, ref bool IfUserCancel, bool disableDialogInInteractiveMode = false)
    {
        SystemErrorHandler(0, $"{ex.Message}\r\n\r\n{s_lineOfDashes}\r\n\r\n{ex.StackTrace}", SubName, ModuleName, AskCancel,
            ref IfUserCancel, disableDialogInInteractiveMode);
    }

    /// <summary>
    /// IfUserCancel is only written when a dialog with AskCancel is shown or in batch mode; when
    /// the dialog is suppressed in interactive mode the method returns after logging, with
    /// IfUserCancel and Globals.CancelAnalysis untouched.
    /// </summary>
    public static void SystemErrorHandler(int errorNumber, string errorMessage, string SubName, string ModuleName, bool AskCancel, ref bool IfUserCancel, bool disableDialogInInteractiveMode = false)
    {
        // Set before anything that can throw, so the flag stays set even if writing the log fails.
        Globals.s_errorEncounteredDuringAnalysis = true;

        // The empty strings produce blank lines that split the report into error, location and
        // build-information groups.
        var str = string.Join("\r\n", new[]
        {
            $"Error number = {errorNumber}", $"Error description = {errorMessage}", string.Empty, $"Subroutine = {SubName}",
            $"Program file = {ModuleName}", string.Empty, $"{Resources.BuildDate} = {TorroTec.Properties.Resources.NonTranslatedResources.BuildDate}, {SystemInfo.GetSystemArchitecture()}-bit"
        });
        // The configuration path and file name are joined with no separator, so the path is
        // expected to end with one.
        if (!string.IsNullOrEmpty(Globals.Laboratory.ConfigurationFile)) str += "\r\n" + $"Configuration file: {Globals.s_applicationConfigPath}{Globals.Laboratory.ConfigurationFile}";
        if (!string.IsNullOrEmpty(Globals.Analysis.MacroFileName)) str += "\r\n" + $"Macro file: {Globals.Analysis.MacroFileName}";
        // The yyyyMMdd_HHmm stamp gives one file name per minute; with the append flag below,
        // every error raised in the same minute lands in the same file.
        var fileName = $"{Globals.ApplicationPath}ErrorLog_{DateTime.Now.ToInvarientString("yyyyMMdd_HHmm")}.txt";
        using (var SW = new StreamWriter(fileName, true))
        {
            SW.WriteLine();
            SW.WriteLine("ERROR REPORT");
            SW.WriteLine(str);
            SW.WriteLine();

            // If we are in a data analysis, then save macro expert parameters to error log.
            if (Globals.s_calnevioSection == "DATA ANALYSIS" && Globals.s_analysisRunning)
            {
                // One-element rule array passed by ref, so the callee may replace it.
                var gstrRuleRecord = new ExpertRule[1];
                // A struct whose fields must all be assigned before it can be passed by ref, so
                // any field added to the type must also be set here.
                MacroSaveSelections TheMacroToSave;
                TheMacroToSave.Laboratory = true;
                TheMacroToSave.AnalysisType = true;
                TheMacroToSave.Organisms = true;
                TheMacroToSave.Isolates = true;
                TheMacroToSave.DataFiles = true;
                TheMacroToSave.Output = true;
                TheMacroToSave.IsolateAlerts = true;
                if (!string.IsNullOrEmpty(Globals.Analysis.MacroFileName)) SW.WriteLine("Macro = " + Globals.Analysis.MacroFilePath + Globals.Analysis.MacroFileName);
                // Locals are needed because the callee takes these arguments by ref.
                var section = "MACROS";
                var note = "";
                // Writes the macro and expert-rule settings into the same open log stream, so they
                // follow the report in the file.
                modAnalysisRoutines.ExpertRules.SaveMacroExpertRulesParameters(ref section, SW, ref note, ref TheMacroToSave, ref gstrRuleRecord);
            }
        }

        // Appended after the log file is closed, so the support text appears only in the dialog or
        // batch log, not in the error log file.
        str += "\r\n" + Resources.IfYouContinueToEncounterThisErrorPleaseInformUsOfTheErrorDetails + "\r\n\r\n";
        str += "Example Lab Support" + "\r\n" + "help@support.example";
        // Batch mode never shows a dialog; interactive mode shows one unless the caller suppressed
        // it.
        if (!Globals.s_batchMode)
        {
            if (!disableDialogInInteractiveMode)
            {
                // The dialog receives the full report, the log file name and the combined
                // configuration file path, with AskCancel passed on.
                using var frmErrors = new ErrorDialog(str, fileName, DatabaseHelper.NullSafeString(Globals.s_applicationConfigPath) + DatabaseHelper.NullSafeString(Globals.Laboratory.ConfigurationFile), AskCancel);
                var dlrResult = frmErrors.ShowDialog();

                if (AskCancel)
                {
                    // OK is read as a request to stop, so both the global and the caller's cancel
                    // flag are set; any other result clears IfUserCancel and leaves the global
                    // flag alone.
                    if (dlrResult == DialogResult.OK)
                    {
                        Globals.s_userRequestedCancellation = true;
                        IfUserCancel = true;
                        return;
                    }

                    IfUserCancel = false;
                    return;
                }

                // Without AskCancel every shown error cancels the analysis, while IfUserCancel
                // keeps the value the caller passed in.
                Globals.CancelAnalysis = true;
            }
        }
        else
        {
            // Appends the full report, support text included, to the session log in the temporary
            // folder, then cancels the analysis and sets exit code 1.
            using (var SW = new StreamWriter(Globals.TemporaryFilesPath + Globals.CalnevioBatchLogFileSession, true)) SW.WriteLine(str);
            Globals.CancelAnalysis = true;
            IfUserCancel = true;
            Globals.s_batchModeExitCode = 1;
        }
    }

    /// <summary>
    /// An empty or whitespace-only box is accepted as is. Text the VB date parser accepts is
    /// rewritten with the d-MMM-yyyy pattern; anything else shows a message, clears the box and
    /// returns focus so the user must re-enter it.
    /// </summary>
    public static void CheckDateText(TextBox TheTextBox)
    {
        try
        {
            if (!string.IsNullOrWhiteSpace(TheTextBox.Text))
            {
                if (!Information.IsDate(TheTextBox.Text))
                {
                    Interaction.MsgBox(Resources.YouHaveNotEnteredAValidDate + "\r\n" + Resources.PleaseReEnter, MsgBoxStyle.OkOnly);
                    TheTextBox.Text = string.Empty;
                    TheTextBox.Focus();
                }
                else
                {
                    TheTextBox.Text = Conversions.ToDate(TheTextBox.Text).ToInvarientString("d-MMM-yyyy");
                }
            }
        }
        catch
        {
            // The catch has no exception variable, so the number and description come from the VB
            // Err object and go through the numeric overload.
            var IfUserCancel = false;
            SystemErrorHandler(Information.Err().Number, Information.Err().Description, "CheckDateText", ModuleName, false, ref IfUserCancel);
        }
    }

    /// <summary>
    /// OkCancel (1) combined with AbortRetryIgnore (2) gives 3, the YesNoCancel button set, plus
    /// the Question icon (32). The result is the MsgBoxResult as an int: Yes is 6, No is 7 and
    /// Cancel is 2.
    /// </summary>
    public static int QuerySave(string CurrentTitle)
    {
        return (int)Interaction.MsgBox(Resources.DoYouWantToSaveTheChanges, MsgBoxStyle.Question | MsgBoxStyle.OkCancel | MsgBoxStyle.AbortRetryIgnore, CurrentTitle);
    }

    public static void WarningMsg(string TheMessage, string caption = "")
    {
        // A null, empty or whitespace caption falls back to the software title resource.
        if (string.IsNullOrWhiteSpace(caption)) caption = TorroTec.Properties.Resources.NonTranslatedResources.CALNEVIO_SoftwareTitle;
        MessageBox.Show(TheMessage, caption, MessageBoxButtons.OK);
    }

    // This sub initializes and loads the application settings.
    public static bool LoadApplicationSettings()
    {
        // Returns true once every setting has been applied; on any exception it reports the error
        // and returns false, leaving whatever was already assigned or saved in place.
        try
        {
            // Runs first so the recent-file arrays and the temporary files path are set up and
            // every path has a value before saved settings override it.
            SetDefaultApplicationPaths();

            // get message language
            if (!string.IsNullOrEmpty(Properties.Settings.Default.MessagesCultureCode) && !string.IsNullOrEmpty(Properties.Settings.Default.DefaultDateFormat))
            {
                // The culture changes only when both a culture code and a date format were saved.
                CALNEVIO_Main.SetApplicationCulture(Properties.Settings.Default.MessagesCultureCode, Properties.Settings.Default.DefaultDateFormat,
                    Properties.Settings.Default.DateFormatFourDigitYear);
            }


            // Retrieve the application paths from the application settings and make sure they exist. If they do not exist, reset to the defaults
            Globals.s_applicationDataPathDefault = Properties.Settings.Default.DataPath;
            // An empty setting or a folder that no longer exists falls back to the Data folder
            // under the application path, and the fallback is saved at once; the fallback folder
            // itself is not checked or created. The same pattern repeats for each path below.
            if (string.IsNullOrEmpty(Globals.s_applicationDataPathDefault) || !Directory.Exists(Globals.s_applicationDataPathDefault))
            {
                Globals.s_applicationDataPathDefault = Path.GetFullPath(Globals.ApplicationPath + @"Data\");
                Properties.Settings.Default.DataPath = Globals.s_applicationDataPathDefault;
                Properties.Settings.Default.Save();
            }

            // Only the data path goes through UsePath here; the other paths are only normalized.
            Globals.s_applicationDataPathDefault = Path.GetFullPath(CALNEVIO_Main.UsePath(ref Globals.s_applicationDataPathDefault).FixPathName());

            Globals.s_applicationConfigPath = Properties.Settings.Default.ConfigurationPath;
            // The configuration path falls back to the application folder itself rather than a
            // subfolder.
            if (string.IsNullOrEmpty(Globals.s_applicationConfigPath) || !Directory.Exists(Globals.s_applicationConfigPath))
            {
                Globals.s_applicationConfigPath = Path.GetFullPath(Globals.ApplicationPath);
                Properties.Settings.Default.ConfigurationPath = Globals.s_applicationConfigPath;
                Properties.Settings.Default.Save();
            }

            Globals.s_applicationConfigPath = Path.GetFullPath(Globals.s_applicationConfigPath.FixPathName());

            Globals.s_applicationOutputPathDefault = Properties.Settings.Default.OutputPath;
            if (string.IsNullOrEmpty(Globals.s_applicationOutputPathDefault) || !Directory.Exists(Globals.s_applicationOutputPathDefault))
            {
                Globals.s_applicationOutputPathDefault = Path.GetFullPath(Globals.ApplicationPath + @"Output\");
                Properties.Settings.Default.OutputPath = Globals.s_applicationOutputPathDefault;
                Properties.Settings.Default.Save();
            }

            Globals.s_applicationOutputPathDefault = Path.GetFullPath(Globals.s_applicationOutputPathDefault.FixPathName());

            Globals.s_applicationMacroPathDefault = Properties.Settings.Default.MacroPath;
            if (string.IsNullOrEmpty(Globals.s_applicationMacroPathDefault) || !Directory.Exists(Globals.s_applicationMacroPathDefault))
            {
                Globals.s_applicationMacroPathDefault = Path.GetFullPath(Globals.ApplicationPath + @"Macros\");
                Properties.Settings.Default.MacroPath = Globals.s_applicationMacroPathDefault;
                Properties.Settings.Default.Save();
            }

            Globals.s_applicationMacroPathDefault = Path.GetFullPath(Globals.s_applicationMacroPathDefault.FixPathName());

            Globals.s_applicationCodePath = Properties.Settings.Default.CodePath;
            if (string.IsNullOrEmpty(Globals.s_applicationCodePath) || !Directory.Exists(Globals.s_applicationCodePath))
            {
                Globals.s_applicationCodePath = Path.GetFullPath(Globals.ApplicationPath + @"Codes\");
                Properties.Settings.Default.CodePath = Globals.s_applicationCodePath;
                Properties.Settings.Default.Save();
            }

            Globals.s_applicationCodePath = Path.GetFullPath(Globals.s_applicationCodePath.FixPathName());

            Globals.s_applicationLanguagePath = Properties.Settings.Default.LanguagePath;
            if (string.IsNullOrEmpty(Globals.s_applicationLanguagePath) || !Directory.Exists(Globals.s_applicationLanguagePath))
            {
                Globals.s_applicationLanguagePath = Path.GetFullPath(Globals.ApplicationPath + @"Language\");
                Properties.Settings.Default.LanguagePath = Globals.s_applicationLanguagePath;
                Properties.Settings.Default.Save();
            }

            Globals.s_applicationLanguagePath = Path.GetFullPath(Globals.s_applicationLanguagePath.FixPathName());

            Globals.s_applicationDocumentPath = Properties.Settings.Default.DocumentPath;
            if (string.IsNullOrEmpty(Globals.s_applicationDocumentPath) || !Directory.Exists(Globals.s_applicationDocumentPath))
            {
                Globals.s_applicationDocumentPath = Path.GetFullPath(Globals.ApplicationPath + @"Documents\");
                Properties.Settings.Default.DocumentPath = Globals.s_applicationDocumentPath;
                Properties.Settings.Default.Save();
            }

            Globals.s_applicationDocumentPath = Path.GetFullPath(Globals.s_applicationDocumentPath.FixPathName());


            var recentDataFiles = Properties.Settings.Default.RecentDataFiles;

            if (recentDataFiles != null)
            {
                // At most four recent files are read, filling indices 1 to 4 of the five-slot
                // arrays, so index 0 stays empty. With three saved files tmpEnd is 3, and index 4
                // keeps the null left by SetDefaultApplicationPaths.
                int tmpLast = 1, tmpEnd = Math.Min(recentDataFiles.Count, 4);

                for (var i = tmpLast; i <= tmpEnd; i++)
                {
                    var pathName = string.Empty;
                    var fileName = string.Empty;

                    // Saved entries are zero-based while the global arrays are used from index 1,
                    // hence i - 1.
                    modDatabaseTools.ExtractFileNamePath(recentDataFiles[i - 1], ref pathName, ref fileName, Globals.s_applicationDataPathDefault);

                    Globals.s_previousDataFilePaths[i] = Path.GetFullPath(pathName);
                    Globals.s_previousDataFileNames[i] = Path.GetFileName(fileName);
                }
            }

            // Every open form is cast to FormTemplate, so any other form type in
            // Application.OpenForms raises an exception that is reported and makes this method
            // return false.
            Globals.s_screenFont = FontInfo.FontInfoFromFont(Properties.Settings.Default.SysScreenFont);
            FormTemplate.ScreenFont = Properties.Settings.Default.SysScreenFont;
            foreach (var form in Application.OpenForms)
                AdjustScreenFonts((FormTemplate)(Form)form, Globals.s_screenFont);

            // Report and printer fonts are only stored here; nothing in this method applies them.
            Globals.s_clinicalReportsFont = FontInfo.FontInfoFromFont(Properties.Settings.Default.ClinicalReportsFont);
            Globals.s_analysisReportsFont = FontInfo.FontInfoFromFont(Properties.Settings.Default.AnalysisReportsFont);
            Globals.s_printerAnalysisFont = FontInfo.FontInfoFromFont(Properties.Settings.Default.PrinterAnalysisFont);
            Globals.s_printerReportFont = FontInfo.FontInfoFromFont(Properties.Settings.Default.PrinterReportFont);


            Globals.Laboratory.Caliper = Properties.Settings.Default.Caliper;

            Globals.s_antibioticCodes = Properties.Settings.Default.AntibioticCodes;

            // The current working paths start as copies of the defaults, and the session's last
            // path starts at the data folder.
            Globals.s_applicationDataPathCurrent = Path.GetFullPath(Globals.s_applicationDataPathDefault);
            Globals.s_applicationOutputPathCurrent = Path.GetFullPath(Globals.s_applicationOutputPathDefault);
            Globals.s_applicationMacroPathCurrent = Path.GetFullPath(Globals.s_applicationMacroPathDefault);
            Globals.s_sessionLastPath = Globals.s_applicationDataPathCurrent;

            return true;
        }
        catch (Exception ex)
        {
            var userCancel = false;
            SystemErrorHandler(ex, "LoadApplicationSettings", ModuleName, false, ref userCancel);
            return false;
        }
    }

    /// <summary>
    /// The first line of the file names the current institution; each later line is split on commas
    /// and kept only when the parsed array's upper bound is 4, with index 1 the institution, 2 the
    /// data path, 3 the output path and 4 the macros path. An empty file adds nothing and returns
    /// true; an unreadable one is reported and returns false.
    /// </summary>
    public static bool ReadInstitutionINIFile(ref InstitutionPaths[] institutionPaths, ref int currentIndex, string fileName)
    {
        var FirstLine = default(bool);
        var InstitutionPaths_Line = string.Empty;
        var Install_Array = Array.Empty<string>();
        var currentInstitution = string.Empty;

        try
        {
            using (var SR = new StreamReader(Globals.ApplicationPath + fileName))
            {
                FirstLine = true;
                while (!SR.EndOfStream)
                {
                    InstitutionPaths_Line = SR.ReadLine();
                    if (FirstLine)
                    {
                        currentInstitution = InstitutionPaths_Line;
                        FirstLine = false;
                    }
                    else
                    {
                        Install_Array = new string[2];
                        var counter = 0;
                        TorroTec.Misc.ParseDelimitedLine(InstitutionPaths_Line, ",", true, ref counter, ref Install_Array, 0, true);
                        // NB The indices here are different from the VB6 version, which had 1-based arrays
                        if (Information.UBound(Install_Array, 1) == 4)
                        {
                            // Grows the array by one: with an upper bound of 0 (length 1) it
                            // becomes length 2 and the new entry sits at index 1, so index 0 is
                            // never filled here.
                            Array.Resize(ref institutionPaths, Information.UBound(institutionPaths, 1) + 1 + 1);
                            // Ref local, so the assignments below write straight into the array
                            // element.
                            ref var instPath = ref institutionPaths[Information.UBound(institutionPaths, 1)];
                            instPath.Institution = Install_Array[1];
                            // Case-insensitive match; if several entries match the last one wins,
                            // and if none do, currentIndex keeps the caller's value.
                            if (currentInstitution.NullSafeUpperInvariant() == instPath.Institution.NullSafeUpperInvariant())
                            {
                                currentIndex = Information.UBound(institutionPaths, 1);
                            }

                            instPath.DataPath = CALNEVIO_Main.UsePath(ref Install_Array[2]).FixPathName();
                            instPath.OutputPath = CALNEVIO_Main.UsePath(ref Install_Array[3]).FixPathName();
                            instPath.MacrosPath = CALNEVIO_Main.UsePath(ref Install_Array[4]).FixPathName();
                        }
                    }
                }
            }

            return true;
        }
        catch (Exception ex)
        {
            var userCancel = false;
            SystemErrorHandler(ex, "ReadInstitutionINIFile", ModuleName, false, ref userCancel);
            return false;
        }
    }

    // Set the default application paths
    public static void SetDefaultApplicationPaths()
    {
        // Local functions are needed because UsePath takes its argument by ref, which a
        // concatenated expression cannot be.
        static string localUsePath()
        {
            var normalPath = Globals.ApplicationPath + @"Data\";
            return CALNEVIO_Main.UsePath(ref normalPath);
        }

        static string localUsePath1()
        {
            var normalPath = Globals.ApplicationPath + @"Output\";
            return CALNEVIO_Main.UsePath(ref normalPath);
        }

        static string localUsePath2()
        {
            var normalPath = Globals.ApplicationPath + @"Macros\";
            return CALNEVIO_Main.UsePath(ref normalPath);
        }

        static string localUsePath3()
        {
            var normalPath = Globals.ApplicationPath + @"Codes\";
            return CALNEVIO_Main.UsePath(ref normalPath);
        }

        static string localUsePath4()
        {
            var normalPath = Globals.ApplicationPath + @"Language\";
            return CALNEVIO_Main.UsePath(ref normalPath);
        }

        static string localUsePath5()
        {
            var normalPath = Globals.ApplicationPath + @"Documents\";
            return CALNEVIO_Main.UsePath(ref normalPath);
        }

        static string localUsePath6()
        {
            var normalPath = Globals.ApplicationPath + @"Temp\";
            return CALNEVIO_Main.UsePath(ref normalPath);
        }

        // initialize previous file array
        Globals.s_previousDataFilePaths = new string[4 + 1];
        // Five slots, indices 0 to 4, matching the use from index 1 in LoadApplicationSettings.
        Globals.s_previousDataFileNames = new string[4 + 1];

        // Only indices 0 to 3 are cleared; index 4 stays null until a fourth recent file is
        // loaded.
        for (var i = 0; i <= 3; i++)
        {
            Globals.s_previousDataFilePaths[i] = string.Empty;
            Globals.s_previousDataFileNames[i] = string.Empty;
        }

        // The configuration path is the application folder itself; every other default is a named
        // subfolder.
        Globals.s_applicationConfigPath = Path.GetFullPath(Globals.ApplicationPath);
        Globals.s_applicationDataPathDefault = Path.GetFullPath(localUsePath());
        Globals.s_applicationOutputPathDefault = Path.GetFullPath(localUsePath1());
        Globals.s_applicationMacroPathDefault = Path.GetFullPath(localUsePath2());
        Globals.s_applicationCodePath = Path.GetFullPath(localUsePath3());
        Globals.s_applicationLanguagePath = Path.GetFullPath(localUsePath4());
        Globals.s_applicationDocumentPath = Path.GetFullPath(localUsePath5());

        // The temporary path is only set here, so LoadApplicationSettings relies on this call for
        // it.
        Globals.SetTemporaryFilesPath(Path.GetFullPath(localUsePath6()));
    }

    public static int TextHeight(string target, Font TheFont)
    {
        // A new Font is built from name and size alone, so bold, italic and other styles are
        // dropped and the text is measured in the regular style.
        var tsize = TextRenderer.MeasureText(target, new Font(TheFont.Name, TheFont.Size));
        return tsize.Height;
    }

    public static int TextWidth(string target, Font TheFont)
    {
        // Same measurement as TextHeight, returning the width instead.
        var tsize = TextRenderer.MeasureText(target, new Font(TheFont.Name, TheFont.Size));
        return tsize.Width;
    }

    public static decimal RoundedLog2(decimal n)
    {
        // Base-2 log through base-10 logs, rounded with Math.Round's default to-even rule: 8 gives
        // 3, 6 gives 2.585 and so 3, 12 gives 3.585 and so 4. Zero gives negative infinity and a
        // negative input gives NaN; both make the decimal cast throw OverflowException.
        return (decimal)Math.Round(Math.Log10((double)n) / Math.Log10(2.0));
    }

    public static void DisplaySaTScanMessageBox()
    {
        // Shows the trademark notice resource with an OK button only.
        MessageBox.Show(Resources.SaTScanTrademarkMessage, TorroTec.Properties.Resources.NonTranslatedResources.SaTScan, MessageBoxButtons.OK);
    }


    /// <summary>
    /// Shows the create-or-copy dialog in copy mode; if the user confirms a new laboratory, the
    /// shared laboratory takes the new country, name, code and lab-type flags, each location and
    /// institution tied to the old code moves to the new one, and the configuration is saved.
    /// Errors are reported and swallowed.
    /// </summary>
    public static void CopyTheCurrentLaboratoryConfiguration(Form parentForm)
    {
        try
        {
            var oldLab = string.Empty;
            var labChanged = false;
            // The dialog is disposed at the end of this block, so its values are copied out before
            // the records are updated.
            using (var frmCreate = new CreateOrCopyExistingLaboratory())
            {
                frmCreate.p_CopyOrCreate = SpecialLabTypes.Copy;
                FormHelper.ShowModalChild(parentForm, frmCreate, false, FormStartPosition.CenterParent);
                if (frmCreate.p_MakeNewLaboratory)
                {
                    labChanged = true;
                    oldLab = Globals.Laboratory.LaboratoryCode;
                    Globals.Laboratory.CountryCode = frmCreate.p_NewCountryCode;
                    Globals.Laboratory.LaboratoryName = frmCreate.p_NewLaboratoryName;
                    Globals.Laboratory.LaboratoryCode = frmCreate.p_NewLaboratoryCode;
                    Globals.Laboratory.HumanLab = frmCreate.p_HumanLab;
                    Globals.Laboratory.AnimalLab = frmCreate.p_AnimalLab;
                    Globals.Laboratory.FoodLab = frmCreate.p_FoodLab;
                    Globals.Laboratory.EnvironmentalLab = frmCreate.p_EnvironmentalLab;
                }
            }

            if (labChanged)
            {
                // Starts at 1, so element 0 of the location array is never examined.
                for (int i = 1, loopTo = Information.UBound(Globals.s_locations, 1); i <= loopTo; i++)
                {
                    ref var loc = ref Globals.s_locations[i];
                    // Compared in lower case on both sides, and the new code is stored lower-cased
                    // as well.
                    if (loc.LocationInstitution.SmartLowerCase() == oldLab.SmartLowerCase())
                        loc.LocationInstitution = Globals.Laboratory.LaboratoryCode.SmartLowerCase();
                }

                for (int i = 1, loopTo1 = Information.UBound(Globals.s_institutions, 1); i <= loopTo1; i++)
                {
                    ref var inst = ref Globals.s_institutions[i];
                    if (inst.Code.SmartLowerCase() == oldLab.SmartLowerCase())
                    {
                        // Institutions also take the new laboratory name as their display text.
                        inst.Code = Globals.Laboratory.LaboratoryCode.SmartLowerCase();
                        inst.Text = Globals.Laboratory.LaboratoryName;
                    }
                }

                modConfigurationRoutines.SaveConfigurationFile(false);
            }
        }
        catch (Exception ex)
        {
            var usercancel = false;
            SystemErrorHandler(ex, "CopyTheCurrentLaboratoryConfiguration", ModuleName, false, ref usercancel);
        }
    }

    /// <summary>
    /// Deletes the named file from the configuration folder only after the user answers Yes,
    /// returning true; any other answer returns false. Exceptions from File.Delete are not caught
    /// here and reach the caller.
    /// </summary>
    public static bool DeleteTheCurrentLaboratoryConfiguration(string configFileToDelete)
    {
        if (MessageBox.Show(configFileToDelete + ":  " + Resources.DoYouWantToDeleteThisLaboratory, Resources.Confirm, MessageBoxButtons.YesNo) == DialogResult.Yes)
        {
            File.Delete(Globals.s_applicationConfigPath + configFileToDelete);
            return true;
        }

        return false;
    }

}
