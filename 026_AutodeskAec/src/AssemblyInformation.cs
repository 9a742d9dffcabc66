using System;

namespace Autodesk.Aec
{	
	/// <summary>
	/// Version constants for this module; the major and minor numbers match the first two parts of
	/// Version.
	/// </summary>
	internal class AssemblyInformation 
	{
		public const string Version = "6.7.49.0";
		public const int ModuleMajor = 6;
		public const int ModuleMinor = 7;
		public const string QuadatorVersion = "18.2";
		public const string Copyright = "(C) Copyright Sample Software, Inc. 1998-2010. All rights reserved.";
	}
}
