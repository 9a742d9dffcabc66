// Stand-in for the CAD program's module loader (Autodesk.AutoCAD.Runtime.DynamicLinker): the
// product's language.
using System.Globalization;

namespace Autodesk.AutoCAD.Runtime
{
    public partial class DynamicLinker
    {
        /// <summary>The language of the running product: the user's interface language.</summary>
        public int ProductLcid { get { return CultureInfo.CurrentUICulture.LCID; } }
    }
}
