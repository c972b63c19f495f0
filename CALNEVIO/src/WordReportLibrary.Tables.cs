/*
 * Builds and edits Word tables through the Open XML SDK for report output. AddEmptyTable makes a
 * centred, auto-fitting table of empty cells. It can draw single borders or none, can hold rows on
 * one page, and adds a spacer paragraph first when the body already ends in a table. The cell
 * helpers then find rows and cells by 1-based position through GetTableRow and GetRowCell.
 * SetCellText replaces a cell's runs with sized text and keeps any bold already present.
 * SetCellAlignment and SetTableAlignment only change paragraph justification inside cells.
 */
using System;
using System.Linq;
using DocumentFormat.OpenXml.Packaging;

namespace CALNEVIO {
	public partial class WordReportLibrary {
		/// <summary>
		/// Add an empty table
		/// </summary>
		/// <param name="rows">The number of rows that the table has.</param>
		/// <param name="columns">Number of columns that the table has.</param>
		/// <param name="keepTogether">Whether or not to keep the table on a single page</param>
		/// <param name="tableBorders">Whether or not to include the borders in the table itself.</param>
		/// <returns>A reference to the table object.</returns>
		protected static DocumentFormat.OpenXml.Wordprocessing.Table AddEmptyTable(WordprocessingDocument wordDoc, int rows, int columns, bool keepTogether = true,
			bool tableBorders = true) {
			// Called before the Body lookups below, which dereference
			// MainDocumentPart.Document.Body with no null checks.
			EnsureDocumentParts(wordDoc);
			// tables must have a minimum of one paragraph after the last table or layout issues can occur.
			var lastContentElement = wordDoc.MainDocumentPart.Document.Body.ChildElements
				.LastOrDefault(x => !x.LocalName.Equals("sectPr", StringComparison.OrdinalIgnoreCase));
			// sectPr is skipped because section properties sit at the end of the body, so the
			// check sees the last real content; for a body of [paragraph, table, sectPr] a centred
			// empty paragraph is added, while an empty body gives null and adds nothing.
			if (lastContentElement is DocumentFormat.OpenXml.Wordprocessing.Table) AddParagraph(wordDoc, string.Empty, alignment: DocumentFormat.OpenXml.Wordprocessing.JustificationValues.Center);

			// Create a table.
			DocumentFormat.OpenXml.Wordprocessing.Table table = new DocumentFormat.OpenXml.Wordprocessing.Table();

			// Set the style and width for the table.
			DocumentFormat.OpenXml.Wordprocessing.TableProperties tableProperties = new DocumentFormat.OpenXml.Wordprocessing.TableProperties(
				new DocumentFormat.OpenXml.Wordprocessing.TableWidth(){Width = "0", Type = DocumentFormat.OpenXml.Wordprocessing.TableWidthUnitValues.Auto},
				new DocumentFormat.OpenXml.Wordprocessing.TableJustification(){Val = DocumentFormat.OpenXml.Wordprocessing.TableRowAlignmentValues.Center}
			);

			// Size is in eighths of a point, so 4 draws a half-point single line. The inside
			// horizontal and vertical borders are set as well as the outer four, so every cell
			// edge is drawn.
			if (tableBorders) {
				tableProperties.AppendChild(
					new DocumentFormat.OpenXml.Wordprocessing.TableBorders(
						new DocumentFormat.OpenXml.Wordprocessing.TopBorder() {
							Val = DocumentFormat.OpenXml.Wordprocessing.BorderValues.Single,
							Size = 4,
							Space = 0,
							Color = "auto"
						},
						new DocumentFormat.OpenXml.Wordprocessing.LeftBorder() {
							Val = DocumentFormat.OpenXml.Wordprocessing.BorderValues.Single,
							Size = 4,
							Space = 0,
							Color = "auto"
						},
						new DocumentFormat.OpenXml.Wordprocessing.BottomBorder() {
							Val = DocumentFormat.OpenXml.Wordprocessing.BorderValues.Single,
							Size = 4,
							Space = 0,
							Color = "auto"
						},
						new DocumentFormat.OpenXml.Wordprocessing.RightBorder() {
							Val = DocumentFormat.OpenXml.Wordprocessing.BorderValues.Single,
							Size = 4,
							Space = 0,
							Color = "auto"
						},
						new DocumentFormat.OpenXml.Wordprocessing.InsideHorizontalBorder() {
							Val = DocumentFormat.OpenXml.Wordprocessing.BorderValues.Single,
							Size = 4,
							Space = 0,
							Color = "auto"
						},
						new DocumentFormat.OpenXml.Wordprocessing.InsideVerticalBorder() {
							Val = DocumentFormat.OpenXml.Wordprocessing.BorderValues.Single,
							Size = 4,
							Space = 0,
							Color = "auto"
						}
					)
				);
			} else {
				// All six edges are set to None explicitly rather than left out.
				tableProperties.AppendChild(
					new DocumentFormat.OpenXml.Wordprocessing.TableBorders(
						new DocumentFormat.OpenXml.Wordprocessing.TopBorder() {
							Val = DocumentFormat.OpenXml.Wordprocessing.BorderValues.None
						},
						new DocumentFormat.OpenXml.Wordprocessing.LeftBorder() {
							Val = DocumentFormat.OpenXml.Wordprocessing.BorderValues.None
						},
						new DocumentFormat.OpenXml.Wordprocessing.BottomBorder() {
							Val = DocumentFormat.OpenXml.Wordprocessing.BorderValues.None
						},
						new DocumentFormat.OpenXml.Wordprocessing.RightBorder() {
							Val = DocumentFormat.OpenXml.Wordprocessing.BorderValues.None
						},
						new DocumentFormat.OpenXml.Wordprocessing.InsideHorizontalBorder() {
							Val = DocumentFormat.OpenXml.Wordprocessing.BorderValues.None
						},
						new DocumentFormat.OpenXml.Wordprocessing.InsideVerticalBorder() {
							Val = DocumentFormat.OpenXml.Wordprocessing.BorderValues.None
						}
					)
				);
			}

			// Autofit together with the zero auto width above lets Word size columns to their
			// content.
			tableProperties.AppendChild(
				new DocumentFormat.OpenXml.Wordprocessing.TableLayout() {
					Type = DocumentFormat.OpenXml.Wordprocessing.TableLayoutValues.Autofit
				}
			);

			table.AppendChild(tableProperties);

			// Set the grid for the table.
			DocumentFormat.OpenXml.Wordprocessing.TableGrid tableGrid = new DocumentFormat.OpenXml.Wordprocessing.TableGrid();
			// One GridColumn with no width is added per column. With zero columns the grid stays
			// empty and the rows get no cells.
			for (int i = 1; i <= columns; i++) {
				tableGrid.AppendChild(new DocumentFormat.OpenXml.Wordprocessing.GridColumn());
			}
			table.AppendChild(tableGrid);

			string fontSize;
			// Font sizes are in half-points, so 14 gives 7 pt, the same as SetCellText's default
			// fontSize of 7F doubled.
			var fontSizeDblPoints = (int)Math.Round(14D);
			fontSize = fontSizeDblPoints.ToString();

			// Add a row and cells to the table.
			for (int j = 1; j <= rows; j++) {
				// Create a table row
				DocumentFormat.OpenXml.Wordprocessing.TableRow row = new DocumentFormat.OpenXml.Wordprocessing.TableRow();

				// if the table is meant to be kept together create table row properties to keep lines together.
				if (keepTogether) {
					// CantSplit stops a single row from breaking across a page.
					row.AppendChild(new DocumentFormat.OpenXml.Wordprocessing.TableRowProperties(
						new DocumentFormat.OpenXml.Wordprocessing.CantSplit()
					));
				}

				// Create cells with a paragraph to fill the cells with.
				for (int k = 1; k <= columns; k++) {
					DocumentFormat.OpenXml.Wordprocessing.ParagraphProperties paragraphProperties = new DocumentFormat.OpenXml.Wordprocessing.ParagraphProperties();

					// if the table is meant to be kept together then create paragraph properties to be added to each cell
					// and keep lines.
					if (keepTogether) {
						// KeepNext ties every row except the last to the one below, so the chain
						// holds the table on one page without binding it to what follows. With
						// rows = 3, rows 1 and 2 get KeepNext and row 3 gets only KeepLines.
						if (j < rows) {
							paragraphProperties.AppendChild(new DocumentFormat.OpenXml.Wordprocessing.KeepNext());
						}
						paragraphProperties.AppendChild(new DocumentFormat.OpenXml.Wordprocessing.KeepLines());
					}

					paragraphProperties.AppendChild(new DocumentFormat.OpenXml.Wordprocessing.SpacingBetweenLines(){After = "0", Line = "240", LineRule = DocumentFormat.OpenXml.Wordprocessing.LineSpacingRuleValues.Auto});
					paragraphProperties.AppendChild(new DocumentFormat.OpenXml.Wordprocessing.Justification(){Val = DocumentFormat.OpenXml.Wordprocessing.JustificationValues.Center});
					// Sizing the paragraph mark makes an empty cell as tall as 7 pt text instead
					// of the document's default size.
					paragraphProperties.AppendChild(new DocumentFormat.OpenXml.Wordprocessing.ParagraphMarkRunProperties(
						new DocumentFormat.OpenXml.Wordprocessing.FontSize { Val = fontSize },
						new DocumentFormat.OpenXml.Wordprocessing.FontSizeComplexScript { Val = fontSize }
					));
					
					// Create the cell to add into the table row.
					DocumentFormat.OpenXml.Wordprocessing.TableCell cell = new DocumentFormat.OpenXml.Wordprocessing.TableCell(
						new DocumentFormat.OpenXml.Wordprocessing.TableCellProperties(),
						new DocumentFormat.OpenXml.Wordprocessing.Paragraph(
							// add the paragraph properties into the table cell just added
							paragraphProperties,
							new DocumentFormat.OpenXml.Wordprocessing.Run(
								new DocumentFormat.OpenXml.Wordprocessing.RunProperties(
									new DocumentFormat.OpenXml.Wordprocessing.FontSize { Val = fontSize },
									new DocumentFormat.OpenXml.Wordprocessing.FontSizeComplexScript { Val = fontSize }
								)
							)
						)
					);

					row.AppendChild(cell);
				}

				table.AppendChild(row);
			}

			// The table is fully built before it is passed to AppendToBody; callers then reach its
			// cells through the returned reference.
			AppendToBody(wordDoc, table);

			//return the table object reference.
			return table;
		}

