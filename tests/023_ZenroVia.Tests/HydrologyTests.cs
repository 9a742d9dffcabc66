/*
 * Checks the hydrology calculator against hand-worked numbers. The areas covered are SCS
 * curve-number runoff, curve-number adjustment and composites, and sheet, shallow and channel
 * travel times and velocities. Time of concentration and rational peak discharge are covered too.
 * Each method returns false on bad input and appends one line to the shared emsg string, so a
 * test's closing assertion on emsg lists its failures in call order.
 */
using System.Collections.Generic;
using ZenroVia;
using Xunit;

public class HydrologyTests
{
    readonly AeccHydrologyCalculations calc = new AeccHydrologyCalculations();
    /// <summary>
    /// Collects the error lines the calculator appends by ref. xUnit makes a new class instance for
    /// each test, so this starts empty in each one and the final equality checks see only that
    /// test's failures.
    /// </summary>
    string emsg = "";

    [Fact]
    public void RunoffByCurveNumberUsesScsWithTwentyPercentAbstraction()
    {
        double q = 0;
        // S = 1000/80 - 10 = 2.5 and Ia = 0.2S = 0.5, so Q = (3 - 0.5)^2 / (3 + 0.8 * 2.5) = 6.25
        // / 5 = 1.25.
        Assert.True(calc.RunoffByCurveNumber_AssumedInitial(3.0, 80, ref q, 2, ref emsg));
        Assert.Equal(1.25, q, 6);
        // Condition 3 takes CN 91 from the CN 80 row of the wetness table.
        Assert.True(calc.RunoffByCurveNumber_AssumedInitial(3.0, 83, ref q, 3, ref emsg));
        // With CN 91, S = 1000/91 - 10 ≈ 0.989 and Ia ≈ 0.198, so Q = (3 - 0.198)^2 / (3 + 0.791)
        // ≈ 7.852 / 3.791 ≈ 2.0712.
        Assert.Equal(2.0712, q, 4);
        Assert.Equal("", emsg);
    }

    [Fact]
    public void RunoffBySCSNamesTheBadInputAndGivesNoRunoffBelowAbstraction()
    {
        // q starts at 9, so the next check shows that rainfall below the abstraction writes zero
        // rather than leaving q alone.
        double q = 9;
        // Rainfall 0.3 is under the 0.4 initial abstraction. That counts as valid input with no
        // runoff, so the call returns true and adds nothing to emsg.
        Assert.True(calc.RunoffBySCS(0.3, 2.0, 0.4, ref q, ref emsg));
        Assert.Equal(0.0, q);
        // Each following call fails on a different argument and appends its own line, in the order
        // the final message expects.
        Assert.False(calc.RunoffBySCS(-1, 2.0, 0.4, ref q, ref emsg));
        Assert.False(calc.RunoffBySCS(3, -2.0, 0.4, ref q, ref emsg));
        Assert.False(calc.RunoffBySCS(3, 2.0, -0.4, ref q, ref emsg));
        // CN 39 is refused for condition 2 and reported as a curve-number error.
        Assert.False(calc.RunoffByCurveNumber_AssumedInitial(3, 39, ref q, 2, ref emsg));
        Assert.Equal("Input Invalid For Rainfall\nInput Invalid For Maximum Retention\n"
            + "Input Invalid For Initial Abstraction\nInput Invalid For Curve Number\n", emsg);
    }

    [Fact]
    public void AdjustCurveNumberLooksUpTheFiveWideRow()
    {
        // 83 falls in the row keyed 80. Condition 1 reads 63 from that row, while condition 2
        // gives the input back unchanged.
        Assert.Equal(63u, calc.AdjustCurveNumber(83, 1));
        Assert.Equal(83u, calc.AdjustCurveNumber(83, 2));
        // Below 5 there is no table row, so the input comes back as it went in.
        Assert.Equal(3u, calc.AdjustCurveNumber(3, 1)); // no row for key 0
    }

