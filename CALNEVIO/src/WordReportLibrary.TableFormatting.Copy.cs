/*
 * Formats table cells and rows in a Word document through the Open XML SDK, and builds a table
 * from a comma-separated results file. AddTableFromFile reads the header line and every data line
 * into memory and works out which requested columns to keep. It then caps the output column count
 * at MaximumWordTableColumns and fills a pre-built empty table row by row. The header row is
 * shaded, bolded and marked to repeat using the row helpers here. The cell and row helpers create
 * missing properties elements on demand, so they can run on fresh cells in any order. The image
 * helpers choose an image part type and build an inline drawing for an image already embedded
 * under a relationship id.
 */
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Data;
using TorroTec;

namespace CALNEVIO
{
    public partial class WordReportLibrary
    {
        // Control shading of a single cell
        protected static void SetCellShading(TableCell cell, string colorHex)
        {
            // Properties are fetched or created on demand, so this works on a bare cell as well as
            // on one that already has width, border or alignment settings.
            TableCellProperties tableCellProperties = cell.GetFirstChild<TableCellProperties>();
            if (tableCellProperties is null)
            {
                tableCellProperties = new TableCellProperties();
                // The schema requires cell properties to be the cell's first child, which is why
                // this is prepended rather than appended.
                cell.PrependChild(tableCellProperties);
            }

            // Assigning the Shading property replaces any earlier shading on the cell, so calling
            // this twice leaves only the last fill. A Clear pattern with an automatic pattern
            // color means only Fill shows.
            tableCellProperties.Shading = new Shading()
            {
                Val = ShadingPatternValues.Clear,
                Color = "auto",
                Fill = colorHex
            };
        }

        protected static void SetRowShading(TableRow row, string colorHex)
        {
            // Only direct cells of the row are shaded; nested tables inside a cell are not reached
            // because Elements looks one level down.
            foreach(TableCell c in row.Elements<TableCell>())
            {
                SetCellShading(c, colorHex);
            }
        }

        protected static void SetRowBold(TableRow row, bool bold = true)
        {
            // Descendants reaches every run in every cell of the row, including runs inside nested
            // paragraphs.
            foreach(Run r in row.Descendants<Run>())
            {
                DocumentFormat.OpenXml.Wordprocessing.RunProperties p = r.GetFirstChild<DocumentFormat.OpenXml.Wordprocessing.RunProperties>();
                if (p is null)
                {
                    p = new DocumentFormat.OpenXml.Wordprocessing.RunProperties();
                    // Run properties must be the run's first child, so a newly created element is
                    // prepended.
                    r.PrependChild(p);                 
                }
                // Existing bold flags are removed first, so a repeated call never leaves duplicate
                // elements, and a call with bold false clears the formatting.
                p.RemoveAllChildren<DocumentFormat.OpenXml.Wordprocessing.Bold>();
                p.RemoveAllChildren<DocumentFormat.OpenXml.Wordprocessing.BoldComplexScript>();
                if (bold)
                {
                    // AddChild with throwOnError places the element in its schema position among
                    // other run properties and throws rather than inserting it out of order.
                    p.AddChild(new DocumentFormat.OpenXml.Wordprocessing.Bold(), throwOnError: true);
                    p.AddChild(new DocumentFormat.OpenXml.Wordprocessing.BoldComplexScript(), throwOnError: true);
                }
            }

            // The paragraph-mark properties are set as well, so empty cells and text typed into
            // them later also pick up the same bold state; only marks that already exist are
            // changed.
            foreach(ParagraphMarkRunProperties p in row.Descendants<ParagraphMarkRunProperties>())
            {
                p.RemoveAllChildren<DocumentFormat.OpenXml.Wordprocessing.Bold>();
                p.RemoveAllChildren<DocumentFormat.OpenXml.Wordprocessing.BoldComplexScript>();
                if (bold)
                {
                    p.AddChild(new DocumentFormat.OpenXml.Wordprocessing.Bold(), throwOnError: true);
                    p.AddChild(new DocumentFormat.OpenXml.Wordprocessing.BoldComplexScript(), throwOnError: true);
                }
            }
        }

        // Repeat a table row at the top of each page when the table spans multiple pages (useful for headers)
        protected static void SetRowHeader(TableRow row)
        {
            // Row properties are created on demand and prepended, because the schema expects them
            // before the row's cells.
            TableRowProperties rowProperties = row.GetFirstChild<TableRowProperties>();
            if (rowProperties is null)
            {
                rowProperties = new TableRowProperties();
                row.PrependChild(rowProperties);
            }

            // The check keeps the header flag to a single element however many times this is
            // called on the same row.
            if (!rowProperties.Elements<TableHeader>().Any())
            {
                rowProperties.AppendChild(new TableHeader());
            }
        }

