/*
 * Prepares a GLASS analysis run by writing a report file and one macro file per chosen macro
 * template, all under freshly named temporary files. CreateReportAndMacros checks its inputs,
 * picks GUID-based names for the report and SQLite paths, and registers them as temporary files.
 * GenerateReportAndMacros then copies the report template and swaps its macro-list line for the
 * paths of the macros that PopulateMacro writes. PopulateMacro fills each macro template's
 * placeholders with the configuration file, data file list, SQLite path and date-of-admission
 * grouping. The resulting paths are returned in an AnalysisFiles object.
 */
#region

using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.TorroTec_Resources;

#endregion

namespace CALNEVIO.GLASS.Library
{
    internal class MacroPreparation
    {
        /// <summary>
        /// Copies the report template line by line. Only a line exactly equal to the macro-list key
        /// is replaced; every other line is written unchanged.
        /// </summary>
        private static void GenerateReportAndMacros(AnalysisFiles analysisFiles, string reportTemplate,
            bool dateOfAdmissionFieldPresent)
        {
            var dataFileList = GenerateDataFileList(analysisFiles.DataFiles);
            using (var reportTemplateReader = new StreamReader(reportTemplate))
            {
                using (var reportWriter = new StreamWriter(analysisFiles.AnalysisReportFile))
                {
                    while (!reportTemplateReader.EndOfStream)
                    {
                        var thisLine = reportTemplateReader.ReadLine();
                        if (thisLine == MacroTemplateKeys.MacroList)
                        {
                            var macroAggregateList = new List<string>();
                            foreach (var thisMacro in analysisFiles.AnalysisMacros)
                            {
                                PopulateMacro(dataFileList, analysisFiles.SQLiteDatabase, thisMacro,
                                    macroAggregateList, dateOfAdmissionFieldPresent);
                            }

                            // Aggregate without a seed throws on an empty list. The list cannot be
                            // empty here, because CreateReportAndMacros rejects an empty macro
                            // list and PopulateMacro adds one path per macro.
                            thisLine = macroAggregateList.Aggregate((prev, thisMacro) =>
                                string.Format("{0}{1}{2}", prev, "\r\n", thisMacro));
                        }

                        reportWriter.WriteLine(thisLine);
                    }
                }
            }
        }

        /// <summary>
        /// Writes one filled-in macro into a new temporary .mcr file and appends its path to
        /// macroFileList. The caller then joins those paths into the report.
        /// </summary>
        private static void PopulateMacro(string dataFileList, string newAccessFile, string macroTemplate,
            List<string> macroFileList, bool dateOfAdmissionFieldPresent)
        {
            // The template path is joined with plain concatenation, so it must already end with a
            // directory separator. The same holds for TemporaryFilesPath in the name generators.
            var input = string.Format("{0}{1}", Globals.ApplicationGLASSMacroTemplatePath, macroTemplate);

            var output = GenerateNewMacroFileName(Globals.TemporaryFilesPath);
            macroFileList.Add(output);

            using (var macroTemplateReader = new StreamReader(input))
            {
                using (var macroWriter = new StreamWriter(output))
                {
                    while (!macroTemplateReader.EndOfStream)
                    {
                        var thisLine = macroTemplateReader.ReadLine();
                        thisLine = thisLine.Replace(MacroTemplateKeys.LabFile, Globals.Laboratory.ConfigurationFile);
                        thisLine = thisLine.Replace(MacroTemplateKeys.DataFiles, dataFileList);
                        thisLine = thisLine.Replace(MacroTemplateKeys.SQLiteFileFullPath, newAccessFile);
                        // When the field is present, the placeholder becomes "+DATE_ADMIS by
                        // Year"; otherwise the placeholder is removed.
                        thisLine = thisLine.Replace(MacroTemplateKeys.DateOfAdmission,
                            Interaction.IIf(dateOfAdmissionFieldPresent, "+DATE_ADMIS by Year", string.Empty).ToString());

                        macroWriter.WriteLine(thisLine);
                    }
                }
            }
        }

        /// <summary>
        /// Builds a unique name with a GUID and an .rpt extension. Only the file name is
        /// registered, together with the temporary folder, so the file is cleaned up later.
        /// </summary>
        private static string GenerateNewReportFileName(string path)
        {
            var result = string.Format("{0}{1}.rpt", path, GenerateNewGuid());

            //Register the RPT as a temp file so that it is deleted afterwards
            FileHelper.AddTempFile(Path.GetFileName(result), Globals.s_tempFiles, Globals.TemporaryFilesPath);
            return result;
        }

