using System;
using System.Text;

namespace Autodesk.Gis.Map.Survey.ImportExport
{
    /// <summary>
    /// Base class for points that are created from importer
    /// </summary>
    public abstract class SurveyBasePointIo : SurveyIoObject
    {
        #region Constructors

        /// <summary>
        /// This constructor is called by derived classes to create underlined Survey object.
        /// </summary>
        /// <param name="type">Type of survey object.</param>
        public SurveyBasePointIo(SurveyObjectType type)
            : base(type)
        { }

        /// <summary>
        /// The method is called by derived classes to create underlined #Autodesk.Gis.Map.Survey.Survey
        /// object.
        /// </summary>
        /// <param name="type">Type of survey object.</param> 
        /// <param name="readOnly">
        /// Indicates the state of access to the editor properties (the annotation object doesn't have write 
        /// properties).
        /// </param> 
        public SurveyBasePointIo(SurveyObjectType type, bool readOnly)
            : base(type, readOnly)
        { }

        /// <summary>
        /// The constructor is called by derived classes to create underlined Survey object.
        /// </summary>
        /// <param name="type">Type of survey object.</param> 
        /// <param name="converter">
        /// Coordinate system conversion object (invoked by import process).
        /// </param> 
        public SurveyBasePointIo(SurveyObjectType type, ICoordUnitsConverter converter)
            : base(type)
        {
            this.converter = converter;
        }

        /// <summary>
        /// The method is called by derived classes to create underlined #Autodesk.Gis.Map.Survey.Survey
        /// object.
        /// </summary>
        /// <param name="type">Type of survey object.</param> 
        /// <param name="readOnly">
        /// Indicates the state of access to the editor properties (the annotation object doesn't have write 
        /// properties).
        /// </param> 
        /// <param name="converter">
        /// Coordinate system conversion object (invoked by import process).
        /// </param> 
        public SurveyBasePointIo(SurveyObjectType type, ICoordUnitsConverter converter, bool readOnly)
            : base(type, readOnly)
        {
            this.converter = converter;
        }

        #endregion

        #region Methods
        public ICoordUnitsConverter Converter
        {
            get
            {
                return converter;
            }
        }

        /// <summary>
        /// This writes the converted values back into the unconverted storage. It is called from
        /// ISurveyIoObject.Save and throws on read-only objects even when there is no converter.
        /// </summary>
        protected override void ApplyConversions()
        {
            CheckReadOnly();
            if (converter == null)
            {
                return;
            }
            if (converter.NeedsUnitsConversion)
            {
                // A null elevation is left null instead of being converted from a default.
                if (!this.IsNull("Z"))
                    Z_NoConv = converter.ConvertUnits(Z_NoConv);
            }
            if (converter.NeedsCoordSysConversion)
            {
                bool xNull = IsNull("X");
                bool yNull = IsNull("Y");
                // If both coordinates are null, there is nothing to convert. If only one is null,
                // 0 stands in for it, e.g. X null and Y 5 converts (0, 5), and both results are
                // stored.
                if (xNull && yNull)
                {
                    return;
                }
                try
                {
                    double[] coord =
                        converter.ConvertCoordinate(xNull ? 0 : X_NoConv, yNull ? 0 : Y_NoConv);
                    X_NoConv = coord[0];
                    Y_NoConv = coord[1];
                }
                catch (System.Exception e)
                {
                    // On failure, both coordinates are nulled so no half-converted pair remains,
                    // and the exception is then passed on to the caller.
                    this.SetNull("X");
                    this.SetNull("Y");
                    throw e;
                }
            }
        }
        #endregion
        #region Properties

        /// <summary>
        /// Does the point belong to a reference surface or to one of a 
        /// standard set of features
        /// </summary>
        public virtual bool IsReferencePoint
        {
            get { return this.IsReferencePointField; }
            set { this.IsReferencePointField = value; }
        }

        /// <summary>
        /// Horizontal coordinate
        /// </summary>
        public virtual double X
        {
            // The full pair is converted on every read and only X is kept, because the conversion
            // needs both coordinates.
            get
            {
                // First x coordinate will be in correct coordinate system
                if (this.converter != null && this.converter.NeedsCoordSysConversion)
                {
                    double[] outCoord =
                        this.converter.ConvertCoordinate(X_NoConv, Y_NoConv);

                    return outCoord[0];
                }
                return this.X_NoConv;
            }
            // Derived classes has to override this function because it has to fire to RowChanging event.
            set
            {
                // Writing through the base class always throws. Derived classes override the
                // setter so that row change events fire.
                throw new Exception(Resources.LocalizedStrings.GetString("ExcReadOnlyProperty"));
            }
        }

        /// <summary>
        /// Vertical coordinate
        /// </summary>
        public virtual double Y
        {
            get
            {
                // First y cooridnate will be in correct coordinate system
                if (this.converter != null && this.converter.NeedsCoordSysConversion)
                {
                    double[] outCoord =
                        this.converter.ConvertCoordinate(X_NoConv, Y_NoConv);

                    return outCoord[1];
                }
                return this.Y_NoConv;
            }
            // Derived classes has to override this function because it has to fire to RowChanging event.
            set
            {
                throw new Exception(Resources.LocalizedStrings.GetString("ExcReadOnlyProperty"));
            }
        }

        /// <summary>
        /// Elevation
        /// </summary>
        public virtual double Z
        {
            get
            {
                // The elevation will be in correct units
                if (this.converter != null && this.converter.NeedsUnitsConversion)
                {
                    // Only the elevation uses units conversion. X and Y use the coordinate system
                    // conversion.
                    return converter.ConvertUnits(Z_NoConv);
                }
                return this.Z_NoConv;
            }
            // Derived classes has to override this function because it has to fire to RowChanging event.
            set
            {
                throw new Exception(Resources.LocalizedStrings.GetString("ExcReadOnlyProperty"));
            }
        }
        #endregion
        #region Private Data

        private ICoordUnitsConverter converter;
        private bool IsReferencePointField;
        // Below properties should be overriden
        protected abstract double X_NoConv { get; set; }
        protected abstract double Y_NoConv { get; set; }
        protected abstract double Z_NoConv { get; set; }
        #endregion
    }
}
