/*
 * Holds a geometry-type selection as an integer bit set and formats it for display. ToString reads
 * bit 0 as point, bit 1 as curve, bit 2 as surface and bit 3 as solid. The default constructor
 * picks its starting mask from the current provider type, while the other constructor and the
 * Types property take any integer as given.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Text;
using OSGeo.FDO.Schema;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /********************************************************************/
    /// class representing geometric property type and convinience methods
    /// to perform bitmask operation
    /********************************************************************/
    public class CompositeGeometryType
    {
        int types;

        public CompositeGeometryType()
        {
            // For an SHP provider the default is curve alone; for any other provider it is the
            // point, curve and surface flags added together, which equals their bitwise union
            // because each is a separate flag.
            types = SchemaEditorForm.ProviderType == 
                SchemaEditorForm.FdoProviderType.Shp ? 
                    (int)GeometricType.GeometricType_Curve :
                    (int)GeometricType.GeometricType_Point + (int)GeometricType.GeometricType_Curve + (int)GeometricType.GeometricType_Surface;
        }

        public CompositeGeometryType(int types)
        {
            this.types = types;
        }

        public int Types
        {
            get { return types; }
            set { types = value; }
        }

        public override string ToString()
        {
            // Only masks 1 to 15 fit the four known bits, so zero, negative and higher values are
            // printed as invalid.
            if (types >= 1 && types <= 15)
            {
                List<String> stringList = new List<string>(new string[] { LocalizedStrings.GetString("GeomList.Point"), 
                    LocalizedStrings.GetString("GeomList.Curve"), 
                    LocalizedStrings.GetString("GeomList.Surface"), 
                    LocalizedStrings.GetString("GeomList.Solid") });

                List<String> tmpList = new List<string>();
                for (int i = 0; i < stringList.Count; i++)
                {
                    // Bit i is tested as 2 to the power i; for example types 5 passes for i 0 and
                    // 2 and gives "5 (Point+Surface)" with the localized names.
                    if ((types & (int)Math.Pow(2, i)) != 0)
                        tmpList.Add(stringList[i]);
                }

                string result = tmpList[0];
                for (int i = 1; i < tmpList.Count; i++)
                {
                    result = result + "+" + tmpList[i];
                }
                return string.Format("{0} ({1})", types, result);
            }
            else
                return string.Format("{0} (Invalid Types)", types);
        }
    }

}
