using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Gis.Map;
using OSGeo.MapGuide;
using System.Xml.Linq;
using System.Text.RegularExpressions;

namespace Autodesk.Gis.Map.Platform.Internal
{
    public static class ResourceServiceExtensions
    {
        public static Dictionary<string, string> GetAllResources(this MgResourceService resourceService, string resourceType)
        {
            Dictionary<string, string> returnDict = new Dictionary<string, string>();

            MgByteReader resLibraries = resourceService.EnumerateResources(
                new MgResourceIdentifier("Library://"), -1, resourceType);

            string xResources = resLibraries.ToString();

            XDocument xdocLibraries = XDocument.Parse(xResources);

            // Reads each ResourceId under every ResourceDocument in the enumeration XML.
            IEnumerable<XElement> reslibraryDoc =
                from el in xdocLibraries.Root.Elements("ResourceDocument").Elements("ResourceId")
                select el;

            foreach (XElement el in reslibraryDoc)
            {
                string FDVal = el.Value;
                if (!String.IsNullOrEmpty(FDVal))
                {
                    string patternFEf = "Library://([^.]+)." + resourceType;
                    Regex regex = new Regex(patternFEf, RegexOptions.IgnoreCase);
                    if (regex.IsMatch(FDVal))
                    {
                        returnDict[FDVal] = regex.Match(FDVal).Groups[1].Value;
                    }
                }
            }
            return returnDict;
        }
    }
}
