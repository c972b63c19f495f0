/*
 * Inserts chart images and list numbering into an Open XML word-processing document. AddImage
 * works out each image's size in EMUs from its pixel size and resolution, shrinks it to the
 * printable width, and stores the bytes as an image part. It then places the image in a new
 * paragraph, or beside an image already in the last paragraph of the section, and adds a caption
 * when one is given. AddAllMatchingImages runs the files in a folder through AddImage in sorted
 * order, switching between starting a new paragraph and joining the previous one so images come
 * out in pairs, with the caption only on the last. EnsureListNumbering creates the numbering part
 * with one shared bullet definition on first use and adds a new numbered definition for each
 * numbered list.
 */
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using System.Text;
using System.Windows.Forms;
using Color = System.Drawing.Color;
using TorroTec;

namespace CALNEVIO
{
    public partial class WordReportLibrary
    {
        #region Insert Picture

        /// <summary>
        /// Places one image file into the body. When the file is missing but a caption is requested
        /// for a joined image, it still writes the caption so the figure number sequence is kept.
        /// </summary>
        protected static bool AddImage(WordprocessingDocument wordDoc, string imagePath, JustificationValues? alignment = null, string caption = "", bool NewParagraph  = true,  bool prependToImageParagraph = false)
        {
            //Returns true if image was actually added, false if image was skipped
            if (!Path.IsPathRooted(imagePath))
            {
                // Relative paths are joined by plain concatenation with no separator, so
                // TemporaryFilesPath must already end with a directory separator.
                imagePath = string.Concat(Globals.TemporaryFilesPath, imagePath);
            }

            if (File.Exists(imagePath))
            {
                // Called before MainDocumentPart is read, since the image part and body paragraphs
                // are added through it.
                EnsureDocumentParts(wordDoc);

                MainDocumentPart MDPart = wordDoc.MainDocumentPart;

                long imageWidthEmu;
                long imageHeightEmu;

                // The using block disposes the image before the file is opened again below,
                // because Image.FromFile keeps the file locked until disposal.
                using (var image = Image.FromFile(imagePath))
                {
                    // A resolution of zero or less falls back to 96 DPI, which keeps the division
                    // below from giving infinity.
                    var horizontalResolution = image.HorizontalResolution > 0 ? image.HorizontalResolution : 96D;
                    var verticalResolution = image.VerticalResolution > 0 ? image.VerticalResolution : 96D;
                    // Pixels divided by DPI gives inches, and there are 914400 EMUs per inch. For
                    // example, 1200 px at 96 DPI is 12.5 in, or 11,430,000 EMU.
                    imageWidthEmu = (long)Math.Round(image.Width / horizontalResolution * 914400D);
                    imageHeightEmu = (long)Math.Round(image.Height / verticalResolution * 914400D);
                }

                var maxImageWidthEmu = 5943600L; // 6.5 in - 1 in margins on each side
                if (imageWidthEmu > maxImageWidthEmu)
                {
                    // Height is scaled by the same ratio before the width is capped, so the aspect
                    // ratio is kept. Continuing the example, a 600 px height (5,715,000 EMU)
                    // becomes 5,715,000 × 5,943,600 / 11,430,000 = 2,971,800 EMU.
                    imageHeightEmu = (long)Math.Round(imageHeightEmu * maxImageWidthEmu / (double)imageWidthEmu);
                    imageWidthEmu = maxImageWidthEmu;
                }

                var imagePart = MDPart.AddImagePart(GetImagePartType(imagePath));
                using (var stream = new FileStream(imagePath, FileMode.Open, FileAccess.Read, FileShare.Read))
                {
                    imagePart.FeedData(stream);
                }

                // The drawing refers to the stored bytes only through this relationship id, so the
                // image part must exist before the drawing is built.
                var relationshipId = MDPart.GetIdOfPart(imagePart);
                var imageDrawing = CreateImageDrawing(relationshipId, Path.GetFileName(imagePath), imageWidthEmu, imageHeightEmu);

                Paragraph imageParagraph = null;
                if (!NewParagraph)
                {
                    // When joining, an earlier paragraph is reused only if it already holds a
                    // drawing. Otherwise the code falls back to a new paragraph, so an image never
                    // lands inside a text or caption paragraph.
                    imageParagraph = GetLastParagraphInCurrentSection(wordDoc);
                    if (imageParagraph != null)
                    {
                        var hasImage = imageParagraph.Descendants<Drawing>().Any();
                        if (!hasImage)
                        {
                            imageParagraph = null;
                        }
                    }
                }

                if (imageParagraph == null)
                {
                    imageParagraph = new Paragraph();
                    AppendToBody(wordDoc, imageParagraph);
                }

                // A reused paragraph may already have properties. They are updated rather than
                // duplicated, and they stay the first child of the paragraph.
                var imageParagraphProperties = imageParagraph.GetFirstChild<ParagraphProperties>();
                if (imageParagraphProperties == null)
                {
                    imageParagraphProperties = new ParagraphProperties();
                    imageParagraph.PrependChild(imageParagraphProperties);
                }

                // Alignment is set again on every image, so the second image of a pair overrides
                // the alignment the first one set for the shared paragraph.
                var effectiveAlignment = alignment ?? JustificationValues.Left;
                imageParagraphProperties.Justification = new Justification() { Val = effectiveAlignment };
                // Space after is given in twentieths of a point, so 60 is 3 pt between the image
                // row and the caption.
                imageParagraphProperties.SpacingBetweenLines = new SpacingBetweenLines() { After = "60" };

                var imageRun = new Run(imageDrawing);
                var existingRun = imageParagraph.Elements<Run>().FirstOrDefault();
                // With prepend set and a run already present, the new image goes before the
                // existing one, which reverses the visual order of the pair.
                if (prependToImageParagraph && existingRun != null)
                {
                    imageParagraph.InsertBefore(imageRun, existingRun);
                }
                else
                {
                    imageParagraph.AppendChild(imageRun);
                }

                if (!string.IsNullOrEmpty(caption))
                {
                    AddCaption(wordDoc, "Figure", caption, effectiveAlignment, 10f);
                }
                return true;
            }
            else 
            {
                // A missing file with NewParagraph set adds nothing at all. Only a joined position
                // that carries the caption writes output.
                if (!NewParagraph && !string.IsNullOrEmpty(caption))
                {
                    var paragraphBeforeCaption = GetLastParagraphInCurrentSection(wordDoc);
                    var effectiveAlignment = alignment ?? JustificationValues.Left;

                    // If no image is left in the paragraph to sit above the caption, a "no
                    // results" paragraph stands in for it.
                    var needsImageParagraph = paragraphBeforeCaption == null || !paragraphBeforeCaption.Descendants<Drawing>().Any();
                    if (needsImageParagraph)
                    {
                        var imageText = TorroTec.TorroTec_Resources.Resources.NoResultsFound;

                        var paragraph = AddParagraph(wordDoc, imageText, createNewParagraph: true, alignment: effectiveAlignment);
                        // KeepNext makes Word keep the "no results" text on the same page as the
                        // caption that follows.
                        paragraph.ParagraphProperties.KeepNext = new KeepNext();
                    }

                    AddCaption(wordDoc, "Figure", caption, effectiveAlignment, 10f);
                }

                return false;
            }
        }
        /// <summary>
        /// Lays out every file in a folder that matches the pattern, two per row.
        /// Directory.GetFiles throws if the folder does not exist.
        /// </summary>
        protected static void AddAllMatchingImages(WordprocessingDocument wordDoc, string imagePath, string imagePattern, JustificationValues alignment, string caption, bool reversePairs = false)
        {
            //Add all images that match filter in folder, with one caption for last image
            var imageFiles = Directory.GetFiles(imagePath, imagePattern, System.IO.SearchOption.TopDirectoryOnly).OrderBy((f) => f, StringComparer.OrdinalIgnoreCase).ToArray();

            // Passed to AddImage as NewParagraph. It starts true and flips after each file, so
            // files 0, 2, 4 start rows and files 1, 3, 5 join the row before them.
            var isTwoImagesInRow = true;

            for (int i = 0; i <= imageFiles.Count() - 1; i++)
            {
                string imageFile = Path.GetFileName(imageFiles.ElementAtOrDefault(i));

                // Files are registered as temporary only when the folder is exactly the temporary
                // files path, compared as plain strings.
                if ((imagePath ?? "") == (Globals.TemporaryFilesPath ?? ""))
                    FileHelper.AddTempFile(imageFile, Globals.s_tempFiles, Globals.TemporaryFilesPath, null, false);

                var imageWithCaptionCaption = "";
                //Only one caption for the set of images
                if (i == imageFiles.Count() - 1)
                {
                    // With three files, the caption goes only on the third file, which sits alone
                    // in its own row.
                    imageWithCaptionCaption = caption;
                }

                AddImage(wordDoc, System.IO.Path.GetFullPath(System.IO.Path.Combine(imagePath, imageFile)), alignment, imageWithCaptionCaption, isTwoImagesInRow, reversePairs);

                isTwoImagesInRow = !isTwoImagesInRow;
            }

            // An empty folder never reaches AddImage, so the "no results" text and caption are
            // written here instead.
            if (!imageFiles.Any())
            {
                //AddImage won't add a caption if no image is found, so we add the text manually in this case
                AddParagraph(wordDoc, TorroTec.TorroTec_Resources.Resources.NoResultsFound, createNewParagraph: true, alignment: alignment);
                if (!string.IsNullOrEmpty(caption))
                {
                    AddCaption(wordDoc, "Figure", caption, alignment, 10f);
                }
            }
        }
        #endregion

