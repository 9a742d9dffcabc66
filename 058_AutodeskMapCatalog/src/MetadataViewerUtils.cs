// 058's missing helpers, written from their callers: errors and exceptions told on the command line, help topics
// opened through the metadata service's help.
using System;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.Map.Metadata;

namespace Autodesk.Map.Catalog
{
    internal static class MetadataViewerUtils
    {
        /// <summary>Tells the user of an error on the command line.</summary>
        public static void PushError(string message)
        {
            Document document = Application.DocumentManager.MdiActiveDocument;
            if (document != null)
                document.Editor.WriteMessage("\n" + message);
        }

        /// <summary>Tells the user of an exception the viewer caught: its message on the command line.</summary>
        public static void ReportManagedException(Exception exception)
        {
            PushError(exception.Message);
        }

        /// <summary>Opens a help topic through the metadata service's help.</summary>
        public static void ShowHelp(string topic)
        {
            HelpHandler help = MetadataService.Instance.HelpHandler;
            if (help != null)
                help(topic);
            else
                Application.InvokeHelp(string.Empty, topic);
        }
    }

    /// <summary>
    /// Stands in for the program's usage-reporting module (the customer involvement program), which is not here: what
    /// the viewer reports (standards used, data sources described, automatic values applied) goes nowhere.
    /// </summary>
    internal class MetadataWPWrapper
    {
        public void CIPStandardUse(string standard, string time, bool success) { }
        public void CIPDataSourceUse(string dataSourceType, string time, bool success) { }
        public void CIPAutoGenerateApply(string time, bool success) { }
    }
}
