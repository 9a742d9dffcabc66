/*
 * Checks the IDF table built from six rainfall depths and its per-frequency fit of i = B / (t +
 * D)^E, including when coefficients may be read. Also checks the static regression helpers: a
 * straight-line fit, log transforms, and prediction mapped back through those transforms.
 */
using System;
using System.Collections.Generic;
using ZenroVia;
using Xunit;

public class IdfAndRegressionTests
{
    /// <summary>
    /// The asserted intensities trace back to these arguments. The 2-year 5-minute value is 0.47 *
    /// 12, the 2-year 10-minute one mixes the first two depths, and the 5-year 60-minute one mixes
    /// the third and sixth.
    /// </summary>
    static BelretecIDFData Hydro35()
    {
        var idf = new BelretecIDFData();
        Assert.True(idf.CalculateDataFromHydro35Data(0.47, 1.0, 1.75, 0.81, 1.8, 3.5));
        return idf;
    }

    [Fact]
    public void IdfTableIsFilledFromHydro35AndFittedPerFrequency()
    {
        var idf = Hydro35();
        double i;
        Assert.True(idf.GetRainfall(2, 5, out i)); Assert.Equal(5.64, i, 9);
        Assert.True(idf.GetRainfall(2, 10, out i)); Assert.Equal((0.59 * 1.0 + 0.41 * 0.47) * 6, i, 9);
        Assert.True(idf.GetRainfall(5, 60, out i)); Assert.Equal(0.278 * 3.5 + 0.674 * 1.75, i, 9);
        // One row per frequency: 2, 5, 10, 25, 50 and 100, as the loop below walks them.
        Assert.Equal(6, idf.RainfallData.Count);
        Assert.Contains("Coefficients: Not calculated\n\tDuration = 5 min; Rainfall = 5.64 in\n", idf.ToString());

        Assert.True(idf.CalculateCoefficients());
        foreach (double f in new[] { 2.0, 5, 10, 25, 50, 100 })
        {
            double b, d, e, i5, i60;
            // The non-short-circuit & makes all three getters run and fill their out values.
            Assert.True(idf.GetB(f, out b) & idf.GetD(f, out d) & idf.GetE(f, out e));
            Assert.True(d > 0 && e > 0);
            idf.GetRainfall(f, 5, out i5);
            idf.GetRainfall(f, 60, out i60);
            // The curve passes through the longest duration and close to the shortest.
            Assert.Equal(i60, b / Math.Pow(60 + d, e), 9);
            Assert.Equal(i5, b / Math.Pow(5 + d, e), 1);
        }
        Assert.Contains("Frequency = 100 yr:\nCoefficients: B = ", idf.ToString());
    }

    [Fact]
    public void CoefficientsNeedATableAndAreOnlyReportedAfterFitting()
    {
        var empty = new BelretecIDFData();
        // A table with no rainfall cannot be fitted.
        Assert.False(empty.CalculateCoefficients());

        var idf = Hydro35();
        double b;
        // Before fitting, the getters return false even for a frequency that has data.
        Assert.False(idf.GetB(2, out b));
        Assert.True(idf.CalculateCoefficients());
        // After fitting, a frequency missing from the table still returns false, and the out value
        // is 0.
        Assert.False(idf.GetB(3, out b));
        Assert.Equal(0.0, b);
    }

    [Fact]
    public void ARowWhoseShortestDurationIsHalfItsSpanIsFittedThroughAMiddleDuration()
    {
        var idf = new BelretecIDFData();
        foreach (double t in new[] { 20.0, 30, 60 })
            Assert.True(idf.SetRainfall(2, t, 100 / Math.Pow(t + 10, 0.8)));
        Assert.True(idf.CalculateCoefficients());
        double b, d, e;
        Assert.True(idf.GetB(2, out b) & idf.GetD(2, out d) & idf.GetE(2, out e));
        // D is checked to the nearest whole minute and E to two places; 20 minutes is half the
        // 40-minute span from 20 to 60.
        Assert.Equal(10, d, 0);
        Assert.Equal(0.8, e, 2);
    }

    [Fact]
    public void SimpleLinearRegressionFitsALine()
    {
        var points = new List<DataPoint> { new DataPoint(1, 2), new DataPoint(2, 4), new DataPoint(3, 6) };
        var stats = new RegressionStatistics();
        Assert.True(BelretecStatisticalCalculations.SimpleLinearRegression(ref points, ref stats));
        // Points on y = 2x give slope 2, intercept 0 and a perfect correlation.
        Assert.Equal(2.0, stats.Coefficient, 12);
        Assert.Equal(0.0, stats.Constant, 12);
        Assert.Equal(1.0, stats.R_Squared, 12);
        Assert.Equal(1.0, stats.R, 12);
        Assert.True(points[2].IsEstimated);
        // The fit also writes an estimate into each point: 2 * 3 = 6.
        Assert.Equal(6.0, points[2].EstimatedY, 12);

        var falling = new List<DataPoint> { new DataPoint(1, 5), new DataPoint(2, 2), new DataPoint(3, 2) };
        Assert.True(BelretecStatisticalCalculations.SimpleLinearRegression(ref falling, ref stats));
        // The means are x 2 and y 3, and Sxy = -3 with Sxx = 2 gives slope -1.5 and intercept 6.
        // The residuals 0.5, -1 and 0.5 give a squared error of 1.5 over n - 2 = 1, so the
        // standard error is √1.5.
        Assert.Equal(-1.5, stats.Coefficient, 12);
        Assert.True(stats.R < 0);
        Assert.Equal(Math.Sqrt(1.5), stats.StandardError, 12);

        var none = new List<DataPoint>();
        // An empty list cannot be fitted.
        Assert.False(BelretecStatisticalCalculations.SimpleLinearRegression(ref none, ref stats));
    }

    [Fact]
    public void LogLogFitPredictsThroughComputeY()
    {
        // y = 3 x^2 sampled at 1, 10, 100.
        var points = new List<DataPoint> { new DataPoint(1, 3), new DataPoint(10, 300), new DataPoint(100, 30000) };
        var log = BelretecStatisticalCalculations.eTransformationType.kLog;
        BelretecStatisticalCalculations.Transform(ref points, log, log);
        // The log is base 10, so 100 becomes 2 and y = 3x^2 becomes log y = log 3 + 2 log x.
        Assert.Equal(2.0, points[2].X, 12);
        var stats = new RegressionStatistics();
        Assert.True(BelretecStatisticalCalculations.SimpleLinearRegression(ref points, ref stats));

        var query = new List<DataPoint> { new DataPoint(1000, 0) };
        Assert.True(BelretecStatisticalCalculations.ComputeY(stats, ref query, log, log));
        // ComputeY takes x through the same log and applies the fit. It then maps both values
        // back, so x reads 1000 again and y = 3 * 1000^2.
        Assert.Equal(1000.0, query[0].X, 6);
        Assert.Equal(3000000.0, query[0].Y, 3);
    }
}
