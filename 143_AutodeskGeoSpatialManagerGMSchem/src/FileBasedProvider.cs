/*
 * A provider item backed by files. It shows as a FileBasedProviderNode, offers only the
 * DataResource.Connect command, routes visitors to VisitFileBasedProvider, and reports its format
 * string as the type name of its children.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
	public class FileBasedProvider : Provider
	{
        #region Member fields
        private string m_format;
        #endregion
        
        public override ItemTreeNode CreateTreeNode() {
            return new FileBasedProviderNode(this);
        }

        public FileBasedProvider(Item parent, string name, string desc, string format, string driver)
			: base(parent, name, desc, driver){
			m_format = format;
		}

		public override bool Accept(IVisitor visitor, OperatorMode mode, params object[] args) {
			return visitor.VisitFileBasedProvider(this, mode, args);
		}

		public override string[] EnumerateCommands() {
			return new string[] { "DataResource.Connect" };
		}

        /// <summary>
        /// Children take the type name from the format given at construction, not from a localized
        /// default.
        /// </summary>
        public override string ChildTypeName {
            get {
                return Format;
            }
        }

        public string Format {
            get {
                return m_format;
            }
        }
    }
}
