/*
 * Six public report calls pick a breakline source (a surface by its handle, the survey figures, or
 * a survey database by project GUID) and pass it to one of two private helpers. One helper runs
 * the module's segment check and the other its crossing search, and each helper turns every string
 * array the module returns into a row object. Rows are only appended, so the caller's list keeps
 * whatever it already held.
 */
using System;
using System.Collections.Generic;
using CivilHost;

namespace BreakingToolsWrap
{
	/// <summary>
	/// The report calls of the breakline reports: each hands its source and limits to the
	/// breaking-tools module (aeccuibreakingtools.arx, loaded by the report) and appends one row per
	/// finding to the caller's list.
	/// </summary>
	public partial class BreakingTools
	{
		public static void getSurfacesCheckReport(IntPtr surfaceId, CheckParameter param, List<SegmentCheckData> rows)
		{
			// The surface handle reaches the module as its 64-bit value; the surface crossing
			// report converts it the same way.
			AddCheckRows(BreakingToolsModule.SurfaceBreaklines(surfaceId.ToInt64()), param, rows);
		}

		public static void getSurveyFigCheckReport(CheckParameter param, List<SegmentCheckData> rows)
		{
			AddCheckRows(BreakingToolsModule.SurveyFigureBreaklines(), param, rows);
		}

		public static void getSurveyDBCheckReport(string projectGuid, CheckParameter param, List<SegmentCheckData> rows)
		{
			AddCheckRows(BreakingToolsModule.SurveyDatabaseBreaklines(projectGuid), param, rows);
		}

		public static void getSurfacesCrossingReport(IntPtr surfaceId, double threshold, List<CrossingData> rows)
		{
			AddCrossingRows(BreakingToolsModule.SurfaceBreaklines(surfaceId.ToInt64()), threshold, rows);
		}

		public static void getSurveyFigCrossingReport(double threshold, List<CrossingData> rows)
		{
			AddCrossingRows(BreakingToolsModule.SurveyFigureBreaklines(), threshold, rows);
		}

		public static void getSurveyDBCrossingReport(string projectGuid, double threshold, List<CrossingData> rows)
		{
			AddCrossingRows(BreakingToolsModule.SurveyDatabaseBreaklines(projectGuid), threshold, rows);
		}

		private static void AddCheckRows(IList<Autodesk.Civil.Land.DatabaseServices.SurfaceBreakline> source, CheckParameter param, List<SegmentCheckData> rows)
		{
			// Each array the check returns is read by position: 0 is the breakline name, 1 to 3
			// the start northing, easting and elevation, 4 to 6 the end ones, and 7 the problem.
			// An array shorter than eight entries throws IndexOutOfRangeException before its row
			// is added.
			foreach (string[] r in BreakingToolsModule.CheckSegments(source, param.maxLength, param.maxDeltaZ, param.minElev, param.maxElev))
				rows.Add(new SegmentCheckData { breaklineName = r[0], startNorthing = r[1], startEasting = r[2], startElevation = r[3], endNorthing = r[4], endEasting = r[5], endElevation = r[6], problem = r[7] });
		}

		private static void AddCrossingRows(IList<Autodesk.Civil.Land.DatabaseServices.SurfaceBreakline> source, double threshold, List<CrossingData> rows)
		{
			// Positions 0 and 1 hold the two breakline names, 2 and 3 the northing and easting,
			// and 4 the elevation difference; the threshold goes to the module unchanged.
			foreach (string[] r in BreakingToolsModule.Crossings(source, threshold))
				rows.Add(new CrossingData { breakline1Name = r[0], breakline2Name = r[1], northing = r[2], easting = r[3], elevationDifference = r[4] });
		}
	}
}
