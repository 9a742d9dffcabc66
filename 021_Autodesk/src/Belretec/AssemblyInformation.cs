using System.Runtime.CompilerServices;
using System.Runtime.Versioning;

namespace Autodesk.Belretec
{
	internal class AssemblyInformation
	{
		public const string BuildTag = "C3D_12Main_Prod64_1619.0";
		public const string Comments = "";
		public const string CompanyName = "Example Software, Inc.";
		public const string ProductName = "AutoCAD Civil 3D";
		public const string ProductVersion = "9.0.1619.0";
		public const string LegalTrademarks = "";
		public const string CopyrightNotice = "©Example Software, Inc. 1998-2011. All rights reserved.";
		public const string FileVersion = "9.0.1619.0";
	}
}
