/*
 * Places pictures and list numbering into a Word document through the Open XML SDK. AddImage turns
 * a file into a sized drawing run. It puts the run either in a new paragraph or in the last
 * picture paragraph of the current section, then can add a "Figure" caption. AddAllMatchingImages
 * passes each file that matches a pattern to AddImage, switching between a new paragraph and the
 * shared one so pictures pair up two per paragraph. EnsureListNumbering builds a numbering part
 * with one shared bulleted definition the first time it runs. For numbered lists it adds a fresh
 * definition and instance on every call.
 */
using System;
using System.Data;
using System.Data.SQLite;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using TorroTec;
using static TorroTec.TorroTec_Resources.Resources;
using DataTable = System.Data.DataTable;
using Path = System.IO.Path;
using TextBox = System.Windows.Forms.TextBox;
using MessageBox = System.Windows.Forms.MessageBox;
using Font = System.Drawing.Font;
using System.Runtime.InteropServices.ComTypes;
using TorroTec.Localization;
using DocumentFormat.OpenXml.Wordprocessing;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using Microsoft.Win32;
using System.Web;
using Microsoft.VisualBasic;
using Calnevio.Resources;

namespace CALNEVIO
{
    public partial class WordReportLibrary
    {
        /// <summary>
        /// Returns true only when the file exists and its picture was inserted. A missing file
        /// returns false, and may still leave a caption or a placeholder paragraph behind (see
        /// below). With NewParagraph false the picture joins the previous picture paragraph. With
        /// prependToImageParagraph it goes in front of that paragraph's first run.
        /// </summary>
        protected static bool AddImage(WordprocessingDocument wordDoc, string imagePath, JustificationValues? alignment = null, string caption = "", bool NewParagraph = true, bool prependToImageParagraph = false)
        {
            // Resolve relative paths against TemporaryFilesPath so callers may pass bare filenames.
            if (!Path.IsPathRooted(imagePath))
                imagePath = Globals.TemporaryFilesPath + imagePath;



            // A missing file skips this whole block, so no image part or drawing is created.
            if (File.Exists(imagePath))
            {
                EnsureDocumentParts(wordDoc);

                MainDocumentPart mainPart = wordDoc.MainDocumentPart;
                // Size the image in EMUs, scaled down to the content width if needed.
                long widthEmu;
                long heightEmu;
                using (var probe = System.Drawing.Image.FromFile(imagePath))
                {
                    // Some files report zero resolution, so 96 DPI is assumed in that case to keep
                    // the division meaningful.
                    double hres = probe.HorizontalResolution > 0 ? probe.HorizontalResolution : 96.0;
                    double vres = probe.VerticalResolution > 0 ? probe.VerticalResolution : 96.0;
                    // One inch is 914400 EMU. For example, 1920 px at 96 DPI gives 20 inches, or
                    // 18288000 EMU.
                    widthEmu = (long)Math.Round(probe.Width / hres * 914400d);
                    heightEmu = (long)Math.Round(probe.Height / vres * 914400d);
                }
                // 5943600 EMU is 6.5 inches. Height is scaled by the same ratio to keep the
                // aspect. For a 1920x1080 image at 96 DPI, the height of 10287000 becomes 10287000
                // × 5943600 / 18288000 = 3343275.
                if (widthEmu > 5943600L)
                {
                    heightEmu = (long)Math.Round(heightEmu * 5943600d / widthEmu);
                    widthEmu = 5943600L;
                }
                // The part type comes from GetImagePartType using the path. The probe above has
                // already been disposed here, so it no longer holds the file open.
                ImagePart imagePart = mainPart.AddImagePart(GetImagePartType(imagePath));
                using (FileStream stream = new FileStream(imagePath, FileMode.Open, FileAccess.Read, FileShare.Read))
                {
                    // Feed data into the image part
                    imagePart.FeedData(stream);
                    // Close the stream when done
                }

                // The relationship id returned for the new part is what links the drawing to the
                // stored bytes.
                Drawing element = CreateImageDrawing(mainPart.GetIdOfPart(imagePart), Path.GetFileName(imagePath), widthEmu, heightEmu);

                Paragraph RichTextParagraph = null;

                // A reused paragraph must already contain a drawing. Otherwise the picture would
                // land inside a text paragraph, so the reference is dropped and a new paragraph is
                // made below.
                if (!NewParagraph)
                {
                    RichTextParagraph = GetLastParagraphInCurrentSection(wordDoc);

                    if (RichTextParagraph != null)
                    {
                        if (!RichTextParagraph.Descendants<Drawing>().Any())
                        {
                            RichTextParagraph = null;
                        }
                    }
                }

                if (RichTextParagraph == null)
                {
                    RichTextParagraph = new Paragraph();
                    AppendToBody(wordDoc, RichTextParagraph);
                }
                // A reused paragraph may already have properties. New ones are prepended because
                // the schema needs paragraph properties as the first child.
                var properties = RichTextParagraph.GetFirstChild<ParagraphProperties>();

                if (properties == null) {
                    properties = new ParagraphProperties();
                    RichTextParagraph.PrependChild(properties);
                }


                // Justification and spacing are overwritten on every call, so in a shared
                // paragraph the alignment of the last added picture wins. "60" is in twentieths of
                // a point, which is 3 pt after the paragraph.
                var ImageAlignment = alignment ?? JustificationValues.Left;
                properties.Justification = new Justification()
                {
                    Val = ImageAlignment
                };
                properties.SpacingBetweenLines = new SpacingBetweenLines()
                {
                    After = "60"
                };





                Run imageRun = new Run(element);
                Run firstRun = RichTextParagraph.Elements<Run>().FirstOrDefault();
                // Prepending only happens when the paragraph already has a run. For a fresh
                // paragraph the image is simply appended.
                if (prependToImageParagraph && firstRun != null)
                {
                    RichTextParagraph.InsertBefore(imageRun, firstRun);
                }
                else
                {
                    RichTextParagraph.AppendChild(imageRun);
                }

                // The caption is a separate paragraph added after the picture paragraph. In a
                // pair, calling with a caption only on the second picture puts one caption under
                // both.
                if (!string.IsNullOrEmpty(caption))
                {
                    AddCaption(wordDoc, "Figure", caption,ImageAlignment);
                }

                return true;
            }


            // A caption is still honoured for a missing second picture of a pair. If the last
            // paragraph holds a picture, the caption goes under it. If not, a "no results"
            // placeholder stands in, and KeepNext keeps it on the same page as the caption that
            // follows.
            if (!NewParagraph && !string.IsNullOrEmpty(caption))
            {
                Paragraph RichTextParagraph = GetLastParagraphInCurrentSection(wordDoc);
                var ImageAlignment = alignment ?? JustificationValues.Left;

                if (RichTextParagraph == null || !RichTextParagraph.Descendants<Drawing>().Any())
                {
                    Paragraph paragraph = AddParagraph(wordDoc,TorroTec_Resources.Resources.NoResultsFound, alignment: ImageAlignment);
                    paragraph.ParagraphProperties.KeepNext = new KeepNext();
                }
                AddCaption(wordDoc, "Figure", caption, ImageAlignment);
            }
            return false;
        }