        private static string GenerateNewMacroFileName(string path)
        {
            var result = string.Format("{0}{1}.mcr", path, GenerateNewGuid());

            //Register the MCR as a temp file so that it is deleted afterwards
            FileHelper.AddTempFile(Path.GetFileName(result), Globals.s_tempFiles, Globals.TemporaryFilesPath);
            return result;
        }

        private static string GenerateNewSQLiteFileName(string path)
        {
            var result = string.Format("{0}{1}.sqlite", path, GenerateNewGuid());

            //Register the SQLite file as a temp file so that it is deleted afterwards
            FileHelper.AddTempFile(Path.GetFileName(result), Globals.s_tempFiles, Globals.TemporaryFilesPath);
            return result;
        }

        private static string GenerateNewGuid()
        {
            return Guid.NewGuid().ToString();
        }

        /// <summary>
        /// Produces one line per file, with each line ending in CRLF. For example, a file a.txt in
        /// C:\d\ gives the line Data file = "C:\d\a.txt". An empty list gives an empty string.
        /// </summary>
        private static string GenerateDataFileList(List<FileNameInfo> dataFiles)
        {
            var result = dataFiles.Aggregate(string.Empty,
                (prev, thisFile) => string.Format("{0}Data file = \"{1}{2}\"{3}", prev, thisFile.FilePath,
                    thisFile.FileName, "\r\n"
                ));

            return result;
        }

        /// <summary>
        /// Throws ArgumentException when macroList is null or empty, and FileNotFoundException when
        /// the report template is missing. Both checks run before any temporary file name is
        /// created.
        /// </summary>
        public static AnalysisFiles CreateReportAndMacros(FileNameInfo[] dataFiles, List<string> macroList)
        {
            var reportTemplateFileAndPath = string.Format("{0}{1}",
                Globals.ApplicationGLASSMacroTemplatePath, MacroTemplates.GLASS_Report);

            if (macroList == null || macroList.Count == 0)
            {
                throw new ArgumentException(Resources.NoMacrosWereSelected);
            }

            if (!File.Exists(reportTemplateFileAndPath))
            {
                throw new FileNotFoundException(
                    TorroTec.Properties.Resources.NonTranslatedResources.GLASS +
                    "\t" + Resources.ReportTemplateNotFound);
            }

            // dataFiles is read from index 1, so slot 0 is left out.
            var dataFilesList = dataFiles.Skip(1).ToList();

            // Only names are generated and registered here. The SQLite path is passed on to the
            // macros, and no such file is created in this code.
            var analysisFiles = new AnalysisFiles(GenerateNewReportFileName(Globals.TemporaryFilesPath),
                GenerateNewSQLiteFileName(Globals.TemporaryFilesPath), macroList, dataFilesList);


            GenerateReportAndMacros(analysisFiles, reportTemplateFileAndPath,
                Globals.s_labDataFields.Skip(1).Any(df => df.dbName == CommonFields.Location.DateOfAdmission));

            return analysisFiles;
        }

        #region Nested type: AnalysisFiles

        /// <summary>
        /// Holds the paths for one analysis run. The list getters return new copies, so callers
        /// cannot change the stored lists.
        /// </summary>
        public class AnalysisFiles
        {
            private readonly List<string> _analysisMacros;

            private readonly List<FileNameInfo> _dataFiles;

            public AnalysisFiles(string analysisReportFile_, string sqliteDatabase_,
                List<string> analysisMacroList, List<FileNameInfo> dataFiles_)
            {
                AnalysisReportFile = analysisReportFile_;
                SQLiteDatabase = sqliteDatabase_;
                _analysisMacros = analysisMacroList;
                _dataFiles = dataFiles_;
            }

            public string AnalysisReportFile { get; private set; }
            public string SQLiteDatabase { get; private set; }

            public List<string> AnalysisMacros
            {
                get { return _analysisMacros.ToList(); }
            }

            public List<FileNameInfo> DataFiles
            {
                get { return _dataFiles.ToList(); }
            }
        }

        #endregion
    }
}
