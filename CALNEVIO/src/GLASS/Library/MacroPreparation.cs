using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace CALNEVIO.GLASS.Library
{
    // This code generation class is used to pre-process the macro template based on the selected reports
    internal class MacroPreparation
    {

        // We need a composite data structure to keep all info together
        public class AnalysisFiles
        {
            /// <summary>
            /// The constructor keeps the caller's lists themselves, so later changes to them show
            /// through. The properties return copies, so changes made through them do not affect
            /// these lists.
            /// </summary>
            private readonly List<string> _analysisMacros;
            private readonly List<TorroTec.FileNameInfo> _dataFiles;

            public AnalysisFiles(string analysisReportFile_, string sqliteDatabase_, List<string> analysisMacroList, List<TorroTec.FileNameInfo> dataFiles_)
            {
                AnalysisReportFile = analysisReportFile_;
                SQLiteDatabase = sqliteDatabase_;
                _analysisMacros = analysisMacroList;
                _dataFiles = dataFiles_;
            }

            public string AnalysisReportFile { get; private set; }

            public string SQLiteDatabase { get; private set; }


            public List<string> AnalysisMacros => _analysisMacros.ToList();

            public List<TorroTec.FileNameInfo> DataFiles => _dataFiles.ToList();
        }

        public static AnalysisFiles CreateReportAndMacros(TorroTec.FileNameInfo[] dataFiles, List<string> macroList)
        {
            // The template path is joined by plain concatenation, so
            // ApplicationGLASSMacroTemplatePath must end with a path separator.
            var reportTemplate = Globals.ApplicationGLASSMacroTemplatePath + MacroTemplates.GLASS_Report;

            //This is a public exposed function that may be triggered by developers, so it should really
            //not occur, but we should have this check nevertheless.
            if (macroList == null || macroList.Count == 0)
                throw new ArgumentException(TorroTec.TorroTec_Resources.Resources.NoMacrosWereSelected);

            if (!File.Exists(reportTemplate))
                throw new FileNotFoundException(TorroTec.Properties.Resources.NonTranslatedResources.GLASS + "\t" + TorroTec.TorroTec_Resources.Resources.ReportTemplateNotFound);

            // The data files are passed with the primary data file first - so we need to remove
            // that one before sending the collection, because I coded the rest of the code
            // to take remaining data files as input
            var remainingDataFiles = dataFiles.Skip(1).ToList();
            

            var analysisFiles = new AnalysisFiles(
                    GenerateNewReportFileName(Globals.TemporaryFilesPath),
                    GenerateNewSQLiteFileName(Globals.TemporaryFilesPath),
                    macroList,
                    remainingDataFiles); 
            // Slot 0 of s_labDataFields is unused, so it is skipped. The results decide whether
            // the macros break results down by age and by admission year.
            GenerateReportAndMacros(analysisFiles, reportTemplate,    Globals.s_labDataFields.Skip(1).Any(df => (df.dbName ?? "") == ( TorroTec.CommonFields.Location.DateOfAdmission ?? "")), Globals.s_labDataFields.Skip(1).Any(df => (df.dbName ?? "") == (TorroTec.CommonFields.Origin.Age ?? "")));

            return analysisFiles;
        }

        private static void GenerateReportAndMacros(AnalysisFiles analysisFiles, string reportTemplate,  bool dateOfAdmissionFieldPresent, bool ageFieldPresent)
        {

            var dataFilesForMacros = GenerateDataFileList(analysisFiles.DataFiles);


            using (var reportStream = new StreamReader(reportTemplate))
            {
                using (var newReportStream = new StreamWriter(analysisFiles.AnalysisReportFile))
                {
                    while (!reportStream.EndOfStream)
                    {
                        var textLine = reportStream.ReadLine();
                        // The marker has to fill the whole line to match. That line is replaced by
                        // the paths of the generated macros, one per line. For example, 2 macros
                        // give "a.mcr", a newline, then "b.mcr".
                        if ((textLine ?? "") == (MacroTemplateKeys.MacroList ?? ""))
                        {
                            List<string> macroFileList = new List<string>();
                            foreach (var item in analysisFiles.AnalysisMacros)
                            {
                                PopulateMacro(dataFilesForMacros,  analysisFiles.SQLiteDatabase, item, macroFileList,  dateOfAdmissionFieldPresent, ageFieldPresent);
                            }
                            // Aggregate with no seed throws on an empty list. It is safe here
                            // because CreateReportAndMacros rejects an empty macro list before
                            // this point.
                            textLine = macroFileList.Aggregate((prev, thisMacro) => $"{prev}{Environment.NewLine}{thisMacro}");
                        }

                        newReportStream.WriteLine(textLine);
                    }
                }
            }
        }

        /// <summary>
        /// newAccessFile receives the SQLite database path, and that path is put into each macro.
        /// </summary>
        private static void PopulateMacro(string dataFileList,  string newAccessFile, string macroTemplate, List<string> macroFileList, bool dateOfAdmissionFieldPresent, bool ageFieldPresent)
        {
            var macroFile = string.Format("{0}{1}", Globals.ApplicationGLASSMacroTemplatePath, macroTemplate);
            var newMacro = GenerateNewMacroFileName(Globals.TemporaryFilesPath);
            macroFileList.Add(newMacro);
            using (StreamReader macroStream = new StreamReader(macroFile))
            {
                using (StreamWriter newMacroStream = new StreamWriter(newMacro))
                {
                    while (!macroStream.EndOfStream)
                    {
                        var sLine = macroStream.ReadLine();
                        // Every key is replaced on every line, so one template line may hold more
                        // than one key.
                        sLine = sLine.Replace(MacroTemplateKeys.LabFile, Globals.Laboratory.ConfigurationFile);
                        sLine = sLine.Replace(MacroTemplateKeys.DataFiles, dataFileList);
                        sLine = sLine.Replace(MacroTemplateKeys.SQLiteFileFullPath, newAccessFile);
                        // When the field is missing, the key is removed and no age or year breakdown
                        // is added.
                        sLine = sLine.Replace(MacroTemplateKeys.Age, ageFieldPresent ? "+AGE" : string.Empty);
                        sLine = sLine.Replace(MacroTemplateKeys.DateOfAdmission, Microsoft.VisualBasic.Interaction.IIf(dateOfAdmissionFieldPresent, "+DATE_ADMIS by Year", string.Empty).ToString());

                        newMacroStream.WriteLine(sLine);
                    }
                }
            }
        }

        /// <summary>
        /// Each name is a fresh GUID in the temporary folder, with the file registered in
        /// s_tempFiles. The path must end with a separator.
        /// </summary>
        private static string GenerateNewReportFileName(string path)
        {
            var tempFile = $"{path}{GenerateNewGuid()}.rpt";
            TorroTec.FileHelper.AddTempFile(Path.GetFileName(tempFile), Globals.s_tempFiles, Globals.TemporaryFilesPath, null, false);
            return tempFile;
        }

        private static string GenerateNewMacroFileName(string path)
        {
            var tempFile = $"{path}{GenerateNewGuid()}.mcr";
            TorroTec.FileHelper.AddTempFile(Path.GetFileName(tempFile), Globals.s_tempFiles, Globals.TemporaryFilesPath, null, false);
            return tempFile;
        }

        private static string GenerateNewSQLiteFileName(string path)
        {
            var tempFile = $"{path}{GenerateNewGuid()}.sqlite";
            TorroTec.FileHelper.AddTempFile(Path.GetFileName(tempFile), Globals.s_tempFiles, Globals.TemporaryFilesPath, null, false);
            return tempFile;
        }



        private static string GenerateNewGuid()
        {
            return Guid.NewGuid().ToString();
        }

        private static string GenerateDataFileList(List<TorroTec.FileNameInfo> dataFiles)
        {
            // Builds one "Data file = ..." line per file, each ending in a newline. An empty list
            // gives an empty string, so the key in the macro is simply removed.
            return dataFiles.Aggregate(string.Empty, (prev, thisFile) => $"{prev}Data file = \"{thisFile.FilePath}{thisFile.FileName}\"{Environment.NewLine}");
        }
    }
}
