/*
 * Runs an XML import as a command. Execute passes an ImportXMLVisitor to the source item's Accept,
 * choosing the foreground or background operator mode from isForground, and stores the visitor's
 * Target afterward. Clone goes through the copy constructor, and the command offers no undo.
 */
using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Geometry;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    internal class ImportXMLCommand : Autodesk.GeoSpatialManager.GMSchemaEditor.Command
    {
        private Item _sourceItem;
        private Item _target;
        private IVisitor _visitor;

        public ImportXMLCommand(Item sourceItem)
        {
            _sourceItem = sourceItem;
            _target = null;
            _visitor = new ImportXMLVisitor();
        }

        /// <summary>
        /// Source and target are shared with the earlier command, while the visitor is duplicated
        /// through its Clone(), so each command drives its own visitor object.
        /// </summary>
        public ImportXMLCommand(ImportXMLCommand preCommand)
        {
            _sourceItem = preCommand._sourceItem;
            _target = preCommand._target;
            _visitor = preCommand._visitor.Clone();
        }

        public Autodesk.GeoSpatialManager.GMSchemaEditor.Command Clone()
        {
            Autodesk.GeoSpatialManager.GMSchemaEditor.Command command =
                        new ImportXMLCommand(this);
            return command;
        }

        public bool Execute(bool isForground, params object[] args)
        {
            bool ret = false;
            if (isForground)
            {
                ret = _sourceItem.Accept(_visitor, Autodesk.GeoSpatialManager.GMSchemaEditor.OperatorMode.EXECUTE_FOREGROUND, args);
            }
            else
            {
                ret = _sourceItem.Accept(_visitor, Autodesk.GeoSpatialManager.GMSchemaEditor.OperatorMode.EXECUTE_BACKGROUND, args);
            }
            // Captured after Accept whether or not it succeeded; before the first Execute, Target
            // is null.
            _target = _visitor.Target;

            return ret;
        }

        /// <summary>
        /// Returns false, and Undo and Redo both return false, so an import cannot be reverted
        /// through this command.
        /// </summary>
        public bool Undoable
        {
            get
            {
                return false;
            }
        }

        public bool Undo()
        {
            return false;
        }

        public bool Redo()
        {
            return false;
        }

        public Item Source
        {
            get
            {
                return _sourceItem;
            }
        }

        public Item Target
        {
            get
            {
                return _target;
            }
        }
    }
}
