using System;
using System.IO;
using System.Text;

namespace Report
{
	/// <summary>
	/// Writes a report as an HTML page, element by element, to the file given; HtmlEnd closes it.
	/// Cell and line texts are written as given, so they may hold entities such as &amp;nbsp;.
	/// </summary>
	public class ReportWriter
	{
		private readonly StreamWriter writer;

		public ReportWriter(string fileName)
		{
			writer = new StreamWriter(fileName, false, Encoding.UTF8);
		}

		public void HtmlBegin() { writer.WriteLine("<html>"); }

		public void HtmlEnd()
		{
			writer.WriteLine("</html>");
			writer.Close();
		}

		public void RenderHeader(string title)
		{
			writer.WriteLine("<head><meta http-equiv=\"Content-Type\" content=\"text/html; charset=utf-8\"><title>" + title + "</title></head>");
		}

		public void BodyBegin() { writer.WriteLine("<body>"); }

		public void BodyEnd() { writer.WriteLine("</body>"); }

		public void RenderH(string text, int level, string align)
		{
			writer.WriteLine("<h{0} align=\"{1}\">{2}</h{0}>", level, align, text);
		}

		/// <summary>Who made the report, and from which drawing.</summary>
		public void RenderUserSetting()
		{
			RenderLine("Prepared by: " + Environment.UserName, false);
			Autodesk.AutoCAD.ApplicationServices.Document document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
			if (document != null)
				RenderLine("Drawing: " + document.Name, false);
		}

		public void RenderDateInfo() { RenderLine("Date: " + DateTime.Now.ToString(), false); }

		public void RenderHr() { writer.WriteLine("<hr>"); }

		public void RenderBr() { writer.WriteLine("<br>"); }

		public void RenderLine(string text, bool bold = false)
		{
			writer.WriteLine(bold ? "<b>" + text + "</b><br>" : text + "<br>");
		}

		public void TableBegin(string border, string width)
		{
			writer.WriteLine("<table border=\"{0}\" width=\"{1}\" cellspacing=\"0\">", border, width);
		}

		public void TableEnd() { writer.WriteLine("</table>"); }

		public void TrBegin() { writer.Write("<tr>"); }

		public void TrEnd() { writer.WriteLine("</tr>"); }

		/// <summary>A cell; a header cell when bold. Attributes left Nothing are not written.</summary>
		public void RenderTd(string text, bool bold, string align, string width = null, string colSpan = null, string rowSpan = null, string backColor = null, string fontColor = null)
		{
			StringBuilder cell = new StringBuilder(bold ? "<th" : "<td");
			Attribute(cell, "align", align);
			Attribute(cell, "width", width);
			Attribute(cell, "colspan", colSpan);
			Attribute(cell, "rowspan", rowSpan);
			Attribute(cell, "bgcolor", backColor);
			cell.Append('>');
			cell.Append(fontColor == null ? text : "<font color=\"" + fontColor + "\">" + text + "</font>");
			cell.Append(bold ? "</th>" : "</td>");
			writer.Write(cell.ToString());
		}

		private static void Attribute(StringBuilder cell, string name, string value)
		{
			if (value != null)
				cell.Append(' ').Append(name).Append("=\"").Append(value).Append('"');
		}
	}
}
