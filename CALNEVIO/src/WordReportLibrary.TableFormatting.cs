/*
 * Builds and styles Open XML Word tables, fills a table from a comma-delimited file in the
 * temporary files folder, and builds inline picture drawings. AddTableFromFile reads a header line
 * and data lines, works out which source columns to show and how many table columns that needs,
 * fills the table, and then styles its first row with SetRowShading, SetRowBold and SetRowHeader.
 * The shading and border helpers create any missing property elements before changing them, so
 * they work on freshly created cells. CreateImageDrawing takes its drawing ids from the static
 * counter s_nextDrawingDocPrId, which all drawings share.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Drawing;
using System.Linq;
using System.IO;
using System.Windows.Forms;
using DocumentFormatOpenXml = DocumentFormat.OpenXml;
using DrawingDocumentFormatOpenXml = DocumentFormat.OpenXml.Drawing;
using WordDocumentFormatOpenXml = DocumentFormat.OpenXml.Wordprocessing;

namespace CALNEVIO
{
    public partial class WordReportLibrary
    {
        // SetTableAlignment is defined once, in WordReportLibrary.Tables.cs

        protected static void SetCellShading(WordDocumentFormatOpenXml.TableCell cell, string colorHex)
        {
            // The schema puts cell properties first in a cell, so a missing element is prepended
            // rather than appended. Assigning Shading replaces any shading already there.
            var thisProperties = cell.GetFirstChild<WordDocumentFormatOpenXml.TableCellProperties>();

            if (thisProperties == null)
            {
                thisProperties = new WordDocumentFormatOpenXml.TableCellProperties();
                cell.PrependChild(thisProperties);
            }

            // A Clear pattern with an automatic colour leaves Fill as the whole background, for
            // example "FFFF99" for a pale yellow cell.
            thisProperties.Shading = new WordDocumentFormatOpenXml.Shading()
            {
                Val = WordDocumentFormatOpenXml.ShadingPatternValues.Clear,
                Color = "auto",
                Fill = colorHex
            };
        }

        protected static void SetRowShading(WordDocumentFormatOpenXml.TableRow row, string colorHex)
        {
            // Elements only yields cells that are direct children of the row, so cells in nested
            // tables are not shaded.
            foreach (WordDocumentFormatOpenXml.TableCell thisCell in row.Elements<WordDocumentFormatOpenXml.TableCell>())
                SetCellShading(thisCell, colorHex);
        }

        protected static void SetRowBold(WordDocumentFormatOpenXml.TableRow row, bool bold = true)
        {
            // Descendants reaches every run in every cell, so the text must already be in the
            // cells when this runs.
            foreach (WordDocumentFormatOpenXml.Run thisRun in row.Descendants<WordDocumentFormatOpenXml.Run>())
            {
                var thisProperties = thisRun.GetFirstChild<WordDocumentFormatOpenXml.RunProperties>();

                if (thisProperties == null)
                {
                    thisProperties = new WordDocumentFormatOpenXml.RunProperties();
                    thisRun.PrependChild(thisProperties);
                }

                // Both bold elements are removed first, so repeated calls do not stack duplicates
                // and a call with false clears bold that is already set.
                thisProperties.RemoveAllChildren<WordDocumentFormatOpenXml.Bold>();
                thisProperties.RemoveAllChildren<WordDocumentFormatOpenXml.BoldComplexScript>();

                if (bold)
                {
                    // AddChild with true puts the element at its schema-ordered position inside
                    // the run properties.
                    thisProperties.AddChild(new WordDocumentFormatOpenXml.Bold(), true);
                    thisProperties.AddChild(new WordDocumentFormatOpenXml.BoldComplexScript(), true);
                }
            }

            // Paragraph-mark properties get the same treatment, so each paragraph mark matches the
            // weight of its runs.
            foreach (WordDocumentFormatOpenXml.ParagraphMarkRunProperties thisProperties in row.Descendants<WordDocumentFormatOpenXml.ParagraphMarkRunProperties>())
            {
                thisProperties.RemoveAllChildren<WordDocumentFormatOpenXml.Bold>();
                thisProperties.RemoveAllChildren<WordDocumentFormatOpenXml.BoldComplexScript>();

                if (bold)
                {
                    thisProperties.AddChild(new WordDocumentFormatOpenXml.Bold(), true);
                    thisProperties.AddChild(new WordDocumentFormatOpenXml.BoldComplexScript(), true);
                }
            }
        }

        /// <summary>
        /// Marks the row as a header row, which Word repeats at the top of each page when the table
        /// breaks across pages.
        /// </summary>
        protected static void SetRowHeader(WordDocumentFormatOpenXml.TableRow row)
        {
            var thisProperties = row.GetFirstChild<WordDocumentFormatOpenXml.TableRowProperties>();

            if (thisProperties == null)
            {
                thisProperties = new WordDocumentFormatOpenXml.TableRowProperties();
                row.PrependChild(thisProperties);
            }

            // The guard keeps a second call from adding a second header element.
            if (!thisProperties.Elements<WordDocumentFormatOpenXml.TableHeader>().Any())
                thisProperties.AppendChild(new WordDocumentFormatOpenXml.TableHeader());
        }

        /// <summary>
        /// Returns the cell's border collection, creating the cell properties and the borders
        /// element if either is missing. Both border setters rely on this.
        /// </summary>
        private static WordDocumentFormatOpenXml.TableCellBorders GetCellBorders(WordDocumentFormatOpenXml.TableCell cell)
        {
            var thisProperties = cell.GetFirstChild<WordDocumentFormatOpenXml.TableCellProperties>();

            if (thisProperties == null)
            {
                thisProperties = new WordDocumentFormatOpenXml.TableCellProperties();
                cell.PrependChild(thisProperties);
            }

            WordDocumentFormatOpenXml.TableCellBorders thisBorders = thisProperties.GetFirstChild<WordDocumentFormatOpenXml.TableCellBorders>();

            if (thisBorders == null)
            {
                thisBorders = new WordDocumentFormatOpenXml.TableCellBorders();
                thisProperties.AddChild(thisBorders, true);
            }

            return thisBorders;
        }

        /// <summary>
        /// Size is in eighths of a point, so 4 gives a half-point single line. Nil suppresses the
        /// edge even where table-level borders would draw it.
        /// </summary>
        protected static void SetCellBottomBorderVisible(WordDocumentFormatOpenXml.TableCell cell, bool visible)
        {
            WordDocumentFormatOpenXml.TableCellBorders thisBorders = GetCellBorders(cell);
            WordDocumentFormatOpenXml.BottomBorder thisBorder;

            if (visible)
            {
                thisBorder = new WordDocumentFormatOpenXml.BottomBorder()
                {
                    Val = WordDocumentFormatOpenXml.BorderValues.Single,
                    Size = 4,
                    Space = 0,
                    Color = "auto"
                };
            }
            else
            {
                thisBorder = new WordDocumentFormatOpenXml.BottomBorder() { Val = WordDocumentFormatOpenXml.BorderValues.Nil };
            }

            // Assigning the property replaces any bottom border already set on the cell.
            thisBorders.BottomBorder = thisBorder;
        }

        /// <summary>
        /// Works like SetCellBottomBorderVisible, but on the top edge of the cell.
        /// </summary>
        protected static void SetCellTopBorderVisible(WordDocumentFormatOpenXml.TableCell cell, bool visible)
        {
            WordDocumentFormatOpenXml.TableCellBorders thisBorders = GetCellBorders(cell);
            WordDocumentFormatOpenXml.TopBorder thisBorder;

            if (visible)
            {
                thisBorder = new WordDocumentFormatOpenXml.TopBorder()
                {
                    Val = WordDocumentFormatOpenXml.BorderValues.Single,
                    Size = 4,
                    Space = 0,
                    Color = "auto"
                };
            }
            else
            {
                thisBorder = new WordDocumentFormatOpenXml.TopBorder() { Val = WordDocumentFormatOpenXml.BorderValues.Nil };
            }

            thisBorders.TopBorder = thisBorder;
        }

        /// <summary>
        /// Entries in tableInfo.Columns are source column indices; a negative last entry stands for
        /// every column from its absolute value to the end. When no usable data gives any column,
        /// or the file is missing, a no-results paragraph is written instead of the table. The
        /// caption follows either way.
        /// </summary>
        protected static void AddTableFromFile(
            DocumentFormatOpenXml.Packaging.WordprocessingDocument wordDoc,
            TableInfo tableInfo,
            string caption,
            bool keepTableTogether = true,
            bool suppressBlankValueSubstitution = false,
            bool tableBorders = true,
            bool blankValueResultsInGrayBackground = false,
            bool retainZeroIntegerValues = false,
            bool suppressEmptySpecifiedColumns = false)
        {
            // Document parts are ensured before any paragraph or table is added.
            EnsureDocumentParts(wordDoc);
            // The path is a plain concatenation, so TemporaryFilesPath must already end with a
            // separator.
            string thisFilePath = Globals.TemporaryFilesPath + tableInfo.TableFileName.FileName;

            if (File.Exists(thisFilePath))
            {
                string[] thisResultsColumnHeaders = new string[] { };
                string[] thisResultArray = new string[] { };
                List<string[]> thisResults = new List<string[]>();

                using (var sr = new StreamReader(thisFilePath))
                {
                    int thisPosition = 0;

                    // The first line supplies the column headings; every later line becomes one
                    // string array in thisResults, and arrays may differ in length.
                    TorroTec.Misc.ParseDelimitedLine(sr.ReadLine(), ",", true, ref thisPosition, ref thisResultsColumnHeaders, 0, false);

                    while (!sr.EndOfStream)
                    {
                        thisResultArray = new string[] { };
                        thisPosition = 0;
                        TorroTec.Misc.ParseDelimitedLine(sr.ReadLine(), ",", true, ref thisPosition, ref thisResultArray, 0, false);
                        thisResults.Add(thisResultArray);
                    }
                }

                // Holds source column indices, not table positions; both the counting and the
                // filling passes consult it.
                var thisColumnsToSkip = new List<int>();

                if (suppressEmptySpecifiedColumns == true)
                {
                    // See if any of the specified columns are empty

                    foreach (int thisSpecifiedIndex in tableInfo.Columns)
                    {
                        // Only non-negative entries are tested. With zero data rows All returns
                        // true, so every specified column is skipped.
                        if ((thisSpecifiedIndex >= 0) && thisResults.All(thisRow => string.IsNullOrEmpty(thisRow[thisSpecifiedIndex])))
                            thisColumnsToSkip.Add(thisSpecifiedIndex);
                    }
                }

                // This pass runs whether or not suppressEmptySpecifiedColumns is set. For a last
                // entry of -3 and six headings it tests columns 3 to 5, and rows too short to
                // reach a column count as empty there.
                if (tableInfo.Columns[tableInfo.Columns.Count - 1] < 0)
                {
                    // Skip additional columns without values
                    for (int thisColumnIndex = Math.Abs(tableInfo.Columns[tableInfo.Columns.Count - 1]), loopTo = thisResultsColumnHeaders.Count() - 1; thisColumnIndex <= loopTo; thisColumnIndex++)
                    {
                        // A local copy is captured so the lambda sees this iteration's index.
                        int columnIndex = thisColumnIndex;

                        if (thisResults.All(thisRow => columnIndex >= thisRow.Length || string.IsNullOrEmpty(thisRow[columnIndex])))
                            thisColumnsToSkip.Add(columnIndex);
                    }
                }

                int thisColumnCount;

                // Except drops skipped indices and collapses duplicates, and the negative range
                // marker still counts as one entry.
                if (suppressEmptySpecifiedColumns == true)
                    thisColumnCount = tableInfo.Columns.Except(thisColumnsToSkip).Count();
                else
                    thisColumnCount = tableInfo.Columns.Count;

                if (tableInfo.Columns[tableInfo.Columns.Count - 1] < 0)
                {
                    // The loop moves the start past any leading skipped columns, so it lands on
                    // the first kept column of the range.
                    int rangeStart = Math.Abs(tableInfo.Columns[tableInfo.Columns.Count - 1]);

                    if (thisColumnsToSkip.Contains(rangeStart))
                    {
                        // Find the first column that is not skipped
                        for (int thisColumn = rangeStart + 1, loopTo = thisResultsColumnHeaders.Count() - 1; thisColumn <= loopTo; thisColumn++)
                        {
                            if (!thisColumnsToSkip.Contains(thisColumn))
                            {
                                rangeStart = thisColumn;
                                break;
                            }
                        }
                    }

                    // Headings minus rangeStart, minus the skipped columns at or after it, gives
                    // the kept range columns; the final 1 removes the marker entry. With Columns
                    // {0, 2, -3}, six headings and nothing skipped: 3 + 6 - 0 - 3 - 1 = 5 columns
                    // (0, 2, 3, 4, 5). With column 4 skipped it is 4.
                    thisColumnCount = thisColumnCount + thisResultsColumnHeaders.Count() - thisColumnsToSkip.Where(c => c >= rangeStart).Count() - rangeStart - 1;
                }

                // Wider results are cut at MaximumWordTableColumns.
                thisColumnCount = Math.Min(MaximumWordTableColumns, thisColumnCount);

                // When every column was skipped, no table is built and the no-results text is
                // written instead.
                if (thisColumnCount > 0)
                {
                    // An empty centred paragraph separates the table from whatever comes before
                    // it.
                    AddParagraph(wordDoc, string.Empty, "Normal", true, WordDocumentFormatOpenXml.JustificationValues.Center);

                    // One header row plus one row per data line.
                    WordDocumentFormatOpenXml.Table thisTable = AddEmptyTable(wordDoc, thisResults.Count + 1, thisColumnCount, keepTableTogether, tableBorders);
                    int thisColumnInsertIndex;
                    string grayBackgroundCompareString;
                    // Rows and cells are addressed from 1, and the header row is row 1.
                    WordDocumentFormatOpenXml.TableRow thisRow = GetTableRow(thisTable, 1);
                    thisColumnInsertIndex = 1;

                    // The header pass walks the columns in the same order as the data pass, so
                    // each heading sits above its values.
                    foreach (int thisColumn in tableInfo.Columns)
                    {
                        if (thisColumn >= 0)
                        {
                            if (!thisColumnsToSkip.Contains(thisColumn))
                            {
                                SetCellText(thisRow, thisColumnInsertIndex, thisResultsColumnHeaders[thisColumn], true, 7.0f);
                                thisColumnInsertIndex = thisColumnInsertIndex + 1;
                            }
                        }
                        else
                        {
                            // In the header row the range is bounded by the heading count; in data
                            // rows it is bounded by each row's own length.
                            for (int thisColumn2 = Math.Abs(thisColumn), loopTo3 = thisResultsColumnHeaders.Length - 1; thisColumn2 <= loopTo3; thisColumn2++)
                            {
                                // thisColumnInsertIndex is 1-based, so the range loop stops
                                // once MaximumWordTableColumns cells are filled.
                                if (thisColumnInsertIndex > MaximumWordTableColumns)
                                    break;

                                if (!thisColumnsToSkip.Contains(thisColumn2))
                                {
                                    SetCellText(thisRow, thisColumnInsertIndex, thisResultsColumnHeaders[thisColumn2], true, 7.0f);
                                    thisColumnInsertIndex = thisColumnInsertIndex + 1;
                                }
                            }
                        }
                    }

                    // LeftJustifiedColumns holds zero-based table positions, so 1 is added to get
                    // the cell. Positions at or past the column count are ignored.
                    foreach (int thisColumn in tableInfo.LeftJustifiedColumns)
                    {
                        if (thisColumn < thisColumnCount)
                        {
                            SetCellAlignment(GetRowCell(thisRow, thisColumn + 1), DocumentFormatOpenXml.Wordprocessing.JustificationValues.Left);
                        }
                    }

                    // Styling comes after the text is set, because SetRowBold only changes runs
                    // that already exist.
                    SetRowShading(thisRow, "FFFF99");
                    SetRowBold(thisRow, true);
                    SetRowHeader(thisRow);
                    // A formatted value equal to the Blank resource text in parentheses is treated
                    // as blank for gray shading.
                    grayBackgroundCompareString = string.Format("({0})", TorroTec.TorroTec_Resources.Resources.Blank);

                    foreach (string[] thisResult in thisResults)
                    {
                        // IndexOf finds the array's position in thisResults; the 2 skips past the
                        // header row, so the first data line fills row 2.
                        thisRow = GetTableRow(thisTable, thisResults.IndexOf(thisResult) + 2);
                        thisColumnInsertIndex = 1;

                        foreach (int thisColumn in tableInfo.Columns)
                        {
                            if (thisColumn >= 0)
                            {
                                if (!thisColumnsToSkip.Contains(thisColumn))
                                {
                                    // The left-justify flag is looked up by table position (insert
                                    // index minus 1), not by source column.
                                    string cellValue = FormatWordTableValue(thisResult[thisColumn], tableInfo.LeftJustifiedColumns.Contains(thisColumnInsertIndex - 1), suppressBlankValueSubstitution, retainZeroIntegerValues);
                                    WordDocumentFormatOpenXml.TableCell thisCell = GetRowCell(thisRow, thisColumnInsertIndex);
                                    SetCellText(thisCell, cellValue, false, 7.0f);

                                    if (blankValueResultsInGrayBackground)
                                    {
                                        // Cells whose formatted value is empty or equals the blank
                                        // marker get a light gray fill.
                                        if ((cellValue ?? "") == (grayBackgroundCompareString ?? "") || string.IsNullOrEmpty(cellValue))
                                            SetCellShading(thisCell, "E6E6E6");
                                    }

                                    thisColumnInsertIndex = thisColumnInsertIndex + 1;
                                }
                            }
                            else
                            {
                                // Bounded by this row's length, so a short row fills fewer range
                                // cells; the table-width cap still stops the loop.
                                for (int thisColumn2 = Math.Abs(thisColumn), loopTo4 = thisResult.Length - 1; thisColumn2 <= loopTo4; thisColumn2++)
                                {
                                    if (thisColumnInsertIndex > MaximumWordTableColumns)
                                        break;

                                    if (!thisColumnsToSkip.Contains(thisColumn2))
                                    {
                                        string cellValue = FormatWordTableValue(thisResult[thisColumn2], tableInfo.LeftJustifiedColumns.Contains(thisColumnInsertIndex - 1), suppressBlankValueSubstitution, retainZeroIntegerValues);
                                        WordDocumentFormatOpenXml.TableCell thisCell = GetRowCell(thisRow, thisColumnInsertIndex);
                                        SetCellText(thisCell, cellValue, false, 7.0f);

                                        if (blankValueResultsInGrayBackground)
                                        {
                                            if ((cellValue ?? "") == (grayBackgroundCompareString ?? "") || string.IsNullOrEmpty(cellValue))
                                                SetCellShading(thisCell, "E6E6E6");
                                        }

                                        thisColumnInsertIndex = thisColumnInsertIndex + 1;
                                    }
                                }
                            }
                        }

                        // Alignment is applied per row, with the same position rule as the header
                        // row.
                        foreach (int thisColumn in tableInfo.LeftJustifiedColumns)
                        {
                            if (thisColumn < thisColumnCount)
                            {
                                SetCellAlignment(GetRowCell(thisRow, thisColumn + 1), DocumentFormatOpenXml.Wordprocessing.JustificationValues.Left);
                            }
                        }
                    }
                }
                else
                {
                    AddParagraph(wordDoc, TorroTec.TorroTec_Resources.Resources.NoResultsFound, "Normal", true, WordDocumentFormatOpenXml.JustificationValues.Center);
                }
            }
            else
            {
                AddParagraph(wordDoc, TorroTec.TorroTec_Resources.Resources.NoResultsFound, "Normal", true, WordDocumentFormatOpenXml.JustificationValues.Center);
            }

            // The caption is added after the table or the no-results text whenever it is
            // non-empty.
            if (!string.IsNullOrEmpty(caption))
                AddCaption(wordDoc, "Table", caption, WordDocumentFormatOpenXml.JustificationValues.Center, 12.0f);
        }

        /// <summary>
        /// The extension is compared in lower case, so ".JPG" maps to Jpeg. Any other extension, or
        /// none, falls back to Png.
        /// </summary>
        private static DocumentFormat.OpenXml.Packaging.PartTypeInfo GetImagePartType(string imagePath)
        {
            switch (Path.GetExtension(imagePath).ToLowerInvariant())
            {
                case ".jpg":
                case ".jpeg":
                    return DocumentFormatOpenXml.Packaging.ImagePartType.Jpeg;
                case ".gif":
                    return DocumentFormatOpenXml.Packaging.ImagePartType.Gif;
                case ".bmp":
                    return DocumentFormatOpenXml.Packaging.ImagePartType.Bmp;
                case ".tif":
                case ".tiff":
                    return DocumentFormatOpenXml.Packaging.ImagePartType.Tiff;
                default:
                    return DocumentFormatOpenXml.Packaging.ImagePartType.Png;
            }
        }

        /// <summary>
        /// Builds an inline picture that refers to an embedded image through relationshipId. Sizes
        /// are in EMUs, where 914400 equal one inch.
        /// </summary>
        private static DocumentFormatOpenXml.Wordprocessing.Drawing CreateImageDrawing(string relationshipId, string imageName, long widthEmus, long heightEmus)
        {
            // Post-increment returns the current value and then advances the shared counter, so
            // successive drawings get successive docPr ids.
            uint imageId = s_nextDrawingDocPrId++;

            // The size appears twice, in the inline extent and in the shape transform, and both
            // take the same values. NoChangeAspect locks the aspect ratio when the picture is
            // resized in Word.
            return new DocumentFormatOpenXml.Wordprocessing.Drawing(
                new DocumentFormatOpenXml.Drawing.Wordprocessing.Inline(
                    new DocumentFormatOpenXml.Drawing.Wordprocessing.Extent()
                    {
                        Cx = widthEmus,
                        Cy = heightEmus
                    },
                    new DocumentFormatOpenXml.Drawing.Wordprocessing.EffectExtent()
                    {
                        LeftEdge = 0L,
                        TopEdge = 0L,
                        RightEdge = 0L,
                        BottomEdge = 0L
                    },
                    new DocumentFormatOpenXml.Drawing.Wordprocessing.DocProperties()
                    {
                        Id = imageId,
                        Name = imageName
                    },
                    new DocumentFormatOpenXml.Drawing.Wordprocessing.NonVisualGraphicFrameDrawingProperties(
                        new DocumentFormatOpenXml.Drawing.GraphicFrameLocks() { NoChangeAspect = true }),
                    new DocumentFormatOpenXml.Drawing.Graphic(
                        new DocumentFormatOpenXml.Drawing.GraphicData(
                            new DocumentFormatOpenXml.Drawing.Pictures.Picture(
                                new DocumentFormatOpenXml.Drawing.Pictures.NonVisualPictureProperties(
                                    new DocumentFormatOpenXml.Drawing.Pictures.NonVisualDrawingProperties()
                                    {
                                        Id = 0U,
                                        Name = imageName
                                    },
                                    new DocumentFormatOpenXml.Drawing.Pictures.NonVisualPictureDrawingProperties()),
                                new DocumentFormatOpenXml.Drawing.Pictures.BlipFill(
                                    new DocumentFormatOpenXml.Drawing.Blip()
                                    {
                                        Embed = relationshipId
                                    },
                                    new DocumentFormatOpenXml.Drawing.Stretch(new DocumentFormatOpenXml.Drawing.FillRectangle())),
                                new DocumentFormatOpenXml.Drawing.Pictures.ShapeProperties(
                                    new DocumentFormatOpenXml.Drawing.Transform2D(
                                        new DocumentFormatOpenXml.Drawing.Offset() { X = 0L, Y = 0L },
                                        new DocumentFormatOpenXml.Drawing.Extents() { Cx = widthEmus, Cy = heightEmus }),
                                    new DocumentFormatOpenXml.Drawing.PresetGeometry(new DocumentFormatOpenXml.Drawing.AdjustValueList())
                                    {
                                        Preset = DocumentFormatOpenXml.Drawing.ShapeTypeValues.Rectangle
                                    }))
                        )
                        {
                            Uri = "http://schemas.openxmlformats.org/drawingml/2006/picture"
                        })
                )
                {
                    // Zero distances leave no extra space between the picture and the surrounding
                    // text.
                    DistanceFromTop = 0U,
                    DistanceFromBottom = 0U,
                    DistanceFromLeft = 0U,
                    DistanceFromRight = 0U
                });
        }
    }
}
