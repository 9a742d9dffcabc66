/*
 * Renders the web markup for a viewer control: a full-size table holding an ActiveX object element
 * set up from the owner's parameters. It also writes script that forwards the object's
 * OnEndLoadItem event to the page function WebPlotDWFEndLoadItem.
 */
using System.Collections.Generic;
using System.Text;
using Renritor.Forms.Ui.Web;
using Renritor.Forms;
using Renritor.Forms.Web;
using Control = Renritor.Forms.Ui.Web.Control;

namespace Renritor.Plot.Web.Components
{
	public class PltDWFViewerWeb : Control, IPltDWFViewer
	{
		#region html
		/// <summary>
		/// In this template, {0} is the owner's Guid, used as the object id and, with a _Container
		/// suffix, as the table id. {1} is the list of param elements, and {2} and {3} are the
		/// owner's width and height.
		/// </summary>
		private const string HtmlTemplate = "<table cellspacing='0' cellpadding='0' id='{0}_Container' style='height:100%; width:100%'>\n" +
		                                    "<tr>\n" +
		                                    "<td style='text-align: center; vertical-align: middle'>\n" +
		                                    "<script src='jsFiles/WebPlot.js' type='text/javascript'></script>\n" +
		                                    "<script src='jsFiles/prototype-1.6.0.2.js' type='text/javascript'></script>\n" +
		                                    "<object \n" +
		                                    "\tclassid='clsid:A662DA7E-CCB7-4743-B71A-D817F6D575DF'\n" +
		                                    "\tcodebase='http://www.viewer-vendor.example/global/dwfviewer/installer/DwfViewerSetup.cab'\n" +
		                                    "\tid='{0}'\n" +
		                                    "\tstyle='width:{2}; height:{3}' >\n" +
		                                    "\t{1}\n" +
		                                    "</object>\n" +
		                                    "<script type='text/javascript' FOR='{0}' EVENT='OnEndLoadItem(itemName,data,result)'>\n" +
		                                    "WebPlotDWFEndLoadItem(itemName,data,result);\n" +
		                                    "</script>\n" +
		                                    "</td>\n" +
		                                    "</tr>\n" +
		                                    "</table>\n";
		#endregion

		PltDWFViewerControl owner;
		/// <summary>
		/// Each Parameters entry becomes one param element, with the key as name and the value as
		/// value. Entries are written one per line in the dictionary's enumeration order.
		/// </summary>
		private string paramTemplate = "<param name=\"{0}\" value=\"{1}\">";

		public PltDWFViewerWeb(PltDWFViewerControl owner) : base(owner)
		{
			this.owner = owner;
		}

		public override void Render(Page page)
		{
			// The base markup is written first, and the viewer markup is appended after it on the
			// same page.
			base.Render(page);
			page.WriteLine(ToHtmlString());
		}

		private string ToHtmlString()
		{
			StringBuilder sb = new StringBuilder();
			sb.AppendFormat(HtmlTemplate, owner.Guid, BuildParametersHtml(), owner.Width, owner.Height).AppendLine();
			return sb.ToString();
		}

		private string BuildParametersHtml()
		{
			StringBuilder sb = new StringBuilder();
			foreach (KeyValuePair<string, string> kp in owner.Parameters)
			{
				sb.AppendFormat(paramTemplate, kp.Key, kp.Value).AppendLine();
			}
			
			return sb.ToString();
		}

	}
}
