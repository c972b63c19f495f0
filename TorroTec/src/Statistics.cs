/*
 * Fits a straight line to paired values by ordinary least squares and reports whether the slope
 * lies clearly above or below zero. LinearRegression fills a LinearRegressionStatistics object,
 * whose trend properties compare a band around the slope with zero.
 */
using System;
using System.Linq;

namespace TorroTec
{
    public class Statistics
    {
        public class LinearRegressionStatistics
        {
            private const double TwoStdDev = 1.9599639845400543;

            public double Intercept { get; set; }
            public double Slope { get; set; }
            public double StandardErrorOfRegressionSlope { get; set; }
            /// <summary>
            /// TrendingUp and TrendingDown are both false when the band spans zero; with the
            /// default error of 0 they follow the sign of Slope.
            /// </summary>
            public bool TrendingUp { get { return SlopeMinimum > 0; } }
            public bool TrendingDown { get { return SlopeMaximum < 0; } }
            private double SlopeMinimum { get { return Slope - (TwoStdDev * StandardErrorOfRegressionSlope); } }
            private double SlopeMaximum { get { return Slope + (TwoStdDev * StandardErrorOfRegressionSlope); } }
        }

        public static LinearRegressionStatistics LinearRegression(double[] xValues, double[] yValues)
        {
            if (xValues.Length != yValues.Length || xValues.Length == 0)
            {
                throw new ArgumentException(TorroTec_Resources.Resources.InvalidDataValues);
            }

            // For x {1,2,3} and y {2,4,6}, the sums 6, 12, 14 and 28 give a slope of
            // (84−72)/(42−36) = 2 and an intercept of 0. If every x is equal, the slope divisor is
            // zero and the result is NaN or infinity rather than an exception.
            int n = xValues.Length;
            double sumX = xValues.Sum();
            double sumY = yValues.Sum();
            double sumXX = xValues.Select(xVal => Math.Pow(xVal, 2)).Sum();
            double sumXY = 0;
            for (int i = 0; i < xValues.Length; i++)
            {
                sumXY += xValues[i] * yValues[i];
            }

            // Get Statistics Instance
            var statistics = new LinearRegressionStatistics();

            // Get Slope
            var slope = statistics.Slope = ((n * sumXY) - (sumX * sumY)) / ((n * sumXX) - Math.Pow(sumX, 2));

            // Get Intercept
            statistics.Intercept = (sumY - (slope * sumX)) / n;

            // Get Standard Error
            double Sxx = 0;
            // Sxx accumulates squared residuals from the fitted line; Sdiv below holds the spread
            // of x about its mean.
            for (int i = 0; i < yValues.Length; i++)
            {
                var yVal = statistics.Intercept + (statistics.Slope * xValues[i]);
                Sxx += Math.Pow((yValues[i] - yVal), 2);
            }

            var averageX = xValues.Sum() / n;

            double Sdiv = 0;
            for (int i = 0; i < xValues.Length; i++)
            {
                Sdiv += Math.Pow((xValues[i] - averageX), 2);
            }

            // With two points or fewer the error stays 0, so the trend properties depend only on
            // the sign of the slope.
            if (n > 2)
            {
                statistics.StandardErrorOfRegressionSlope = (Math.Sqrt((Sxx / (n - 2)))) / Math.Sqrt(Sdiv);
            }

            return statistics;
        }
    }
}
