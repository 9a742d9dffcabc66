namespace Autodesk.Interop.ConnectionPoint
{
    internal class VersionInfo
    {
        #region Public Constants

        public const string BuildTag = "";
        public const string Comments = "";
        public const string CompanyName = "Autodesk, Inc.";
        public const string ProductName = "Autodesk Connection Point";
        /// <summary>
        /// As const fields, these values are compiled into every place that reads them, so code
        /// using them must be rebuilt after a change.
        /// </summary>
        public const string ProductVersion = "1.0.0.0";
        public const string LegalTrademarks = "";
        public const string CopyrightNotice = "© Autodesk, Inc. 2010. All rights reserved.";
        public const string FileVersion = "1.0.0.0";

        #endregion // Public Constants
    }
}
