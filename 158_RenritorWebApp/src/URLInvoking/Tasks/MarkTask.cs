/*
 * Handles a URL-invoked task named MARK that marks or unmarks a list of x,y points on a document's
 * map and, by default, zooms to them. ValidateParameter is meant to run before Execute. It throws
 * URLInvokingException on bad input and returns an empty string otherwise, so Execute parses
 * POINTS, TOLERANCE and ZOOMTO without checks of its own. Execute may reproject the points from a
 * CRS code into the drawing coordinate system, then uses those same values both for marking and
 * for the zoom bounds.
 */
using System;
using System.Collections.Specialized;
using Renritor.Forms;
using Renritor.Data;
using Renritor.Graphic;
using Renritor.Web.App.URLInvoking.Validation;
using Renritor.CoordinateSystem.API;
using OSGeo.MapGuide;

namespace Renritor.Web.App.URLInvoking.Tasks
{
    /// <summary>
    /// 标注任务
    /// </summary>
    public class MarkTask : AbstractTask
    {
        #region Constants

        private const string TASK_NAME = "MARK";

        private const string PARAMETER_CRS = "CRS";
        private const string PARAMETER_POINTS = "POINTS";
        private const string PARAMETER_ZOOMTO = "ZOOMTO";
        private const string PARAMETER_MARKING = "MARKING";
        private const string PARAMETER_TOLERANCE = "TOLERANCE";

        /// <summary>
        /// These are the accepted MARKING values. Input is upper-cased before the comparison, so
        /// 'on' and 'Off' also pass.
        /// </summary>
        private const string MARKING_ON = "ON";
        private const string MARKING_OFF = "OFF";

        #endregion

        #region Constructors
        /// <summary>
        /// 构造
        /// </summary>
        /// <param name="application"></param>
        public MarkTask(Application application)
            : this(application, true)
        { }

        /// <summary>
        /// 构造
        /// </summary>
        /// <param name="application"></param>
        /// <param name="registered"></param>
        public MarkTask(Application application, bool registered) : base(application)
        {
            // With registered false, the instance is built without calling RegisterSelf, and the
            // caller decides whether to register it.
            if (registered)
            {
                this.RegisterSelf();
            }
        }
        #endregion

        #region Abstract members implement
        /// <summary>
        /// <see cref="AbstractTask.Name"/>
        /// </summary>
        public override string Name
        {
            get
            {
                return MarkTask.TASK_NAME;
            }
        }

        /// <summary>
        /// <see cref="AbstractTask.ValidateParameter"/>
        /// </summary>
        public override string ValidateParameter(NameValueCollection parameters)
        {
            // POINTS is the only required parameter. An absent or empty value throws here instead
            // of returning a message.
            if (string.IsNullOrEmpty(parameters[MarkTask.PARAMETER_POINTS]))
            {
                throw new URLInvoking.URLInvokingException(
                    string.Format(
                    Properties.Resources.Exception_ShouldHaveParameters,
                    MarkTask.PARAMETER_POINTS));
            }
            // POINTS must be a LIST_STRING_SPLITTER-separated list of doubles with an even count,
            // because Execute reads it as x,y pairs. For example, three numbers fail and four
            // pass.
            if (!StringValidations.IsList(
                parameters[MarkTask.PARAMETER_POINTS],
                MarkTask.LIST_STRING_SPLITTER, 
                StringValidations.IsDouble)
                || this.ParseDouble(parameters[MarkTask.PARAMETER_POINTS], MarkTask.LIST_STRING_SPLITTER).Length % 2 != 0)
            {
                throw new URLInvoking.URLInvokingException(
                    string.Format(
                    Properties.Resources.Exception_WrongParameterValue,
                    parameters[MarkTask.PARAMETER_POINTS],
                    MarkTask.PARAMETER_POINTS));
            }
            // ZOOMTO may be absent. If present, it must pass IsBool, because Execute feeds it to
            // bool.Parse.
            if (!StringValidations.IsEmptyOrValid(parameters[MarkTask.PARAMETER_ZOOMTO], StringValidations.IsBool))
            {
                throw new URLInvoking.URLInvokingException(
                    string.Format(
                    Properties.Resources.Exception_WrongParameterValue,
                    parameters[MarkTask.PARAMETER_ZOOMTO],
                    MarkTask.PARAMETER_ZOOMTO));
            }
            // MARKING may be absent. Any value other than ON or OFF, in any case, is rejected.
            if (!string.IsNullOrEmpty(parameters[MarkTask.PARAMETER_MARKING]))
            {
                string markingType = parameters[MarkTask.PARAMETER_MARKING].ToUpper();
                if (!(markingType.Equals(MarkTask.MARKING_ON)
                   || markingType.Equals(MarkTask.MARKING_OFF)))
                {
                    throw new URLInvoking.URLInvokingException(
                        string.Format(
                        Properties.Resources.Exception_WrongParameterValue,
                        parameters[MarkTask.PARAMETER_MARKING],
                        MarkTask.PARAMETER_MARKING));
                }
            }
            // TOLERANCE may be absent. If given, it must be a double, because Execute passes it to
            // double.Parse when unmarking.
            if (!StringValidations.IsEmptyOrValid(parameters[MarkTask.PARAMETER_TOLERANCE], StringValidations.IsDouble))
            {
                throw new URLInvoking.URLInvokingException(
                    string.Format(
                    Properties.Resources.Exception_WrongParameterValue,
                    parameters[MarkTask.PARAMETER_TOLERANCE],
                    MarkTask.PARAMETER_TOLERANCE));
            }
            // An empty string signals success. Every failure above leaves by exception.
            return string.Empty;
        }

