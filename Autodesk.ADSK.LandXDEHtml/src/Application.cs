using Autodesk.AECC.Interop.Land;
using Autodesk.AECC.Interop.Roadway;
using Autodesk.AECC.Interop.UiLand;
using Autodesk.AECC.Interop.UiRoadway;
using Autodesk.AutoCAD.Interop;

namespace Autodesk.ADSK.LandXDEHtml
{
	/// <summary>
	/// The report launcher's view of the civil add-on: its automation application joined to the
	/// CAD program's, the active document and its drawing database. Each read asks the add-on
	/// again, so a report sees the drawing active when it runs.
	/// </summary>
	public class Application
	{
		public static AeccApplication AeccXApplication
		{
			get
			{
				AeccApplication application = new AeccApplication();
				application.Init(Autodesk.AutoCAD.ApplicationServices.Application.QuadatorApplication);
				return application;
			}
		}

		public static AeccDocument AeccXDocument { get { return AeccXApplication.ActiveDocument; } }

		public static AeccDatabase AeccXDatabase { get { return AeccXDocument.Database; } }

		/// <summary>The active document as the roadway automation gives it, with its corridors.</summary>
		public static AeccRoadwayDocument AeccXRoadwayDocument { get { return new AeccRoadwayApplication().ActiveDocument; } }

		public static AeccRoadwayDatabase AeccXRoadwayDatabase { get { return AeccXRoadwayDocument.Database; } }
	}
}