        /// <summary>
        /// Throws if the folder does not exist, as Directory.GetFiles does. Files are sorted
        /// case-insensitively by full path so the order does not depend on the file system's
        /// listing order.
        /// </summary>
        protected static void AddAllMatchingImages(WordprocessingDocument wordDoc, string imagePath, string imagePattern, JustificationValues alignment, string caption, bool reversePairs = false)
        {
            var imagePaths = Directory.GetFiles(imagePath, imagePattern, SearchOption.TopDirectoryOnly)
                                       .OrderBy(f => f, StringComparer.OrdinalIgnoreCase)
                                       .ToArray();

            // The toggle gives index 0 a new paragraph, index 1 the shared one, index 2 a new one,
            // and so on. Pictures are therefore laid out in pairs, and reversePairs puts the
            // second of each pair before the first.
            bool firstParagraph = true;
            for (int i = 0; i <= imagePaths.Count() - 1; i++)
            {
                string fileName = Path.GetFileName(imagePaths.ElementAtOrDefault(i));
                // Only files in TemporaryFilesPath are registered as temporary files;
                // files in other folders belong to the user.
                if (imagePath == Globals.TemporaryFilesPath)
                    FileHelper.AddTempFile(fileName, Globals.s_tempFiles, Globals.TemporaryFilesPath);
                // Only the last file gets the caption, so the whole set shares one caption below
                // its final paragraph.
                string lastCaption = string.Empty;
                if (i == imagePaths.Count() - 1)
                    lastCaption = caption;
                // Combining and then taking the full path gives a rooted path, so AddImage does
                // not prefix TemporaryFilesPath a second time.
                AddImage(wordDoc, Path.GetFullPath(Path.Combine(imagePath, fileName)), alignment, lastCaption, firstParagraph, reversePairs);
                firstParagraph = !firstParagraph;

            }

            // With no matching files a placeholder paragraph is written instead, and the caption
            // is still added so figure numbering stays in place.
            if (!imagePaths.Any())
            {
                AddParagraph(wordDoc,TorroTec_Resources.Resources.NoResultsFound, alignment: alignment);
                if (!string.IsNullOrEmpty(caption))
                {
                    AddCaption(wordDoc, "Figure", caption, alignment);
                }
            }
        }