    [Fact]
    public void CompositeCurveNumbers()
    {
        uint cn = 0;
        // A 0.2 impervious fraction on a pervious CN 70 gives 54 by the connected method. The
        // unconnected method with the same fractions gives 74.
        Assert.True(calc.CompositeCNFromConnectedImperviousArea(0.2, 70, ref cn, ref emsg));
        Assert.Equal(54u, cn);
        Assert.True(calc.CompositeCNFromUnconnectedImperviousArea(0.2, 0.2, 70, ref cn, ref emsg));
        Assert.Equal(74u, cn);
        Assert.Equal("", emsg);

        Assert.False(calc.CompositeCNFromConnectedImperviousArea(1.5, 70, ref cn, ref emsg));
        // The unconnected method refuses a second fraction of 0.4 with the same first fraction,
        // and the call after it refuses a pervious CN of 100. Both impervious-area failures add
        // the same message text.
        Assert.False(calc.CompositeCNFromUnconnectedImperviousArea(0.2, 0.4, 70, ref cn, ref emsg));
        Assert.False(calc.CompositeCNFromUnconnectedImperviousArea(0.2, 0.2, 100, ref cn, ref emsg));
        Assert.Equal("Input Invalid For Percent Imperious Area\nInput Invalid For Percent Imperious Area\n"
            + "Input Invalid For Curve Number\n", emsg);
    }

    [Fact]
    public void WeightedCurveNumberRunoffTruncatesEachParcelShare()
    {
        var parcels = new List<KeyValuePair<BelretecHydroProperties, double>> {
            new KeyValuePair<BelretecHydroProperties, double>(new BelretecHydroProperties { CurveNumber = 75, AntecedentWetnessConditions = 2 }, 1.0),
            new KeyValuePair<BelretecHydroProperties, double>(new BelretecHydroProperties { CurveNumber = 85, AntecedentWetnessConditions = 2 }, 1.0),
        };
        double q = 0;
        // 37 + 42 = CN 79.
        Assert.True(calc.RunoffByWtCurveNumber_AssumedInitial(4.0, parcels, ref q, ref emsg));
        // Each parcel's share is truncated: 75 * 0.5 = 37.5 becomes 37 and 85 * 0.5 = 42.5 becomes
        // 42. Then with 4.0 of rain, S ≈ 2.658 and Ia ≈ 0.532, so Q = 3.468^2 / 6.127 ≈ 1.96349.
        Assert.Equal(1.96349, q, 5);

        parcels.Add(new KeyValuePair<BelretecHydroProperties, double>(new BelretecHydroProperties { CurveNumber = 75, AntecedentWetnessConditions = 4 }, 1.0));
        // One parcel with wetness condition 4 fails the whole call even though the other two are
        // valid.
        Assert.False(calc.RunoffByWtCurveNumber_AssumedInitial(4.0, parcels, ref q, ref emsg));
        Assert.Equal("Input Invalid For Antecedent Wetness Condition\n", emsg);
        // An empty parcel list also returns false; emsg is not checked after it.
        Assert.False(calc.RunoffByWtCurveNumber_AssumedInitial(4.0, new List<KeyValuePair<BelretecHydroProperties, double>>(), ref q, ref emsg));
    }

    /// <summary>
    /// These params helpers turn segment arguments into the lists that the travel-time and velocity
    /// methods take.
    /// </summary>
    static List<BelretecSheetFlowData> Sheet(params BelretecSheetFlowData[] d) { return new List<BelretecSheetFlowData>(d); }
    static List<BelretecShallowConcentratedFlowData> Shallow(params BelretecShallowConcentratedFlowData[] d) { return new List<BelretecShallowConcentratedFlowData>(d); }
    static List<BelretecChannelFlowData> Channel(params BelretecChannelFlowData[] d) { return new List<BelretecChannelFlowData>(d); }

    [Fact]
    public void TravelTimesOfEachFlowType()
    {
        double tt = 0;
        // 100 ft at n 0.15, rainfall 3.5 and slope 0.01 gives 0.007 * 15^0.8 / (3.5^0.5 *
        // 0.01^0.4) ≈ 0.06109 / 0.29651 ≈ 0.206 h. The default-built second segment adds nothing
        // to the total.
        Assert.True(calc.TravelTime_SheetFlow(Sheet(new BelretecSheetFlowData(100, 0.15, 3.5, 0.01), new BelretecSheetFlowData()), ref tt, ref emsg));
        Assert.Equal(0.206033, tt, 6);
        // Paved flow at slope 0.01 moves at about 20.328 * 0.1 ≈ 2.033 ft/s, so 1000 ft takes 1000
        // / 2.033 / 3600 ≈ 0.1366 h.
        Assert.True(calc.TravelTime_ShallowConcentratedFlow(Shallow(new BelretecShallowConcentratedFlowData(1000, BelretecShallowConcentratedFlowData.eSurfaceType.kPaved, 0.01)), ref tt, ref emsg));
        Assert.Equal(0.136647, tt, 6);
        // Area 10 over wetted perimeter 10 gives R = 1. Manning's V = 1.49 / 0.03 * 1 * 0.0004^0.5
        // ≈ 0.9933 ft/s, so 1000 ft takes ≈ 0.2796 h.
        Assert.True(calc.TravelTime_ChannelFlow(Channel(new BelretecChannelFlowData(10, 1000, 0.03, 0.0004, 10)), ref tt, ref emsg));
        Assert.Equal(0.279642, tt, 6);
        Assert.Equal("", emsg);
    }

