using System;
using System.Globalization;
using System.IO;
using System.Xml.Linq;
using Renritor.Config;
using Renritor.Logging;

namespace Renritor.CER
{
    /// <summary>
    /// The product's usage metrics for error reporting: each finished run of a program adds one
    /// to its run count and records the time, in "metrics.xml" beside the product's log files.
    /// </summary>
    public static class CERManager
    {
        public static string MetricsFile
        {
            get { return Path.Combine(Log4Net.LogFolder, "metrics.xml"); }
        }

        /// <summary>Counts this run of the running program; throws when the file cannot be written.</summary>
        public static void UpdateMetrics()
        {
            string file = MetricsFile;
            XDocument document = File.Exists(file) ? XDocument.Load(file) : new XDocument(new XElement("Metrics"));
            string name = ProductInfo.CurrentlyRunningProductName;
            XElement product = null;
            foreach (XElement element in document.Root.Elements("Product"))
            {
                if ((string)element.Attribute("name") == name)
                    product = element;
            }
            if (product == null)
            {
                product = new XElement("Product", new XAttribute("name", name), new XAttribute("runs", 0));
                document.Root.Add(product);
            }
            product.SetAttributeValue("runs", (int)product.Attribute("runs") + 1);
            product.SetAttributeValue("last", DateTime.UtcNow.ToString("o", CultureInfo.InvariantCulture));
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            document.Save(file);
        }
    }
}
