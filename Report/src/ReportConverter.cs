using System;
using System.IO;
using System.Text.RegularExpressions;

namespace Report
{
	/// <summary>The output type chosen for a report, from the extension of the file to save.</summary>
	public enum ReportFileType
	{
		Html = 0,
		Excel = 1,
		Text = 2
	}

	/// <summary>
	/// Turns the HTML a report writes into the file type chosen: HTML as it is, Excel as the same
	/// HTML table page (which the spreadsheet opens), text as one line per table row or line with
	/// the cells separated by tabs.
	/// </summary>
	public class ReportConverter
	{
		public static string GetRandomTempHtmlPath()
		{
			return Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(Path.GetRandomFileName()) + ".html");
		}

		public static ReportFileType FileTypeOf(string path)
		{
			string extension = Path.GetExtension(path).ToLowerInvariant();
			if (extension == ".xls")
				return ReportFileType.Excel;
			if (extension == ".txt")
				return ReportFileType.Text;
			return ReportFileType.Html;
		}

		public static void GenerateReportFileFromHTML(string htmlFile, string targetFile, ReportFileType fileType)
		{
			if (fileType == ReportFileType.Text)
			{
				string html = File.ReadAllText(htmlFile);
				html = Regex.Replace(html, "<head>.*?</head>", "", RegexOptions.Singleline | RegexOptions.IgnoreCase);
				html = Regex.Replace(html, "</t[dh]>", "\t", RegexOptions.IgnoreCase);
				html = Regex.Replace(html, "<br>|</tr>|<hr>|</h[1-6]>", Environment.NewLine, RegexOptions.IgnoreCase);
				html = Regex.Replace(html, "<[^>]*>|\r?\n(?=\r?\n)", "").Replace("&nbsp;", " ");
				File.WriteAllText(targetFile, html);
			}
			else if (!string.Equals(Path.GetFullPath(htmlFile), Path.GetFullPath(targetFile), StringComparison.OrdinalIgnoreCase))
				File.Copy(htmlFile, targetFile, true);
		}
	}
}
