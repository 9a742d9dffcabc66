namespace Autodesk.ADSK.LandXDEHtml.DataExtractor
{
	/// <summary>The report launcher's value formatting: the shared report formatting.</summary>
	public class ReportFormat : global::Report.ReportFormat
	{
	}
}
