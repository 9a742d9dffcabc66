using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Gis.Map.Platform;
using Autodesk.AutoCAD.EditorInput;

namespace Autodesk.Gis.Map.DataGrid.UI
{
    /// <summary>
    /// The rows of a layer: the features of its class. Their shapes in the drawing are drawn by the
    /// map add-on's display (native, not here): highlighting, the search-to-select and the rows of
    /// drawing objects end there; a zoom sets the current map's view on the rows' features.
    /// </summary>
    unsafe internal partial class DataViewLayer
    {
        private readonly List<RowId> m_rows = new List<RowId>();

        protected override List<RowId> Rows { get { return m_rows; } }

        public DataViewLayer(DocumentStorage rDocumentStorage, LayerDataName name)
            : this(rDocumentStorage, (QualifiedDataName)name)
        {
            m_layerName = name.Layer;
            VisibleName = name.Layer;
        }

        private char[] GetLayerName() { return m_layerName.ToCharArray(); }

        private void OnObjectDisposed()
        {
            Storage.SelSetManager.PickfirstChanged -= SelectionSetManager_PickfirstChanged;
        }

        private void DestroyIterator()
        {
            m_rows.Clear();
            m_pFeatureIterator = null;
        }

        private int GetEditEntityCount() { return 0; }

        private Autodesk.AutoCAD.DatabaseServices.Database GetAcDbDatabase()
        {
            return Storage.Document == null ? null : Storage.Document.Database;
        }

        /// <summary>The map display's highlighting of the rows' shapes (native): none here.</summary>
        private bool HighlightRowsGeometry(List<int> rowList, HighlightType highlight) { return false; }

        /// <summary>The rows of the selected drawing objects: the map display's link (native), none here.</summary>
        private List<int> GetSelectionSetIndexes(SelectionSet selection) { return new List<int>(); }

        /// <summary>The drawing's view shows the rows' features: the envelope of their geometries.</summary>
        public virtual void ZoomToRowList(List<int> rows)
        {
            var geometry = ((OSGeo.FDO.Schema.FeatureClass)Class).GeometryProperty;
            double minX = double.MaxValue, minY = double.MaxValue, maxX = double.MinValue, maxY = double.MinValue;
            foreach (int row in rows)
                using (var select = (OSGeo.FDO.Commands.Feature.ISelect)Session.CreateCommand(OSGeo.FDO.Commands.CommandType.CommandType_Select))
                {
                    select.SetFeatureClassName(Class.QualifiedName);
                    select.Filter = IdentityFilter(RowAt(row));
                    using (var reader = select.Execute())
                        while (reader.ReadNext() && !reader.IsNull(geometry.Name))
                        {
                            var e = new OSGeo.FDO.Geometry.FgfGeometryFactory().CreateGeometryFromFgf(reader.GetGeometry(geometry.Name)).Envelope;
                            minX = Math.Min(minX, e.MinX); minY = Math.Min(minY, e.MinY); maxX = Math.Max(maxX, e.MaxX); maxY = Math.Max(maxY, e.MaxY);
                        }
                }
            // A point (or points at one place) is shown with the extent of its layer over the root of their count
            // around it, as the survey's zoom to points does.
            AcMapLayer layer = AcMapMap.GetCurrentMap().GetLayers().Cast<AcMapLayer>().FirstOrDefault(l => l.Name == m_layerName);
            if (minX == maxX && minY == maxY && layer != null)
            {
                OSGeo.MapGuide.MgEnvelope extent = layer.GetExtents();
                double dx = extent.Width / Math.Sqrt(rows.Count), dy = extent.Height / Math.Sqrt(rows.Count);
                minX -= dx; minY -= dy; maxX += dx; maxY += dy;
            }
            if (minX <= maxX)
                AcMapMap.GetCurrentMap().ZoomToExtent(new OSGeo.MapGuide.MgEnvelope(minX, minY, maxX, maxY));
        }

        public virtual bool SelectSearch() { return false; }

        public virtual void FeedPoint(int index) { }
    }
}
