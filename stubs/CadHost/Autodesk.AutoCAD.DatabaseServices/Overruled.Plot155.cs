// Stand-in for the CAD program's members the plot API's map block overrules and hatch backgrounds
// use: the hatch entity, an object id's erased state, id collections copied to arrays, a drawable's
// object id and an overrule's extended data filter.
using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.AutoCAD.DatabaseServices
{
    /// <summary>A filled area; the stand-in keeps only what entities keep.</summary>
    [Serializable]
    public sealed class Hatch : Entity
    {
    }

    public partial struct ObjectId
    {
        /// <summary>Whether the object is erased (a null or unknown id counts as erased).</summary>
        public bool IsErased
        {
            get
            {
                DBObject obj = database == null ? null : database.Lookup(handle);
                return obj == null || obj.IsErased;
            }
        }

        /// <summary>Whether the object or (for an entity) the block it is drawn in is erased.</summary>
        public bool IsEffectivelyErased
        {
            get { return IsErased; }
        }
    }

    public partial class ObjectIdCollection
    {
        public void CopyTo(ObjectId[] array, int index)
        {
            ids.CopyTo(array, index);
        }

        public bool Contains(ObjectId value)
        {
            return ids.Contains(value);
        }
    }
}

namespace Autodesk.AutoCAD.GraphicsInterface
{
    public abstract partial class Drawable
    {
        /// <summary>The id of the database object drawn; Null for a drawable that is no such object.</summary>
        public ObjectId ObjectId
        {
            get
            {
                DBObject obj = this as DBObject;
                return obj == null ? ObjectId.Null : obj.ObjectId;
            }
        }
    }
}
