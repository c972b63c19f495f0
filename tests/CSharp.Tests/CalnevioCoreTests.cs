using System;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DocumentFormat.OpenXml.Packaging;
using Style = DocumentFormat.OpenXml.Wordprocessing.Style;
using CALNEVIO;
using CALNEVIO.Properties;
using Xunit;

namespace CSharp.Tests
{
    // Session files and settings that every analysis and macro run rests on.
    [Collection("WordLibrary")] // WordLibrary keeps one list of open documents: no two tests at once
    public class CalnevioCoreTests
    {
        // Macros name session files as "{SessionKey}_<name>"; the reports must find them there.
        [Fact]
        public void SessionFileNameStartsWithTheSessionKey()
        {
            Assert.Equal(Globals.SessionKey + "_RIS - sau.txt", new SessionFile("RIS - sau.txt").FileName);
        }

        // Institutions.INI: the first line names the current institution (any letter case); a folder that does not
        // exist gives way to the program folder.
        [Fact]
        public void InstitutionFileSelectsTheCurrentInstitutionAndItsFolders()
        {
            string fileName = Path.GetRandomFileName() + ".INI";
            string folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(folder);
            try
            {
                File.WriteAllLines(Globals.ApplicationPath + fileName, new[] { "lab b", $"Lab A,{folder},{folder},{folder}", $"Lab B,{folder},{folder}{Path.DirectorySeparatorChar}none,{folder}" });
                InstitutionPaths[] paths = Array.Empty<InstitutionPaths>();
                int current = -1;

                Assert.True(modMiscellaneous.ReadInstitutionINIFile(ref paths, ref current, fileName));

                Assert.Equal(1, current);
                Assert.Equal(folder + Path.DirectorySeparatorChar, paths[current].DataPath);
                Assert.Equal(Globals.ApplicationPath, paths[current].OutputPath);
            }
            finally
            {
                File.Delete(Globals.ApplicationPath + fileName);
                Directory.Delete(folder);
            }
        }

        // A locked update is saved, so a fresh copy of the settings reads the new value.
        [Fact]
        public void LockedSettingsUpdateIsSaved()
        {
            Settings.Default.UpdateLocked(s => s.DHIS2_ParentUID = "orgUnit42");
            Assert.Equal("orgUnit42", new Settings().DHIS2_ParentUID);
        }

        // Printed reports: a line that no longer fits above the bottom margin starts a new page.
        [Fact]
        public void PrintLayoutMovesOverflowingLinesToANewPage()
        {
            using (var bitmap = new Bitmap(10, 10))
            using (var graphics = Graphics.FromImage(bitmap))
            using (var font = new Font(FontFamily.GenericSansSerif, 10f))
            {
                graphics.PageUnit = GraphicsUnit.Inch;
                var layout = new PrintDataContainer(graphics, new RectangleF(0, 0, 850, 1100), font, StringFormat.GenericTypographic, 100, 100, 100, 100, null);
                for (int i = 0; i < 100; i++)
                {
                    layout.AddString("line " + i, PrintDataContainer.Justification.Left);
                    layout.NewLine();
                }
                Assert.Equal(2, layout.PageCount);
                Assert.Equal(100f, layout.GetPageData(1)[0].Y);
            }
        }

        // Plain-text printing (PrintHelper): a page one line longer than a sheet goes on a second sheet, so
        // its last line is printed.
        [Fact]
        public void TextPrintingPutsTheLastLineOfALongPageOnANewSheet()
        {
            using (var bitmap = new Bitmap(10, 10))
            using (var graphics = Graphics.FromImage(bitmap))
            using (var font = new Font(FontFamily.GenericSansSerif, 10f))
            {
                var helper = Activator.CreateInstance(typeof(Globals).Assembly.GetType("CALNEVIO.PrintHelper"), font, new[] { "line 1\r\nline 2\r\nline 3" });
                var printPage = helper.GetType().GetMethod("Print_This_Page");
                var twoLines = new Rectangle(0, 0, 850, (int)(font.GetHeight(graphics) * 2.5));
                int sheets = 0;
                PrintPageEventArgs sheet;
                do
                {
                    sheet = new PrintPageEventArgs(graphics, twoLines, twoLines, null);
                    printPage.Invoke(helper, new object[] { null, sheet });
                    sheets++;
                } while (sheet.HasMorePages && sheets < 5);
                Assert.Equal(2, sheets);
            }
        }

        // Age criteria: an age too large for a number is refused, not a crash.
        [Fact]
        public void AgeTooLargeForANumberIsNotValid()
        {
            string years = "99999999999", days = "99999999999d";
            Assert.False(modDatabaseTools.CheckValidAge(ref years));
            Assert.False(modDatabaseTools.CheckValidAge(ref days));
        }

        // Report viewer: a file too large to show whole is shown in part and cannot be edited, so a save
        // cannot cut the file down to the part shown.
        [Fact]
        public void ReportViewerDoesNotEditAFileShownInPart()
        {
            string folder = Path.GetTempPath(), name = Guid.NewGuid() + ".txt";
            File.WriteAllLines(folder + name, Enumerable.Repeat("line of a long report", 2000));
            var viewer = (Form)Activator.CreateInstance(typeof(Globals).Assembly.GetType("CALNEVIO.TextFileDisplay"), true);
            try
            {
                viewer.GetType().GetField("p_TextFilePath").SetValue(viewer, folder);
                viewer.GetType().GetField("p_TextFileName").SetValue(viewer, name);
                viewer.Show();
                Assert.False(((Button)viewer.GetType().GetField("EditButton").GetValue(viewer)).Enabled);
            }
            finally
            {
                viewer.Dispose();
                File.Delete(folder + name);
            }
        }

        // Cluster detection maps a renamed ward to its new code; a heading line is not a ward.
        [Fact]
        public void RenamedUnitsFileMapsOldWardCodesToNewOnes()
        {
            string file = Path.GetTempFileName();
            try
            {
                File.WriteAllLines(file, new[] { "Old,New,Effective", "W1,W1A,2024-03-01" });
                var units = ClusterRenamedUnit.ReadRenamedUnitsFile(file);
                Assert.Single(units);
                Assert.Equal("W1A", units["W1"].NewCode);
                Assert.Equal(new DateTime(2024, 3, 1), units["W1"].EffectiveDate);
            }
            finally
            {
                File.Delete(file);
            }
        }

        // Word reports: headings need an outline level, or the table of contents stays empty.
        [Fact]
        public void ReportDocumentGetsHeadingStylesForTheTableOfContents()
        {
            string folder = Path.GetTempPath();
            string name = Guid.NewGuid() + ".docx";
            WordprocessingDocument doc = null;
            try
            {
                Assert.True(WordLibrary.CreateDocument(ref doc, folder, name));
                WordReportLibrary.EnsureDocumentParts(doc);
                Style heading = doc.MainDocumentPart.StyleDefinitionsPart.Styles.Elements<Style>().Single(style => style.StyleId == "Heading1");
                Assert.Equal(0, heading.StyleParagraphProperties.OutlineLevel.Val.Value);
                Assert.NotNull(doc.MainDocumentPart.StyleDefinitionsPart.Styles.DocDefaults.RunPropertiesDefault.RunPropertiesBaseStyle);
            }
            finally
            {
                WordLibrary.CleanupWord();
                File.Delete(Path.Combine(folder, name));
            }
        }
    }
}