        /// <summary>
        /// Shared by the top and bottom border setters: returns the cell's border collection,
        /// creating the cell properties and the borders element when either is missing. The new
        /// borders go through AddChild so they land in schema order among existing cell properties.
        /// </summary>
        private static TableCellBorders GetCellBorders(TableCell cell)
        {
            TableCellProperties tableCellProperties = cell.GetFirstChild<TableCellProperties>();
            if (tableCellProperties is null)
            {
                tableCellProperties = new TableCellProperties();
                cell.PrependChild(tableCellProperties);
            }

            TableCellBorders cellBorders = tableCellProperties.GetFirstChild<TableCellBorders>();
            if (cellBorders is null)
            {
                cellBorders = new TableCellBorders();
                tableCellProperties.AddChild(cellBorders, throwOnError: true);
            }

            return cellBorders;
        }

        // Control visibility of the cell's bottom border
        protected static void SetCellBottomBorderVisible(TableCell cell, bool visible)
        {
            TableCellBorders cellBorders = GetCellBorders(cell);
            // Size is in eighths of a point under the WordprocessingML schema, so 4 gives a
            // half-point single line. A Nil border removes this edge for the cell even where
            // table-level borders would draw it.
            cellBorders.BottomBorder = visible ? new BottomBorder() { Val = BorderValues.Single, Size = 4U, Space = 0U, Color = "auto" } : new BottomBorder() { Val = BorderValues.Nil };
        }

        // Control visibility of the cell's top border
        protected static void SetCellTopBorderVisible(TableCell cell, bool visible)
        {
            TableCellBorders cellBorders = GetCellBorders(cell);
            // Same rule as the bottom border: a single half-point line when visible, a Nil border
            // otherwise, replacing any top border set before.
            cellBorders.TopBorder = visible ? new TopBorder() { Val = BorderValues.Single, Size = 4U, Space = 0U, Color = "auto" } : new TopBorder() { Val = BorderValues.Nil };
        }

        //AddTableFromFile adds a table to a given Word document from the csv file 

        // In the event that the word document to be processed contains more than the maximum allowable table columns in Word, the code will generate the maximum possible number of columns
        // as specified in the 'MaximumWordTableColumns' variable. 
        // Users can, therefore, further specify what table column(s) will not be shown in the Word document by using the arguments below:

