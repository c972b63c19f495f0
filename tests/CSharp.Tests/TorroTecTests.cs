/*
 * Tests for the shared library: quoting and unquoting of delimited lines, a tab-encoding round
 * trip, reading SQLite dates, comparing codes without regard to case, and upgrading a
 * configuration file to UTF-8. Each test stands alone, and only the last one touches disk, through
 * a temporary file.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using TorroTec;
using Xunit;

namespace CSharp.Tests
{
    // Text export, SQLite values, code comparison and configuration upgrades of the shared library.
    public class TorroTecTests
    {
        [Fact]
        public void ToLineQuotesOnlyValuesThatNeedIt()
        {
            // Only "a,b" holds the delimiter and only the third value holds quotes, so "plain"
            // stays bare while the other two are quoted, with their inner quotes doubled.
            var line = new[] { "plain", "a,b", "say \"hi\"" }.ToLine(",");
            Assert.Equal("plain,\"a,b\",\"say \"\"hi\"\"\"", line);
            Assert.Equal("say \"hi\"", "\"say \"\"hi\"\"\"".Unquote());
        }

        [Fact]
        public void TabEncodedValueComesBackUnchanged()
        {
            string raw = "left\tright \"quoted\"";
            string encoded = raw.EncodeTabDelimited();
            // With no tab left, the value can sit inside one tab-delimited column.
            Assert.DoesNotContain("\t", encoded);
            Assert.Equal(raw, encoded.DecodeTabDelimited());
        }

        [Fact]
        public void SQLiteDateTextIsReadAndNullIsNoDate()
        {
            Assert.Equal(new DateTime(2024, 3, 5, 14, 7, 9), DatabaseHelper.NullSafeSQLiteDate("2024-03-05 14:07:09"));
            // DBNull reads as DateTime.MinValue, the no-date value.
            Assert.Equal(DateTime.MinValue, DBNull.Value.NullSafeSQLiteDate());
            // Text that is not in year-month-day form is rejected, not read.
            Assert.Throws<FormatException>(() => DatabaseHelper.NullSafeSQLiteDate("05/03/2024"));
        }

        [Fact]
        public void CodesDifferingOnlyInCaseAreOneCode()
        {
            var codes = new[] { new CodeText("abc", "first"), new CodeText("ABC", "second"), new CodeText(null, "none"), new CodeText("", "empty") };
            var distinct = codes.Distinct(new CodeTextEqualityComparer()).ToList();
            // Distinct keeps the first of each group, so "ABC" joins "abc", and the empty code
            // joins the null one.
            Assert.Equal(new[] { "first", "none" }, distinct.Select(c => c.Text));
        }

        [Fact]
        public void ConfigurationWithAccentsIsUpgradedToUtf8Once()
        {
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".cfg");
            try
            {
                var latin1 = Encoding.GetEncoding(1252);
                // The accents are written as single Windows-1252 bytes, so the file needs the
                // upgrade.
                File.WriteAllLines(file, new[] { "[CALNEVIO Configuration File]", "Laboratory name = Hôpital Général" }, latin1);
                Assert.True(ConfigurationHelper.UpgradeRequired(file));

                ConfigurationHelper.UpgradeConfigurationFileToUTF8(file, latin1);

                var lines = File.ReadAllLines(file, Encoding.UTF8);
                // The encoding line goes right after the header line, ahead of the settings.
                Assert.Equal(new[] { "[CALNEVIO Configuration File]", ConfigurationHelper.UTF8EncodingLine, "Laboratory name = Hôpital Général" }, lines);
                // After one upgrade, the check no longer asks for another.
                Assert.False(ConfigurationHelper.UpgradeRequired(file));
            }
            finally
            {
                File.Delete(file);
            }
        }
    }
}
