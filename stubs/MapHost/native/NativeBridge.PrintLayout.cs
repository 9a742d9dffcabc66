// Stand-in for the map add-on's native engine: the map viewport and the print layout service. A
// viewport's resource definition is an XML document naming the drawing's viewport entity (its handle,
// centre and size on the sheet, the model space centre and height it shows), the map it shows (its
// name and map definition), the layers hidden in it and the length unit code; the print layout service
// makes a map viewport of a viewport entity from such a definition stored in the library.
using System;
using System.Linq;
using System.Xml.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using CadHost.Native;
using OSGeo.MapGuide;

namespace MapHost
{
    /// <summary>The print layout service (one for the engine).</summary>
    internal sealed class EnginePrintLayoutService
    {
        public static readonly EnginePrintLayoutService Instance = new EnginePrintLayoutService();
    }

    public static partial class NativeBridge
    {
        private static Viewport OpenViewport(long viewportEntity)
        {
            ObjectId id = new ObjectId(new IntPtr(viewportEntity));
            using (OpenCloseTransaction transaction = id.Database.TransactionManager.StartOpenCloseTransaction())
                return transaction.GetObject(id, OpenMode.ForRead) as Viewport;
        }

        /// <summary>The resource definition of a map viewport over the viewport entity showing the map.</summary>
        [NativeEntry("CSharp_AcMapMapViewport_CreateResourceDefinitionXmlInternal__SWIG_1")]
        private static IntPtr CreateMapViewportDefinition(long viewportEntity, IntPtr mapHandle, IntPtr hiddenLayerNames, int unitCode)
        {
            Viewport viewport = OpenViewport(viewportEntity);
            if (viewport == null)
                throw new ArgumentException("The entity is no viewport.", "viewportEntityId");
            EngineMap map = Target<EngineMap>(mapHandle);
            var hidden = Target<MgStringCollection>(hiddenLayerNames);
            var definition = new XElement("MapViewportDefinition",
                new XElement("ViewportEntity", viewport.Handle.ToString(),
                    new XAttribute("CenterX", viewport.CenterPoint.X), new XAttribute("CenterY", viewport.CenterPoint.Y),
                    new XAttribute("Width", viewport.Width), new XAttribute("Height", viewport.Height),
                    new XAttribute("ViewCenterX", viewport.ViewCenter.X), new XAttribute("ViewCenterY", viewport.ViewCenter.Y),
                    new XAttribute("ViewHeight", viewport.ViewHeight)),
                new XElement("MapName", map.Name),
                new XElement("MapDefinition", "Library://AcMap/Maps/" + map.Name + ".MapDefinition"),
                new XElement("HiddenLayers", hidden == null ? null : hidden.Cast<string>().Select(n => new XElement("Name", n))),
                new XElement("LengthUnitCode", unitCode));
            return NativeEntries.String(new XDeclaration("1.0", "UTF-8", null) + Environment.NewLine + definition);
        }

        [NativeEntry("CSharp_AcMapPrintLayoutService_GetInstance")]
        private static IntPtr PrintLayoutServiceGetInstance()
        {
            return Handle(EnginePrintLayoutService.Instance, Platform + "AcMapPrintLayoutService");
        }

        /// <summary>A map viewport of the viewport entity from its definition, read from the resource service by its id.</summary>
        [NativeEntry("CSharp_AcMapPrintLayoutService_CreateMapViewportFromQuadatorViewportInternal")]
        private static IntPtr CreateMapViewport(IntPtr service, long viewportEntity, IntPtr resourceService, IntPtr resourceId, IntPtr featureService)
        {
            if (OpenViewport(viewportEntity) == null)
                throw new ArgumentException("The entity is no viewport.", "viewportEntityId");
            MgResourceIdentifier id = Resource(resourceId);
            XElement content = XDocument.Parse((Target<MgResourceService>(resourceService) ?? ResourceService).GetResourceContent(id).ToString()).Root;
            if (content.Name != "MapViewportDefinition")
                throw new ArgumentException("The resource is no map viewport definition.", "viewportResourceId");
            return Handle(new object(), Platform + "AcMapMapViewport");
        }
    }
}