        // if suppressEmptySpecifiedColumns is true then table columns specified in TableInfo args will not be displayed if they don't contain any data
        // if existing table columns are to the left of the first specified table column then the maximum number of table columns will be generated with the specified columns to the right truncated
        // if existing table columns are within the specified table arguments then only the specificed columns up to the maximum possible number of columns will be displayed with surplus columns truncated
        protected static void AddTableFromFile(WordprocessingDocument wordDoc, TableInfo tableInfo, string caption, bool keepTableTogether = true, 
            bool suppressBlankValueSubstitution = false, bool tableBorders = true, bool blankValueResultsInGrayBackground = false, bool retainZeroIntegerValues = false, 
            bool suppressEmptySpecifiedColumns = false)
        {
            // Runs before anything is added, so the paragraphs, table and caption below have the
            // document parts they need.
            EnsureDocumentParts(wordDoc);

            // This is plain string concatenation, so the temporary files path must already end
            // with a directory separator.
            string tablePath = Globals.TemporaryFilesPath + tableInfo.TableFileName.FileName;
            if (File.Exists(tablePath))
            {
                // Get headers
                string[] headers = Array.Empty<string>();
                List<string[]> values = new List<string[]>();
                // The whole file is read into memory: the first line is parsed into headers and
                // every later line into its own string array, kept in file order.
                using (StreamReader reader = new StreamReader(tablePath))
                {
                    int currentIndex = 0;
                    string line = reader.ReadLine();
                    Misc.ParseDelimitedLine(line, Conversions.ToString(','), true, ref currentIndex, ref headers, 0, false);

                    string[] currentRow = null;
                    while (!reader.EndOfStream)
                    {
                        line = reader.ReadLine();
                        currentIndex = 0;
                        // A fresh array per line keeps each stored row separate from the next
                        // line's parse, since the parser fills the array passed by reference.
                        currentRow = Array.Empty<string>();
                        Misc.ParseDelimitedLine(line, Conversions.ToString(','), true, ref currentIndex, ref currentRow, 0, false);
                        values.Add(currentRow);
                    }
                }

                List<int> emptyColumns = new List<int>();
                // Each non-negative specified column counts as empty only when every data row is
                // null or empty there. With no data rows, All is true, so every specified column
                // is treated as empty.
                if (suppressEmptySpecifiedColumns)
                {
                    foreach (int specifiedIndex in tableInfo.Columns)
                    {
                        if (specifiedIndex >= 0)
                        {
                            if (values.All(thisRow => string.IsNullOrEmpty(thisRow[specifiedIndex])))
                            {
                                emptyColumns.Add(specifiedIndex);
                            }
                        }
                    }
                }

                // When the last table argument is negative, find the empty columns from that position to the end of the table
                if (tableInfo.Columns.Last() < 0)
                {
                    // A negative last entry such as -5 means "column 5 through the last header";
                    // its absolute value is the first index of that open range.
                    int maxIndex = Math.Abs(tableInfo.Columns.Last());
                    for (int c = maxIndex, loopTo = headers.Count() - 1; c <= loopTo; c++)
                    {
                        // The loop index is copied into a local that the lambda below captures.
                        int columnIndex = c;
                        if (values.All(thisRow => columnIndex >= thisRow.Length || string.IsNullOrEmpty(thisRow[columnIndex])))
                        {
                            emptyColumns.Add(columnIndex);
                        }
                    }
                }

                int numberOfColumns;
                if (suppressEmptySpecifiedColumns)
                {
                    // Except is a set operation, so repeated indices in Columns count once here.
                    // The negative range entry is never in emptyColumns, so it still counts as one
                    // column.
                    numberOfColumns = tableInfo.Columns.Except(emptyColumns).Count();
                }
                else
                {
                    numberOfColumns = tableInfo.Columns.Count;
                }

                if (tableInfo.Columns.Last() < 0)
                {
                    // The range entry was already counted once above. It stands for its first kept
                    // column, so the start moves past leading empty columns to the first non-empty
                    // one. Example: ten headers, Columns {0, -5}, columns 5 and 7 empty: the start
                    // becomes 6, one empty column (7) lies at or beyond it, and the count becomes
                    // 2 + 10 - 1 - 6 - 1 = 4. That matches the columns output below: 0, 6, 8 and
                    // 9.
                    int rangeStart = Math.Abs(tableInfo.Columns.Last());
                    if (emptyColumns.Contains(rangeStart))
                    {
                        for (int c = rangeStart + 1, loopTo = headers.Count() - 1; c <= loopTo; c++)
                        {
                            if (!emptyColumns.Contains(c))
                            {
                                rangeStart = c;
                                break;
                            }
                        }
                    }
                    // With no empty columns, {0, 2, -5} over ten headers gives 3 + 10 - 0 - 5 - 1
                    // = 7, that is columns 0 and 2 plus 5 through 9.
                    numberOfColumns += headers.Length - emptyColumns.Where(c => c >= rangeStart).Count() - rangeStart - 1;
                }

                // Ensure the number of requested columns is up to but not greater than the maximum allowable table columns in Word
                numberOfColumns = Math.Min(MaximumWordTableColumns, numberOfColumns);


                // Zero columns means nothing survived filtering, so the "no results" paragraph is
                // written instead of an empty table.
                if (numberOfColumns > 0)
                {
                    // Only add an empty paragraph to buffer the table from the preceding content if there is table content to be reported
                    AddParagraph(wordDoc, string.Empty, "Normal", isItalic: true, DocumentFormat.OpenXml.Wordprocessing.JustificationValues.Center, -1.0f, "auto");
                    // One row is reserved for the header, so data row r is written to table row r
                    // + 2 below, with rows and cells addressed from 1.
                    var table = AddEmptyTable(wordDoc, values.Count + 1, numberOfColumns, keepTableTogether, tableBorders);

                    var row = GetTableRow(table, 1);
                    int currentColumn = 1;
                    // Columns is walked in its given order, so output order follows the list, not
                    // the file. currentColumn tracks the next free 1-based output cell.
                    foreach (int currentIndex in tableInfo.Columns)
                    {
                        if (currentIndex >= 0)
                        {
                            if (!emptyColumns.Contains(currentIndex))
                            {
                                SetCellText(row, currentColumn, headers[currentIndex], true, 7f);
                                currentColumn++;
                            }
                        }
                        else
                        {
                            int maxIndex = Math.Abs(currentIndex);
                            // An open range walks every header from its start to the end, skipping
                            // empty columns, and stops once currentColumn reaches the column cap.
                            for (int c = maxIndex, loopTo2 = headers.Count() - 1; c <= loopTo2; c++)
                            {
                                if (currentColumn > MaximumWordTableColumns)
                                {
                                    break;
                                }

                                if (!emptyColumns.Contains(c))
                                {
                                    SetCellText(row, currentColumn, headers[c], true, 7f);
                                    currentColumn++;
                                }
                            }
                        }
                    }

                    // LeftJustifiedColumns holds zero-based output positions, so one is added for
                    // the 1-based cell lookup. Positions beyond the final column count are
                    // ignored.
                    foreach (int currentIndex in tableInfo.LeftJustifiedColumns)
                    {
                        if (currentIndex < numberOfColumns)
                        {
                            SetCellAlignment(GetRowCell(row, currentIndex + 1), DocumentFormat.OpenXml.Wordprocessing.JustificationValues.Left);
                        }
                    }

                    // The header row gets its fill, bold text and the repeat-on-each-page flag
                    // only after all header texts are set, so the bold pass reaches every run.
                    SetRowShading(row, "FFFF99");
                    SetRowBold(row, true);
                    SetRowHeader(row);

                    // The localized blank marker wrapped in parentheses; any formatted value equal
                    // to it, or empty, is treated as a blank cell for grey shading.
                    string blank = string.Format("({0})", TorroTec.TorroTec_Resources.Resources.Blank);

                    for (int r = 0, loopTo3 = values.Count - 1; r <= loopTo3; r++)
                    {
                        row = GetTableRow(table, r + 2);
                        currentColumn = 1;
                        // The body uses the same column walk as the header, so each value lines up
                        // with its header cell.
                        foreach (int currentIndex in tableInfo.Columns)
                        {
                            if (currentIndex >= 0)
                            {
                                if (!emptyColumns.Contains(currentIndex))
                                {
                                    // Left justification is looked up by output position
                                    // (currentColumn - 1), matching the meaning of
                                    // LeftJustifiedColumns above.
                                    string value = FormatWordTableValue(values[r][currentIndex], tableInfo.LeftJustifiedColumns.Contains(currentColumn - 1), suppressBlankValueSubstitution, retainZeroIntegerValues);
                                    var cell = GetRowCell(row, currentColumn);
                                    SetCellText(cell, value, false);
                                    if (blankValueResultsInGrayBackground)
                                    {
                                        // The grey fill depends on the formatted value, not the
                                        // raw field, so the result follows how
                                        // FormatWordTableValue handled blanks and zeros.
                                        if (value==blank || string.IsNullOrEmpty(value))
                                        {
                                            SetCellShading(cell, "E6E6E6");
                                        }
                                    }
                                    currentColumn++;
                                }
                            }
                            else
                            {
                                int maxIndex = Math.Abs(currentIndex);
                                // The range in a body row is bounded by this row's own field count
                                // rather than the header count.
                                for (int c = maxIndex, loopTo2 = values[r].Length - 1; c <= loopTo2; c++)
                                {
                                    if (currentColumn > MaximumWordTableColumns)
                                    {
                                        break;
                                    }

                                    if (!emptyColumns.Contains(c))
                                    {
                                        string value = FormatWordTableValue(values[r][c], tableInfo.LeftJustifiedColumns.Contains(currentColumn - 1), suppressBlankValueSubstitution, retainZeroIntegerValues);
                                        var cell = GetRowCell(row, currentColumn);
                                        SetCellText(cell, value, false);
                                        if (blankValueResultsInGrayBackground)
                                        {
                                            if (value == blank || string.IsNullOrEmpty(value))
                                            {
                                                SetCellShading(cell, "E6E6E6");
                                            }
                                        }
                                        currentColumn++;
                                    }
                                }
                            }
                        }

                        // Alignment is reapplied on each body row because it is set per cell, not
                        // per column.
                        foreach (int currentIndex in tableInfo.LeftJustifiedColumns)
                        {
                            if (currentIndex < numberOfColumns)
                            {
                                SetCellAlignment(GetRowCell(row, currentIndex + 1), DocumentFormat.OpenXml.Wordprocessing.JustificationValues.Left);
                            }
                        }
                    }
                }
                else
                {
                    AddParagraph(wordDoc, TorroTec.TorroTec_Resources.Resources.NoResultsFound, "Normal", isItalic: true, DocumentFormat.OpenXml.Wordprocessing.JustificationValues.Center, -1.0f, "auto");
                }
            }
            else
            {
                // A missing file produces the same "no results" paragraph as a file with no
                // columns to show.
                AddParagraph(wordDoc, TorroTec.TorroTec_Resources.Resources.NoResultsFound, "Normal", isItalic: true, DocumentFormat.OpenXml.Wordprocessing.JustificationValues.Center, -1.0f, "auto");
            }

            // The caption is added after the table or the "no results" paragraph, whichever was
            // written, whenever one is supplied.
            if (!string.IsNullOrEmpty(caption))
            {
                AddCaption(wordDoc, "Table", caption, DocumentFormat.OpenXml.Wordprocessing.JustificationValues.Center);
            }
        }

