using System.Collections.Generic;
using System.Xml;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.UI.StyleEditor;
using OSGeo.MapGuide;

namespace Autodesk.Gis.UI.EnhancedStyleEditor
{
    /// <summary>
    /// What a rule and its symbol instances draw: the geometry a rule's instances are made for,
    /// and the simple symbol definitions an instance draws (inline, in a compound symbol, or
    /// loaded from a library resource of the map, through the platform's resource service).
    /// </summary>
    public static class SymbolizationHelper
    {
        /// <summary>
        /// The geometry all instances of the symbolization are made for; Multi where they differ,
        /// Unspecified where none names one.
        /// </summary>
        public static GeometryContextType SymbolizationForSingleGeometry(CompositeSymbolization symbolization)
        {
            GeometryContextType result = GeometryContextType.Unspecified;
            if (symbolization == null || symbolization.SymbolInstances == null)
                return result;
            foreach (SymbolInstance instance in symbolization.SymbolInstances)
            {
                GeometryContextType geometry = instance.GeometryContext;
                if (geometry == GeometryContextType.Unspecified || geometry == result)
                    continue;
                if (result != GeometryContextType.Unspecified)
                    return GeometryContextType.Multi;
                result = geometry;
            }
            return result;
        }

        /// <summary>
        /// The simple symbol definitions the instance draws, in order.
        /// </summary>
        public static List<SimpleSymbolDefinition> GetSymbolsUsedByInstance(IUtilityContext utilityContext, SymbolInstance instance)
        {
            if (instance.SimpleSymbolDefinition != null)
                return new List<SimpleSymbolDefinition> { instance.SimpleSymbolDefinition };
            if (instance.CompoundSymbolDefinition != null)
                return GetSimpleSymbols(utilityContext, instance.CompoundSymbolDefinition);
            SymbolDefinitionBase definition = GetSymbolFromResourceId(utilityContext, instance.ResourceId);
            if (definition is SimpleSymbolDefinition)
                return new List<SimpleSymbolDefinition> { (SimpleSymbolDefinition)definition };
            return GetSimpleSymbols(utilityContext, definition as CompoundSymbolDefinition);
        }

        /// <summary>
        /// The simple symbols of a compound symbol, inline or loaded from their resources.
        /// </summary>
        public static List<SimpleSymbolDefinition> GetSimpleSymbols(IUtilityContext utilityContext, CompoundSymbolDefinition compound)
        {
            List<SimpleSymbolDefinition> definitions = new List<SimpleSymbolDefinition>();
            if (compound == null || compound.SimpleSymbols == null)
                return definitions;
            foreach (SimpleSymbol symbol in compound.SimpleSymbols)
            {
                SimpleSymbolDefinition simple = symbol.SimpleSymbolDefinition
                    ?? GetSymbolFromResourceId(utilityContext, symbol.ResourceId) as SimpleSymbolDefinition;
                if (simple != null)
                    definitions.Add(simple);
            }
            return definitions;
        }

        /// <summary>
        /// The symbol definition a library resource holds, read from its markup; null where there is
        /// no such resource.
        /// </summary>
        public static SymbolDefinitionBase GetSymbolFromResourceId(IUtilityContext utilityContext, string resourceId)
        {
            if (string.IsNullOrEmpty(resourceId))
                return null;
            string markup = ResourceContent(utilityContext, resourceId);
            if (string.IsNullOrEmpty(markup))
                return null;
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(markup);
            XmlElement root = doc.DocumentElement;
            if (root.Name == "CompoundSymbolDefinition")
                return new CompoundSymbolDefinition(root);
            if (root.Name == "SimpleSymbolDefinition")
                return new SimpleSymbolDefinition(root);
            return null;
        }

        /// <summary>
        /// The symbol definitions of the map's library, as the platform's resource service lists them.
        /// </summary>
        public static IEnumerable<string> GetSymbolResourceIds(IUtilityContext utilityContext)
        {
            MgByteReader list = ResourceService.EnumerateResources(new MgResourceIdentifier("Library://"), -1, "SymbolDefinition");
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(list.ToString());
            List<string> ids = new List<string>();
            foreach (XmlNode id in doc.SelectNodes("//ResourceDocument/ResourceId"))
                ids.Add(id.InnerText);
            return ids;
        }

        /// <summary>The markup of a library resource, read through the platform's resource service.</summary>
        private static string ResourceContent(IUtilityContext utilityContext, string resourceId)
        {
            MgResourceIdentifier id = new MgResourceIdentifier(resourceId);
            if (!ResourceService.ResourceExists(id))
                return null;
            return ResourceService.GetResourceContent(id).ToString();
        }

        private static MgResourceService ResourceService
        {
            get { return AcMapServiceFactory.GetService(MgServiceType.ResourceService) as MgResourceService; }
        }
    }
}
