/*
 * Word documents of the reports. They are written with the Open XML SDK, so no copy of Microsoft
 * Word is needed to make them; Word (or any program registered for .docx) only opens the result.
 */
using System;
using System.Collections.Generic;
using System.IO;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal static class WordLibrary
    {
        private static readonly List<WordprocessingDocument> s_openDocuments = new List<WordprocessingDocument>();

        /// <summary>
        /// Always true: making a document needs only the Open XML SDK.
        /// </summary>
        public static bool CompatibleMicrosoftWordAvailable => true;

        /// <summary>
        /// Creates an empty document (main part with a body) at path + name, replacing a file of
        /// that name. Returns false, after a message, when the file cannot be made.
        /// </summary>
        public static bool CreateDocument(ref WordprocessingDocument wordDoc, string filePath, string fileName)
        {
            try
            {
                wordDoc = WordprocessingDocument.Create(Path.Combine(filePath, fileName), WordprocessingDocumentType.Document);
                MainDocumentPart mainPart = wordDoc.AddMainDocumentPart();
                mainPart.Document = new Document(new Body());
                s_openDocuments.Add(wordDoc);
                return true;
            }
            catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException || ex is OpenXmlPackageException)
            {
                ShowError(ex.Message, Resources.MicrosoftWord);
                return false;
            }
        }

        /// <summary>
        /// Closes the documents that CreateDocument made and that are still open.
        /// </summary>
        public static void CleanupWord()
        {
            foreach (WordprocessingDocument document in s_openDocuments)
            {
                try
                {
                    document.Dispose();
                }
                catch (ObjectDisposedException)
                {
                }
            }
            s_openDocuments.Clear();
        }

        /// <summary>
        /// Asks whether to open the document and opens it with the program registered for it.
        /// </summary>
        public static bool AskOpenWordFile(string fileName)
        {
            string message = Resources.DoYouWantToOpenTheFileNow + "\r\n\r\n" + fileName;
            if (System.Windows.Forms.MessageBox.Show(message, Resources.MicrosoftWord, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) != System.Windows.Forms.DialogResult.Yes)
                return false;
            try
            {
                System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo(fileName) { UseShellExecute = true });
                return true;
            }
            catch (Exception)
            {
                ShowError(Resources.MicrosoftWordMustBeInstalledOnThisComputerInOrderToUseWordFeatures, Resources.MicrosoftWord);
                return false;
            }
        }

        /// <summary>
        /// Errors go to the console in batch mode and to a message box otherwise.
        /// </summary>
        private static void ShowError(string message, string caption)
        {
            if (Globals.s_batchMode)
                Console.WriteLine(message);
            else
                System.Windows.Forms.MessageBox.Show(message, caption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
        }
    }
}
