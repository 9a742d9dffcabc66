using System.Collections.Generic;
using Autodesk.AECC.Interop.Land;
using Autodesk.AECC.Interop.Roadway;

namespace Report
{
	/// <summary>A corridor of a quantity or visibility report and its baselines by alignment name.</summary>
	public class CProjet3D
	{
		public IAeccCorridor mObject;
		public SortedDictionary<string, CAlignment> mBaselines = new SortedDictionary<string, CAlignment>();
	}

	/// <summary>A baseline: its sample lines by station and the codes of its assemblies, each with
	/// its number (from 1).</summary>
	public class CAlignment
	{
		public IAeccBaseline mObject;
		public SortedDictionary<double, AeccSampleLine> mSampleLine = new SortedDictionary<double, AeccSampleLine>();
		public Dictionary<string, int> mCodePointAssembly = new Dictionary<string, int>();
		public Dictionary<string, int> mCodeLinkAssembly = new Dictionary<string, int>();
		public Dictionary<string, int> mCodeShapeAssembly = new Dictionary<string, int>();
	}

	/// <summary>A corridor of the cross-section book and its baselines by alignment name.</summary>
	public class CCorridor
	{
		public IAeccCorridor mObject;
		public SortedDictionary<string, CBaseLine> mBaselines = new SortedDictionary<string, CBaseLine>();
	}

	/// <summary>A baseline of the cross-section book and its sample line groups by name.</summary>
	public class CBaseLine
	{
		public IAeccBaseline mObject;
		public SortedDictionary<string, CSampleLineGroup> mSampleLineGroup = new SortedDictionary<string, CSampleLineGroup>();
	}

	/// <summary>A sample line group and its sample lines by station.</summary>
	public class CSampleLineGroup
	{
		public AeccSampleLineGroup mObject;
		public SortedDictionary<double, AeccSampleLine> mSampleLine = new SortedDictionary<double, AeccSampleLine>();
	}
}

namespace Report
{
	/// <summary>The rows of a visibility report, by station.</summary>
	public class CReportVisibility
	{
		public SortedDictionary<double, CReportTabulation> mTabulation = new SortedDictionary<double, CReportTabulation>();
	}

	/// <summary>One sample line of a visibility report, in both directions (1 and 2): the speed,
	/// the visibility needed and found, where it is lost, and whether the project ends first.</summary>
	public class CReportTabulation
	{
		public string m_sName;
		public double m_dStation;
		public double m_dSpeed1, m_dSpeed2;
		public double m_dMinVis1, m_dMinVis2;
		public double m_dRealVis1, m_dRealVis2;
		public double m_dLoseVis1, m_dLoseVis2;
		public bool m_bEndProject1, m_bEndProject2;
	}
}
