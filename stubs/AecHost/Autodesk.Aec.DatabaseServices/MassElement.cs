// Stand-in for the architecture add-on's mass elements and their styles
// (Autodesk.Aec.DatabaseServices): a mass element is an extrusion of a profile, centred on its
// location, a given height up; its styles are kept in a dictionary of the drawing, where a new
// drawing has a "Standard" style.
using System;
using System.Collections;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Profile = Autodesk.Aec.Geometry.Profile;

namespace Autodesk.Aec.DatabaseServices
{
    public enum ShapeType { Box = 0, Extrusion = 14 }

    [Serializable]
    public sealed class MassElementStyle : DBObject
    {
        public string Name { get; set; }
    }

    /// <summary>The mass element styles of a drawing, by name.</summary>
    public sealed class DictionaryMassElementStyle
    {
        internal const string Key = "AEC_MASS_ELEM_STYLES";

        private readonly DBDictionary dictionary;

        public DictionaryMassElementStyle(Database database)
        {
            dictionary = (DBDictionary)database.Lookup(((DBDictionary)database.Lookup(database.NamedObjectsDictionaryId.OldId)).GetAt(Key).OldId);
        }

        public IEnumerable Records
        {
            get
            {
                List<ObjectId> ids = new List<ObjectId>();
                foreach (DBDictionaryEntry entry in dictionary)
                    ids.Add(entry.Value);
                return ids;
            }
        }

        public bool Has(string name, Transaction transaction) { return dictionary.Contains(name); }

        public ObjectId GetAt(string name) { return dictionary.GetAt(name); }

        /// <summary>Puts the dictionary with its "Standard" style into a new drawing.</summary>
        internal static void AddDefaults(Database database)
        {
            DBDictionary styles = new DBDictionary();
            ((DBDictionary)database.Lookup(database.NamedObjectsDictionaryId.OldId)).SetAt(Key, styles);
            styles.SetAt("Standard", new MassElementStyle { Name = "Standard" });
        }
    }

    [Serializable]
    public sealed class MassElement : Entity
    {
        internal const string DxfName = "AEC_MASS_ELEM";

        private Matrix3d placement = Matrix3d.Identity;

        private MassElement() { }

        /// <summary>An extrusion of the profile, centred on the profile's extent, at the origin.</summary>
        public static MassElement Create(ShapeType shapeType, Profile profile)
        {
            return new MassElement { ShapeType = shapeType, Profile = profile.Centered() };
        }

        public ShapeType ShapeType { get; private set; }

        /// <summary>The outline, centred on the element's location.</summary>
        public Profile Profile { get; private set; }

        public ObjectId StyleId { get; set; }

        public double Height { get; set; }

        /// <summary>The base point of the element, where its profile's centre lies.</summary>
        public Point3d Location { get { return Point3d.Origin.TransformBy(placement); } }

        public override void TransformBy(Matrix3d transform) { placement = transform * placement; }
    }
}