        /// <summary>
        /// <see cref="AbstractTask.Execute"/>
        /// </summary>
        public override bool Execute(NameValueCollection parameters)
        {
            Renritor.Forms.Document document = this.Document(parameters[PARAMETER_DOC]);
            double[] points = this.ParseDouble(parameters[MarkTask.PARAMETER_POINTS], MarkTask.LIST_STRING_SPLITTER);
            // CRS is optional. Without it, the points are taken as already being in the drawing
            // coordinate system.
            if (!string.IsNullOrEmpty(parameters[MarkTask.PARAMETER_CRS]))
            {
                // Builds one transformation from the coordinate system named by the CRS code to
                // the drawing coordinate system, and reuses it for every pair.
                ITransformation tf = mApplication.MapInterface.Transformations.Create(
                     mApplication.MapInterface.CoordinateSystems.CreateFromCode(parameters[MarkTask.PARAMETER_CRS]),
                     mApplication.MapInterface.DrawingCoordinateSystem,
                     true);
                Renritor.Graphic.Point p = new Renritor.Graphic.Point();
                // The loop runs Length/2 times, once per x,y pair (validation refuses an odd count).
                for (int i = 0; i < points.Length/2; i++)
                {
                    p.X = points[2 * i]; p.Y = points[2 * i + 1];
                    // The result of Transform is assigned back to p and its coordinates overwrite
                    // the original pair in points. Marking and zoom below therefore work in
                    // drawing coordinates.
                    p = tf.Transform(p);
                    points[2 * i] = p.X; points[2 * i + 1] = p.Y;
                }
            }
            // Starts from the static default. Only an explicit ON or OFF overrides it, so an
            // absent MARKING keeps DEFAULT_MARK.
            bool marking = MarkTask.DEFAULT_MARK;
            // pm stays empty when MARKING is absent. An empty pm matches neither constant, and
            // ToUpper is never called on null.
            string pm = string.Empty;
            if (!string.IsNullOrEmpty(parameters[PARAMETER_MARKING]))
            {
                pm = parameters[PARAMETER_MARKING].ToUpper();
            }
            if (pm.Equals(MARKING_ON))
            {
                marking = true;
            }
            if (pm.Equals(MARKING_OFF))
            {
                marking = false;
            }
            if (marking)
            {
                // Marks every point pair through MapInterface, using the document connection's
                // handle and an empty string as the last argument.
                mApplication.MapInterface.MarkPoints(
                    mApplication.MapInterface.GetConnectionHandle(document.Connection),
                    points, string.Empty);
            }
            else
            {
                // Unmarking needs a tolerance: TOLERANCE if given, otherwise DEFAULT_TOLERANCE,
                // which starts at 10.
                double tolerance = MarkTask.DEFAULT_TOLERANCE;
                if (!string.IsNullOrEmpty(parameters[PARAMETER_TOLERANCE]))
                {
                    tolerance = double.Parse(parameters[PARAMETER_TOLERANCE]);
                }
                mApplication.MapInterface.UnmarkPoints(
                    mApplication.MapInterface.GetConnectionHandle(document.Connection),
                    points, tolerance);
            }
            // Zoom is on by default. Only an explicit false in ZOOMTO skips it.
            if (string.IsNullOrEmpty(parameters[PARAMETER_ZOOMTO])
                || bool.Parse(parameters[PARAMETER_ZOOMTO]))
            {
                // Example: points 1,2,3,5 give the pairs (1,2) and (3,5), so the map zooms from
                // corner (1,2) to (3,5). The z value is fixed at 0.
                BoundingCube bounds = new BoundingCube();
                for (int i = 0; i < points.Length / 2; i++)
                {
                    bounds.UpdateBounds(points[2 * i], points[2 * i + 1], 0d);
                }
                document.Map.ZoomGoTo(new Renritor.Graphic.Point(bounds.MinX, bounds.MinY), new Point(bounds.MaxX, bounds.MaxY));
            }
            return PASS_TO_OTHERS;
        }
        #endregion

        #region Default values

        /// <summary>
        /// 缺省
        /// </summary>
        public static bool DEFAULT_MARK = true;
        /// <summary>
        /// 缺省阀值
        /// </summary>
        public static double DEFAULT_TOLERANCE = 10;

        #endregion
    }
}
