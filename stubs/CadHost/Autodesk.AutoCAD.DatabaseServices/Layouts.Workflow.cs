// Stand-in for the CAD program's layouts as the map workflow's root activity (138) reads them: the
// drawing's layout dictionary (ACAD_LAYOUT in the named-object dictionary, made with the model
// layout and the first paper space layout when first asked for), each layout's name, and a
// dictionary entry read as a plain key/value entry.
using System.Collections;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class Database
    {
        public ObjectId LayoutDictionaryId
        {
            get
            {
                var named = (DBDictionary)Lookup(NamedObjectsHandle);
                if (named.Contains("ACAD_LAYOUT"))
                    return named.GetAt("ACAD_LAYOUT");
                var layouts = new DBDictionary();
                ObjectId id = named.SetAt("ACAD_LAYOUT", layouts);
                layouts.SetAt("Model", new Layout { LayoutName = "Model" });
                layouts.SetAt("Layout1", new Layout { LayoutName = "Layout1" });
                return id;
            }
        }
    }

    public sealed partial class Layout
    {
        public string LayoutName { get; set; }
    }

    public partial struct DBDictionaryEntry
    {
        public static explicit operator DictionaryEntry(DBDictionaryEntry entry) { return new DictionaryEntry(entry.Key, entry.Value); }
    }
}
