/*
 * A tree item that holds schema files. It displays as a SchemaFileHomeNode, offers the single
 * SF.New command, routes visitors to VisitSchemaFileHome, and names new children with the
 * localized Default.GeospatialSchemaName string.
 */
using System.Xml.Xsl;
using System.Text;
using OSGeo.FDO.Connections;
using Autodesk.Gis.Fdo.Providers.Oracle.Overrides;
using OSGeo.FDO.Providers.MySQL.Overrides;
using Autodesk.Gis.Fdo.Providers.SQLServer.Overrides;
using OSGeo.FDO.Providers.SQLServerSpatial.Overrides;
using OSGeo.FDO.Providers.Rdbms.Overrides;
using OSGeo.FDO.Connections.Capabilities;
using OSGeo.FDO.Schema;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class SchemaFileHome: Item {

        
        #region Public methods

        public override ItemTreeNode CreateTreeNode() {
            return new SchemaFileHomeNode(this);
        }

        public SchemaFileHome(Item parent, string name, string desc)
            : base(parent, name, desc, "", true) {
        }

        public override string[] EnumerateCommands() {
            return new string[]{
                "SF.New"
            };
        }

        public override bool Accept(IVisitor visitor, OperatorMode mode, params object[] args) {
            return visitor.VisitSchemaFileHome(this, mode, args);
        }

        public override string ChildTypeName{
            get{
                // If that resource key is missing, LocalizedStrings returns an empty string, so
                // the child type name would be blank.
                return LocalizedStrings.GetString("Default.GeospatialSchemaName");
            }
        }

        #endregion

    }
}
