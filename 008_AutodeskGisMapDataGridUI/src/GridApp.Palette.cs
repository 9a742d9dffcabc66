using System;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Windows;
using Autodesk.Gis.Map.Platform;
using Quadator = Autodesk.AutoCAD.ApplicationServices.Application;

namespace Autodesk.Gis.Map.DataGrid.UI
{
    /// <summary>The plug-in's start and end: the grid's palette set, its form and the drawing events.</summary>
    public partial class GridApp
    {
        public void Initialize()
        {
            m_pForm = new GridForm();
            // The palette's control is made with the palette (its Load empties the grid once).
            m_pForm.CreateControl();
            m_ps = new PaletteSet(GetGridResString("StringMapDataGridPaletteName"), new Guid("5D7C59B2-2F4B-4F61-9E0B-3C1D0A8C2E11"));
            m_ps.MinimumSize = new System.Drawing.Size(m_knMinPaletteWidth, m_knMinPaletteHeight);
            m_ps.AddVisual(GetGridResString("StringMapDataGridPaletteName"), m_pForm);
            m_pForm.PaletteSet = m_ps;
            Quadator.DocumentManager.DocumentActivated += OnDocumentActivated;
            Quadator.DocumentManager.DocumentToBeDestroyed += OnDocumentToBeDestroyed;
            SetFormStorage(GetCreateCurrentStorage());
        }

        public void Terminate()
        {
            Quadator.DocumentManager.DocumentActivated -= OnDocumentActivated;
            Quadator.DocumentManager.DocumentToBeDestroyed -= OnDocumentToBeDestroyed;
            foreach (DocumentStorage storage in m_dictDocStorage.Values)
                storage.Dispose();
            m_dictDocStorage.Clear();
            if (m_pForm != null)
                m_pForm.Dispose();
            m_pForm = null;
            m_ps = null;
        }

        private static void ShowPalette()
        {
            m_ps.Visible = true;
        }

        /// <summary>
        /// The map layer of the pickfirst selection's first object (none without a selection, or for an
        /// object no map layer drew): the feature entity service's layer of the entity.
        /// </summary>
        private static string GetPickfirstLayer()
        {
            PromptSelectionResult result = Quadator.DocumentManager.MdiActiveDocument.Editor.SelectImplied();
            if (result.Status != PromptStatus.OK || result.Value == null || result.Value.Count == 0)
                return null;
            Autodesk.AutoCAD.DatabaseServices.ObjectId id = result.Value.GetObjectIds()[0];
            AcMapLayer layer = Autodesk.Gis.Map.Platform.Interop.AcMapFeatureEntityService.GetLayer(id);
            return layer == null ? null : layer.Name;
        }
    }
}
