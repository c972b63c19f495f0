using System;
using System.Data.OleDb;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// The Croatian Mikra reader of the VB module modImportRoutines (OpenCroatiaMikraFile,
    /// LinkTablesCroatiaMikra), used by ImportReadFile.
    /// </summary>
    static partial class ImportRoutines
    {
        /// <summary>
        /// Croatian Mikra data files come as tab-delimited text or as an Access 2000 database.
        /// For the database the row-count and select queries are built; a text file must have
        /// the IDPacijenta column. The format's field layout is then loaded. Returns false when
        /// the file is neither (the user is told when a text file lacks the column).
        /// </summary>
        public static bool OpenCroatiaMikraFile(string ThePath, string TheFile, ref DateTime TheStartDate, ref DateTime TheEndDate,
                                                ref string TheFileSubFormat, ref string mikraRowCountSql, ref string mikraDatabaseSql)
        {
            bool croatiaMikraOK = false;
            TheFileSubFormat = string.Empty;

            // Is the file an Access 2000 database with Mikra data? Any failure (not a database,
            // no provider) lets the text-file check run next.
            try
            {
                using (var mikraConnection = new OleDbConnection(DatabaseHelper.GetConnectionString(ThePath + TheFile, false)))
                {
                    mikraConnection.Open();
                    TheFileSubFormat = "CROATIA-MIKRA-MDB";
                    LinkTablesCroatiaMikra(TheStartDate, TheEndDate, ref mikraRowCountSql, ref mikraDatabaseSql);
                    croatiaMikraOK = true;
                }
            }
            catch (Exception)
            {
            }

            // Is it a tab delimited text file? The field names of its first row are read
            // directly.
            if (!croatiaMikraOK)
            {
                try
                {
                    using (var mikraReader = new StreamReader(ThePath + TheFile, Encoding.GetEncoding(Globals.BaclinkConfig.ImportFile.CodePage)))
                    {
                        string fileHeader = mikraReader.ReadLine();
                        if (fileHeader.Contains("IDPacijenta"))
                        {
                            TheFileSubFormat = "CROATIA-MIKRA-TXT";
                            croatiaMikraOK = true;
                        }
                        else
                        {
                            Globals.UserCancelConversion = true;
                            MessageBox.Show(TorroTec_Resources.Resources.ThisIsNotAValidCALNEVIODataFile);
                        }
                    }
                }
                catch (Exception)
                {
                }
            }

            if (croatiaMikraOK)
                FileFormatDefaultConfigurations.CroatiaMikra(TheFileSubFormat);

            return croatiaMikraOK;
        }

        /// <summary>
        /// Builds the row-count query and the select query for the Croatian Mikra Access database.
        /// Only relevant isolates are selected.
        /// </summary>
        private static void LinkTablesCroatiaMikra(DateTime TheStartDate, DateTime TheEndDate, ref string rowCountSql, ref string selectCmdText)
        {
            // This function creates the command for the data adapter that selects all relevant isolates
            string strSQL;
            string sqlFrom;
            string sqlCountRows;

            strSQL = "SELECT ";
            strSQL += "zahtjev.veza, pac.prime, pac.spol, pac.[godina ro" + Strings.Chr(240) + "enja], zahtjev.datum, zahtjev.odjel, ";
            strSQL += "MMaterijal.materijal, ";
            strSQL += "uzorak.komentar, uzorak.[komentar reze], uzorak.broj, izolat.rbr, ";
            strSQL += "MBakterije.IME, MAtb.naziv, ATB.zona, ATB.osjetljivost ";

            // The count runs over the same joined rows as the select. That gives one row per
            // antibiotic result, not one per isolate.
            sqlCountRows = "SELECT COUNT(1) ";

            // Access SQL needs every join except the last wrapped in its own parentheses, so there are
            // seven opening brackets for eight joins. Adding a join means adding one more bracket here
            // and closing it after the new line.
            sqlFrom = "FROM (((((((zahtjev ";
            sqlFrom += "LEFT JOIN uzorak ON zahtjev.rbr = uzorak.veza) ";
            sqlFrom += "LEFT JOIN pac ON zahtjev.veza = pac.rbr) ";
            sqlFrom += "LEFT JOIN izolat ON uzorak.rbr = izolat.veza) ";
            sqlFrom += "LEFT JOIN MBakterije ON izolat.izolat = MBakterije.rbr) ";
            sqlFrom += "LEFT JOIN ATB ON izolat.rbr = ATB.veza) ";
            sqlFrom += "LEFT JOIN MTestovi ON uzorak.uzorak = MTestovi.rbr) ";
            sqlFrom += "LEFT JOIN MMaterijal ON MTestovi.materijal = MMaterijal.rbr) ";
            sqlFrom += "LEFT JOIN MAtb ON ATB.ATB = MAtb.rbr ";

            // These WHERE tests on uzorak and izolat reject the Null rows the LEFT JOINs would
            // produce, so a request without a sample or an isolate never reaches the result.
            sqlFrom += "Where ";
            // Yes is the Access boolean literal, so this text only runs against an Access or Jet
            // source.
            sqlFrom += "uzorak.Status = Yes ";
            sqlFrom += "And izolat.veza Is Not Null ";

            //add a date limitation condition if the user pecifies any particular date range
            if (TheStartDate != DateTime.MinValue && TheStartDate != DateTime.MaxValue)
            {
                // Year 100 is the earliest year an Access date can hold, so it is treated as no
                // lower limit and the clause is left out. When the clause is absent, the text has
                // no @startDate placeholder.
                if (TheStartDate.Year != 100)
                    sqlFrom += "And datum>= @startDate ";
            }

            // DateTime.MaxValue already falls in year 9999, so the inner test is what decides
            // whether the clause is added. Without it, the text has no @endDate placeholder.
            if (TheEndDate != DateTime.MinValue && TheEndDate != DateTime.MaxValue)
            {
                // To the end of data if TheEndDate = "99991231"
                if (TheEndDate.Year != 9999)
                    sqlFrom += "And datum<= @endDate ";
            }

            // Each of these tests drops a row whose lower-cased organism name contains the fragment
            // anywhere. A Null organism name makes Instr return Null, so the row fails the test and is
            // also dropped.
            sqlFrom += "And Instr(lcase(MBakterije.IME), 'steriln') = 0 ";
            sqlFrom += "And Instr(lcase(MBakterije.IME), 'nisu izoliran') = 0 ";
            sqlFrom += "And Instr(lcase(MBakterije.IME), 'nije izoliran') = 0 ";
            sqlFrom += "And Instr(lcase(MBakterije.IME), 'nije detekt') = 0 ";
            sqlFrom += "And Instr(lcase(MBakterije.IME), 'nije dokaz') = 0 ";
            sqlFrom += "And Instr(lcase(MBakterije.IME), 'negativ') = 0 ";
            sqlFrom += "And Instr(lcase(MBakterije.IME), 'flora') = 0 ";
            sqlFrom += "And Instr(lcase(MBakterije.IME), 'kontamin') = 0 ";
            sqlFrom += "And Instr(lcase(MBakterije.IME), 'ne zadov') = 0 ";
            sqlFrom += "And Instr(lcase(MBakterije.IME), 'materijala za pretragu') = 0 ";
            sqlFrom += "And Instr(lcase(MBakterije.IME), 'soj se ne ') = 0 ";
            sqlFrom += "And Instr(lcase(MBakterije.IME), 'virus') = 0 ";
            sqlFrom += "And Instr(lcase(MBakterije.IME), ' vrsta ') = 0 ";
            sqlFrom += "And Instr(lcase(MBakterije.IME), 'mije" + Strings.Chr(154) + "ana') = 0 ";
            sqlFrom += "And Instr(lcase(MBakterije.IME), 'nije na" + Strings.Chr(240) + "') = 0 ";
            // Unlike the tests above, this one drops a name only when the fragment starts at position
            // 1. A name that contains it further along is kept.
            sqlFrom += "And Instr(lcase(MBakterije.IME), 'positivan') <> 1 ";

            // Both texts share one FROM/WHERE tail, so the count always matches the rows selectCmdText
            // returns. Any new filter must go into sqlFrom, not into strSQL.
            rowCountSql = sqlCountRows + sqlFrom;
            // Sorting on the isolate number keeps all result rows of one isolate together; the
            // count query takes no ORDER BY, which Access refuses beside COUNT.
            selectCmdText = strSQL + sqlFrom + "ORDER BY izolat.rbr";
        }
    }
}