		/// <summary>
		/// Gets the specified Row from the specified table.
		/// </summary>
		/// <param name="table">Table that includes the desired row</param>
		/// <param name="oneBasedRowIndex">Argument index of the table is 1-based (1,2,3 etc), not 0-based (0,1,2 etc)</param>
		/// <returns></returns>
		protected static DocumentFormat.OpenXml.Wordprocessing.TableRow GetTableRow(DocumentFormat.OpenXml.Wordprocessing.Table table,
			int oneBasedRowIndex) {
			// Only direct TableRow children are counted, so rows of nested tables are ignored. An
			// index of 1 gives the first row; 0 or a value past the row count makes ElementAt
			// throw ArgumentOutOfRangeException.
			return table.Elements<DocumentFormat.OpenXml.Wordprocessing.TableRow>().ElementAt(oneBasedRowIndex - 1);
		}

		/// <summary>
		/// Gets the Cell from the specified row.
		/// </summary>
		/// <param name="row">Row that the desired cell</param>
		/// <param name="oneBasedColumnIndex">Argument index of the column is 1-based (1,2,3 etc), not 0-based (0,1,2 etc)</param>
		/// <returns></returns>
		protected static DocumentFormat.OpenXml.Wordprocessing.TableCell GetRowCell(DocumentFormat.OpenXml.Wordprocessing.TableRow row,
			int oneBasedColumnIndex) {
			// Counts TableCell elements, not grid columns, so a cell spanning several columns
			// counts once. Out-of-range indexes throw as in GetTableRow.
			return row.Elements<DocumentFormat.OpenXml.Wordprocessing.TableCell>().ElementAt(oneBasedColumnIndex - 1);
		}

