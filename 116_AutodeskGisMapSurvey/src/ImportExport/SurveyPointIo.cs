/*
 * Wraps a SurveyPoint for import and export through SurveyBasePointIo. Two of the four
 * constructors also hand an ICoordUnitsConverter to the base, and all four throw a localized
 * exception unless the object is a SurveyPoint. Attribute fields are plain pass-throughs, with
 * read-only guarded setters. X, Y and Z are split: when ReadOnlyState is true their getters return
 * the stored coordinate, otherwise they return the base class's X, Y or Z. Their setters always
 * write the given value straight to the point. The X_NoConv, Y_NoConv and Z_NoConv overrides
 * always read and write the stored coordinate.
 */
using Autodesk.Gis.Map.Survey.Resources;
using System;
using System.Text;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Survey.ImportExport
{
    [StructLayout(LayoutKind.Auto, CharSet = CharSet.Auto)]
    public sealed class SurveyPointIo : SurveyBasePointIo
    {
        /// <summary>
        /// Set once by whichever constructor runs; it is non-null after construction.
        /// </summary>
        private SurveyPoint objBaseIo = null;

        public SurveyPointIo(object obj)
            : base(SurveyObjectType.SurveyPoint)
        {
            // A null argument or a non-SurveyPoint object both make the cast yield null and fail
            // the check below.
            objBaseIo = obj as SurveyPoint;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }

        /// <summary>
        /// Writable or read-only mode, with no converter passed to the base.
        /// </summary>
        public SurveyPointIo(object obj, bool readOnly)
            : base(SurveyObjectType.SurveyPoint, readOnly)
        {
            objBaseIo = obj as SurveyPoint;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }

        /// <summary>
        /// The converter goes only to the base constructor; this class never calls it directly.
        /// </summary>
        public SurveyPointIo(object obj, ICoordUnitsConverter converter)
            : base(SurveyObjectType.SurveyPoint, converter)
        {
            objBaseIo = obj as SurveyPoint;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }

        /// <summary>
        /// Combines the converter and the read-only flag; the cast check after the base call is the
        /// same as in the other constructors.
        /// </summary>
        public SurveyPointIo(object obj, ICoordUnitsConverter converter, bool readOnly)
            : base(SurveyObjectType.SurveyPoint, converter, readOnly)
        {
            objBaseIo = obj as SurveyPoint;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }

        /// <summary>
        /// Untyped reference to the wrapped point for the base class.
        /// </summary>
        protected override object SurveyObject { get { return objBaseIo as object; } }

        /// <summary>
        /// Writes the point through its own Save; the wrapper holds no pending values of its own.
        /// </summary>
        protected override void Save() { objBaseIo.Save(); }

        public override bool IsNull(string fieldName)
        {
            // Not guarded, so null tests also work on read-only wrappers.
            return objBaseIo.IsNull(fieldName);
        }

        public override void SetNull(string fieldName)
        {
            // Any result other than Ok from CheckReadOnly aborts before the point's field is
            // cleared.
            SurveyErrorCode err = SurveyErrorCode.Ok;

            CheckReadOnly(ref err);
            if (SurveyErrorCode.Ok != err)
            {
                throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
            }

            objBaseIo.SetNull(fieldName);
        }

        /// <summary>
        /// Latitude and Longitude are stored as given; the wrapper does no range check, for example
        /// against plus or minus 90 degrees.
        /// </summary>
        public double Latitude
        {
            get { return objBaseIo.Latitude; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.Latitude = value;
            }
        }

        public double Longitude
        {
            get { return objBaseIo.Longitude; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.Longitude = value;
            }
        }

        /// <summary>
        /// Short value copied as is; no zone range is enforced here.
        /// </summary>
        public short ZoneNumber
        {
            get { return objBaseIo.ZoneNumber; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.ZoneNumber = value;
            }
        }

        /// <summary>
        /// Only this time stamp changes; DeterminedTimeStamp is a separate field and stays as it
        /// was.
        /// </summary>
        public DateTime TimeStamp
        {
            get { return objBaseIo.TimeStamp; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.TimeStamp = value;
            }
        }

        /// <summary>
        /// The order and type fields are free text; nothing here checks them against a list.
        /// </summary>
        public string SurveyVerticalOrder
        {
            get { return objBaseIo.SurveyVerticalOrder; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.SurveyVerticalOrder = value;
            }
        }

        public string SurveyPointType
        {
            get { return objBaseIo.SurveyPointType; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.SurveyPointType = value;
            }
        }

        public string SurveyOrder
        {
            get { return objBaseIo.SurveyOrder; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.SurveyOrder = value;
            }
        }

        public string SurveyHorizontalOrder
        {
            get { return objBaseIo.SurveyHorizontalOrder; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.SurveyHorizontalOrder = value;
            }
        }

        public string State
        {
            get { return objBaseIo.State; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.State = value;
            }
        }

        public string RoleType
        {
            get { return objBaseIo.RoleType; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.RoleType = value;
            }
        }

        /// <summary>
        /// Uncertainty and standard-error values are not checked for sign, so a negative number is
        /// stored unchanged.
        /// </summary>
        public double PositionalUncertainity
        {
            get { return objBaseIo.PositionalUncertainity; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.PositionalUncertainity = value;
            }
        }

        /// <summary>
        /// Copied as text; the wrapper does not check that the id refers to an existing object.
        /// </summary>
        public string OriginalObjectId
        {
            get { return objBaseIo.OriginalObjectId; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.OriginalObjectId = value;
            }
        }

        public double NorthingStdError
        {
            get { return objBaseIo.NorthingStdError; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.NorthingStdError = value;
            }
        }

        public string Name
        {
            get { return objBaseIo.Name; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.Name = value;
            }
        }

        public double LocalUncertainity
        {
            get { return objBaseIo.LocalUncertainity; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.LocalUncertainity = value;
            }
        }

        /// <summary>
        /// In read-only mode the stored X is returned directly; in writable mode the getter defers
        /// to base.X, so with a converter attached the value read can differ from the one stored.
        /// </summary>
        public override double X
        {
            get { return ReadOnlyState ? objBaseIo.X : base.X; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // The setter bypasses base.X and stores the value as given; in writable mode,
                // reading X back then goes through base.X again.
                objBaseIo.X = value;
            }
        }

        /// <summary>
        /// Unlike X, this getter ignores ReadOnlyState and always returns the stored value, so
        /// base-class code that reads X_NoConv sees the raw coordinate.
        /// </summary>
        protected override double X_NoConv
        {
            get { return objBaseIo.X; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Writes the same stored field as the X setter, after the same read-only check.
                objBaseIo.X = value;
            }
        }

        public override double Y
        {
            // Same split as X: the stored Y when ReadOnlyState is true, base.Y otherwise.
            get { return ReadOnlyState ? objBaseIo.Y : base.Y; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.Y = value;
            }
        }

        protected override double Y_NoConv
        {
            // Always the stored Y, whatever the read-only state.
            get { return objBaseIo.Y; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.Y = value;
            }
        }

        public override double Z
        {
            // Elevation follows the same rule: the stored Z when read-only, base.Z when writable.
            get { return ReadOnlyState ? objBaseIo.Z : base.Z; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Stored as given, with no conversion applied on the way in.
                objBaseIo.Z = value;
            }
        }

        protected override double Z_NoConv
        {
            // Raw stored Z for the base class, regardless of mode.
            get { return objBaseIo.Z; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.Z = value;
            }
        }

        public double ElevationStdError
        {
            get { return objBaseIo.ElevationStdError; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Standard errors are kept separately for elevation, easting and northing; setting
                // one leaves the others alone.
                objBaseIo.ElevationStdError = value;
            }
        }

        public double EastingStdError
        {
            get { return objBaseIo.EastingStdError; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.EastingStdError = value;
            }
        }

        /// <summary>
        /// Kept apart from TimeStamp; the wrapper never copies one into the other.
        /// </summary>
        public DateTime DeterminedTimeStamp
        {
            get { return objBaseIo.DeterminedTimeStamp; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.DeterminedTimeStamp = value;
            }
        }

        public string Description
        {
            get { return objBaseIo.Description; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.Description = value;
            }
        }

        /// <summary>
        /// Free-text attribute assigned without checks after the read-only guard.
        /// </summary>
        public string DTMAttribute
        {
            get { return objBaseIo.DTMAttribute; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.DTMAttribute = value;
            }
        }

        public string Code
        {
            get { return objBaseIo.Code; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // The last field, guarded and assigned like the rest.
                objBaseIo.Code = value;
            }
        }
    }
}
