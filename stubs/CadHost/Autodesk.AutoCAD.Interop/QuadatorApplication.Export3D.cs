// Stand-in for the CAD program's COM automation application: GetInterfaceObject makes an add-on's
// automation object by its ProgId (the stand-in class carrying a ProgId attribute of that name; a
// trailing version such as ".9.0" need not match).
using System;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;

namespace Autodesk.AutoCAD.Interop
{
    public partial class QuadatorApplication
    {
        public object GetInterfaceObject(string progId)
        {
            string wanted = Unversioned(progId);
            foreach (System.Reflection.Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
            {
                Type[] types;
                try { types = assembly.GetTypes(); }
                catch (System.Reflection.ReflectionTypeLoadException e) { types = e.Types.Where(t => t != null).ToArray(); }
                foreach (Type type in types)
                    foreach (ProgIdAttribute attribute in type.GetCustomAttributes(typeof(ProgIdAttribute), false))
                        if (string.Equals(Unversioned(attribute.Value), wanted, StringComparison.OrdinalIgnoreCase))
                            return Activator.CreateInstance(type, true);
            }
            throw new COMException("Problem in loading application", unchecked((int)0x800401F3));
        }

        private static string Unversioned(string progId) { return Regex.Replace(progId, @"(\.\d+)+$", ""); }
    }
}
