/*
 * Exposes the fields of a SurveyCoordinateSystem to import and export code through the
 * SurveyIoObject base. The constructors pass the SurveyCoordinateSystem type tag, and an optional
 * read-only flag, to the base before casting the given object, and they throw a localized
 * exception when the cast fails. Getters read the wrapped object directly and are never guarded.
 * Every setter and SetNull first runs CheckReadOnly and throws the InvalidIoOperation name unless
 * the result is Ok, and only then assigns. The wrapper parses, validates and cross-checks nothing:
 * each of the many name, datum and code strings, and the rotation angle, goes to the wrapped
 * object's field of the same name.
 */
using Autodesk.Gis.Map.Survey.Resources;
using System;
using System.Text;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Survey.ImportExport
{
    [StructLayout(LayoutKind.Auto, CharSet = CharSet.Auto)]
    public sealed class SurveyCoordinateSystemIo : SurveyIoObject
    {
        /// <summary>
        /// Filled in by the constructors; no path leaves it null after construction.
        /// </summary>
        private SurveyCoordinateSystem objBaseIo = null;

        public SurveyCoordinateSystemIo(object obj)
            : base(SurveyObjectType.SurveyCoordinateSystem)
        {
            // A null argument and an object of the wrong type both give null here, and both end in
            // the exception below.
            objBaseIo = obj as SurveyCoordinateSystem;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }

        /// <summary>
        /// Differs from the other constructor only in forwarding readOnly to the base; the cast
        /// rule is the same.
        /// </summary>
        public SurveyCoordinateSystemIo(object obj, bool readOnly)
            : base(SurveyObjectType.SurveyCoordinateSystem, readOnly)
        {
            objBaseIo = obj as SurveyCoordinateSystem;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }

        /// <summary>
        /// Untyped view of the wrapped object for the base class.
        /// </summary>
        protected override object SurveyObject { get { return objBaseIo as object; } }

        /// <summary>
        /// Persisting is left entirely to the wrapped object; the wrapper keeps no copy of the
        /// fields to write out.
        /// </summary>
        protected override void Save() { objBaseIo.Save(); }

        /// <summary>
        /// The field name goes through unchecked, so an unknown name is handled by the wrapped
        /// object's IsNull.
        /// </summary>
        public override bool IsNull(string fieldName)
        {
            return objBaseIo.IsNull(fieldName);
        }

        public override void SetNull(string fieldName)
        {
            // err must start at Ok because the test below treats any value other than Ok as a
            // refusal.
            SurveyErrorCode err = SurveyErrorCode.Ok;

            CheckReadOnly(ref err);
            if (SurveyErrorCode.Ok != err)
            {
                // Thrown before SetNull runs, so a refused call leaves the field as it was.
                throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
            }

            objBaseIo.SetNull(fieldName);
        }

        public string VerticalDatum
        {
            // Getters skip CheckReadOnly, so every value stays readable on a read-only wrapper.
            get { return objBaseIo.VerticalDatum; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Only this field is written; the wrapper does nothing to keep the vertical name
                // or the other datums consistent with it.
                objBaseIo.VerticalDatum = value;
            }
        }

        public string VerticalCoordSysName
        {
            get { return objBaseIo.VerticalCoordSysName; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.VerticalCoordSysName = value;
            }
        }

        public string ProjectedCoordSysName
        {
            get { return objBaseIo.ProjectedCoordSysName; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Stored as given; no lookup checks that the name refers to a known projection.
                objBaseIo.ProjectedCoordSysName = value;
            }
        }

        public string OgcWktCode
        {
            get { return objBaseIo.OgcWktCode; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // The WKT text is neither parsed nor validated before it is stored.
                objBaseIo.OgcWktCode = value;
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

                // The same guard-then-assign pattern as the other setters; a read-only wrapper
                // throws here before the name changes.
                objBaseIo.Name = value;
            }
        }

        public string LocalCoordSysName
        {
            get { return objBaseIo.LocalCoordSysName; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Setting a local system name does not clear or change the projected, geographic
                // or other names held alongside it.
                objBaseIo.LocalCoordSysName = value;
            }
        }

        public string HorizontalDatum
        {
            get { return objBaseIo.HorizontalDatum; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.HorizontalDatum = value;
            }
        }

        public string HorizontalCoordSysName
        {
            get { return objBaseIo.HorizontalCoordSysName; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // A null or empty string is passed through as is; the wrapper keeps no rule about
                // which system names must be present.
                objBaseIo.HorizontalCoordSysName = value;
            }
        }

        public string GeographicCoordSysName
        {
            get { return objBaseIo.GeographicCoordSysName; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.GeographicCoordSysName = value;
            }
        }

        public string GeocentricCoordSysName
        {
            get { return objBaseIo.GeocentricCoordSysName; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.GeocentricCoordSysName = value;
            }
        }

        public string FittedCoordSysName
        {
            get { return objBaseIo.FittedCoordSysName; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.FittedCoordSysName = value;
            }
        }

        public string FileLocation
        {
            get { return objBaseIo.FileLocation; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Only a string is stored; the wrapper opens or checks no file at this location.
                objBaseIo.FileLocation = value;
            }
        }

        public string EpsgCode
        {
            get { return objBaseIo.EpsgCode; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Kept as text; nothing converts it to a number or checks its format.
                objBaseIo.EpsgCode = value;
            }
        }

        public string EllipsoidName
        {
            get { return objBaseIo.EllipsoidName; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.EllipsoidName = value;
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

                // Description is written after the same read-only check as every other field.
                objBaseIo.Description = value;
            }
        }

        public string Datum
        {
            get { return objBaseIo.Datum; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Datum is assigned independently of HorizontalDatum and VerticalDatum; setting
                // one leaves the others untouched.
                objBaseIo.Datum = value;
            }
        }

        public string CompoundCoordSysName
        {
            get { return objBaseIo.CompoundCoordSysName; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Stored as given, with no check that it agrees with the vertical and horizontal
                // names it may combine.
                objBaseIo.CompoundCoordSysName = value;
            }
        }

        /// <summary>
        /// The only numeric field in this wrapper; it does not go through any unit converter.
        /// </summary>
        public double RotationAngle
        {
            get { return objBaseIo.RotationAngle; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // The angle is stored unchanged: no range wrap, so for example 370 stays 370, and
                // NaN is not rejected.
                objBaseIo.RotationAngle = value;
            }
        }
    }


}