		/// <summary>
		/// Gets the Cell from the specified row in the specified table.
		/// </summary>
		/// <param name="table">The table that contains the specified row and that the specified row contains the desired cell.</param>
		/// <param name="oneBasedRowIndex">Argument index of the row is 1-based (1,2,3 etc), not 0-based (0,1,2 etc)</param>
		/// <param name="oneBasedColumnIndex">Argument index of the column is 1-based (1,2,3 etc), not 0-based (0,1,2 etc)</param>
		/// <returns></returns>
		protected static DocumentFormat.OpenXml.Wordprocessing.TableCell GetTableCell(DocumentFormat.OpenXml.Wordprocessing.Table table,
			int oneBasedRowIndex, int oneBasedColumnIndex) {
			// The row is resolved first, so a bad row index throws before the column index is
			// checked.
			var row = GetTableRow(table, oneBasedRowIndex);
			return GetRowCell(row, oneBasedColumnIndex);
		}

		/// <summary>
		/// Sets the text in the specified TableCell to track the size in points of the font size.
		/// </summary>
		/// <param name="cell">The Table Cell that the text is to be pushed into.</param>
		/// <param name="text">The text to push into the cell</param>
		/// <param name="bold">True is to make the text bold n the cell. False is normal font.</param>
		/// <param name="fontSize">The font size in points for point size that the font should be.</param>
		protected static void SetCellText(DocumentFormat.OpenXml.Wordprocessing.TableCell cell, string text, bool bold = false,
			float fontSize = 7F) {
			// Only the cell's first paragraph is rewritten; any later paragraphs keep their
			// content.
			DocumentFormat.OpenXml.Wordprocessing.Paragraph p = cell.GetFirstChild<DocumentFormat.OpenXml.Wordprocessing.Paragraph>();

			// A cell with no paragraph gets a new centred one, so the text still has a place to
			// go.
			if (p == null) {
				p = new DocumentFormat.OpenXml.Wordprocessing.Paragraph(
					new DocumentFormat.OpenXml.Wordprocessing.ParagraphProperties(
						new DocumentFormat.OpenXml.Wordprocessing.Justification { Val = DocumentFormat.OpenXml.Wordprocessing.JustificationValues.Center }
					)
				);
				cell.AppendChild(p);
			}

			// Bold is read before the runs are removed, since removing them would discard
			// run-level Bold. It is sticky: a cell once set bold stays bold when rewritten with
			// bold = false, because any Bold in the runs or the mark properties counts.
			bool isBold = bold ? true : p.Descendants<DocumentFormat.OpenXml.Wordprocessing.Bold>().Any();
			// Removes only runs, so earlier text is replaced while paragraph properties and other
			// children stay.
			p.RemoveAllChildren<DocumentFormat.OpenXml.Wordprocessing.Run>();

			string fontSizeValue;
			// Points are doubled into half-points: 7F gives 14 and 9.5F gives 19. 8.25F gives
			// 16.5, which Math.Round's round-half-to-even turns into 16.
			var fontSizeDblPoints = (int)Math.Round((fontSize * 2F));
			fontSizeValue = fontSizeDblPoints.ToString();

			// New properties are prepended because paragraph properties must be the paragraph's
			// first child in the schema.
			var paragraphProperties = p.GetFirstChild<DocumentFormat.OpenXml.Wordprocessing.ParagraphProperties>();
			if (paragraphProperties == null) {
				paragraphProperties = new DocumentFormat.OpenXml.Wordprocessing.ParagraphProperties();
				p.PrependChild<DocumentFormat.OpenXml.Wordprocessing.ParagraphProperties>(paragraphProperties);
			}

			// A fresh mark-properties element is assigned below, replacing the whole old one, so
			// an earlier mark size or bold setting does not survive.
			DocumentFormat.OpenXml.Wordprocessing.ParagraphMarkRunProperties paragraphMarkRunProperties = new DocumentFormat.OpenXml.Wordprocessing.ParagraphMarkRunProperties(new DocumentFormat.OpenXml.Wordprocessing.FontSize { Val = fontSizeValue }, new DocumentFormat.OpenXml.Wordprocessing.FontSizeComplexScript { Val = fontSizeValue });
			if (isBold) {
				// AddChild with throwOnError places each element in schema order and throws if it
				// cannot.
				paragraphMarkRunProperties.AddChild(new DocumentFormat.OpenXml.Wordprocessing.Bold(), throwOnError: true);
				paragraphMarkRunProperties.AddChild(new DocumentFormat.OpenXml.Wordprocessing.BoldComplexScript(), throwOnError: true);
			}
			paragraphProperties.ParagraphMarkRunProperties = paragraphMarkRunProperties;

			// The run gets the same size and bold as the paragraph mark, so text and empty-cell
			// height match.
			DocumentFormat.OpenXml.Wordprocessing.RunProperties rPr = new DocumentFormat.OpenXml.Wordprocessing.RunProperties(new DocumentFormat.OpenXml.Wordprocessing.FontSize { Val = fontSizeValue }, new DocumentFormat.OpenXml.Wordprocessing.FontSizeComplexScript { Val = fontSizeValue });
			if (isBold) {
				rPr.AddChild(new DocumentFormat.OpenXml.Wordprocessing.Bold(), throwOnError: true);
				rPr.AddChild(new DocumentFormat.OpenXml.Wordprocessing.BoldComplexScript(), throwOnError: true);
			}
			DocumentFormat.OpenXml.Wordprocessing.Run r = new DocumentFormat.OpenXml.Wordprocessing.Run(
				rPr
			);

			// Null or empty text leaves the run with no text, which clears the cell but keeps the
			// size and bold.
			if (!string.IsNullOrEmpty(text)) {
				AppendTextWithTabsToRun(r, text);
			}
			// The new run goes after the properties and any non-run children that were kept.
			p.AppendChild(r);
		}

