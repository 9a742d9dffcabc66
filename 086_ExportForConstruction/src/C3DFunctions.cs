using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.Civil.ApplicationServices;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace ExportForConstruction
{
    /// <summary>
    /// The drawing and civil document the panel works on, taken from the active drawing.
    /// </summary>
    internal static class C3DFunctions
    {
        public static Document QuadatorDoc { get; private set; }

        public static CivilDocument CivilDoc { get; private set; }

        /// <summary>
        /// Takes the active drawing and its civil document; false when there is none.
        /// </summary>
        public static bool GetBaseObjects()
        {
            QuadatorDoc = Application.DocumentManager.MdiActiveDocument;
            CivilDoc = CivilApplication.ActiveDocument;
            return QuadatorDoc != null && CivilDoc != null;
        }
    }
}
