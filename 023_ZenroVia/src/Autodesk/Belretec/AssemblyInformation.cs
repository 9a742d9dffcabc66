namespace Autodesk.Belretec {
	/// <summary>
	/// Compile-time string constants; code compiled against them keeps the values it was built
	/// with.
	/// </summary>
	class AssemblyInformation {
		public const string BuildTag = @"C3D_12Main_Prod64_1619.0";
		public const string Comments = @"";
		public const string CompanyName = @"Autodesk, Inc.";
		public const string ProductName = @"AutoCAD Civil 3D";
		public const string ProductVersion = @"9.0.1619.0";
		public const string LegalTrademarks = @"";
		public const string CopyrightNotice = @"©Autodesk, Inc. 1998-2011. All rights reserved.";
		public const string FileVersion = @"9.0.1619.0";
	}
}
