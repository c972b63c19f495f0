/*
 * The two fixed reference tables of the report's WHO section: the WHO global priority list of
 * antibiotic-resistant bacteria, and the pathogens GLASS collects for each specimen type. Both are
 * written from the lists below, not from the data set.
 */
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;

namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        // Priority, pathogen, resistance (WHO priority pathogens list, 2017).
        private static readonly string[,] WHO_GlobalPriorityPathogens =
        {
            { "Critical", "Acinetobacter baumannii", "Carbapenem-resistant" },
            { "Critical", "Pseudomonas aeruginosa", "Carbapenem-resistant" },
            { "Critical", "Enterobacteriaceae", "Carbapenem-resistant, 3rd generation cephalosporin-resistant" },
            { "High", "Enterococcus faecium", "Vancomycin-resistant" },
            { "High", "Staphylococcus aureus", "Methicillin-resistant, vancomycin-intermediate and resistant" },
            { "High", "Helicobacter pylori", "Clarithromycin-resistant" },
            { "High", "Campylobacter spp.", "Fluoroquinolone-resistant" },
            { "High", "Salmonellae", "Fluoroquinolone-resistant" },
            { "High", "Neisseria gonorrhoeae", "3rd generation cephalosporin-resistant, fluoroquinolone-resistant" },
            { "Medium", "Streptococcus pneumoniae", "Penicillin-non-susceptible" },
            { "Medium", "Haemophilus influenzae", "Ampicillin-resistant" },
            { "Medium", "Shigella spp.", "Fluoroquinolone-resistant" }
        };

        // Specimen type and the GLASS pathogens collected from it.
        private static readonly string[,] WHO_GLASS_Pathogens =
        {
            { "Blood", "Escherichia coli, Klebsiella pneumoniae, Acinetobacter spp., Staphylococcus aureus, Streptococcus pneumoniae, Salmonella spp." },
            { "Urine", "Escherichia coli, Klebsiella pneumoniae" },
            { "Stool", "Salmonella spp., Shigella spp." },
            { "Urethral and cervical swabs", "Neisseria gonorrhoeae" }
        };

        protected static void AddWHO_GlobalPriorityPathogensTable(WordprocessingDocument wordDoc)
        {
            AddReferenceTable(wordDoc, new[] { "Priority", "Pathogen", "Resistance" }, WHO_GlobalPriorityPathogens);
        }

        protected static void AddWHO_GLASS_PathogensTable(WordprocessingDocument wordDoc)
        {
            AddReferenceTable(wordDoc, new[] { "Specimen type", "Pathogens" }, WHO_GLASS_Pathogens);
        }

        // A header row in the shading of the report's other tables, then one row per list entry.
        private static void AddReferenceTable(WordprocessingDocument wordDoc, string[] headings, string[,] rows)
        {
            Table table = AddEmptyTable(wordDoc, rows.GetLength(0) + 1, headings.Length, true, true);
            SetTableAlignment(table, JustificationValues.Left);

            var header = GetTableRow(table, 1);
            for (int col = 0; col < headings.Length; col++)
                SetCellText(header, col + 1, headings[col], true, 7.0f);
            SetRowBold(header, true);
            SetRowShading(header, "FFFF99");
            SetRowHeader(header);

            for (int row = 0; row < rows.GetLength(0); row++)
                for (int col = 0; col < headings.Length; col++)
                    SetCellText(GetTableRow(table, row + 2), col + 1, rows[row, col], false, 7.0f);
        }
    }
}
