// Stand-in for the civil add-on's base classes of its drawing objects
// (Autodesk.Civil.DatabaseServices.Entity and DBObject): a name and a style.
using System;
using System.Linq;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Civil.DatabaseServices.Styles;
using ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.Civil.DatabaseServices
{
    [Serializable]
    public abstract class Entity : Autodesk.AutoCAD.DatabaseServices.Entity
    {
        public string Name { get; set; } = "";

        public ObjectId StyleId { get; set; }

        /// <summary>Setting it looks the style up by name among the styles of the current one's kind.</summary>
        public string StyleName
        {
            get { return StyleId.IsNull ? "" : CivilHost.Objects.Get<StyleBase>(StyleId).Name; }
            set
            {
                Type kind = StyleId.IsNull ? typeof(StyleBase) : CivilHost.Objects.Get<StyleBase>(StyleId).GetType();
                StyleBase style = CivilHost.Objects.All<StyleBase>(Database).FirstOrDefault(s => kind.IsInstanceOfType(s) && s.Name == value);
                if (style == null)
                    throw new ArgumentException("No style named " + value);
                StyleId = style.ObjectId;
            }
        }

        /// <summary>Whether the object is a data shortcut reference to another drawing's object.</summary>
        public bool IsReferenceObject { get; internal set; }

        /// <summary>The profile or section view this object is a projection into (none for the object itself).</summary>
        internal ObjectId ProjectionViewId { get; set; }
    }

    [Serializable]
    public abstract class DBObject : Autodesk.AutoCAD.DatabaseServices.DBObject
    {
        public string Name { get; set; } = "";
    }
}
