// Stand-in for the CAD program's property inspector services
// (Autodesk.AutoCAD.Internal.PropertyInspector): the display names and subtypes of object classes
// the quick-properties editor lists.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.Internal.PropertyInspector
{
    public static class ObjectPropertyManagerProperties
    {
        /// <summary>The name the Properties palette shows for an object: its class name without the prefix.</summary>
        public static string GetDisplayName(DBObject obj)
        {
            return obj == null ? null : obj.GetType().Name;
        }

        public static string GetDisplayName(ObjectId id)
        {
            return id.IsNull ? null : GetDisplayName(id.Database.Lookup(id.OldId));
        }

        /// <summary>A class may create its own sample object (its id); the stand-in's classes create none.</summary>
        public static ObjectId GiveClassChanceToCreate(RXClass rxClass, Database db, ref Entity ent, string className)
        {
            return ObjectId.Null;
        }

        /// <summary>Classes the palette never lists: the stand-in lists every class.</summary>
        public static bool ClassIsVetoed(RXClass rxClass, bool propertyContext) { return false; }

        /// <summary>The subtypes a class shows separately; the stand-in's classes have none.</summary>
        public static bool GetSubtypes(RXClass rxClass, StringCollection guids, StringCollection displayNames) { return false; }

        /// <summary>The object types that are not entities (layers, styles, ...), by display name.</summary>
        public static Dictionary<string, StringCollection> GetNonEntityObjectTypes(bool applicationTypes)
        {
            return new Dictionary<string, StringCollection>();
        }

        public static void ConvertBlkrefToXref(ObjectId blockReferenceId) { }

        /// <summary>The properties the palette shows for objects of a class (AcDbLine, ...): the class's public properties.</summary>
        public static string[] GetPropertyNames(string className)
        {
            RXClass rxClass = SystemObjects.ClassDictionary.At(className) as RXClass;
            Type type = rxClass == null ? null : typeof(DBObject).Assembly.GetType("Autodesk.AutoCAD.DatabaseServices." + className.Substring(4));
            if (type == null)
                return new string[0];
            return Array.ConvertAll(type.GetProperties(System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.DeclaredOnly), p => p.Name);
        }
    }

    public static class ObjectPropertyManagerPropertyUtility
    {
        /// <summary>Whether an object's properties can be read without adding it to a drawing: the stand-in's can.</summary>
        public static bool ObjectSupportsNonDBResidency(DBObject obj) { return obj != null; }
    }
}
