/*
 * Opens a Word document through late-bound COM automation, resizes its tables, updates its fields,
 * its single table of contents and its footer fields, and saves it in place. FinalizeDocument
 * starts a hidden Word instance with alerts off and macros force-disabled. It then calls
 * AutoFitTables before UpdateDocumentFields, so repagination measures the final table widths.
 * UpdateDocumentFields repeats field and table-of-contents updates until the page count and
 * table-of-contents text match the previous pass, then updates footers. Each COM object obtained
 * is released in a finally block, innermost first, and Word is closed and quit even when a step
 * throws.
 */
using System;
using System.IO;
using TorroTec.TorroTec_Resources;

namespace TorroTec
{
    public static class WordFieldFinalizer
    {
        /// <summary>
        /// Word automation enum values: no alerts, forced macro disabling, the page-count statistic
        /// and fit-to-window autofit.
        /// </summary>
        private const int AlertsNone = 0;
        private const int ForceDisableMacros = 3;
        private const int PageStatistic = 2;
        /// <summary>
        /// Word numbers its header and footer kinds 1 to 3, so this bounds the footer loop.
        /// </summary>
        private const int FooterTypeCount = 3;
        /// <summary>
        /// Upper bound on update-and-repaginate rounds before the report is rejected as unstable.
        /// </summary>
        private const int MaximumPaginationPasses = 5;
        private const int AutoFitWindow = 2;

