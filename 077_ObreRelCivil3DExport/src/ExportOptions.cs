namespace ObreRel.Civil3D.Export
{
	// helper class to set different export options
	public class ExportOptions
	{
		// members
		private readonly SurfaceMaterialMatcher materialMatcher = new SurfaceMaterialMatcher();

		// properties
		public bool UseShift { get; set; }		// use shift
		/// <summary>
		/// Shift offsets are stored separately from UseShift, so nothing here applies them unless
		/// the caller checks UseShift.
		/// </summary>
		public double SceneShiftX { get; set; }
		public double SceneShiftY { get; set; }

		public string DrawingFileName { get; set; }
		public string DrawingFilePath { get; set; }
		public string TopCorridorCode { get; set; }

		/// <summary>
		/// Read-only and created once per options object, so every export using these options
		/// shares one matcher.
		/// </summary>
		public SurfaceMaterialMatcher MaterialMatcher
		{
			get { return materialMatcher; }
		}
	}
}
