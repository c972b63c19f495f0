/*
 * The parts a report document needs before the report code writes into it: the main part with a
 * body, the styles part with run defaults (whose base style takes the report font) and the
 * paragraph styles the reports name, and the settings part.
 */
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;

namespace CALNEVIO
{
    public partial class WordReportLibrary
    {
        /// <summary>
        /// Adds whatever of these parts is missing and leaves existing ones as they are.
        /// </summary>
        protected internal static void EnsureDocumentParts(WordprocessingDocument wordDoc)
        {
            // Each part and element is created only when absent, so a document that already has a
            // body, such as one made by CreateDocument, keeps its content.
            MainDocumentPart mainPart = wordDoc.MainDocumentPart ?? wordDoc.AddMainDocumentPart();
            if (mainPart.Document == null)
                mainPart.Document = new Document();
            if (mainPart.Document.Body == null)
                mainPart.Document.AppendChild(new Body());

            // The paragraph styles added below are appended into this part's Styles element, so
            // the part must exist first.
            StyleDefinitionsPart stylesPart = mainPart.StyleDefinitionsPart ?? mainPart.AddNewPart<StyleDefinitionsPart>();
            if (stylesPart.Styles == null)
                stylesPart.Styles = new Styles();
            Styles styles = stylesPart.Styles;
            // DocDefaults is prepended rather than appended so that it stays ahead of any style
            // elements already in the part.
            if (styles.DocDefaults == null)
                styles.PrependChild(new DocDefaults());
            if (styles.DocDefaults.RunPropertiesDefault == null)
                styles.DocDefaults.AppendChild(new RunPropertiesDefault());
            // Each level is checked on its own, so a styles part that lacks only the base run
            // properties is completed rather than replaced.
            if (styles.DocDefaults.RunPropertiesDefault.RunPropertiesBaseStyle == null)
                styles.DocDefaults.RunPropertiesDefault.AppendChild(new RunPropertiesBaseStyle());

            // Sizes are in half points, so "56" is 28 pt and "32" is 16 pt. Outline levels are
            // zero-based, so Heading1 gets level 0 and Heading3 gets level 2.
            AddParagraphStyle(styles, "Normal", "Normal", null, null, false, true);
            AddParagraphStyle(styles, "Title", "Title", null, "56", false, false);
            AddParagraphStyle(styles, "Subtitle", "Subtitle", null, "32", false, false);
            AddParagraphStyle(styles, "Heading1", "heading 1", 0, "32", true, false);
            AddParagraphStyle(styles, "Heading2", "heading 2", 1, "28", true, false);
            AddParagraphStyle(styles, "Heading3", "heading 3", 2, "24", true, false);
            AddParagraphStyle(styles, "TOCHeading", "TOC Heading", null, "32", true, false);
            AddParagraphStyle(styles, "ListParagraph", "List Paragraph", null, null, false, false);
            AddParagraphStyle(styles, "Footer", "footer", null, null, false, false);

            // Only an absent settings part or Settings element is created; existing settings are
            // left as they are.
            DocumentSettingsPart settingsPart = mainPart.DocumentSettingsPart ?? mainPart.AddNewPart<DocumentSettingsPart>();
            if (settingsPart.Settings == null)
                settingsPart.Settings = new DocumentFormat.OpenXml.Wordprocessing.Settings();
        }

        /// <summary>
        /// A heading gets its outline level, so the table of contents lists it.
        /// </summary>
        private static void AddParagraphStyle(Styles styles, string styleId, string name, int? outlineLevel, string halfPointSize, bool bold, bool isDefault)
        {
            // A style with the same id that already exists wins, so repeated calls add no
            // duplicates and never overwrite a style.
            if (styles.Elements<Style>().Any(style => style.StyleId == styleId))
                return;
            var style = new Style { Type = StyleValues.Paragraph, StyleId = styleId };
            if (isDefault)
                style.Default = OnOffValue.FromBoolean(true);
            style.AppendChild(new StyleName { Val = name });
            // Only non-default styles are based on Normal, so Normal is never based on itself.
            if (!isDefault)
                style.AppendChild(new BasedOn { Val = "Normal" });
            style.AppendChild(new PrimaryStyle());
            // KeepNext keeps a heading on the same page as the paragraph after it.
            if (outlineLevel.HasValue)
                style.AppendChild(new StyleParagraphProperties(new KeepNext(), new OutlineLevel { Val = outlineLevel.Value }));
            var runProperties = new StyleRunProperties();
            if (bold)
                runProperties.AppendChild(new Bold());
            if (halfPointSize != null)
                runProperties.AppendChild(new FontSize { Val = halfPointSize });
            // Run properties are attached only when bold or a size was set; Normal, for example,
            // gets no empty element.
            if (runProperties.HasChildren)
                style.AppendChild(runProperties);
            styles.AppendChild(style);
        }
    }
}
