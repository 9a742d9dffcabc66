/*
 * The point-cloud variant of DataGridItemList. It passes true to the base constructor, and
 * SaveToLocalData collects the PointCloud_Datum behind each row and writes them through
 * PCMDataStore. It returns false when writing fails or throws.
 */
using Autodesk.Gis.Map.PointCloud.Manager;
using System;
using System.Collections.Generic;


namespace Autodesk.Gis.Map.PointCloud.UI
{
    /// <summary>
    /// The list of point cloud items shown in the data grid.
    /// </summary>
    public class PointCloudDatumViewList : DataGridItemList
    {            
        /// <summary>
        /// Passed as the state name when way points are recorded for this list.
        /// </summary>
        public override string GetCIPStateName()
        {
            return "MAP.PointCloudManager";
        }
        public PointCloudDatumViewList(List<IDatumWrapper> list) : 
            base(list, true) { }
                
        public override bool SaveToLocalData()
        {
            bool bRet = false;
            try
            {
                PCMDataStore ds = new PCMDataStore();
                List<PointCloud_Datum> datumList = new List<PointCloud_Datum>();
                foreach (DataGridItem item in this)
                {
                    // Rows whose datum is not a PointCloud_Datum are skipped rather than failing
                    // the save.
                    PointCloud_Datum pcdatum = item._imp._datumImp.Datum as PointCloud_Datum;
                    if (pcdatum != null)
                    {
                        datumList.Add(pcdatum);
                    }
                }
                bRet = ds.WritePointCloudData(datumList); 
            }
            catch (Exception)
            {
                bRet = false;
            }
            return bRet;
        }
    }
}
