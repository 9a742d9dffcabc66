namespace Autodesk.Belretec
{
    /// <summary>
    /// Version and product constants for the Civil 3D build.
    /// </summary>
    class AssemblyInformation
    {
        /// <summary>
        /// Holds a build identifier that must agree with the product and file versions below.
        /// </summary>
        public const string BuildTag = "C3D_12Main_Prod64_1619.0";
        public const string Comments = "";
        public const string CompanyName = "Example Corp.";
        public const string ProductName = "AutoCAD Civil 3D";
        public const string ProductVersion = "9.0.1619.0";
        public const string LegalTrademarks = "";
        public const string CopyrightNotice = "©Example Corp. 1998-2011. All rights reserved.";
        public const string FileVersion = "9.0.1619.0";
    }
}
