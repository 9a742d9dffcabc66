/*
 * Exposes a SurveyUnits object's unit names to import and export code through SurveyIoObject. The
 * constructors tag the base with SurveyUnits and an optional read-only flag, then cast the object
 * and throw a localized exception if the cast fails. Every unit is held as a string. Getters
 * return it directly. Setters and SetNull first run CheckReadOnly, throw the InvalidIoOperation
 * name unless it reports Ok, and then assign. The wrapper does no unit parsing or conversion:
 * changing a unit name here leaves every coordinate or measurement stored elsewhere unchanged.
 */
using Autodesk.Gis.Map.Survey.Resources;
using System;
using System.Text;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Survey.ImportExport
{
    [StructLayout(LayoutKind.Auto, CharSet = CharSet.Auto)]
    public sealed class SurveyUnitsIo : SurveyIoObject
    {
        /// <summary>
        /// Assigned by the constructors; non-null once construction succeeds.
        /// </summary>
        private SurveyUnits objBaseIo = null;

        public SurveyUnitsIo(object obj)
            : base(SurveyObjectType.SurveyUnits)
        {
            // The as cast gives null for a null argument or an object that is not SurveyUnits, and
            // the check below rejects both.
            objBaseIo = obj as SurveyUnits;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }

        /// <summary>
        /// Same as the one-argument constructor, with readOnly forwarded to the base.
        /// </summary>
        public SurveyUnitsIo(object obj, bool readOnly)
            : base(SurveyObjectType.SurveyUnits, readOnly)
        {
            objBaseIo = obj as SurveyUnits;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }

        /// <summary>
        /// Untyped handle on the wrapped units object for the base class.
        /// </summary>
        protected override object SurveyObject { get { return objBaseIo as object; } }

        /// <summary>
        /// Persisting is left entirely to the wrapped object's Save.
        /// </summary>
        protected override void Save() { objBaseIo.Save(); }

        public override bool IsNull(string fieldName)
        {
            // Reads are never guarded, so a read-only wrapper still answers null tests.
            return objBaseIo.IsNull(fieldName);
        }

        public override void SetNull(string fieldName)
        {
            // A result other than Ok from CheckReadOnly means the field is not cleared.
            SurveyErrorCode err = SurveyErrorCode.Ok;

            CheckReadOnly(ref err);
            if (SurveyErrorCode.Ok != err)
            {
                throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
            }

            objBaseIo.SetNull(fieldName);
        }

        public string WidthUnit
        {
            // Unit names are returned exactly as stored, with no normalization of case or
            // spelling.
            get { return objBaseIo.WidthUnit; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Any string, including null or empty, is stored; no check is made against a list
                // of known units.
                objBaseIo.WidthUnit = value;
            }
        }

        public string VolumeUnit
        {
            get { return objBaseIo.VolumeUnit; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Volume, velocity and flow units are independent fields; setting one leaves the
                // others as they were.
                objBaseIo.VolumeUnit = value;
            }
        }

        public string VelocityUnit
        {
            get { return objBaseIo.VelocityUnit; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.VelocityUnit = value;
            }
        }

        public string TemperatureUnit
        {
            get { return objBaseIo.TemperatureUnit; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Stored after the read-only check, like every other unit name.
                objBaseIo.TemperatureUnit = value;
            }
        }

        public string PressureUnit
        {
            get { return objBaseIo.PressureUnit; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.PressureUnit = value;
            }
        }

        public string LinearUnit
        {
            get { return objBaseIo.LinearUnit; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Changing the linear unit does not rescale any distances; only the name changes.
                objBaseIo.LinearUnit = value;
            }
        }

        public string LatLongAngularUnit
        {
            get { return objBaseIo.LatLongAngularUnit; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Kept separate from AngularUnit, so latitude and longitude can have their own
                // angle unit.
                objBaseIo.LatLongAngularUnit = value;
            }
        }

        public string HeightUnit
        {
            get { return objBaseIo.HeightUnit; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Height and elevation units are separate fields, and the wrapper does not keep
                // them in step.
                objBaseIo.HeightUnit = value;
            }
        }

        public string FlowUnit
        {
            get { return objBaseIo.FlowUnit; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.FlowUnit = value;
            }
        }

        public string ElevationUnit
        {
            get { return objBaseIo.ElevationUnit; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Assigned on its own; HeightUnit is not changed with it.
                objBaseIo.ElevationUnit = value;
            }
        }

        public string DirectionUnit
        {
            get { return objBaseIo.DirectionUnit; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Direction unit text is copied as is, after the guard.
                objBaseIo.DirectionUnit = value;
            }
        }

        public string DiameterUnit
        {
            get { return objBaseIo.DiameterUnit; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.DiameterUnit = value;
            }
        }

        public string AreaUnit
        {
            get { return objBaseIo.AreaUnit; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Not derived from LinearUnit; both are set independently.
                objBaseIo.AreaUnit = value;
            }
        }

        public string AngularUnit
        {
            get { return objBaseIo.AngularUnit; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // The last unit field, written only when CheckReadOnly reports Ok.
                objBaseIo.AngularUnit = value;
            }
        }
    }

}
