/*
 * Represents a relational database provider item in the tree. It keeps a vendor name, reports that
 * name as the type name of its children, offers a single connect command and dispatches visitors
 * to VisitRDBMSProvider.
 */
using System;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// RDBMSProvider is a class that implements for all RDBMS providers
    /// </summary>
    public class RDBMSProvider : Provider
    {
        public const String OracleVendor = "Oracle";
        private string m_vendor;

        public override ItemTreeNode CreateTreeNode()
        {
            return new RDBMSProviderNode(this);
        }
       
        /// <summary>
        /// name, desc and driver go to the base Provider; only vendor is stored here, and nothing
        /// checks it for null.
        /// </summary>
        public RDBMSProvider(Item parent, string name, string desc, string vendor, string driver):
            base(parent, name, desc, driver)
        {
            m_vendor = vendor;
        }


        public override bool Accept(IVisitor visitor, OperatorMode mode, params object[] args)
        {
            return visitor.VisitRDBMSProvider(this, mode, args);
        }

        /// <summary>
        /// Returns a fresh one-element array on each call, so a caller may change it without
        /// affecting later calls.
        /// </summary>
        public override String[] EnumerateCommands()
        {
            String[] commands = new String[1];

            commands[0] = "DataResource.Connect";

            return commands;
        }

        public override string ChildTypeName
        {
            get
            {
                return Vendor;
            }
        }

        public string Vendor
        {
            get
            {
                return m_vendor;
            }

        }
    }

}
