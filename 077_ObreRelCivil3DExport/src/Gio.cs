/*
 * Holds process-wide state for the exporter: the host application objects, the active land and
 * roadway documents taken from them, and flags for precision, scene shifting, debugging and
 * corridor extraction. Initialize must succeed before AeccDoc or RoadwayDoc are read, because both
 * dereference the fields it fills. GetOverrides reloads the settings file and replaces a flag only
 * when its key holds a parseable value.
 */
using System;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Interop;
using Autodesk.AECC.Interop.Land;
using Autodesk.AECC.Interop.UiLand;
using Autodesk.AECC.Interop.UiRoadway;

namespace ObreRel.Civil3D.Export
{
	// Global Internal Objects
	public static class Gio
	{
		// members
		internal static AssemblySettings asmSettings = new AssemblySettings();

		internal static QuadatorApplication AppQuadator;
		internal static AeccApplication AppLand;
		internal static AeccRoadwayApplication AppRoad;

		// properties
		internal static AeccDocument AeccDoc
		{
			// The as cast yields null when the active document is not an AeccDocument.
			get { return AppLand.ActiveDocument as AeccDocument; }
		}

		internal static AeccRoadwayDocument RoadwayDoc
		{
			get { return AppRoad.ActiveDocument as AeccRoadwayDocument; }
		}

		internal static bool DoublePrecision { get; set; }
		/// <summary>
		/// Defaults to true, so scene shifting stays on unless a setting turns it off.
		/// </summary>
		internal static bool PerformSceneShift
		{
			get; set;
		} = true;

		internal static bool DebugMode { get; set; }
		internal static bool DebugExceptions { get; set; }
		internal static bool DebugDigger { get; set; }
		internal static bool DebugDiggerModal { get; set; }

		internal static bool ExtractCorridorEverything { get; set; }
		internal static bool ExtractCorridorAssembliesByStation { get; set; }

		// static constructor
		static Gio()
		{
		}

		public static void GetOverrides()
		{
			asmSettings.Reload();	// load from the config file

			string str;

			// Each key is parsed in its own try block. A malformed value such as "yes" makes
			// Boolean.Parse throw, and the exception is swallowed while the later keys are still
			// read. An empty or null value leaves the flag unchanged.
			try
			{
				str = asmSettings["DoublePrecisionOutput"];
				if (!String.IsNullOrEmpty(str))
					DoublePrecision = Boolean.Parse(str);
			}
			catch { }

			try
			{
				str = asmSettings["PerformSceneShift"];
				if (!String.IsNullOrEmpty(str))
					PerformSceneShift = Boolean.Parse(str);
			}
			catch { }

			try
			{
				str = asmSettings["DebugMode"];
				if (!String.IsNullOrEmpty(str))
					DebugMode = Boolean.Parse(str);
			}
			catch { }

			try
			{
				str = asmSettings["DebugExceptions"];
				if (!String.IsNullOrEmpty(str))
					DebugExceptions = Boolean.Parse(str);
			}
			catch { }

			try
			{
				str = asmSettings["DebugDigger"];
				if (!String.IsNullOrEmpty(str))
					DebugDigger = Boolean.Parse(str);
			}
			catch { }

			try
			{
				str = asmSettings["DebugDiggerModal"];
				if (!String.IsNullOrEmpty(str))
					DebugDiggerModal = Boolean.Parse(str);
			}
			catch { }

			try
			{
				str = asmSettings["ExtractCorridorEverything"];
				if (!String.IsNullOrEmpty(str))
					ExtractCorridorEverything = Boolean.Parse(str);
			}
			catch { }

			try
			{
				str = asmSettings["ExtractCorridorAssembliesByStation"];
				if (!String.IsNullOrEmpty(str))
					ExtractCorridorAssembliesByStation = Boolean.Parse(str);
			}
			catch { }
		}

		// member functions
		internal static bool Initialize()
		{
			try
			{
				// With no active document this dereference throws, and the catch below turns that
				// into a false return.
				var editor = Application.DocumentManager.MdiActiveDocument.Editor;
				if (editor == null)
					return false;

				AppQuadator = Application.QuadatorApplication as QuadatorApplication;
				if (AppQuadator == null)
				{
					editor.WriteMessage("{0}\n", Localizer.Get("ErrFailedToInitializeQuadatorApplication"));
					return false;
				}

				// The land and roadway interfaces are fetched from the host application object by
				// ProgID. Any failure prints a localized message and returns at once, so the
				// fields after it stay unset.
				AppLand = AppQuadator.GetInterfaceObject("AeccXUiLand.AeccApplication.9.0") as AeccApplication;
				if (AppLand == null)
				{
					editor.WriteMessage("{0}\n", Localizer.Get("ErrFailedToInitializeAeccXUiLandAeccApplication"));
					return false;
				}

				AppRoad = AppQuadator.GetInterfaceObject("AeccXUiRoadway.AeccRoadwayApplication.9.0") as AeccRoadwayApplication;
				if (AppRoad == null)
				{
					editor.WriteMessage("{0}\n", Localizer.Get("ErrFailedToInitializeAeccXUiRoadwayApplication"));
					return false;
				}
			}
			catch
			{
				return false;
			}

			return true;
		}
	}
}
