/*
 * Provides static helpers for report code. Two properties wrap the Civil active document and the
 * AutoCAD working database, turning any exception into null, and InitCivil3D checks both. The
 * numeric helpers compute plane distance, the clockwise turn between two direction vectors in gon,
 * and culture-aware rounding. Station formatting combines Round and RoundStr to write values as
 * thousands+remainder.
 */
using System;

using System.Diagnostics;
using System.Globalization;
using System.Threading;

using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;

using Autodesk.Civil.ApplicationServices;
using Exception = System.Exception;

internal static class ReportUtilities
{
    public static CivilDocument ActiveDoc
    {
        get
        {
            try
            {
                return CivilApplication.ActiveDocument;
            }
            catch (Exception)
            {
                return null;
            }
        }
    }

    public static Database WorkingDB
    {
        get
        {
            try
            {
                return Autodesk.AutoCAD.DatabaseServices.
                    HostApplicationServices.WorkingDatabase;
            }
            catch (Exception)
            {
                return null;
            }
        }
    }

    /// <summary>
    /// Returns true only when both properties yield non-null. Each is queried afresh, so the result
    /// reflects the state at the moment of the call.
    /// </summary>
    public static bool InitCivil3D()
    {
        bool Result = false;

        if (ActiveDoc == null || WorkingDB == null)
        {
            Result = false;
        }
        else
        {
            Result = true;
        }

        return Result;
    }

    #region Open report file
    /// <summary>
    /// Opens a file in default program
    /// </summary>
    /// <param name="fileName">Text file to open to</param>
    public static void OpenFileByDefaultBrowser(string fileName)
    {
        try
        {
            // Any failure to start the associated program is swallowed, so callers get no sign
            // that the file did not open.
            Process.Start(fileName);
        }
        catch (Exception)
        {
        }
    }
    #endregion

    #region distance
    public static double distance(double x1, double y1, double x2, double y2)
    {
        return Math.Sqrt((x1 - x2) * (x1 - x2) + (y1 - y2) * (y1 - y2));
    }
    #endregion

    #region Angles
    /// <summary>
    /// Returns the polar angle in [0, 2π). Atan gives (−π/2, π/2), fourth-quadrant results gain 2π,
    /// and the left half-plane gains π. For example, (−1, 1) gives −π/4 + π = 3π/4. A zero vector
    /// yields NaN.
    /// </summary>
    private static double getAngle(double x, double y)
    {
        double angle = Math.Atan(y / x);
        if (x >= 0 && y < 0)
        {
            angle += 2 * Math.PI;
        }
        else if (x < 0)
        {
            angle += Math.PI;
        }
        return angle;
    }
    /// <summary>
    /// The difference lies in (−2π, 2π), and positive values are shifted down by 2π, so the result
    /// is in (−2π, 0]. For example, from (1, 0) to (0, 1) gives π/2 − 0, which becomes −3π/2.
    /// </summary>
    private static double getAngle(double x1, double y1, double x2, double y2)
    {
        double angle1 = getAngle(x1, y1);
        double angle2 = getAngle(x2, y2);
        double angle = angle2 - angle1;
        if (angle >= (2 * Math.PI))
            angle = angle % (2 * Math.PI);
        if (angle > 0)
            angle = angle - 2 * Math.PI;

        return angle;
    }
    public static double angle(double x1, double y1, double x2, double y2)
    {
        double angle = Math.Abs(getAngle(x1, y1, x2, y2));
        // Converts to gon, with 400 per full circle. The example above gives 3π/2 · 400 / 2π =
        // 300.
        return (angle * 400) / (2 * Math.PI);
    }
    #endregion

    #region Rounding
    public static double Round(double value, int digits)
    {
        if (digits < 0)
            throw new Exception("Rounding exception: Number of digits is negative!");
        string precision = new string('#', digits);
        string retVal = String.Format("{0:#." + precision + "}", value);

        if (retVal == "")
            return 0.0;
        else
            return Convert.ToDouble(retVal);
    }
    public static string RoundStr(double value, int digits)
    {
        if (digits < 0)
            throw new Exception("Rounding exception: Number of digits is negative!");
        CultureInfo culture = System.Threading.Thread.CurrentThread.CurrentCulture;
        string decSep = culture.NumberFormat.NumberDecimalSeparator;
        string precision = new string('#', digits);
        // The group separator comes from the culture. Lines below repair this format's output:
        // empty becomes zero, a leading separator or "-." gets a 0, and the fraction is padded to
        // exactly digits places. For example, 1234.5 with 2 digits in en-US gives "1,234.5", then
        // "1,234.50".
        string retVal = String.Format("{0:###,###." + precision + "}", value);

        if (retVal == "")
            retVal = "0" + (digits > 0 ? decSep + new string('0', digits) : "");
        if (retVal[0] == decSep[0])
            retVal = "0" + retVal;
        if (retVal[0] == '-' && retVal[1] == decSep[0])
            retVal = "-0" + retVal.Substring(1);
        if (digits > 0)
        {
            if (retVal.LastIndexOf(decSep) == -1)
                retVal = retVal + decSep[0] + new string('0', digits);
            else
            {
                int cnt = retVal.Length - (retVal.LastIndexOf(decSep) + 1);
                if (cnt < digits)
                    retVal += new string('0', digits - cnt);
            }
        }
        return retVal;
    }
    #endregion

    public static string GetStationStringWithEquations(double stat, int precision)
    {
        bool negative = (stat < 0.0);
        stat = Math.Abs(stat);
        string retVal = "";
        // The cast to int happens before the integer division, so this counts whole thousands.
        int cnt = (int)stat / 1000;
        double rem = ReportUtilities.Round(stat - cnt * 1000, precision);
        // Rounding can carry the remainder to 1000. For example, 1999.999 at precision 2 gives cnt
        // 1 and rem 1000, which becomes cnt 2 and rem 0, so the output is "2+000.00".
        if (rem >= 1000)
        {
            cnt++;
            rem -= 1000;
        }
        string roundedRem = ReportUtilities.RoundStr(rem, precision);
        // The remainder is zero-padded to three integer digits. Because it stays below 1000, no
        // group separator appears. For example, 12345.678 at precision 2 gives "12+345.68".
        retVal = (negative ? "-" : "") + cnt.ToString() + "+" +
            (rem < 100 ? "0" : "") + (rem < 10 ? "0" : "") + roundedRem;
        return retVal;
    }
}
