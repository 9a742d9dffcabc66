/*
 * Lets import and export code read and write the fields of a SurveyApplication through the shared
 * SurveyIoObject base. Each constructor first builds the base with the SurveyApplication type tag,
 * and with an optional read-only flag. It then casts the given object and throws a localized
 * exception if the cast fails. Reads go straight to the wrapped object. Every write, whether
 * SetNull or a property setter, first runs CheckReadOnly and throws unless it reports Ok, so a
 * rejected write leaves the wrapped object unchanged. Save forwards to the wrapped object.
 */
using Autodesk.Gis.Map.Survey.Resources;
using System;
using System.Text;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Survey.ImportExport
{
    [StructLayout(LayoutKind.Auto, CharSet = CharSet.Auto)]
    public sealed class SurveyApplicationIo : SurveyIoObject
    {
        /// <summary>
        /// Set only by the constructors; once any constructor returns, this is never null.
        /// </summary>
        private SurveyApplication objBaseIo = null;

        public SurveyApplicationIo(object obj)
            : base(SurveyObjectType.SurveyApplication)
        {
            // The as cast yields null both for a null argument and for an object of another type,
            // so this one check rejects both.
            objBaseIo = obj as SurveyApplication;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }

        /// <summary>
        /// Same cast and check as the constructor above; readOnly is only handed to the base
        /// constructor and is not stored in this class.
        /// </summary>
        public SurveyApplicationIo(object obj, bool readOnly)
            : base(SurveyObjectType.SurveyApplication, readOnly)
        {
            objBaseIo = obj as SurveyApplication;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }

        /// <summary>
        /// Hands the wrapped object to the base class as a plain object.
        /// </summary>
        protected override object SurveyObject { get { return objBaseIo as object; } }

        protected override void Save() { objBaseIo.Save(); }

        /// <summary>
        /// Reads have no read-only guard, so IsNull also works on a wrapper built read-only.
        /// </summary>
        public override bool IsNull(string fieldName)
        {
            return objBaseIo.IsNull(fieldName);
        }

        public override void SetNull(string fieldName)
        {
            // err starts as Ok, so the write goes ahead only if CheckReadOnly leaves it at Ok; any
            // other value stops the call before the wrapped object is touched.
            SurveyErrorCode err = SurveyErrorCode.Ok;

            CheckReadOnly(ref err);
            if (SurveyErrorCode.Ok != err)
            {
                // The message is the enum member name produced by ToString, not a localized string
                // as in the constructors.
                throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
            }

            objBaseIo.SetNull(fieldName);
        }

        public string VersionInfo
        {
            get { return objBaseIo.VersionInfo; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // The value is assigned as given, with no check for null or empty strings.
                objBaseIo.VersionInfo = value;
            }
        }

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

                // The wrapper does not set the stamp on writes; it changes only when a caller
                // assigns it here.
                objBaseIo.TimeStamp = value;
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

        public string ManufacturerUrl
        {
            get { return objBaseIo.ManufacturerUrl; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.ManufacturerUrl = value;
            }
        }

        public string Manufacturer
        {
            get { return objBaseIo.Manufacturer; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.Manufacturer = value;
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
    }

}
