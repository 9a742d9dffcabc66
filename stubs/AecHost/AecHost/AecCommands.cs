// Stand-in for what a user of the architecture add-on draws and sets on screen, as a host command:
// AECOBJECT makes an architecture object (wall, curtain wall, slab, slab edge style) with the
// properties the following lines give.
using System;
using System.Globalization;
using System.Linq;
using System.Reflection;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;

namespace AecHost
{
    internal sealed class AecCommands
    {
        private static Database Database { get { return Application.DocumentManager.MdiActiveDocument.Database; } }

        /// <summary>The object's class name, then Property=value lines until an empty line (ids as
        /// handles, Part.Property=value for a part of it); Part.List+=Property:value;... adds an item
        /// to a list (a slab face's Edges). An entity goes into model space; its handle is shown.</summary>
        [CommandMethod("AECHOST", "AECOBJECT", CommandFlags.Modal)]
        public void AecObject()
        {
            string typeName = CadHost.Host.Ask("Type: ");
            if (typeName == null)
                return;
            Type type = typeof(AecCommands).Assembly.GetTypes().First(t => t.IsPublic && !t.IsAbstract && typeof(DBObject).IsAssignableFrom(t) && (t.Name == typeName || t.FullName == typeName));
            DBObject obj = (DBObject)Activator.CreateInstance(type, true);
            ObjectId id = obj is Entity
                ? ((BlockTableRecord)Database.Lookup(SymbolUtilityServices.GetBlockModelSpaceId(Database).OldId)).AppendEntity((Entity)obj)
                : Database.AddObject(obj);
            string line;
            while (!string.IsNullOrEmpty(line = CadHost.Host.Ask("Property=value: ")))
            {
                int equals = line.IndexOf('=');
                string path = line.Substring(0, equals).Trim(), value = line.Substring(equals + 1).Trim();
                if (path.EndsWith("+"))
                {
                    string[] names = path.TrimEnd('+').Split('.');
                    object owner = names.Take(names.Length - 1).Aggregate((object)obj, (o, n) => o.GetType().GetProperty(n).GetValue(o, null));
                    System.Collections.IList list = (System.Collections.IList)owner.GetType().GetField(names.Last(), BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic).GetValue(owner);
                    object item = Activator.CreateInstance(list.GetType().GetGenericArguments()[0], true);
                    foreach (string pair in value.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
                        Set(item, pair.Substring(0, pair.IndexOf(':')).Trim(), pair.Substring(pair.IndexOf(':') + 1).Trim());
                    list.Add(item);
                }
                else
                    Set(obj, path, value);
            }
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("{0} {1}\n", type.Name, id.Handle);
        }

        private static void Set(object target, string path, string value)
        {
            string[] names = path.Split('.');
            for (int i = 0; i < names.Length - 1; i++)
                target = target.GetType().GetProperty(names[i]).GetValue(target, null);
            PropertyInfo property = target.GetType().GetProperty(names.Last());
            object converted = property.PropertyType == typeof(ObjectId)
                ? Database.GetObjectId(false, new Handle(long.Parse(value, NumberStyles.HexNumber)), 0)
                : Convert.ChangeType(value, property.PropertyType, CultureInfo.InvariantCulture);
            property.GetSetMethod(true).Invoke(target, new[] { converted });
        }
    }
}
