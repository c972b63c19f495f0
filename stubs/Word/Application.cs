// Stand-in for Microsoft Word (a host program, not to be had here): the class that
// CreateObject("Word.Application") makes, with only the members WordFieldFinalizer calls. It opens the
// real document with DocumentFormat.OpenXml: tables, tables of contents, sections and footers are those
// of the file. It computes no layout: the page count is the file's page and section breaks plus one,
// fields are not recalculated; Save leaves the document marked to update its fields when it is opened.
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using W = DocumentFormat.OpenXml.Wordprocessing;

namespace Word
{
    [ProgId("Word.Application")]
    public class Application
    {
        public bool Visible { get; set; }
        public int DisplayAlerts { get; set; }
        public int AutomationSecurity { get; set; }
        public Documents Documents { get; } = new Documents();

        public void Quit()
        {
        }
    }

    public class Documents
    {
        public Document Open(string FileName, bool ReadOnly = false, bool AddToRecentFiles = true, bool Visible = true)
        {
            return new Document(WordprocessingDocument.Open(FileName, !ReadOnly, new OpenSettings { AutoSave = false }));
        }
    }

    // Count and the one-based Item of Word's collections.
    public class Collection<T>
    {
        private readonly IList<T> _items;

        internal Collection(IEnumerable<T> items)
        {
            _items = items.ToList();
        }

        public int Count => _items.Count;

        public T Item(int Index) => _items[Index - 1];
    }

    public class Document
    {
        private readonly WordprocessingDocument _package;

        internal Document(WordprocessingDocument package)
        {
            _package = package;
        }

        private W.Body Body => _package.MainDocumentPart.Document.Body;

        public Collection<Table> Tables => new Collection<Table>(Body.Descendants<W.Table>().Where(t => !t.Ancestors<W.Table>().Any()).Select(t => new Table(t)));

        public Fields Fields => new Fields();

        public Collection<TableOfContents> TablesOfContents => new Collection<TableOfContents>(
            Body.Descendants<W.FieldCode>().Where(c => c.Text.TrimStart().StartsWith("TOC ")).Select(c => new TableOfContents(c.Ancestors<W.Paragraph>().First())));

        public Collection<Section> Sections => new Collection<Section>(Body.Descendants<W.SectionProperties>().Select(s => new Section(s, _package.MainDocumentPart)));

        public void Repaginate()
        {
        }

        // wdStatisticPages (2), the only statistic asked for: a section break starts a new page
        public int ComputeStatistics(int Statistic)
        {
            return 1 + Body.Descendants<W.Break>().Count(b => b.Type != null && b.Type.Value == W.BreakValues.Page)
                + Body.Descendants<W.PageBreakBefore>().Count() + Body.Descendants<W.ParagraphProperties>().Count(p => p.SectionProperties != null);
        }

        public void Save()
        {
            DocumentSettingsPart settings = _package.MainDocumentPart.DocumentSettingsPart ?? _package.MainDocumentPart.AddNewPart<DocumentSettingsPart>();
            if (settings.Settings == null)
                settings.Settings = new W.Settings();
            if (settings.Settings.GetFirstChild<W.UpdateFieldsOnOpen>() == null)
                settings.Settings.AppendChild(new W.UpdateFieldsOnOpen { Val = true });
            _package.Save();
        }

        public void Close(bool SaveChanges = true)
        {
            if (SaveChanges)
                Save();
            _package.Dispose();
        }
    }

    public class Table
    {
        private const int AutoFitWindow = 2;
        private readonly W.Table _table;

        internal Table(W.Table table)
        {
            _table = table;
        }

        internal W.TableProperties Properties => _table.GetFirstChild<W.TableProperties>() ?? _table.PrependChild(new W.TableProperties());

        public Columns Columns => new Columns(this, _table);

        // wdAutoFitWindow: the table spans the width between the margins
        public void AutoFitBehavior(int Behavior)
        {
            if (Behavior == AutoFitWindow)
                Properties.TableWidth = new W.TableWidth { Type = W.TableWidthUnitValues.Pct, Width = "5000" };
        }
    }

    public class Columns
    {
        private readonly Table _owner;
        private readonly W.Table _table;

        internal Columns(Table owner, W.Table table)
        {
            _owner = owner;
            _table = table;
        }

        public int Count => _table.GetFirstChild<W.TableGrid>()?.Elements<W.GridColumn>().Count() ?? 0;

        // every cell the same share of the table's width
        public void DistributeWidth()
        {
            string share = (5000 / Count).ToString();
            foreach (W.TableCell cell in _table.Elements<W.TableRow>().SelectMany(r => r.Elements<W.TableCell>()))
            {
                W.TableCellProperties properties = cell.TableCellProperties ?? cell.PrependChild(new W.TableCellProperties());
                properties.TableCellWidth = new W.TableCellWidth { Type = W.TableWidthUnitValues.Pct, Width = share };
            }
        }

        public void AutoFit()
        {
            _owner.Properties.TableLayout = new W.TableLayout { Type = W.TableLayoutValues.Autofit };
        }
    }

    // Word updates the fields when it opens the saved document (Document.Save): none fails here.
    public class Fields
    {
        public int Update() => 0;
    }

    public class Range
    {
        private readonly OpenXmlElement _element;

        internal Range(OpenXmlElement element)
        {
            _element = element;
        }

        public string Text => _element.InnerText;

        public Fields Fields => new Fields();
    }

    // A TOC field; its range is the paragraph of its first entry. Its entries are rebuilt by Word when
    // it opens the saved document.
    public class TableOfContents
    {
        internal TableOfContents(W.Paragraph firstEntry)
        {
            Range = new Range(firstEntry);
        }

        public Range Range { get; }

        public void Update()
        {
        }

        public void UpdatePageNumbers()
        {
        }
    }

    public class Section
    {
        // wdHeaderFooterPrimary (1), wdHeaderFooterFirstPage (2), wdHeaderFooterEvenPages (3)
        private static readonly W.HeaderFooterValues[] s_footerTypes = { W.HeaderFooterValues.Default, W.HeaderFooterValues.First, W.HeaderFooterValues.Even };

        internal Section(W.SectionProperties properties, MainDocumentPart part)
        {
            Footers = new Collection<HeaderFooter>(s_footerTypes.Select(type =>
            {
                W.FooterReference reference = properties.Elements<W.FooterReference>().FirstOrDefault(f => (f.Type?.Value ?? W.HeaderFooterValues.Default) == type);
                return new HeaderFooter(reference == null ? null : ((FooterPart)part.GetPartById(reference.Id)).Footer);
            }));
        }

        public Collection<HeaderFooter> Footers { get; }
    }

    public class HeaderFooter
    {
        private readonly W.Footer _footer;

        internal HeaderFooter(W.Footer footer)
        {
            _footer = footer;
        }

        public bool Exists => _footer != null;

        public Range Range => new Range(_footer);
    }
}
