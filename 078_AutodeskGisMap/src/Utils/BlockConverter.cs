/*
 * Turns each block of a DWG file into a symbol definition, adds line and area usage settings, and
 * saves all the symbols into a layer file. The symbols are stored as library resources only until
 * MapResourceManager.Save has written the file, then deleted.
 */
using System;
using System.Collections.Generic;
using System.Drawing.Imaging;
using System.Windows;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Gis.Map;
using Autodesk.Gis.Map.Constants;
using Autodesk.Gis.Map.DisplayManagement;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Platform.Internal;
using Autodesk.Gis.Map.Utils;
using Autodesk.Gis.Map.TextEdit.UI;
using Autodesk.Gis.Map3d.Resources;
using Autodesk.Gis.ObjectModels;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using OSGeo.MapGuide;
using System.Xml.Linq;
using System.IO;

namespace Autodesk.Gis.Map.Utils
{
    public class BlockConverter
    {

        public BlockConverter() { }

        public void Convert(string dwg, string layerFile)
        {
            Autodesk.Gis.StyleConversion.ManagedBlockConverter converter =
                new Autodesk.Gis.StyleConversion.ManagedBlockConverter(dwg);

            var names = new List<string>();

            // If no block names are returned, no resource is written and no layer file is saved.
            if (converter.GetBlockNames(names))
            {
                var resService
                    = (AcMapResourceService)AcMapServiceFactory.GetService(MgServiceType.ResourceService);

                var resIds = new List<string>();

                foreach (var name in names)
                {
                    // Passed by ref so the converter can change them; their values afterwards are
                    // not used.
                    double width = 32;
                    double height = 32;
                    var symDef = converter.Convert(name, ref width, ref height);

                    var xmlString = symDef.ToXml();
                    var doc = XDocument.Parse(xmlString);

                    // Both new elements are inserted directly after PointUsage, so the later
                    // AreaUsage ends up first: PointUsage, AreaUsage, LineUsage. A symbol without
                    // PointUsage makes Element return null here.
                    doc.Root.Element("PointUsage").AddAfterSelf(
                        new XElement(
                            "LineUsage",
                            new XElement("Repeat", "4.0")
                        )
                    );

                    doc.Root.Element("PointUsage").AddAfterSelf(
                        new XElement(
                            "AreaUsage",
                            new XElement("RepeatX", "100.0"),
                            new XElement("RepeatY", "100.0")
                        )
                    );

                    using (var sw = new StringWriter())
                    {
                        doc.Save(sw, SaveOptions.None);
                        xmlString = sw.ToString();
                    }

                    var resId = new MgResourceIdentifier("Library://" + name + ".SymbolDefinition");

                    resService.SetResource(resId, new MgByteReader(xmlString, "text/xml"), null);

                    resIds.Add(resId.ToString());                    
                }

                var resMgr = MapResourceManager.GetInstance();
                resMgr.Save(resIds, layerFile);

                // Save has finished reading the resources, so they are removed from the library.
                resIds.ForEach(id => resService.DeleteResource(new MgResourceIdentifier(id)));
            }
        }
    }
}
