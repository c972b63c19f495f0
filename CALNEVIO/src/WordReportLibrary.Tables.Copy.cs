using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Validation;
using DocumentFormat.OpenXml.Wordprocessing;
using System;
using System.Linq;

namespace CALNEVIO
{
	public partial class WordReportLibrary
	{
		#region Table methods

		/// <summary>
		/// Adds empty table with specified dimensions to Wordprocessing document.
		/// </summary>
		/// <param name="wordDoc">Wordprocessing document</param>
		/// <param name="rows">Number of rows in new table</param>
		/// <param name="columns">Number of columns in new table</param>
		/// <param name="keepTogether">Keep rows and their lines together</param>
		/// <param name="tableBorders">If false the table is created without visible borders</param>

		protected static Table AddEmptyTable(WordprocessingDocument wordDoc, int rows, int columns, bool keepTogether = true, bool tableBorders = true)
		{
			// This must run before Body is read below.
			EnsureDocumentParts(wordDoc);

			var l_Table = new Table();
			TableProperties props;

			//If needed add another emty paragraph to make sure two two tables are not placed right next to each other or are treated as one table
			OpenXmlElement docLastElement = wordDoc.MainDocumentPart.Document.Body.ChildElements.LastOrDefault(p => !(p is SectionProperties));
			// Two tables placed back to back would be treated as one table, so an empty paragraph
			// is put between them first.
			if (docLastElement is Table)
			{
				AddParagraph(wordDoc, string.Empty, "Normal", true, JustificationValues.Center);
			}
			props = new TableProperties(
				new TableWidth() { Width = "0", Type = TableWidthUnitValues.Auto },
				new TableJustification() { Val = TableRowAlignmentValues.Center });
			if (tableBorders)
			{
				var borders = new TableBorders(
						new TopBorder
						{
							Val = new EnumValue<BorderValues>(BorderValues.Single),
							Size = 4,
							Space = 0,
							Color = "auto"
						},
						new LeftBorder
						{
							Val = new EnumValue<BorderValues>(BorderValues.Single),
							Size = 4,
							Space = 0,
							Color = "auto"
						},
						new BottomBorder
						{
							Val = new EnumValue<BorderValues>(BorderValues.Single),
							Size = 4,
							Space = 0,
							Color = "auto"
						},
						new RightBorder
						{
							Val = new EnumValue<BorderValues>(BorderValues.Single),
							Size = 4,
							Space = 0,
							Color = "auto"
						},
						new InsideHorizontalBorder
						{
							Val = new EnumValue<BorderValues>(BorderValues.Single),
							Size = 4,
							Space = 0,
							Color = "auto"
						},
						new InsideVerticalBorder
						{
							Val = new EnumValue<BorderValues>(BorderValues.Single),
							Size = 4,
							Space = 0,
							Color = "auto"
						}
					);

				props.AppendChild(borders);
			}
			else
			{
				//No visible borders.
				var borders = new TableBorders(
						new TopBorder
						{
							Val = new EnumValue<BorderValues>(BorderValues.None)
						},
						new LeftBorder
						{
							Val = new EnumValue<BorderValues>(BorderValues.None)
						},
						new BottomBorder
						{
							Val = new EnumValue<BorderValues>(BorderValues.None)
						},
						new RightBorder
						{
							Val = new EnumValue<BorderValues>(BorderValues.None)
						},
						new InsideHorizontalBorder
						{
							Val = new EnumValue<BorderValues>(BorderValues.None)
						},
						new InsideVerticalBorder
						{
							Val = new EnumValue<BorderValues>(BorderValues.None)
						}
					);

				props.AppendChild(borders);
			}
			// Autofit, together with the zero auto width above, lets the column widths follow the
			// cell contents.
			props.AppendChild(new TableLayout() { Type = TableLayoutValues.Autofit });
			l_Table.AppendChild<TableProperties>(props);

			//Create the Table Grid
			var tg = new TableGrid();
			// Grid columns get no widths. The autofit layout decides them.
			for (int i = 1; i <= columns; i++)
			{
				tg.AppendChild<GridColumn>(new GridColumn());
			}
			l_Table.AppendChild<TableGrid>(tg);

			// Sizes are in half-points, so 14 means 7 pt, the same as the default size in
			// SetCellText.
			int fontSize = (int)Math.Round((double)14);
			string fontSizeStr = fontSize.ToString();

			for (int i = 1; i <= rows; i++)
			{
				var tr = new TableRow();
				if (keepTogether)
				{
					// CantSplit stops a single row from breaking across a page.
					tr.AppendChild<TableRowProperties>(new TableRowProperties(new CantSplit()));
				}

				for (int j = 1; j <= columns; j++)
				{
					var paraProps = new ParagraphProperties();
					if (keepTogether)
					{
						// KeepNext is left off the last row so the table does not pull the content
						// after it onto the same page.
						if (i < rows)
						{
							paraProps.AppendChild<KeepNext>(new KeepNext());
						}
						// KeepLines keeps the lines of a cell's paragraph on one page.
						paraProps.AppendChild<KeepLines>(new KeepLines());
					}
					paraProps.AppendChild<SpacingBetweenLines>(new SpacingBetweenLines() { After = "0", Line = "240", LineRule = LineSpacingRuleValues.Auto });
					paraProps.AppendChild<Justification>(new Justification() { Val = JustificationValues.Center });
					paraProps.AppendChild<ParagraphMarkRunProperties>(new ParagraphMarkRunProperties(new FontSize { Val = fontSizeStr }, new FontSizeComplexScript { Val = fontSizeStr }));
					// This run has no text. It carries the font size so an empty cell still gets
					// the 7 pt row height.
					var r = new Run(
							new RunProperties(new FontSize() { Val = fontSizeStr }, new FontSizeComplexScript() { Val = fontSizeStr })
						);

					var para = new Paragraph(paraProps, r);
					var tc = new TableCell(new TableCellProperties(), para);
					tr.AppendChild<TableCell>(tc);
				}
				l_Table.AppendChild<TableRow>(tr);
			}
			// The table is appended after any separator paragraph added above, so it is the last
			// element in the body.
			AppendToBody(wordDoc, l_Table);
			return l_Table;
		}

