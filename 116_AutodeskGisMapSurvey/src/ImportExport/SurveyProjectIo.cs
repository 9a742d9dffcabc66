/*
 * Gives import and export code guarded access to a SurveyProject's fields through SurveyIoObject.
 * The constructors tag the base with SurveyProject, optionally in read-only mode, and throw a
 * localized exception unless the object is a SurveyProject. Getters read the project directly.
 * Each setter and SetNull throws the InvalidIoOperation name when CheckReadOnly reports anything
 * but Ok, and otherwise assigns. The project's own ReadOnly field is a separate value from the
 * wrapper's read-only flag, and it is written through the same guard.
 */
using Autodesk.Gis.Map.Survey.Resources;
using System;
using System.Text;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Survey.ImportExport
{
    [StructLayout(LayoutKind.Auto, CharSet = CharSet.Auto)]
    public sealed class SurveyProjectIo : SurveyIoObject
    {
        /// <summary>
        /// Set once by the constructors and never null afterwards.
        /// </summary>
        private SurveyProject objBaseIo = null;

        public SurveyProjectIo(object obj)
            : base(SurveyObjectType.SurveyProject)
        {
            // Both a null argument and an object of another type make this null.
            objBaseIo = obj as SurveyProject;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }

        /// <summary>
        /// readOnly is passed to the base only; the project's own ReadOnly field is not set from
        /// it.
        /// </summary>
        public SurveyProjectIo(object obj, bool readOnly)
            : base(SurveyObjectType.SurveyProject, readOnly)
        {
            objBaseIo = obj as SurveyProject;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }

        protected override object SurveyObject { get { return objBaseIo as object; } }

        /// <summary>
        /// Saving is left entirely to the project itself.
        /// </summary>
        protected override void Save() { objBaseIo.Save(); }

        public override bool IsNull(string fieldName)
        {
            // Unguarded read; works in both writable and read-only mode.
            return objBaseIo.IsNull(fieldName);
        }

        public override void SetNull(string fieldName)
        {
            // Starts at Ok so that only a value set by CheckReadOnly can block the write.
            SurveyErrorCode err = SurveyErrorCode.Ok;

            CheckReadOnly(ref err);
            if (SurveyErrorCode.Ok != err)
            {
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

                objBaseIo.TimeStamp = value;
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

        /// <summary>
        /// Reads and writes the project's stored ReadOnly field, not the flag given to this
        /// wrapper's constructor.
        /// </summary>
        public bool ReadOnly
        {
            get { return objBaseIo.ReadOnly; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                // Changing the project's ReadOnly field is itself blocked when the wrapper is
                // read-only, so a read-only wrapper cannot clear it.
                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                // Assigning here does not change this wrapper's own read-only state.
                objBaseIo.ReadOnly = value;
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

        public string Language
        {
            get { return objBaseIo.Language; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.Language = value;
            }
        }

        /// <summary>
        /// The int is stored unchanged; no range or uniqueness check is made here.
        /// </summary>
        public int LandXmlId
        {
            get { return objBaseIo.LandXmlId; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.LandXmlId = value;
            }
        }

        public string FileName
        {
            get { return objBaseIo.FileName; }
            // Only the file name string is stored; the wrapper opens or checks no file.
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.FileName = value;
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
        /// Stored as given; the wrapper does not compute or verify any checksum from the project's
        /// contents.
        /// </summary>
        public string CRC
        {
            get { return objBaseIo.CRC; }
            set
            {
                SurveyErrorCode err = SurveyErrorCode.Ok;

                CheckReadOnly(ref err);
                if (SurveyErrorCode.Ok != err)
                {
                    throw new System.Exception(SurveyErrorCode.InvalidIoOperation.ToString());
                }

                objBaseIo.CRC = value;
            }
        }
    }

}
