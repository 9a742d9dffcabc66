/*
 * Holds one Renritor geometry in a private field and hands it out read-only through Polygon. The
 * class does no conversion itself and offers no way to set the field from outside.
 */
using Renritor.GeometryConverter.API;
using Renritor.Graphic;
using ApiGeometry = Renritor.Graphic.Geometry;
using Quadator = Autodesk.AutoCAD;
using QuadatorExceptionServices=Autodesk.AutoCAD.ExceptionServices;
using QuadatorDBServices = Autodesk.AutoCAD.DatabaseServices;
using QuadatorGeometry = Autodesk.AutoCAD.Geometry;
using QuadatorEntity=Autodesk.AutoCAD.DatabaseServices.Entity;
using QuadatorPolyline=Autodesk.AutoCAD.DatabaseServices.Polyline;
using QuadatorPolyline3d = Autodesk.AutoCAD.DatabaseServices.Polyline3d;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.DatabaseServices;
namespace Renritor.GeometryConverter.AutoCAD
{
    public class MPolygonConverter
    {
        /// <summary>
        /// Declared as the general geometry type, so Polygon may return any kind of geometry.
        /// </summary>
        private ApiGeometry m_Polygon;

        public Renritor.Graphic.Geometry Polygon
        {
            get { return this.m_Polygon; }
        }
    }
}