        /// <summary>
        /// filePath is opened read-write and overwritten by Save. Any exception from Word or from
        /// the content checks propagates after cleanup has run.
        /// </summary>
        public static void FinalizeDocument(string filePath, bool matchLegacyTableLayout = false)
        {
            // CreateObject fails when Word is not registered on this machine (under Mono: when no class
            // of the program folder has its ProgId), so the method fails before anything is started.
            object application;
            try
            {
                application = Microsoft.VisualBasic.Interaction.CreateObject("Word.Application");
            }
            catch (Exception)
            {
                throw new InvalidOperationException(Resources.MicrosoftWordMustBeInstalledOnThisComputerInOrderToUseWordFeatures);
            }

            // Kept null until obtained, so the finally blocks can tell which objects exist.
            object documents = null;
            object document = null;

            try
            {
                dynamic wordApplication = application;
                wordApplication.Visible = false;
                wordApplication.DisplayAlerts = AlertsNone;
                wordApplication.AutomationSecurity = ForceDisableMacros;

                documents = wordApplication.Documents;
                // Named arguments go through the dynamic binder to Word's Open method; the window
                // stays hidden and the file is not added to the recent list.
                document = ((dynamic)documents).Open(filePath, ReadOnly: false, AddToRecentFiles: false, Visible: false);
                AutoFitTables(document, matchLegacyTableLayout);
                UpdateDocumentFields(document);
                ((dynamic)document).Save();
            }
            finally
            {
                // Each cleanup step sits in its own finally, so a failing Close or Release still
                // lets the later releases and Quit run. Order: close document, release it, release
                // the Documents collection, quit, release the application.
                try
                {
                    if (document != null)
                    {
                        ((dynamic)document).Close(false);
                    }
                }
                finally
                {
                    try
                    {
                        ReleaseComObject(document);
                    }
                    finally
                    {
                        try
                        {
                            ReleaseComObject(documents);
                        }
                        finally
                        {
                            try
                            {
                                if (application != null)
                                {
                                    ((dynamic)application).Quit();
                                }
                            }
                            finally
                            {
                                ReleaseComObject(application);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Word collections are 1-based. In legacy mode each table is stretched to the window, its
        /// columns get equal widths when there are at least two, and then they are fitted to
        /// content. Otherwise only the content fit runs.
        /// </summary>
        private static void AutoFitTables(object document, bool matchLegacyTableLayout)
        {
            dynamic documentApi = document;
            object tables = documentApi.Tables;

            try
            {
                // The count is read once, which is sound because this loop adds and removes no
                // tables.
                int tableCount = (int)((dynamic)tables).Count;
                for (int tableIndex = 1; tableIndex <= tableCount; tableIndex++)
                {
                    object table = null;
                    object columns = null;

                    try
                    {
                        table = ((dynamic)tables).Item(tableIndex);

                        if (matchLegacyTableLayout)
                        {
                            ((dynamic)table).AutoFitBehavior(AutoFitWindow);
                        }

                        columns = ((dynamic)table).Columns;
                        if (matchLegacyTableLayout && ((dynamic)columns).Count > 1)
                        {
                            ((dynamic)columns).DistributeWidth();
                        }

                        ((dynamic)columns).AutoFit();
                    }
                    finally
                    {
                        // Released child first; both may still be null if Item or Columns threw.
                        ReleaseComObject(columns);
                        ReleaseComObject(table);
                    }
                }
            }
            finally
            {
                ReleaseComObject(tables);
            }
        }

        /// <summary>
        /// Requires exactly one table of contents. Zero or several throw before any field is
        /// touched.
        /// </summary>
        private static void UpdateDocumentFields(object document)
        {
            object fields = null;
            object tablesOfContents = null;

            try
            {
                fields = ((dynamic)document).Fields;
                tablesOfContents = ((dynamic)document).TablesOfContents;

                if ((int)((dynamic)tablesOfContents).Count != 1)
                {
                    throw new InvalidDataException("The Word report must contain one table of contents.");
                }

                // A null text and a -1 count can never match a real pass, so stabilization is
                // detected at the earliest on the second pass. Example: pass 0 gives 12 pages, and
                // pass 1 gives 12 pages and the same text, so the loop stops. Five differing
                // passes throw.
                string previousTableOfContentsText = null;
                int previousPageCount = -1;
                bool stabilized = false;

                for (int pass = 0; pass < MaximumPaginationPasses; pass++)
                {
                    ((dynamic)document).Repaginate();

                    // The code treats a nonzero return as failure and puts that number in the
                    // message.
                    int result = (int)((dynamic)fields).Update();
                    if (result != 0)
                    {
                        throw new InvalidDataException(string.Format("Microsoft Word could not update report field {0}.", result));
                    }

                    // Rebuild the entries first, repaginate, then refresh only page numbers,
                    // because the rebuild itself can move text across pages.
                    UpdateTableOfContents(tablesOfContents, false);
                    ((dynamic)document).Repaginate();
                    UpdateTableOfContents(tablesOfContents, true);
                    ((dynamic)document).Repaginate();

                    string tableOfContentsText = GetTableOfContentsText(tablesOfContents);
                    // Page count after the final repagination of this pass, compared with the
                    // previous pass below.
                    int pageCount = (int)((dynamic)document).ComputeStatistics(PageStatistic);
                    if (pageCount == previousPageCount && tableOfContentsText == previousTableOfContentsText)
                    {
                        stabilized = true;
                        break;
                    }

                    previousTableOfContentsText = tableOfContentsText;
                    previousPageCount = pageCount;
                }

                if (!stabilized)
                {
                    throw new InvalidDataException("Microsoft Word could not stabilize the report's table of contents and page numbers.");
                }

                // Footers run after stabilization, so any page fields in them see the final
                // pagination.
                UpdateFooterFields(document);
            }
            finally
            {
                ReleaseComObject(tablesOfContents);
                ReleaseComObject(fields);
            }
        }

        /// <summary>
        /// Returns the full text of the table of contents' range, used only as a change-detection
        /// key between passes.
        /// </summary>
        private static string GetTableOfContentsText(object contents)
        {
            object firstRow = null;
            object firstRowRange = null;

            try
            {
                firstRow = ((dynamic)contents).Item(1);
                firstRowRange = ((dynamic)firstRow).Range;
                return (string)((dynamic)firstRowRange).Text;
            }
            finally
            {
                ReleaseComObject(firstRowRange);
                ReleaseComObject(firstRow);
            }
        }

        /// <summary>
        /// false rebuilds entries and page numbers; true refreshes only the page numbers of
        /// existing entries.
        /// </summary>
        private static void UpdateTableOfContents(object contents, bool updatePageNumbersOnly)
        {
            object firstRow = null;

            try
            {
                firstRow = ((dynamic)contents).Item(1);
                if (updatePageNumbersOnly)
                {
                    ((dynamic)firstRow).UpdatePageNumbers();
                }
                else
                {
                    ((dynamic)firstRow).Update();
                }
            }
            finally
            {
                ReleaseComObject(firstRow);
            }
        }

        /// <summary>
        /// Visits every section and each of its three footer kinds, updating fields only in footers
        /// that exist.
        /// </summary>
        private static void UpdateFooterFields(object document)
        {
            object sections = ((dynamic)document).Sections;

            try
            {
                int sectionCount = (int)((dynamic)sections).Count;
                for (int sectionIndex = 1; sectionIndex <= sectionCount; sectionIndex++)
                {
                    object section = null;
                    object footers = null;

                    try
                    {
                        section = ((dynamic)sections).Item(sectionIndex);
                        footers = ((dynamic)section).Footers;

                        for (int footerIndex = 1; footerIndex <= FooterTypeCount; footerIndex++)
                        {
                            object footer = null;
                            object footerRange = null;
                            object footerFields = null;

                            try
                            {
                                footer = ((dynamic)footers).Item(footerIndex);
                                // Footer kinds a section does not use report Exists as false and
                                // are skipped. Convert.ToBoolean accepts whatever type the
                                // late-bound call returns.
                                if (Convert.ToBoolean(((dynamic)footer).Exists))
                                {
                                    footerRange = ((dynamic)footer).Range;
                                    footerFields = ((dynamic)footerRange).Fields;
                                    int result = (int)((dynamic)footerFields).Update();
                                    if (result != 0)
                                    {
                                        // The message carries Word's nonzero result and the
                                        // 1-based section index.
                                        throw new InvalidDataException(string.Format(
                                            "Microsoft Word could not update footer field {0} in section {1}.",
                                            result,
                                            sectionIndex));
                                    }
                                }
                            }
                            finally
                            {
                                ReleaseComObject(footerFields);
                                ReleaseComObject(footerRange);
                                ReleaseComObject(footer);
                            }
                        }
                    }
                    finally
                    {
                        ReleaseComObject(footers);
                        ReleaseComObject(section);
                    }
                }
            }
            finally
            {
                ReleaseComObject(sections);
            }
        }

        /// <summary>
        /// Skips null and non-COM values, so callers can pass objects that were never obtained.
        /// Release decrements the runtime wrapper's reference count so Word can shut down.
        /// </summary>
        private static void ReleaseComObject(object instance)
        {
            if (instance != null && System.Runtime.InteropServices.Marshal.IsComObject(instance))
            {
                System.Runtime.InteropServices.Marshal.ReleaseComObject(instance);
            }
        }
    }
}
