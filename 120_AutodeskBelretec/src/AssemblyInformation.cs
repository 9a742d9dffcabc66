using System.Reflection;
using Autodesk.Belretec;

#pragma warning disable 1699

// Assembly general info -

[assembly: AssemblyInformationalVersion(AssemblyInformation.ProductVersion)]
[assembly: AssemblyCopyright(AssemblyInformation.CopyrightNotice)]
[assembly: AssemblyDescription(AssemblyInformation.Comments)]
[assembly: AssemblyProduct(AssemblyInformation.ProductName)]
[assembly: AssemblyTrademark(AssemblyInformation.LegalTrademarks)]
[assembly: AssemblyVersion(AssemblyInformation.ProductVersion)]
[assembly: AssemblyFileVersion(AssemblyInformation.FileVersion)]

namespace Autodesk.Belretec
{
    /// <summary>
    /// Constant strings used throughout Civil 3D.
    /// </summary>
    internal class AssemblyInformation
    {
        /// <summary>
        /// Build name that is placed on the splash screen.
        /// </summary>
        public const string BuildTag = "C3D_12Main_Prod64_1619.0";
        public const string Comments = "";
        /// <summary>
        /// Company label that will appear in Windows Explorer.
        /// </summary>
        public const string CompanyName = "Autodesk, Inc.";
        /// <summary>
        /// Product name label that will appear in Windows Explorer.
        /// </summary>
        public const string ProductName = "AutoCAD Civil 3D";
        /// <summary>
        /// Literal version string that will appear on the splash screen, in Windows Explorer and in the About Box.
        /// </summary>
        public const string ProductVersion = FileVersion;
        public const string LegalTrademarks = "";
        /// <summary>
        /// Contents of the copyright notice is found on the splash screen, in Windows Explorer and in the About Box.
        /// </summary>
        public const string CopyrightNotice = "©" + CompanyName + " 1998-2011. All rights reserved.";
        /// <summary>
        /// This text appears in Windows Explorer.
        /// </summary>
        public const string FileVersion = "9.0.1619.0";
    }
}