    [Fact]
    public void TravelTimesStopAtTheFirstBadSegment()
    {
        double tt = 0;
        // n 1.5 is refused as a Manning's coefficient.
        Assert.False(calc.TravelTime_SheetFlow(Sheet(new BelretecSheetFlowData(100, 1.5, 3.5, 0.01)), ref tt, ref emsg));
        Assert.False(calc.TravelTime_ShallowConcentratedFlow(Shallow(new BelretecShallowConcentratedFlowData(1000, (BelretecShallowConcentratedFlowData.eSurfaceType)99, 0.01)), ref tt, ref emsg));
        // The first channel fails on its zero wetted perimeter. The second one's negative length
        // adds no message, which shows that processing stops at the first bad segment.
        Assert.False(calc.TravelTime_ChannelFlow(Channel(new BelretecChannelFlowData(10, 1000, 0.03, 0.0004, 0), new BelretecChannelFlowData(10, -5, 0.03, 0.0004, 10)), ref tt, ref emsg));
        Assert.Equal("Input Invalid For Manning's Coefficient\nInput Invalid For Surface Type\n"
            + "Input Invalid For Wetted Perimeter\n", emsg);
    }

    [Fact]
    public void VelocitiesReportTheLastSegment()
    {
        double v = 0;
        Assert.True(calc.Velocity_ShallowConcentratedFlow(Shallow(
            new BelretecShallowConcentratedFlowData(1000, BelretecShallowConcentratedFlowData.eSurfaceType.kPaved, 0.01),
            new BelretecShallowConcentratedFlowData(0, BelretecShallowConcentratedFlowData.eSurfaceType.kWoodland, 0.04)), ref v, ref emsg));
        // 1.0 is the woodland segment's velocity, not the paved one's ≈ 2.03, so only the last
        // segment is reported.
        Assert.Equal(1.0, v, 9);
        Assert.True(calc.Velocity_ChannelFlow(Channel(new BelretecChannelFlowData(10, 1000, 0.03, 0.0004, 10)), ref v, ref emsg));
        Assert.Equal(0.993333, v, 6);
        // A zero slope is refused for channel velocity.
        Assert.False(calc.Velocity_ChannelFlow(Channel(new BelretecChannelFlowData(10, 1000, 0.03, 0, 10)), ref v, ref emsg));
        Assert.Equal("Input Invalid For Slope\n", emsg);
    }

    [Fact]
    public void TimeOfConcentrationSumsTheThreeFlowTypes()
    {
        double tc = 0;
        var sheet = Sheet(new BelretecSheetFlowData(100, 0.15, 3.5, 0.01));
        var shallow = Shallow(new BelretecShallowConcentratedFlowData(1000, BelretecShallowConcentratedFlowData.eSurfaceType.kPaved, 0.01));
        Assert.True(calc.TimeOfConcentration(sheet, shallow, Channel(new BelretecChannelFlowData(10, 1000, 0.03, 0.0004, 10)), ref tc, ref emsg));
        // 0.206033 + 0.136647 + 0.279642 = 0.622322, the three single-segment times from the
        // travel-time test.
        Assert.Equal(0.622322, tc, 6);
        // A failing channel leaves the other two parts in the total but reports failure.
        Assert.False(calc.TimeOfConcentration(sheet, shallow, Channel(new BelretecChannelFlowData(10, 1000, 0, 0.0004, 10)), ref tc, ref emsg));
        // 0.206033 + 0.136647 = 0.342680, so the channel with n 0 contributes nothing.
        Assert.Equal(0.342680, tc, 6);
    }

    [Fact]
    public void PeakDischargeByRationalIsCIA()
    {
        double qp = 0;
        // C * i * A = 0.5 * 2.0 * 10.0 = 10.
        Assert.True(calc.PeakDischargeByRational(0.5, 2.0, 10.0, ref qp, ref emsg));
        Assert.Equal(10.0, qp, 9);
        // A runoff coefficient of 1.2 and a zero area each fail and each add one line.
        Assert.False(calc.PeakDischargeByRational(1.2, 2.0, 10.0, ref qp, ref emsg));
        Assert.False(calc.PeakDischargeByRational(0.5, 2.0, 0, ref qp, ref emsg));
        Assert.Equal("Input Invalid For Runoff Coefficient\nInput Invalid For Area\n", emsg);
    }
}