		/// <summary>
		/// Returns TableRow at specified index.
		/// </summary>
		/// <param name="table">Table from which to get row</param>
		/// <param name="oneBasedRowIndex">One-based row index</param>
		/// <exception cref="System.ArgumentOutOfRangeException">Throws ArgumentOutOfRangeException if there are fewer rows than target index</exception>
		protected static TableRow GetTableRow(Table table, int oneBasedRowIndex)
		{
			// Indexes are one-based. An index of zero or below, or one past the last row, throws
			// ArgumentOutOfRangeException.
			return table.Elements<TableRow>().ElementAt(oneBasedRowIndex - 1);
		}

		/// <summary>
		/// Gets TableCell at specified index.
		/// </summary>
		/// <param name="oneBasedColumnIndex">One-based column index</param>
		/// <exception cref="System.ArgumentOutOfRangeException">Throws ArgumentOutOfRangeException if there are fewer cells than target index</exception>
		protected static TableCell GetRowCell(TableRow row, int oneBasedColumnIndex)
		{
			// A column index of zero or below, or one past the last cell, throws
			// ArgumentOutOfRangeException.
			return row.Elements<TableCell>().ElementAt(oneBasedColumnIndex - 1);
		}

		/// <summary>
		/// Gets TableCell at specified index.
		/// </summary>
		/// <param name="oneBasedRowIndex">One-based row index</param>
		/// <param name="oneBasedColumnIndex">One-based column index</param>
		/// <exception cref="System.ArgumentOutOfRangeException">Throws Argument OutOfRangeException if there are fewer cells than target index</exception>
		protected static TableCell GetTableCell(Table table, int oneBasedRowIndex, int oneBasedColumnIndex)
		{
			return GetRowCell(GetTableRow(table, oneBasedRowIndex), oneBasedColumnIndex);
		}

