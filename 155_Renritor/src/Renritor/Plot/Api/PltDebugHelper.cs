/*
 * Debug-only assertion and tracing hooks for the plot code. Each method carries
 * Conditional("DEBUG"), so the compiler removes every call, including evaluation of its arguments,
 * from any build of the calling code that does not define DEBUG. That attribute is also why all of
 * these methods must return void.
 */
using System;
using System.Diagnostics;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Gis.Map;

namespace Renritor.Plot.Api
{
    public class PltDebugHelper
    {
        [Conditional("DEBUG")]
        public static void AssertRuntimeException(Autodesk.AutoCAD.Runtime.Exception runtimeEx)
        {
            
        }

        [Conditional("DEBUG")]
        public static void AssertSystemException(System.Exception systemEx)
        {
            
        }

        /// <summary>
        /// The two overloads let either a single id or a whole ObjectIdCollection be checked.
        /// </summary>
        [Conditional("DEBUG")]
        public static void AssertNotOpen(Autodesk.AutoCAD.DatabaseServices.TransactionManager transactionManager, ObjectId objectId)
        {
            
        }

        [Conditional("DEBUG")]
        public static void AssertNotOpen(Autodesk.AutoCAD.DatabaseServices.TransactionManager transactionManager, ObjectIdCollection idCollection)
        {
            
        }

        [Conditional("DEBUG")]
        public static void AddToDatabase(Database database, Point3d point)
        {
            
        }

        [Conditional("DEBUG")]
        public static void DebugOut(string debugMessage)
        {
            
        }
        
    }
}
