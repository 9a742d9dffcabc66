using System.Text;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// The class represents schema file.
    /// One schema file have many schemas (by parent schema file node)
    /// you can create a schema or delete a schema.
    /// In this section, the class is a container of schema.
    /// </summary>
    public class SchemaFile : Item
    {
        /// <summary>
        /// constructor.
        /// </summary>
        /// <param name="name"></param>
        /// <param name="desc"></param>
        public SchemaFile(Item parent, string name, string desc, string path, bool created)
            : base(parent, name, desc, created)
        {
            // This is the path of the XML file the schemas are written to on save.
            this.fullPath = path;
        }
        /// <summary>
        /// private field fullPath
        /// </summary>
        string fullPath;
        /// <summary>
        /// create tree nodes
        /// </summary>
        /// <returns></returns>
        public override ItemTreeNode CreateTreeNode()
        {
            return new SchemaFileNode(this);
        }
        /// <summary>
        /// accept visitor.
        /// use visitor pattern
        /// </summary>
        /// <param name="visitor"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public override bool Accept(IVisitor visitor, OperatorMode mode, params object[] args)
        {
            return visitor.VisitSchemaFile(this, mode, args);
        }
        /// <summary>
        /// Enumerate commands a schema file supports
        /// In commited status, It supports New Schema Command, delete SchemaFile Command
        /// In cascading modified status, It supports New Schema Command, delete SchemaFile Command, commit SchemaFile Command.
        /// </summary>
        /// <returns></returns>
        public override string[] EnumerateCommands()
        {
           // "SF.Save" is offered only while this file or something beneath it has unsaved
           // changes.
           if (!IsCascadModified)
            {
                return new string[] { 
                    "Schema.New", "SF.Delete" 
                };
            }
            else
            {
                return new string[] { 
                    "Schema.New", "SF.Delete", "SF.Save"  
                };
            }
        }
        /// <summary>
        /// trivial stuff
        /// </summary>
        public override string ChildTypeName
        {
            get
            {
                return LocalizedStrings.GetString("Default.SchemaName");
            }
        }
        /// <summary>
        /// get\set full Xml path
        /// </summary>
        public string Path
        {
            get {
                return fullPath; 
            }
            set 
            {
                fullPath = value;
            }
        }
    }
}
