/*
 * Checks the DateTime extensions used for data protection and one regression from Statistics, each
 * against fixed inputs and a fixed reference date.
 */
using System;
using TorroTec;
using Xunit;

namespace CSharp.Tests
{
    // Data protection rests on these: birth dates are reduced to a year and capped at an age.
    public class TorroTecDateTests
    {
        [Fact]
        public void HipaaDateKeepsOnlyTheYearAndCapsAgeAtNinety()
        {
            var asOf = new DateTime(2024, 6, 30);
            Assert.Equal(new DateTime(1980, 1, 1), new DateTime(1980, 7, 15).ToHipaaDate(asOf));
            // Born 1920 the age on 2024-06-30 is over 90, so the year becomes 2024 - 90 = 1934.
            Assert.Equal(new DateTime(1934, 1, 1), new DateTime(1920, 3, 2).ToHipaaDate(asOf));
        }

        [Fact]
        public void DateShiftLeavesAMissingDateMissing()
        {
            // MinValue stands for a missing date and stays as it is even with a shift of 10.
            Assert.Equal(DateTime.MinValue, DateTime.MinValue.ApplyDateShift(true, true, 10));
        }

        [Fact]
        public void RegressionFindsAnUpwardTrend()
        {
            // The points lie close to y = 2x, so the slope should fall near 2.
            var s = Statistics.LinearRegression(new double[] { 1, 2, 3, 4, 5 }, new double[] { 2, 4.1, 5.9, 8.2, 9.9 });
            Assert.True(s.TrendingUp);
            Assert.False(s.TrendingDown);
            Assert.InRange(s.Slope, 1.9, 2.1);
        }
    }
}
