/*
 * Forces the active AutoCAD document's editor to repaint the screen through one stateless static
 * method.
 */
using System.Windows.Forms;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Colors;

using Quadator = Autodesk.AutoCAD.ApplicationServices.Application;

namespace Renritor.Map.Gws
{
   internal class DisplayRefresher
   {
      public static void UpdateDisplay()
      {
         Document activeDocument = Quadator.DocumentManager.MdiActiveDocument;
         // With no active document the call does nothing instead of throwing.
         if (activeDocument != null)
         {
            activeDocument.Editor.UpdateScreen();
         }
      }
   }
}
