using System;
using System.Diagnostics;
using System.Globalization;
using Autodesk.AECC.Interop.Land;
using Microsoft.VisualBasic;

namespace Report
{
	/// <summary>Messages, station texts and opening the finished report, shared by the reports.</summary>
	public class ReportUtilities
	{
		public static MsgBoxResult QUADATORMsgBox(string msg, string title = null, MsgBoxStyle style = MsgBoxStyle.OkOnly)
		{
			return Interaction.MsgBox(msg, style, title ?? "Report");
		}

		/// <summary>The station as the alignment writes it (hundreds, "+", the rest).</summary>
		public static string GetStationString(IAeccAlignment alignment, double station, AeccSettingsStation settings)
		{
			return alignment.GetStationStringWithEquations(station);
		}

		/// <summary>The station a text gives: "a+b" is a times the station index increment plus b;
		/// a plain number is taken as it is.</summary>
		public static double GetRawStation(string text, double stationIndexIncrement, AeccSettingsStation settings)
		{
			string[] parts = text.Trim().Split('+');
			double rest = double.Parse(parts[parts.Length - 1], CultureInfo.InvariantCulture);
			if (parts.Length == 1)
				return rest;
			double index = double.Parse(parts[0], CultureInfo.InvariantCulture);
			return (index < 0 || parts[0].StartsWith("-") ? -1 : 1) * (Math.Abs(index) * stationIndexIncrement + rest);
		}

		/// <summary>Hands the file to the program the system opens its type with; errors are ignored.</summary>
		public static void OpenFileByDefaultBrowser(string fileName)
		{
			try
			{
				Process.Start(fileName);
			}
			catch (Exception)
			{
			}
		}
	}
}