		/// <summary>
		/// <see cref="SetCellText(DocumentFormat.OpenXml.Wordprocessing.TableCell, string, bool, float)"/>
		/// </summary>
		/// <param name="row"></param>
		/// <param name="oneBasedColumnIndex"></param>
		/// <param name="text"></param>
		/// <param name="bold"></param>
		/// <param name="fontSize"></param>
		protected static void SetCellText(DocumentFormat.OpenXml.Wordprocessing.TableRow row, int oneBasedColumnIndex,
			string text, bool bold = false, float fontSize = 7F) {
			// Same 1-based lookup as GetRowCell, so an out-of-range column throws before any text
			// changes.
			var cell = GetRowCell(row, oneBasedColumnIndex);
			SetCellText(cell, text, bold: bold, fontSize: fontSize);
		}

		/// <summary>
		/// Sets the cell alignment of the text within an existing table cell.
		/// </summary>
		/// <param name="cell">The Table Cell that is to be set to the specified alignment.</param>
		/// <param name="alignment">The alignment value to set the cell to.</param>
		/// <example>
		/// <code>
		/// DocumentFormat.OpenXml.Wordprocessing.TableCell myCell = GetTableCell(myTable, myRowIndex, myColIndex);
		/// if (myCell != null) {
		///		SetCellAlignment(myCell, DocumentFormat.OpenXml.Wordprocessing.JustificationValues.Left);
		/// }
		/// </code>
		/// </example>
		protected static void SetCellAlignment(DocumentFormat.OpenXml.Wordprocessing.TableCell cell, DocumentFormat.OpenXml.Wordprocessing.JustificationValues alignment) {
			// Only the first paragraph is aligned; any later paragraphs in the cell keep their
			// justification.
			var paragraph = cell.GetFirstChild<DocumentFormat.OpenXml.Wordprocessing.Paragraph>();
			if (paragraph == null) {
				paragraph = new DocumentFormat.OpenXml.Wordprocessing.Paragraph();
				cell.AppendChild(paragraph);
			}

			var paragraphProperties = paragraph.GetFirstChild<DocumentFormat.OpenXml.Wordprocessing.ParagraphProperties>();
			if (paragraphProperties == null) {
				paragraphProperties = new DocumentFormat.OpenXml.Wordprocessing.ParagraphProperties();
				// Prepended so the properties stay the paragraph's first child, as the schema
				// requires.
				paragraph.PrependChild(paragraphProperties);
			}

			// Assigning replaces any existing Justification, so repeated calls leave only the last
			// alignment.
			paragraphProperties.Justification = new DocumentFormat.OpenXml.Wordprocessing.Justification() { Val = alignment };
		}

		/// <summary>
		/// Sets the alignment of an existing table.
		/// 
		/// Note: Sets the alignment of all of the cells contained within the table.
		/// </summary>
		/// <param name="table">The table that the cell alignment is to be set on all of the children cells.</param>
		/// <param name="alignment">The alignment value to set the cell to.</param>
		/// <example>
		/// <code>
		/// DocumentFormat.OpenXml.Wordprocessing.Table myTable = GetTable();
		///	SetTableAlignment(myTable, DocumentFormat.OpenXml.Wordprocessing.JustificationValues.Center);
		/// </code>
		/// </example>
		protected static void SetTableAlignment(DocumentFormat.OpenXml.Wordprocessing.Table table, DocumentFormat.OpenXml.Wordprocessing.JustificationValues alignment) {
			// Descendants also reaches cells of nested tables. The table's own TableJustification
			// is untouched, so this aligns text in the cells, not the table's position on the
			// page.
			foreach (var tableCell in table.Descendants<DocumentFormat.OpenXml.Wordprocessing.TableCell>()) {
				SetCellAlignment(tableCell, alignment);
			}
		}
	}
}