        /// <summary>
        /// Returns the numbering instance id that a list paragraph should reference: 1 for bullets,
        /// a new id for each numbered list.
        /// </summary>
        private static int EnsureListNumbering(WordprocessingDocument wordDoc, bool bulletedList)
        {
            EnsureDocumentParts(wordDoc);

            var mainPart = wordDoc.MainDocumentPart;
            var numberingPart = mainPart.NumberingDefinitionsPart;

            // The part is only built when the document has none. It then gets abstract definition
            // 1 with two bullet levels: 720/360 twips (0.5 in left, 0.25 in hanging), and 1440/360
            // for the "o" bullet in Courier New.
            if (numberingPart == null)
            {
                numberingPart = mainPart.AddNewPart<NumberingDefinitionsPart>();
                numberingPart.Numbering = new Numbering();

                // ---- NUM ID 1: BULLETED ----
                var bulletedAbstractNum = new AbstractNum(
                    new MultiLevelType { Val = MultiLevelValues.HybridMultilevel },

                    new Level(
                        new StartNumberingValue { Val = 1 },
                        new NumberingFormat { Val = NumberFormatValues.Bullet },
                        new LevelText { Val = "\uF0B7" },
                        new LevelJustification { Val = LevelJustificationValues.Left },
                        new PreviousParagraphProperties(
                            new Indentation { Left = "720", Hanging = "360" }
                        ),
                        new NumberingSymbolRunProperties(
                            new RunFonts
                            {
                                Ascii = "Symbol",
                                HighAnsi = "Symbol",
                                Hint = FontTypeHintValues.Default
                            }
                        )
                    )
                    { LevelIndex = 0 },

                    new Level(
                        new StartNumberingValue { Val = 1 },
                        new NumberingFormat { Val = NumberFormatValues.Bullet },
                        new LevelText { Val = "o" },
                        new LevelJustification { Val = LevelJustificationValues.Left },
                        new PreviousParagraphProperties(
                            new Indentation { Left = "1440", Hanging = "360" }
                        ),
                        new NumberingSymbolRunProperties(
                            new RunFonts
                            {
                                Ascii = "Courier New",
                                HighAnsi = "Courier New",
                                Hint = FontTypeHintValues.Default
                            }
                        )
                    )
                    { LevelIndex = 1 }
                )
                { AbstractNumberId = 1 };

                numberingPart.Numbering.AppendChild(bulletedAbstractNum);

                // Instance 1 points at abstract definition 1, and this is the id returned for
                // every bulleted list.
                numberingPart.Numbering.AppendChild(
                    new NumberingInstance(
                        new AbstractNumId { Val = 1 }
                    )
                    { NumberID = 1 }
                );

                // Save writes the new numbering tree into its part.
                numberingPart.Numbering.Save();
            }

            // ----- NEW NUMBERING INSTANCE IF NEEDED -----
            if (bulletedList)
            {
                // Bulleted lists share one instance. Bullets carry no count, so nothing needs
                // restarting between lists.
                return 1;
            }
            else
            {
                // New ids are one past the highest in use, and 1 for an empty set. With only the
                // bullet entries present, the first numbered list gets abstract 2 and instance 2,
                // the next gets 3 and 3.
                int nextAbstractNumId =
                    numberingPart.Numbering.Elements<AbstractNum>()
                        .Select(an => an.AbstractNumberId.Value)
                        .DefaultIfEmpty(0)
                        .Max() + 1;

                int nextNumId =
                    numberingPart.Numbering.Elements<NumberingInstance>()
                        .Select(ni => ni.NumberID.Value)
                        .DefaultIfEmpty(0)
                        .Max() + 1;

                // Each numbered list gets its own definition and instance, so its numbering
                // restarts at 1. The levels are decimal "%1." and lower-letter "%2.".
                var numberedAbstractNum = new AbstractNum(
                    new MultiLevelType { Val = MultiLevelValues.HybridMultilevel },

                    new Level(
                        new StartNumberingValue { Val = 1 },
                        new NumberingFormat { Val = NumberFormatValues.Decimal },
                        new LevelText { Val = "%1." },
                        new LevelJustification { Val = LevelJustificationValues.Left },
                        new PreviousParagraphProperties(
                            new Indentation { Left = "720", Hanging = "360" }
                        )
                    )
                    { LevelIndex = 0 },

                    new Level(
                        new StartNumberingValue { Val = 1 },
                        new NumberingFormat { Val = NumberFormatValues.LowerLetter },
                        new LevelText { Val = "%2." },
                        new LevelJustification { Val = LevelJustificationValues.Left },
                        new PreviousParagraphProperties(
                            new Indentation { Left = "1440", Hanging = "360" }
                        )
                    )
                    { LevelIndex = 1 }
                )
                { AbstractNumberId = nextAbstractNumId };

                // Insert before the first numbering instance if there is one, otherwise append
                var firstAbstractNum = numberingPart.Numbering.Elements<NumberingInstance>().FirstOrDefault();
                // The numbering schema requires every abstract definition before any instance.
                // Inserting ahead of the first instance keeps that order once instances exist.
                if (firstAbstractNum != null)
                    numberingPart.Numbering.InsertBefore(numberedAbstractNum, firstAbstractNum);
                else
                    numberingPart.Numbering.AppendChild(numberedAbstractNum);

                numberingPart.Numbering.AppendChild(
                    new NumberingInstance(
                        new AbstractNumId { Val = nextAbstractNumId }
                    )
                    { NumberID = nextNumId }
                );

                // The numbering tree is saved after each new list so the part always matches the
                // ids that have been handed out.
                numberingPart.Numbering.Save();
                return nextNumId;
            }
        }

    }
}
