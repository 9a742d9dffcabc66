/*
 * Declares an empty public class in the Data namespace whose only member is an internal
 * constructor, so code outside its assembly cannot create instances.
 */
using Autodesk.Windows;
using AcApp = Autodesk.AutoCAD.ApplicationServices.Application;
using AcAp = Autodesk.AutoCAD.ApplicationServices;
using AcDb = Autodesk.AutoCAD.DatabaseServices;
using AutodeskAcApp = Autodesk.AutoCAD.ApplicationServices.Application;
using AcGi = Autodesk.AutoCAD.GraphicsInterface;
using AcEd = Autodesk.AutoCAD.EditorInput;

namespace Autodesk.Aec.UI.Ribbon
{
	namespace Data
	{
        public class DataItemCollections
        {
            internal DataItemCollections()
            {
            }
        }
	}
}
