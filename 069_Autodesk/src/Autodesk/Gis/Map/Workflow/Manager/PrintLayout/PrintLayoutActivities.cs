// The print-layout activities the maps-in-viewports window puts into its workflow (AttachMap,
// CreateViewport). Both associate a map of the drawing
// with a layout viewport through the map platform's print-layout service (the map's viewport
// definition, with the layers to hide, becomes a session resource the service attaches to the
// viewport); CreateViewport first has the CAD program draw the viewport (its MVIEW command).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Workflow.ComponentModel;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using OSGeo.MapGuide;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;
using DependencyProperty = System.Workflow.ComponentModel.DependencyProperty;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    public abstract class MapViewportActivity : MapSequence
    {
        public static DependencyProperty MapNameProperty = DependencyProperty.Register("MapName", typeof(string), typeof(MapViewportActivity));
        private List<string> hiddenLayers = new List<string>();

        public string MapName
        {
            get { return (string)GetValue(MapNameProperty); }
            set { SetValue(MapNameProperty, value); }
        }

        /// <summary>The map's layers not shown in the viewport.</summary>
        public List<string> HiddenLayers { get { return hiddenLayers; } }

        /// <summary>Shows the map in the viewport.</summary>
        protected void AttachMapTo(ObjectId viewportId)
        {
            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            AcMapMapCollection maps = AcMapMapManagementService.GetInstance(db).GetMaps();
            if (string.IsNullOrEmpty(MapName) || !maps.Contains(MapName))
                throw new ApplicationException("The drawing has no map " + MapName + ".");
            MgStringCollection hidden = new MgStringCollection();
            foreach (string layer in HiddenLayers)
                hidden.Add(layer);
            string definition = AcMapMapViewport.CreateResourceDefinitionXml(viewportId, (AcMapMap)maps.GetItem(MapName), hidden);

            MgResourceService resources = (MgResourceService)AcMapServiceFactory.GetService(MgServiceType.ResourceService);
            MgResourceIdentifier id = new MgResourceIdentifier("Session:" + Guid.NewGuid().ToString("N") + "//" + MapName + ".MapViewportDefinition");
            byte[] bytes = Encoding.UTF8.GetBytes(definition);
            resources.SetResource(id, new MgByteSource(bytes, bytes.Length).GetReader(), null);
            ((AcMapPrintLayoutService)AcMapPrintLayoutService.GetInstance()).CreateMapViewportFromQuadatorViewport(viewportId, resources, id,
                (MgFeatureService)AcMapServiceFactory.GetService(MgServiceType.FeatureService));
        }

        /// <summary>Takes every map off the viewport.</summary>
        protected void DetachMapsFrom(ObjectId viewportId)
        {
            MgStringCollection ids = ((AcMapPrintLayoutService)AcMapPrintLayoutService.GetInstance()).GetResourceIdsFromQuadatorViewport(viewportId);
            if (ids == null)
                return;
            MgResourceService resources = (MgResourceService)AcMapServiceFactory.GetService(MgServiceType.ResourceService);
            foreach (string id in ids)
                resources.DeleteResource(new MgResourceIdentifier(id));
        }
    }

    /// <summary>Attaches the map to a viewport of the layout, or detaches the maps from it.</summary>
    public class AttachMap : MapViewportActivity
    {
        public static DependencyProperty AttachProperty = DependencyProperty.Register("Attach", typeof(bool), typeof(AttachMap), new PropertyMetadata(true));
        public static DependencyProperty PromptToSelectViewportProperty = DependencyProperty.Register("PromptToSelectViewport", typeof(bool), typeof(AttachMap));

        public bool Attach
        {
            get { return (bool)GetValue(AttachProperty); }
            set { SetValue(AttachProperty, value); }
        }

        public bool PromptToSelectViewport
        {
            get { return (bool)GetValue(PromptToSelectViewportProperty); }
            set { SetValue(PromptToSelectViewportProperty, value); }
        }

        /// <summary>The viewport used when none is asked for: the editor's current one.</summary>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            Editor editor = Application.DocumentManager.MdiActiveDocument.Editor;
            ObjectId viewportId = editor.CurrentViewportObjectId;
            if (PromptToSelectViewport)
            {
                PromptEntityResult picked = editor.GetEntity(new PromptEntityOptions("\nSelect a viewport: "));
                if (picked.Status != PromptStatus.OK)
                    return;
                viewportId = picked.ObjectId;
            }
            if (viewportId.IsNull)
                throw new ApplicationException("No viewport is given.");
            if (Attach)
                AttachMapTo(viewportId);
            else
                DetachMapsFrom(viewportId);
        }
    }

    /// <summary>Has the CAD program draw a new viewport of the shape and shows the map in it.</summary>
    public class CreateViewport : MapViewportActivity
    {
        public enum ViewportShape { Rectangular, Polygonal }

        public static DependencyProperty ShapeProperty = DependencyProperty.Register("Shape", typeof(ViewportShape), typeof(CreateViewport));

        public ViewportShape Shape
        {
            get { return (ViewportShape)GetValue(ShapeProperty); }
            set { SetValue(ShapeProperty, value); }
        }

        /// <summary>The viewport is the entity the MVIEW command adds to the current space.</summary>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            ObjectId before = LastEntity(db);
            Autodesk.AutoCAD.Internal.Utils.Do_Cmd(Shape == ViewportShape.Polygonal ? "_.MVIEW _Polygonal" : "_.MVIEW", false, false, false, true);
            ObjectId viewportId = LastEntity(db);
            if (viewportId.IsNull || viewportId == before)
                throw new ApplicationException("No viewport was drawn.");
            AttachMapTo(viewportId);
        }

        private static ObjectId LastEntity(Database db)
        {
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                BlockTableRecord space = (BlockTableRecord)tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead);
                return space.Cast<ObjectId>().LastOrDefault();
            }
        }
    }
}
