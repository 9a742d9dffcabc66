// Stand-in for the CAD program's members the plot API's drawing inspector uses: an object's extension
// dictionary, layer usage (which layers entities are on; the layout dictionary is Layouts.Workflow.cs's) and the
// open-for-write state of a record (the stand-in opens every object for write).
using System;
using System.Collections.Generic;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public abstract partial class DBObject
    {
        private ObjectId extensionDictionary;

        /// <summary>The object's own dictionary; Null until one is made.</summary>
        public ObjectId ExtensionDictionary { get { return extensionDictionary; } }

        /// <summary>Makes the object's extension dictionary where it has none.</summary>
        public void CreateExtensionDictionary()
        {
            if (extensionDictionary.IsNull)
                extensionDictionary = Database.AddObject(new DBDictionary());
        }

        /// <summary>The stand-in does not track open modes: every object can be written.</summary>
        public bool IsWriteEnabled { get { return true; } }
    }

    public sealed partial class LayerTable
    {
        /// <summary>Marks each layer used or not by whether an entity of the drawing is on it.</summary>
        public void GenerateUsageData()
        {
            HashSet<string> used = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            foreach (DBObject obj in Database.Objects)
            {
                Entity entity = obj as Entity;
                if (entity != null && !entity.IsErased)
                    used.Add(entity.Layer);
            }
            foreach (ObjectId id in this)
            {
                LayerTableRecord layer = (LayerTableRecord)Database.Lookup(id.Value);
                layer.IsUsed = used.Contains(layer.Name);
            }
        }
    }

    public sealed partial class LayerTableRecord
    {
        /// <summary>Whether the layer was in use when the table last generated its usage data.</summary>
        public bool IsUsed { get; internal set; }
    }
}