        private static PartTypeInfo GetImagePartType(string imagePath)
        {
            // The extension is lower-cased, so ".JPG" and ".jpg" match alike. Any other extension,
            // or none at all, falls through to Png.
            switch (Path.GetExtension(imagePath).ToLowerInvariant())
            {
                case ".jpg":
                case ".jpeg":
                    return ImagePartType.Jpeg;
                case ".gif":
                    return ImagePartType.Gif;
                case ".bmp":
                    return ImagePartType.Bmp;
                case ".tif":
                case ".tiff":
                    return ImagePartType.Tiff;
                default:
                    return ImagePartType.Png;
            }
        }

        /// <summary>
        /// Builds an inline picture that points to an image part already added under
        /// relationshipId; the width and height are written to both the outer extent and the
        /// picture transform, so the two agree.
        /// </summary>
        private static Drawing CreateImageDrawing(string relationshipId, string imageName, long widthEmus, long heightEmus)
        {
            // Post-increment takes the current value of the shared static counter and advances it,
            // so successive drawings get different drawing ids.
            uint docPrId = s_nextDrawingDocPrId++;
            return new Drawing(
                new DocumentFormat.OpenXml.Drawing.Wordprocessing.Inline(
                    new DocumentFormat.OpenXml.Drawing.Wordprocessing.Extent
                    {
                        Cx = widthEmus,
                        Cy = heightEmus
                    },
                    new DocumentFormat.OpenXml.Drawing.Wordprocessing.EffectExtent
                    {
                        LeftEdge = 0L,
                        TopEdge = 0L,
                        RightEdge = 0L,
                        BottomEdge = 0L
                    },
                    new DocumentFormat.OpenXml.Drawing.Wordprocessing.DocProperties
                    {
                        Id = docPrId,
                        Name = imageName
                    },
                    new DocumentFormat.OpenXml.Drawing.Wordprocessing.NonVisualGraphicFrameDrawingProperties(
                        new DocumentFormat.OpenXml.Drawing.GraphicFrameLocks { NoChangeAspect = true }),
                    new DocumentFormat.OpenXml.Drawing.Graphic(
                        new DocumentFormat.OpenXml.Drawing.GraphicData(
                            new DocumentFormat.OpenXml.Drawing.Pictures.Picture(
                                new DocumentFormat.OpenXml.Drawing.Pictures.NonVisualPictureProperties(
                                    new DocumentFormat.OpenXml.Drawing.Pictures.NonVisualDrawingProperties
                                    {
                                        Id = 0U,
                                        Name = imageName
                                    },
                                    new DocumentFormat.OpenXml.Drawing.Pictures.NonVisualPictureDrawingProperties()),
                                new DocumentFormat.OpenXml.Drawing.Pictures.BlipFill(
                                    new DocumentFormat.OpenXml.Drawing.Blip { Embed = relationshipId },
                                    new DocumentFormat.OpenXml.Drawing.Stretch(new DocumentFormat.OpenXml.Drawing.FillRectangle())),
                                new DocumentFormat.OpenXml.Drawing.Pictures.ShapeProperties(
                                    new DocumentFormat.OpenXml.Drawing.Transform2D(
                                        new DocumentFormat.OpenXml.Drawing.Offset { X = 0L, Y = 0L },
                                        new DocumentFormat.OpenXml.Drawing.Extents { Cx = widthEmus, Cy = heightEmus }),
                                    new DocumentFormat.OpenXml.Drawing.PresetGeometry(new DocumentFormat.OpenXml.Drawing.AdjustValueList()) { Preset = DocumentFormat.OpenXml.Drawing.ShapeTypeValues.Rectangle }))
                        ) { Uri = "http://schemas.openxmlformats.org/drawingml/2006/picture" })
                )
                {
                    // Zero wrap distances on every side, so no extra space is kept around the
                    // inline picture.
                    DistanceFromTop = 0U,
                    DistanceFromBottom = 0U,
                    DistanceFromLeft = 0U,
                    DistanceFromRight = 0U
                });
        }
    }
}
