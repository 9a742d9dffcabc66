using System.Collections.Generic;
using Autodesk.AutoCAD.EditorInput;

namespace Autodesk.Gis.Map.DataGrid.UI
{
    /// <summary>
    /// The rows of a layer: the features of its class. Their shapes in the drawing are drawn by the
    /// map add-on's display (native, not here): highlighting, zooming, the search-to-select and the
    /// rows of drawing objects end there.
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

        public virtual void ZoomToRowList(List<int> rows) { }

        public virtual bool SelectSearch() { return false; }

        public virtual void FeedPoint(int index) { }
    }
}
