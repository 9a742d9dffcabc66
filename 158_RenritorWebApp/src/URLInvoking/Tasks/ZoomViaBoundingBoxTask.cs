/*
 * Handles a URL-invoked ZOOM task that zooms a document's map to the box enclosing a list of
 * coordinates given in BBOX. ValidateParameter returns a formatted message for missing or
 * non-numeric input, and an empty string when Execute may run. Execute bounds the x,y pairs and
 * may reproject the two box corners from a CRS code into the drawing coordinate system. It then
 * hands the four values to MapInterface.ZoomGoTo with the document connection's handle.
 */
using System.Collections.Specialized;
using Renritor.Data;
using Renritor.Forms;
using Renritor.Graphic;
using Renritor.Web.App.URLInvoking.Validation;
using Renritor.CoordinateSystem.API;
using OSGeo.MapGuide;
using Renritor.Web.App.Properties;
using System.Xml.XPath;
using System.IO;
using Renritor.Web;

namespace Renritor.Web.App.URLInvoking.Tasks
{
    public class ZoomViaBoundingBoxTask:AbstractTask
    {
        #region Constants
    
        private const string TASK_NAME = "ZOOM";

        private const string PARAMETER_CRS="CRS";
        private const string PARAMETER_BBOX="BBOX";

        #endregion

        #region Constructors
        /// <summary>
        /// Construct
        /// </summary>
        /// <param name="application"></param>
        public ZoomViaBoundingBoxTask(Application application)
            : this(application, true)
        { }

        /// <summary>
        /// Construct
        /// </summary>
        /// <param name="application"></param>
        /// <param name="registered"></param>
        public ZoomViaBoundingBoxTask(Application application, bool registered)
            : base(application)
        {
            // With registered false, RegisterSelf is skipped and the caller decides about
            // registration.
            if (registered)
            {
                this.RegisterSelf();
            }
        }
        #endregion

        #region AbstractTask members implementation
        /// <summary>
        /// <see cref="AbstractTask.Name"/>
        /// </summary>
        public override string Name
        {
            get
            {
                return ZoomViaBoundingBoxTask.TASK_NAME;
            }
        }

        /// <summary>
        /// <see cref="AbstractTask.ValidateParameter"/>
        /// </summary>
        public override string ValidateParameter(NameValueCollection parameters)
        {
            // BBOX is required. This validator reports problems by returning a message rather than
            // throwing.
            if (string.IsNullOrEmpty(parameters[ZoomViaBoundingBoxTask.PARAMETER_BBOX]))
            {
                return string.Format(
                    Renritor.Web.App.Properties.Resources.Exception_ShouldHaveOneOfParameters,
                    ZoomViaBoundingBoxTask.PARAMETER_BBOX);
            }
            // Only checks that every item is a double. The count is not checked, and Execute
            // ignores a trailing unpaired value.
            if (!StringValidations.IsList(
                parameters[ZoomViaBoundingBoxTask.PARAMETER_BBOX],
                ZoomViaBoundingBoxTask.LIST_STRING_SPLITTER, 
                StringValidations.IsDouble))
            {
                return string.Format(
                    Renritor.Web.App.Properties.Resources.Exception_WrongParameterValue,
                    parameters[ZoomViaBoundingBoxTask.PARAMETER_BBOX],
                    ZoomViaBoundingBoxTask.PARAMETER_BBOX);
            }
            return string.Empty;
        }

        /// <summary>
        /// AbstractTask.Execute
        /// </summary>
        public override bool Execute(NameValueCollection parameters)
        {
            Renritor.Forms.Document document = this.Document(parameters[PARAMETER_DOC]);
            double[] points = this.ParseDouble(
                parameters[PARAMETER_BBOX],
                ZoomViaBoundingBoxTask.LIST_STRING_SPLITTER);
            double[] bbox = new double[4];
            BoundingCube bcube = new BoundingCube();
            // Integer division pairs the values. For example, 1,5,3,2 gives (1,5) and (3,2), and a
            // box from (1,2) to (3,5); a fifth value would be dropped.
            for (int i = 0; i < points.Length / 2; i++)
            {
                bcube.UpdateBounds(new Point(points[2 * i], points[2 * i + 1]));
            }
            bbox[0] = bcube.MinX; bbox[1] = bcube.MinY;
            bbox[2] = bcube.MaxX; bbox[3] = bcube.MaxY;
            // The box is built in source coordinates first, and only its min and max corners are
            // then reprojected. The result is the transformed corners, not the box of all
            // transformed points.
            if (!string.IsNullOrEmpty(parameters[PARAMETER_CRS]))
            {
                ITransformation tf=mApplication.MapInterface.Transformations.Create(
                   mApplication.MapInterface.CoordinateSystems.CreateFromCode(parameters[ZoomViaBoundingBoxTask.PARAMETER_CRS]),
                    mApplication.MapInterface.DrawingCoordinateSystem,
                    true);
                Renritor.Graphic.Point p = new Renritor.Graphic.Point(bbox[0], bbox[1]);
                p=tf.Transform(p);
                bbox[0] = p.X; bbox[1] = p.Y;
                // p is reused for the second corner. bbox[0] and bbox[1] were already copied out,
                // so overwriting p loses nothing.
                p.X = bbox[2]; p.Y = bbox[3];
                p = tf.Transform(p);
                bbox[2] = p.X; bbox[3] = p.Y;
            }
            // Passes the values in the order stored in bbox: minX, minY, maxX, maxY.
            mApplication.MapInterface.ZoomGoTo(
                mApplication.MapInterface.GetConnectionHandle(document.Connection), 
                bbox[0], bbox[1], bbox[2], bbox[3]);
            return PASS_TO_OTHERS;
        }
        #endregion
    }
}
