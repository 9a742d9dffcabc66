/*
 * Exposes a survey database point row as a measured point by handing it to SurveyPoint's
 * constructor.
 */
using Autodesk.AutoCAD.Runtime;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Survey {
    using Internal;

    public class SurveyMeasuredPoint : SurveyPoint {
        /// <summary>
        /// Internal, so only code within this assembly can create measured points.
        /// </summary>
        internal SurveyMeasuredPoint(SurveyDB.SurveyPointRow pt) : base(pt) {}
    }
}