        #region Lists

        /// <summary>
        /// Returns the numbering instance id that list paragraphs should reference. Bullets always
        /// use id 1, while each numbered call creates a new definition so its count restarts at 1.
        /// </summary>
        private static int EnsureListNumbering(WordprocessingDocument wordDoc, bool bulletedList)
        {
            EnsureDocumentParts(wordDoc);

            MainDocumentPart mainPart = wordDoc.MainDocumentPart;

            NumberingDefinitionsPart numberingPart = mainPart.NumberingDefinitionsPart;

            // The bullet definition and instance, both with id 1, are created only together with a
            // new numbering part. A part that already exists is used as it is.
            if (numberingPart == null)
            {
                numberingPart = mainPart.AddNewPart<NumberingDefinitionsPart>();
                numberingPart.Numbering = new Numbering();

                AbstractNum bulletAbstractNum = new AbstractNum(new MultiLevelType() { Val = MultiLevelValues.HybridMultilevel }, 
                                                                new Level(new StartNumberingValue() { Val = 1 }, new NumberingFormat() { Val = NumberFormatValues.Bullet }, new LevelText() { Val = "\uF0B7" }, new LevelJustification() { Val = LevelJustificationValues.Left },
                                                                          new NumberingSymbolRunProperties(new RunFonts() { Ascii = "Symbol", HighAnsi = "Symbol" ,
                                                                                                                          Hint = FontTypeHintValues.Default })) { LevelIndex = 0, 
                                                                                                                                                                  PreviousParagraphProperties = new PreviousParagraphProperties(new Indentation() { Left = "720", Hanging = "360"})},
                                                                new Level(new StartNumberingValue() { Val = 1 }, new NumberingFormat() { Val = NumberFormatValues.Bullet }, new LevelText() { Val = "o" }, new LevelJustification() { Val = LevelJustificationValues.Left },
                                                                          new NumberingSymbolRunProperties(new RunFonts() { Ascii = "Courier New", HighAnsi = "Courier New", 
                                                                                                                          Hint = FontTypeHintValues.Default })) { LevelIndex = 1,
                                                                                                                                                                  PreviousParagraphProperties = new PreviousParagraphProperties(new Indentation() { Left = "1440", Hanging = "360"})})
                { AbstractNumberId = 1 };


                numberingPart.Numbering.AppendChild(bulletAbstractNum);

                NumberingInstance bulletListNumberingInstance = new NumberingInstance(new AbstractNumId() { Val = 1 }) { NumberID = 1 };

                numberingPart.Numbering.AppendChild(bulletListNumberingInstance);

                numberingPart.Numbering.Save();
            }

            if (bulletedList)
                return 1;

            // DefaultIfEmpty(0) gives 0 when there are no definitions, so the first new id is 1.
            // After the first setup the maximum is 1, so the first numbered list gets 2, the next
            // 3, and so on.
            var currentMaxAbstractNumberId= numberingPart.Numbering.Elements<AbstractNum>().Select(abstractNum => (int?)abstractNum.AbstractNumberId.Value).DefaultIfEmpty(0).Max() ?? 0;
            var newAbstractNumberId = currentMaxAbstractNumberId + 1;

            // Instance ids are counted separately from definition ids, even though the two
            // sequences usually move together.
            var currentMaxNumInstanceId = numberingPart.Numbering.Elements<NumberingInstance>().Select(numInstance => (int?)numInstance.NumberID.Value).DefaultIfEmpty(0).Max() ?? 0;
            var newNumInstanceId = currentMaxNumInstanceId + 1;


            // Level 0 uses decimal "1." and level 1 uses lower letters "a.". Indents are in
            // twentieths of a point, so 720 and 1440 are 0.5 in and 1 in, with a 0.25 in hanging
            // indent.
            AbstractNum listAbstractNum = new AbstractNum(new MultiLevelType() { Val = MultiLevelValues.HybridMultilevel }, 
                                                          new Level(new StartNumberingValue() { Val = 1 }, new NumberingFormat() { Val = NumberFormatValues.Decimal }, new LevelText() { Val = "%1." }, new LevelJustification() { Val = LevelJustificationValues.Left }
                                                                    ) { LevelIndex = 0,
                                                                        PreviousParagraphProperties = new PreviousParagraphProperties(new Indentation() { Left = "720", Hanging = "360"})},
                                                          new Level(new StartNumberingValue() { Val = 1 }, new NumberingFormat() { Val = NumberFormatValues.LowerLetter  }, new LevelText() { Val = "%2." }, new LevelJustification() { Val = LevelJustificationValues.Left }
                                                                    ) { LevelIndex = 1,
                                                                        PreviousParagraphProperties = new PreviousParagraphProperties(new Indentation() { Left = "1440", Hanging = "360"})})
            { AbstractNumberId = newAbstractNumberId };

            var existingListNumberingInstance = numberingPart.Numbering.Elements<NumberingInstance>().FirstOrDefault();
            if (existingListNumberingInstance != null)
            {
                // The Open XML schema requires every abstractNum element to come before any num
                // element, so the new definition is placed ahead of the first instance.
                numberingPart.Numbering.InsertBefore(listAbstractNum, existingListNumberingInstance);
            }
            else
            {
                numberingPart.Numbering.AppendChild(listAbstractNum);
            }

            NumberingInstance listNumberingInstance = new NumberingInstance(new AbstractNumId() { Val = newAbstractNumberId }) { NumberID = newNumInstanceId };

            numberingPart.Numbering.AppendChild(listNumberingInstance);

            // Saving writes the changed numbering tree back to its part, so paragraphs that use
            // the returned id find their definition.
            numberingPart.Numbering.Save();

            return newNumInstanceId;
        }
        #endregion
    }
}
