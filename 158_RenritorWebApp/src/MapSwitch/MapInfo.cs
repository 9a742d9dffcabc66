/*
 * A serializable property bag describing one map: its display model and display-model map, map
 * name and definition, units, background colour, scale code, default flag and extent values.
 */
using System;

namespace Renritor.Web.App.MapSwitch
{
    [Serializable]
    public class MapInfo
    {
        public string DisplayModelID { get; set; }
        public string DisplayModelName { get; set; }
        public string DisplayModelMapId { get; set; }
        public string DisplayModelMapName { get; set; }
        public string MapName { get; set; }
        public string MapDef { get; set; }
        public double MetersPerUnit { get; set; }
        public string UnitsType { get; set; }
        public string BgColor { get; set; }
        public string ScaleCreationCode { get; set; }
        public bool IsDefault { get; set; }
        public double[] Extents { get; set; }
    }
}