		/// <summary>
		/// Sets the text of the cell to the specified value.
		/// </summary>
		/// <param name="cell">Cell of which to set text</param>
		/// <param name="text">Text to set to cell to</param>
		protected static void SetCellText(TableCell cell, string text, bool bold = false, float fontSize = 7)
		{
			// Only the first paragraph of the cell is rewritten. Any later paragraphs are left as
			// they are.
			Paragraph p = cell.GetFirstChild<Paragraph>();
			if (p == null)
			{
				p = new Paragraph(
							new ParagraphProperties(
								new Justification { Val = JustificationValues.Center }
					)
				);
				cell.AppendChild<Paragraph>(p);
			}
			//Determine if a cell we are about to overwrite contains formatting information.
			bool cellIsBold = bold ? true : p.Descendants<Bold>().Any();
			//Remove run properties with a text we are about to replace.
			p.RemoveAllChildren<Run>();
			//Calculate the needed font size.
			int fontSizeDoubled = (int)Math.Round((double)(fontSize * 2));
			string fontSizeStr = fontSizeDoubled.ToString();
			//Replace run properties with the appropriate sizes
			//Ensure a run with no text contains proper size formatting, so that an empty cell does not break a table row's height.
			var paraProps = p.GetFirstChild<ParagraphProperties>();
			if (paraProps == null)
			{
				paraProps = new ParagraphProperties();
				p.PrependChild(paraProps);
			}
			var paraMarkRunProps = new ParagraphMarkRunProperties(
					new FontSize { Val = fontSizeStr },
					new FontSizeComplexScript { Val = fontSizeStr }
				);
			if (cellIsBold)
			{
				paraMarkRunProps.AddChild(new Bold(), throwOnError: true);
				paraMarkRunProps.AddChild(new BoldComplexScript(), throwOnError: true);
			}
			// The paragraph mark carries the size too, so a cell whose run has no text keeps the
			// row height of the chosen font.
			paraProps.ParagraphMarkRunProperties = paraMarkRunProps;
			var runProps = new RunProperties(
					new FontSize { Val = fontSizeStr },
					new FontSizeComplexScript { Val = fontSizeStr }
				);
			if (cellIsBold)
			{
				runProps.AddChild(new Bold(), throwOnError: true);
				runProps.AddChild(new BoldComplexScript(), throwOnError: true);
			}
			//The new run.
			var run = new Run(
					new OpenXmlElement[] { runProps }
				);
			//Set the desired run text
			if (!string.IsNullOrEmpty(text))
			{
				AppendTextWithTabsToRun(run, text);
			}
			//Add it to paragraph
			p.AppendChild<Run>(run);
		}

		protected static void SetCellText(TableRow row, int oneBasedColumnIndex, string text, bool bold = false, float fontSize = 7)
		{
			SetCellText(GetRowCell(row, oneBasedColumnIndex), text, bold, fontSize);
		}

		protected static void SetCellAlignment(TableCell cell, JustificationValues alignment)
		{
			Paragraph p = cell.GetFirstChild<Paragraph>();
			if (p == null)
			{
				// A paragraph created here has no runs. Text is added later through SetCellText.
				p = new Paragraph();
				cell.AppendChild<Paragraph>(p);
			}

			ParagraphProperties paraProps = p.GetFirstChild<ParagraphProperties>();
			if (paraProps == null)
			{
				paraProps = new ParagraphProperties();
				p.PrependChild<ParagraphProperties>(paraProps);
			}

			// Any earlier justification on the paragraph is replaced.
			paraProps.Justification = new Justification() { Val = alignment };
		}
		#endregion
	}
}
