/*
 * Writes the markup that loads a preview PNG through the binary stream handler and calls page
 * script once the image has loaded.
 */
using Renritor.Forms.Ui.Web;
using Renritor.Forms.Web;
using Renritor.Plot.Web.Properties;

namespace Renritor.Plot.Web.Components
{
	public class PltPNGViewerWeb : Control
	{
		/// <summary>
		/// {0} is the owner's Guid as table id, {1} the binary stream Guid in the image URL, {2}
		/// the waiting message in the span, and {3} the print-picture Guid passed with the image to
		/// WebPlotPngPictureLoaded. The image starts hidden by its style, and
		/// WebPlotPreviewFormLoad is bound to the window load event.
		/// </summary>
		private const string HtmlTemplate = "<table cellspacing='0' cellpadding='0' id='{0}' style='height:100%; width:100%'>\n" +
											"<tr>\n" +
											"<td style='text-align: center; vertical-align: middle; font: xx-small Arial;'>\n" +
										    "<script src='jsFiles/WebPlot.js' type='text/javascript'></script>\n" +
											"<script src='jsFiles/prototype-1.6.0.2.js' type='text/javascript'></script>\n" +
											"<span>{2}</span>\n" +
											"<img id='OnScreenPicture' src='Execute.aspx?Target=BinaryStream&EventGuid={1}' style='display:none' onload='WebPlotPngPictureLoaded(this, \"{3}\")'>\n" +
											"</td>\n" +
											"</tr>\n" +
											"</table>\n" +
											"<script language='javascript'>\n" +
											"Event.observe(window, 'load', WebPlotPreviewFormLoad.bind());\n" +
											"</script>\n"
			;

		private readonly PltPNGViewerControl owner;

		public PltPNGViewerWeb(PltPNGViewerControl owner) : base(owner)
		{
			this.owner = owner;
		}

		public override void Render(Page page)
		{
			base.Render(page);
			page.WriteLine(ToHtmlString());
		}

		private string ToHtmlString()
		{
			// Formats the template with the owner's current Guids each time the page renders.
			return string.Format(HtmlTemplate, owner.Guid, owner.BinaryStreamGuid, Resources.GeneratingPreviewPictureMessage, owner.GeneratePrintPictureGuid);
		}
	}
}
