using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml.Linq;
using Autodesk.Gis.Map.Platform;
using OSGeo.FDO.Connections;
using OSGeo.MapGuide;

namespace OSGeo.Map.BulkCopyManager
{
    internal static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            BulkCopyForm frm = new BulkCopyForm();
            // The form is given the library's feature sources, each by its path without the
            // repository and type (as the trees name them), with its connection.
            List<string> names = new List<string>();
            List<IConnection> connections = new List<IConnection>();
            MgResourceService resourceService = AcMapServiceFactory.GetService(MgServiceType.ResourceService) as MgResourceService;
            AcMapFeatureService featureService = AcMapServiceFactory.GetService(MgServiceType.FeatureService) as AcMapFeatureService;
            MgByteReader list = resourceService.EnumerateResources(new MgResourceIdentifier("Library://"), -1, MgResourceType.FeatureSource);
            foreach (XElement id in XDocument.Parse(list.ToString()).Descendants("ResourceId"))
            {
                string path = id.Value.Substring("Library://".Length);
                names.Add(path.Substring(0, path.Length - ".FeatureSource".Length));
                connections.Add(featureService.GetFdoConnection(new MgResourceIdentifier(id.Value)));
            }
            frm.IntializeConnection(names, connections);
            Application.Run(frm);
       }
    }
}
