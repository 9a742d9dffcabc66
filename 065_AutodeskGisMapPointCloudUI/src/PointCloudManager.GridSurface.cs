/*
 * Saves the grid-surface rows of a data grid list to the local data store. SaveToLocalData goes
 * through every row and takes the grid-surface datum from the row's wrapper. Standalone rows whose
 * wrapper has no grid creation parameters yet get them built from the row first. The collected
 * list is then passed to a single PCMDataStore write. GetCIPStateName returns a fixed state name
 * for this list.
 */
using System.Collections.Generic;
using Autodesk.Gis.Map.ObjectData;
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.Gis.Map.Utilities;
using System.Windows;
using Autodesk.Gis.Map.Constants;
using Autodesk.Gis.Map.PointCloud.Manager;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    public class GridSurfaceDatumViewList : DataGridItemList
    {
        public override string GetCIPStateName()
        {
            return "MAP.GridSurface";
        }

        public GridSurfaceDatumViewList(List<IDatumWrapper> list) : base(list, false) { }

        public override bool SaveToLocalData()
        {
            bool bSave = false;
            // An exception from any wrapper, parameter setup or the store write is caught, and the
            // method returns false instead of passing the exception on.
            try
            {
                PCMDataStore datastore = new PCMDataStore();

                List<Autodesk.Gis.Map.PointCloud.Manager.GridSurface_Datum> listGSData = new List<Autodesk.Gis.Map.PointCloud.Manager.GridSurface_Datum>();
                foreach (DataGridItem item in this)
                {
                    DatumWrapper_GridSurface tempWrapper = item._imp._datumImp as DatumWrapper_GridSurface;
                    // Rows inside a group skip this step. A standalone wrapper that is already
                    // initialized keeps its parameters. Only a standalone row with nothing set yet
                    // gets parameters derived from its row values.
                    if ((!item.IsFileInGroup) && (!tempWrapper.HasGridParamsInitialized))
                    {
                        tempWrapper.InitGridCreateParams(item);
                    }
                    listGSData.Add(tempWrapper.Datum as Autodesk.Gis.Map.PointCloud.Manager.GridSurface_Datum);
                }

                // The store receives the whole list in one call, and its boolean result becomes
                // the method's result.
                bSave = datastore.WriteGridSurfaceData(listGSData);
            }
            catch (Exception ex)
            {
                bSave = false;
            }
            return bSave;
        }
    }
}
